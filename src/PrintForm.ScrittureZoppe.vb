Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one printed page per call and fills it with rows read from the shared RS cursor, so
    ''' each page continues where the previous call stopped. Each page gets a heading block, nine
    ''' column titles, as many rows as fit, and a frame. The method then sets HasMorePages from
    ''' RS.EOF and the printer's page range. It updates _currentPage, UltimaPagina and
    ''' PaginaCorrente, which the navigation buttons below read.
    ''' </summary>
    Private Sub StampaScrittureZoppeMAGO(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Pagina As String, Sottopagina As String
        Dim MarginsAreInTenthsOfIn As Boolean
        Dim LeftMargin As Single
        Dim RightMargin As Single
        Dim TopMargin As Single
        Dim BottomMargin As Single
        Dim InternalHeight As Single
        Dim InternalWidth As Single
        Dim MarginInfo As MarginInfo
        Dim hdc As IntPtr

Inizio:
        ' Execution comes back to this label for every page that is skipped before FromPage, so
        ' _currentPage counts skipped pages as well as printed ones.
        _currentPage += 1

        Pagina = "Intestazione"

        LeftMargin = 0
        RightMargin = 0
        TopMargin = 0
        BottomMargin = 0
        InternalHeight = 0
        InternalWidth = 0

        ' The device context must be released before the Graphics object is used again, so the
        ' Finally block releases it even when the MarginInfo constructor throws.
        hdc = e.Graphics.GetHdc()
        Dim Y As Double
        Y = 0
        Try
            MarginInfo = New MarginInfo(hdc.ToInt32())
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try

        ' With a PageUnit of Inch and a PageScale of 1/100, one unit is a hundredth of an inch.
        ' That matches the units of MarginBounds, so the margin arithmetic below mixes consistent
        ' values.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = (1 / 100)
        e.Graphics.TranslateTransform(-MarginInfo.Left, -MarginInfo.Top)
        ' MarginInfo.Left is subtracted to match the origin shift above. For example, a
        ' MarginBounds.Left of 100 and a MarginInfo.Left of 25 give a LeftMargin of 75.
        LeftMargin = e.MarginBounds.Left - MarginInfo.Left
        RightMargin = e.MarginBounds.Right
        TopMargin = e.MarginBounds.Top - MarginInfo.Top
        BottomMargin = e.MarginBounds.Bottom
        InternalHeight = BottomMargin - TopMargin
        InternalWidth = RightMargin - LeftMargin

        ' Calculate the height of the font;
        ' This will the amount of vertical space between lines
        Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)

        Dim headerRect As RectangleF = New RectangleF(LeftMargin, TopMargin, InternalWidth, headerHeight)
        ' The body fills the printable height minus the header line and one more body line, and
        ' the footer rectangle starts where the body ends.
        Dim bodyRect As RectangleF = New RectangleF(LeftMargin, headerRect.Bottom, InternalWidth, InternalHeight - headerRect.Height - bodyHeight)

        Dim footerRect As RectangleF = New RectangleF(LeftMargin, bodyRect.Bottom, InternalWidth, bodyHeight * 2)
        Dim PrintedText As String = ""
        Dim Primo As Boolean = True
        Dim N As Integer
        Dim Y1 As Single = bodyHeight
        Dim LinePerPage As Integer = Convert.ToInt32(bodyRect.Height / Y1) - 1
        Dim Titolo As String = ""
        Dim X As Double
        Dim XDestra As Double
        Dim yt, yb As Single
        Const Ncolonne As Integer = 20
        Dim W(Ncolonne) As Integer
        Dim F As Font
        ' Fonts created with GraphicsUnit.World take their size in page units, so a size of 10
        ' here means a tenth of an inch.
        F = New Font("Arial", 10, GraphicsUnit.World)
        Y = 50
        e.Graphics.DrawString("AziendaEsempio", F, _defaultBrush, 45, Y)
        Dim size As Drawing.SizeF
        size = e.Graphics.MeasureString("AziendaEsempio", F)
        ' The two fixed heading lines are stacked by adding the measured height of the first line
        ' to Y.
        Y += size.Height
        e.Graphics.DrawString("M I L A N O", F, _defaultBrush, 45, Y)
        F = New Font("Arial", 14, GraphicsUnit.World)
        size = e.Graphics.MeasureString("Elenco scrittue zoppe di MAGO - Pagina " & _currentPage & " - " & Format(Now(), "dd/MM/yyyy HH:mm"), F)
        ' Centres the title in the printable width. For example, an InternalWidth of 800, a text
        ' width of 300 and a LeftMargin of 50 give 400 - 150 + 50 = 300.
        Dim Xpos As Double = (InternalWidth / 2) - (size.Width / 2) + LeftMargin
        e.Graphics.DrawString("Elenco scritture zoppe di MAGO - Pagina " & _currentPage & " - " & Format(Now(), "dd/MM/yyyy HH:mm"), _bodyFont, _defaultBrush, Xpos, 70)


        'intestazione colonne
        Y = 100
        ' yt is the top edge of the frame, drawn 2 units above the column titles.
        yt = 98
        F = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' Only indices 1 to 9 are used, one width per column, and each column starts at the sum of
        ' the widths before it. Starting from X = 50, Descrizione begins at 570 and Importo covers
        ' 970 to 1050.
        W(1) = 50
        W(2) = 100
        W(3) = 100
        W(4) = 60
        W(5) = 80
        W(6) = 80
        W(7) = 50
        W(8) = 400
        W(9) = 80
        X = 50

        e.Graphics.DrawString("Azienda", F, _defaultBrush, X, Y)
        X += W(1)
        e.Graphics.DrawString("Pdc", F, _defaultBrush, X, Y)
        X += W(2)
        e.Graphics.DrawString("Data registrazione", F, _defaultBrush, X, Y)
        X += W(3)
        e.Graphics.DrawString("IdMOV", F, _defaultBrush, X, Y)
        X += W(4)
        e.Graphics.DrawString("Commessa", F, _defaultBrush, X, Y)
        X += W(5)
        e.Graphics.DrawString("Gruppo", F, _defaultBrush, X, Y)
        X += W(6)
        size = e.Graphics.MeasureString("Riga", F)
        ' Riga is right-aligned and ends 5 units before the next column begins, at 565. Importo,
        ' further down, ends flush at 1050.
        XDestra = X + W(7) - size.Width - 5
        e.Graphics.DrawString("Riga", F, _defaultBrush, XDestra, Y)
        X += W(7)
        e.Graphics.DrawString("Descrizione", F, _defaultBrush, X, Y)
        X += W(8)
        size = e.Graphics.MeasureString("Importo", F)
        XDestra = X + W(9) - size.Width
        e.Graphics.DrawString("Importo", F, _defaultBrush, XDestra, Y)

        ' Underlines the titles 25 units below yt, across the full frame width from 45 to 1130.
        e.Graphics.DrawLine(Pens.Black, 45, yt + 25, 1130, yt + 25)
        F = New Font("Arial", 10, GraphicsUnit.World)
        size = e.Graphics.MeasureString("X", F)
        Y += size.Height
        ' Y is tested before it is advanced by one line height plus 2, so the last row on a page
        ' can begin slightly below PageH - 30. The loop also stops as soon as RS reaches EOF.
        While Y < MarginInfo.PageH - 30 And Not RS.EOF
            Y += size.Height + 2
            X = 50
            e.Graphics.DrawString(RS.Fields("Azienda").Value, F, _defaultBrush, X, Y)
            X += W(1)
            e.Graphics.DrawString(RS.Fields("Pdc").Value, F, _defaultBrush, X, Y)
            X += W(2)
            e.Graphics.DrawString(RS.Fields("DataReg").Value, F, _defaultBrush, X, Y)
            X += W(3)
            e.Graphics.DrawString(RS.Fields("IdMov").Value, F, _defaultBrush, X, Y)
            X += W(4)
            e.Graphics.DrawString(RS.Fields("Commessa").Value, F, _defaultBrush, X, Y)
            X += W(5)
            e.Graphics.DrawString(RS.Fields("Gruppo").Value, F, _defaultBrush, X, Y)
            X += W(6)
            size = e.Graphics.MeasureString(RS.Fields("Riga").Value, F)
            XDestra = X + W(7) - size.Width - 5
            e.Graphics.DrawString(RS.Fields("Riga").Value, F, _defaultBrush, XDestra, Y)
            X += W(7)
            Titolo = RS.Fields("Descri").Value
            ' Shortens the description one character at a time until it measures under 400 units.
            ' The first pass uses Len + 1, which keeps the whole string, and an empty description
            ' ends the loop still empty.
            For N = Len(Titolo) + 1 To 1 Step -1
                Titolo = Mid(Titolo, 1, N)
                size = e.Graphics.MeasureString(Titolo, F)
                If size.Width < W(8) Then
                    Exit For
                End If
            Next
            e.Graphics.DrawString(Titolo, F, _defaultBrush, X, Y)
            X += W(8)
            size = e.Graphics.MeasureString(RS.Fields("Importo").Value, F)
            XDestra = X + W(9) - size.Width
            e.Graphics.DrawString(RS.Fields("Importo").Value, F, _defaultBrush, XDestra, Y)
            RS.MoveNext()
        End While

        ' The frame's bottom edge sits 15 units below the last row, and the two vertical lines
        ' join it to yt.
        yb = Y + 15
        e.Graphics.DrawLine(Pens.Black, 45, yb, 1130, yb)
        e.Graphics.DrawLine(Pens.Black, 45, yt, 1130, yt)
        e.Graphics.DrawLine(Pens.Black, 45, yt, 45, yb)
        e.Graphics.DrawLine(Pens.Black, 1130, yt, 1130, yb)

        ' A ToPage of 0 means no page range was chosen, so UltimaPagina follows the highest page
        ' drawn so far.
        If _PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage
            Label1.Text = "Pagina 1 di " & UltimaPagina
        End If
        ' At end of data the job ends and the recordset is closed, whatever the page range says.
        If RS.EOF Then
            e.HasMorePages = False
            RS.Close()
        Else

            ' Pages before FromPage are drawn only to move RS past their rows. The surface is then
            ' wiped, the margin shift taken back, and control jumps back to Inizio, which numbers and
            ' draws the next page on the same Graphics.
            If _currentPage < _PDoc.PrinterSettings.FromPage Then
                e.Graphics.Clear(Color.White)
                e.Graphics.ResetTransform()
                GoTo Inizio
            End If

            ' Reaching ToPage ends the job even when rows remain, and the preview counter goes
            ' back to the first page.
            If _currentPage = _PDoc.PrinterSettings.ToPage Then
                e.HasMorePages = False
                RS.Close()

                PaginaCorrente = 1
            Else
                e.HasMorePages = True
            End If

        End If
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' StartPage counts pages from zero, while PaginaCorrente and the label count from one.
        PrintPreviewControl1.StartPage = 0
        PaginaCorrente = 1
        Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The guard keeps the counter at 1 or above, so StartPage is never decremented below the
        ' first page.
        If PaginaCorrente > 1 Then
            PrintPreviewControl1.StartPage -= 1
            PaginaCorrente -= 1
            Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Forward paging stops at UltimaPagina, the count recorded during drawing.
        If PaginaCorrente < UltimaPagina Then
            PaginaCorrente += 1
            PrintPreviewControl1.StartPage += 1
            Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Jumps to the page number stored in UltimaPagina and shows it as both the current page
        ' and the total.
        PrintPreviewControl1.StartPage = UltimaPagina
        Label1.Text = "Pagina " & UltimaPagina & " di " & UltimaPagina
        PaginaCorrente = UltimaPagina
    End Sub

    Private Sub Combo1_TextChanged(sender As Object, e As EventArgs) Handles Combo1.TextChanged
        Try
            If Not AvvioStampa Then
                ' Val reads the leading number of the combo text, so "75%" gives a zoom of 0.75.
                ' Nothing changes while AvvioStampa is set, and any exception is caught and
                ' ignored.
                PrintPreviewControl1.Zoom = Val(Combo1.Text) / 100
                PrintPreviewControl1.Width = Me.Width - 10
                PrintPreviewControl1.Height = Me.Height - 100
                PrintPreviewControl1.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim pg As Int16
        ' The prompt proposes the current page as a one-based number. Text that is not a number
        ' gives 0, which leaves the view unchanged.
        pg = Val(InputBox("Pagina da visualizzare:", , PrintPreviewControl1.StartPage + 1))
        If pg <> 0 Then
            PrintPreviewControl1.StartPage = pg - 1
            PaginaCorrente = pg
            Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If
    End Sub
End Class
