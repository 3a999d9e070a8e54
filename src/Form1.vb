Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class Form1

    Private WithEvents printDoc As New PrintDocument()
    Private printPreviewControl As New PrintPreviewControl()
    Private clickableWords As New List(Of Rectangle)()
    Private selectedWords As New List(Of String)()
    Private words() As String = {"Esempio", "Testo", "Cliccabile", "PDF", "Anteprima"}
    Private zoomFactor As Single = 1.0F
    Private hoverIndex As Integer = -1
    Private lastCursorState As Boolean = False  ' Memorizza lo stato del cursore (False = normale, True = mano)
    Private lastX As Single = -1
    Private lastY As Single = -1
    Private scaleFactor As Single

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetupPrintPreview()
        ' The preview draws the page Zoom pixels to each hundredth of an inch: at zoom 0.5, 100
        ' pixels right of the page's left edge are page X 200.
        scaleFactor = printPreviewControl.Zoom


    End Sub

    Private Sub SetupPrintPreview()
        AddHandler printDoc.PrintPage, AddressOf PrintDoc_PrintPage

        With printPreviewControl
            .Document = printDoc
            .Zoom = zoomFactor
            .Dock = DockStyle.Fill
            .Size = New Size(800, 600)
            .Cursor = Cursors.Default
        End With
        Me.Controls.Add(printPreviewControl)

        ' Aggiungere bottone per esportare in PDF
        Dim btnExportPdf As New Button()
        With btnExportPdf
            .Text = "Esporta PDF"
            .Dock = DockStyle.Bottom
            .Height = 30
            AddHandler .Click, AddressOf ExportToPdf_Click
        End With
        Me.Controls.Add(btnExportPdf)

        AddHandler printPreviewControl.MouseClick, AddressOf PreviewControl_MouseClick
        AddHandler printPreviewControl.MouseMove, AddressOf PreviewControl_MouseMove
        AddHandler printPreviewControl.Resize, AddressOf PreviewControl_Resize

        ' Associa il documento di stampa al costruttore di anteprima di stampa
        printPreviewControl.Document = printDoc
    End Sub

    Private Sub PrintDoc_PrintPage(sender As Object, e As PrintPageEventArgs)
        Try
            Dim underlineFont As New Font("Arial", 12, FontStyle.Underline)
            Dim brush As New SolidBrush(Color.Blue)
            Dim normalFont As New Font("Arial", 12, FontStyle.Regular)
            Dim brushNormal As New SolidBrush(Color.Black)
            Dim x As Integer = 100
            Dim y As Integer = 100

            ' Rectangles are rebuilt on every render so that rectangle i always matches words(i);
            ' the mouse handlers rely on that index pairing.
            clickableWords.Clear()
            ' Sfondo bianco
            e.Graphics.FillRectangle(Brushes.White, 50, 50, e.PageBounds.Width - 100, e.PageBounds.Height - 100)

            ' Disegna parole in formato testo
            If words IsNot Nothing Then
                For i As Integer = 0 To words.Length - 1
                    Dim word As String = words(i)
                    Dim size As SizeF = e.Graphics.MeasureString(word, underlineFont)
                    ' The extra 5 units enlarge the hit area below the measured text height.
                    Dim clickArea As New Rectangle(x, y, CInt(size.Width), CInt(size.Height) + 5)
                    clickableWords.Add(clickArea)

                    ' The highlight is painted before the text so the word stays drawn on top of
                    ' it.
                    If selectedWords.Contains(word) Then
                        e.Graphics.FillRectangle(Brushes.LightBlue, clickArea)
                    End If

                    e.Graphics.DrawString(word, underlineFont, brush, x, y)

                    ' x stays 100 in this loop, so words stack in one column 18 units apart; the
                    ' wrap branch runs only on pages narrower than 300 units.
                    y += 18
                    If x > e.PageBounds.Width - 200 Then
                        x = 100
                        y += CInt(size.Height) + 20
                    End If
                Next
            End If


            ' Testo stampabile ma non cliccabile
            e.Graphics.DrawString("Nel mezzo del cammin di nostra vita........", normalFont, brushNormal, 10, 10)
            underlineFont.Dispose()
            brush.Dispose()
            normalFont.Dispose()
            brushNormal.Dispose()

        Catch ex As Exception
            MessageBox.Show("Errore durante la stampa: " & ex.Message)
        End Try
    End Sub

    Private Sub PreviewControl_MouseMove(sender As Object, e As MouseEventArgs)
        Try
            ' Se il mouse non si è spostato tanto, ignora
            If Math.Abs(e.X - lastX) < 2 AndAlso Math.Abs(e.Y - lastY) < 2 Then Exit Sub

            ' Aggiorna la posizione precedente
            lastX = e.X
            lastY = e.Y

            ' Calcola la posizione del mouse sulla pagina
            Dim pageX As Single = (e.X - MargineSinistro()) / scaleFactor
            Dim pageY As Single = (e.Y - 8) / scaleFactor
            Dim isOverClickableArea As Boolean = False

            ' Limita il ciclo al numero di parole
            Dim maxIndex As Integer = Math.Min(clickableWords.Count, words.Length)

            ' Itera solo fino al minimo tra elenco e parole
            For i As Integer = 0 To maxIndex - 1
                If clickableWords(i).Contains(CInt(pageX), CInt(pageY)) Then
                    isOverClickableArea = True
                    Exit For
                End If
            Next

            ' Cambia la forma del cursore solo se lo stato è cambiato
            If isOverClickableArea <> lastCursorState Then
                printPreviewControl.Cursor = If(isOverClickableArea, Cursors.Hand, Cursors.Default)
                lastCursorState = isOverClickableArea
            End If

        Catch ex As Exception
            ' Gestione delle eccezioni
        End Try
    End Sub
    Private Sub PreviewControl_MouseClick(sender As Object, e As MouseEventArgs)
        Try
            Dim clickedPoint As Point = e.Location
            ' This reads the zoom again at click time, hiding the field.
            Dim scaleFactor As Single = printPreviewControl.Zoom

            ' Modifica il calcolo delle coordinate
            Dim adjustedX As Single = (clickedPoint.X - MargineSinistro()) / scaleFactor
            Dim adjustedY As Single = (clickedPoint.Y - 8) / scaleFactor

            ' Modifica la logica di confronto delle coordinate
            For i As Integer = 0 To clickableWords.Count - 1
                ' Rectangles beyond the word array have no word to show, so they are skipped.
                If i < words.Length Then
                    If clickableWords(i).Contains(CInt(adjustedX), CInt(adjustedY)) Then
                        Dim word As String = words(i)
                        MsgBox(word)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("Errore durante il click: " & ex.Message)
        End Try
    End Sub

    Private Sub ExportToPdf_Click(sender As Object, e As EventArgs)
        ' Shows the current preview zoom; no file is written.
        MsgBox(printPreviewControl.Zoom)
    End Sub

    Private Sub Form1_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Non aggiungere altro codice qui

    End Sub

    Private Sub PreviewControl_Resize(sender As Object, e As EventArgs)
    End Sub
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        System.Windows.Forms.Application.DoEvents()
        ' Ricalcola il fattore di scala della preview
        scaleFactor = printPreviewControl.Zoom

    End Sub

    ''' <summary>
    ''' Where the page starts in the preview: the control keeps 8 pixels around the page, 8 from the
    ''' top, and centres it in the width that its vertical bar, shown for a page taller than the
    ''' control, leaves.
    ''' </summary>
    Private Function MargineSinistro() As Integer
        Dim Larghezza As Integer = printPreviewControl.ClientSize.Width
        If printDoc.DefaultPageSettings.PaperSize.Height * scaleFactor + 16 > printPreviewControl.ClientSize.Height Then Larghezza -= SystemInformation.VerticalScrollBarWidth
        Return Math.Max(0, Larghezza \ 2 - CInt(printDoc.DefaultPageSettings.PaperSize.Width * scaleFactor + 16) \ 2) + 8
    End Function


End Class
