' Prints two kinds of page through PrintPageEventArgs: a contract detail sheet on a letterhead
' background, and labels that each carry a QR code. Both page routines read fields from RS,
' advance it with MoveNext, close it at EOF, and set e.HasMorePages so the print engine calls them
' again. They share the form-level counter _currentPage, the PrinterSettings page range, the
' column widths in LCol and the field TextMeasurement. Text is placed by Stampa, which works in
' columns, or by StampaIntestazione, which takes an explicit x and width. Both shorten a string
' one character at a time until it fits.
Imports System.Drawing.Printing
Imports ADODB
Imports QRCoder

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Private Sub PrintForm_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        CmdInviaMail.Visible = False
    End Sub

    ''' <summary>
    ''' Draws one page of the contract sheet. The outer Do exists to skip pages before FromPage:
    ''' each pass increments _currentPage and draws, and while _currentPage is still below FromPage
    ''' the page is cleared and drawn again with the next data. For example, with FromPage 2 the
    ''' first pass gives _currentPage 1, so the page is cleared and redrawn; the second pass gives 2
    ''' and leaves the loop. With FromPage 0 the first pass always exits.
    ''' </summary>
    Private Sub StampaSchedaScadenze(ByVal e As System.Drawing.Printing.PrintPageEventArgs)


        Do

            ' The background image is drawn first, at a fixed 810x1150, so every later string
            ' lands on top of it.
            If PictureBox6.Image IsNot Nothing Then e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)

            'STAMPA SU TUTTE LE PAGINE
            e.HasMorePages = False

            PaginaCorrente = 1

            _currentPage = _currentPage + 1

            Dim titolo As String = "Intestazione"
            Dim sinistra As Single = 0.0F
            Dim destra As Single = 0.0F
            Dim superiore As Single = 0.0F
            Dim inferiore As Single = 0.0F
            Dim altezza As Single = 0.0F

            ' The Graphics object cannot be used while its HDC is held, so the handle is released
            ' in Finally before any further drawing.
            Dim hdc As IntPtr = e.Graphics.GetHdc()
            Dim infoMargini As MarginInfo
            Try
                infoMargini = New MarginInfo(hdc.ToInt32())
            Finally
                e.Graphics.ReleaseHdc(hdc)
            End Try

            ' change the units to hundredths of an inch
            e.Graphics.PageUnit = GraphicsUnit.Inch
            ' With unit Inch and scale 0.01, one drawing unit is a hundredth of an inch, the same
            ' unit as MarginBounds. The hard-coded positions below, such as 250, 500 and 1000, are
            ' in these units.
            e.Graphics.PageScale = 0.01

            e.Graphics.TranslateTransform(-infoMargini.Left, -infoMargini.Top)


            'Intestazione colonne
            Dim defaultBrush = Brushes.LightGray
            Dim penna As New Pen(Brushes.Black, 1) With {
            .DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            }
            Dim XdefaultBrush = Brushes.Black

            sinistra = e.MarginBounds.Left
            destra = e.MarginBounds.Right
            superiore = (e.MarginBounds.Top - infoMargini.Top)
            inferiore = e.MarginBounds.Bottom

            altezza = inferiore - superiore
            pageWidth = destra - sinistra

            ' get some standard heights for our printout
            Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
            Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)

            ' create some rectangles for use in our print page, ensure at least
            ' 1 line per page
            Dim titleStripRect As New RectangleF(sinistra, superiore, pageWidth, headerHeight)
            ' The body gets the page height minus the title strip and one body line, and the
            ' footer starts where the body ends.
            Dim bodyRect As New RectangleF(sinistra, titleStripRect.Bottom, pageWidth, altezza - titleStripRect.Height - bodyHeight)
            Dim footerStripRect As New RectangleF(sinistra, bodyRect.Bottom, pageWidth, bodyHeight * 2)

            ' recalculate how many lines we want to print
            ' after rounding down
            Dim lineHeight As Single = bodyHeight
            ' Convert.ToInt32 rounds to the nearest integer, with ties to even, and then one line
            ' is removed. For example, a body height of 900 with a line height of 18 gives 50 - 1
            ' = 49.
            Dim bodyLines As Integer = Convert.ToInt32(bodyRect.Height / lineHeight) - 1

            ' GraphicsUnit.World makes the size 12 mean 12 page units, which is 0.12 inch under
            ' the scale set above.
            _Font = New Font("Arial", 12, GraphicsUnit.World)
            ' The company block is drawn left-aligned at x=500 in a 500-wide box, one line every
            ' 12 units. Line feeds in the company name become "-" so DrawString does not wrap into
            ' the next line.
            Y1 = 250

            'Intestazione
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", Replace(RS.Fields("CompanyName").Value, vbLf, "-"), Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", RS.Fields("Address").Value, Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", RS.Fields("ZIPCode").Value & " " & RS.Fields("City").Value & " " & RS.Fields("County").Value, Y1)
            Y1 += 17
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "Cod.Fisc." & RS.Fields("FiscalCode").Value, Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "P.IVA " & RS.Fields("TaxIdNumber").Value, Y1)


            ' Stampa starts column 1 at x=50 and column 2 at 50+250=300. Labels, with an offset of
            ' 30, therefore land at x=80 and values at x=300, clipped to widths of 245 and 395.
            LCol(1) = 250
            LCol(2) = 400

            Y1 += 30

            'Titolo
            StampaIntestazione(e, 80, 700, _Font, _defaultBrush, "C", "Dettagli contratto", Y1, True)


            'Dati contratto
            Y1 += 20
            ' Each label and its value share one y, and every row moves down 15.
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Tipo contratto", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("DescrContratto").Value, Y1)
            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Ufficio Competente", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("UfficioCompetente").Value, Y1)
            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Data contratto", Y1)
            ' Assigning the field to a Date needs it to hold a date value, otherwise the
            ' conversion throws.
            Dim MyData As Date = RS.Fields("DataContratto").Value
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", MyData.ToString("dd/MM/yyyy"), Y1)
            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Scadenza", Y1)
            MyData = RS.Fields("Scadenza").Value
            ' The formatted date 01/01/1900 acts as the "no expiry" marker, and the text "No
            ' scadenza" is printed in its place.
            If MyData.ToString("dd/MM/yyyy") <> "01/01/1900" Then Stampa(e, 2, 0, _Font, _defaultBrush, "S", MyData.ToString("dd/MM/yyyy"), Y1) _
            Else Stampa(e, 2, 0, _Font, _defaultBrush, "S", "No scadenza", Y1)
            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Giorni preavviso", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("GG_Preavviso").Value, Y1)
            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Oggetto", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("Oggetto").Value, Y1)
            ' The Importo row is only printed when it is nonzero, so when it is left out every
            ' later row sits 15 higher.
            If RS.Fields("Importo").Value <> 0 Then
                Y1 += 15
                Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Importo", Y1)
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("Importo").Value, Y1)
            End If
            Y1 += 15
            ' The notes go in column 2 with an offset of 10. Printing resumes 30 below the
            ' position the call returns.
            Dim nuovaY1 = StampaMultilinea(e, 2, 10, _Font, _defaultBrush, "S", RS.Fields("Note").Value, Y1)
            Y1 = nuovaY1 + 30

            'Titolo Campi Extra
            StampaIntestazione(e, 80, 700, _Font, _defaultBrush, "C", "Ulteriori dettagli", Y1, True)
            Y1 += 5
            ' Extra-field rows begin with the same record that supplied the header fields. A row
            ' with a null Descrizione draws nothing but still moves down 15, because the increment
            ' comes before the test. The loop stops at EOF or once the position passes 1000, and
            ' any rows left over decide the page logic below.
            Do While Not RS.EOF
                Y1 += 15
                If Not IsDBNull(RS.Fields("Descrizione").Value) Then
                    Stampa(e, 1, 30, _Font, _defaultBrush, "S", RS.Fields("Descrizione").Value, Y1)
                    Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("Valore").Value, Y1)
                End If
                RS.MoveNext()
                If Y1 > 1000 Then Exit Do
            Loop

            ' stampa cornice
            Y2 = Y1 + 20
            ' A rule across x 75 to 780, drawn 20 below the last row, closes the body. The print
            ' timestamp goes 10 below it in a smaller font.
            e.Graphics.DrawLine(Pens.Black, 75, Y2, 780, Y2)

            Y1 = Y2 + 10

            _Font.Dispose()
            _Font = New Font("Arial", 8, GraphicsUnit.World)
            StampaIntestazione(e, 80, 500, _Font, _defaultBrush, "S", Now.ToString("dd/MM/yyyy HH:mm:ss"), Y1)
            _Font.Dispose()
            penna.Dispose()

            ' A ToPage of 0 means no range was chosen, so the label shows the page just drawn as
            ' the last page.
            If _PDoc.PrinterSettings.ToPage = 0 Then
                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina
            End If

            ' Running out of data ends the job here and closes RS, before the page-range checks.
            If RS.EOF Then
                e.HasMorePages = False
                RS.Close()
                Exit Sub
            End If

            If _currentPage >= _PDoc.PrinterSettings.FromPage Then Exit Do

            e.Graphics.Clear(Color.White)
            e.Graphics.TranslateTransform(infoMargini.Left, infoMargini.Top)

        Loop

        ' If data remains, printing stops only when _currentPage equals ToPage, which also closes
        ' RS. With a ToPage of 0 that never matches, so pages continue until EOF.
        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
        Else
            e.HasMorePages = True
        End If
    End Sub

    ''' <summary>
    ''' Calls QuerySet, then prints to the Windows "Microsoft print to PDF" printer.
    ''' StandardPrintController prints without the progress dialog that the default controller
    ''' shows.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        QuerySet()
        _PDoc.PrinterSettings.PrinterName = "Microsoft print to PDF"
        _PDoc.PrintController = New Printing.StandardPrintController
        _PDoc.Print()

    End Sub

    ''' <summary>
    ''' Draws a string in column Colonna. The x position is 50 plus the widths of all earlier
    ''' columns, so column 3 would start at 50+250+400=700. The text is cut until it measures no
    ''' more than LCol(Colonna)-5. "S" adds Sposta, "D" ends the text one unit before the column's
    ''' right edge, and "C" centres it in the part after Sposta. For example, column 2 with Sposta 0
    ''' centres at 300+200 minus half the width. An empty string is not measured, so alignment and
    ''' frame height use the TextMeasurement left by the previous call.
    ''' </summary>
    Private Sub Stampa(ByVal e As PrintPageEventArgs, ByVal Colonna As Integer, ByVal Sposta As Integer, XFont As Font, XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing, Optional ombreggiato As Boolean = False)
        Dim Colonna1 As Long = 50
        Dim mcol As Integer

        For mcol = 1 To Colonna - 1
            Colonna1 = Colonna1 + LCol(mcol)
        Next

        'Verifichiamo se la stringa che vogliamo stampare eccede la larghezza della colonna,
        'in questo caso la tagliamo. Questo è il metodo più semplice, ma non troppo bello

        If Testo.Length > 0 Then

            TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

            Do While TextMeasurement.Width > LCol(Colonna) - 5
                If Testo = "" Then
                    Testo = "---"
                End If
                Testo = Mid$(Testo, 1, Testo.Length - 1)
                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            Loop

        End If

        ' The frame spans from x+Sposta to the column end, starting 2 above the text and 4 taller
        ' than it. The shadow border is offset by 2, and the text moves 2 right to match.
        If StampaCornice Then
            Dim l As Rectangle
            Dim penna As Pen
            Dim myBrush As SolidBrush
            l = New Rectangle
            l.Y = CurrentY - 2
            l.X = Colonna1 + Sposta
            l.Width = LCol(Colonna) - Sposta
            l.Height = TextMeasurement.Height + 4
            penna = New Pen(colore, 5)
            myBrush = New SolidBrush(colore)
            If ombreggiato Then
                Dim l2 = New Rectangle
                l2.Y = l.Y + 2
                l2.X = l.X + 2
                l2.Width = l.Width
                l2.Height = l.Height
                ControlPaint.DrawBorder(e.Graphics, l2, Color.Black,
                    ButtonBorderStyle.Solid)
                Colonna1 = Colonna1 + 2


            End If
            e.Graphics.FillRectangle(myBrush, l)
            ControlPaint.DrawBorder(e.Graphics, l, Color.Gray, ButtonBorderStyle.Dotted)
            penna.Dispose()
            myBrush.Dispose()

        End If

        Select Case Allineamento
            Case "S"
                Colonna1 = Colonna1 + Sposta
            Case "D"
                Colonna1 = Colonna1 + LCol(Colonna)
                Colonna1 = Colonna1 - TextMeasurement.Width - 1
            Case "C"
                Colonna1 = Colonna1 + (Sposta + (LCol(Colonna) - Sposta) / 2)
                Colonna1 = Colonna1 - TextMeasurement.Width / 2
        End Select

        e.Graphics.DrawString(Testo, XFont, XdefaultBrush, Colonna1, CurrentY)

    End Sub
    ''' <summary>
    ''' Draws only the letterhead image and ends the job after one page.
    ''' </summary>
    Private Sub StampaCartaIntestata(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If PictureBox6.Image IsNot Nothing Then e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)

        'STAMPA SU TUTTE LE PAGINE
        e.HasMorePages = False

        PaginaCorrente = 1

    End Sub

    ''' <summary>
    ''' Draws one label per page for the current record: the QR code and its text. It uses the same
    ''' FromPage skip loop and the same ToPage and EOF handling as the contract sheet.
    ''' </summary>
    Private Sub StampaEtichetteDDT(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        'Non è stato ancora impostato il FROMPAGE
        'Verifichiamo se la pagina corrente è la prima da stampare oltre a tutte le altre, se così non fosse, 
        'la incrementiamo e visto che abbiamo li ciclo, continueremo,
        'al raggiungimento della prima pagina voluta, faccio la stampa e salto all'uscita

        Do
            PaginaCorrente = 1

            _currentPage = _currentPage + 1

            Dim defaultBrush = Brushes.Black

            _Font = New Font("Arial", 10, GraphicsUnit.World)

            Dim Ypos As Double = 10
            Dim Xpos As Double = 10

            Do While Not RS.EOF

                Dim contenutoQRCode As String

                ' One LineType value selects the "AB-DDT-" prefix, and every other value selects
                ' "AB-BLS-". The code continues with characters 9-10 of the date field's string
                ' form, then "/", then the protocol padded to six digits and a "-". A protocol of
                ' 42 becomes "000042". The date string must be at least 10 characters long or
                ' Substring throws.
                If RS.Fields("LineType").Value = 3538947 Then
                    contenutoQRCode = "AB-DDT-" & RS.Fields("DataDocumento").Value.ToString.Substring(8, 2) & "/" &
                                      Format(Val(RS.Fields("Protocollo").Value), "000000") & "-"
                Else
                    contenutoQRCode = "AB-BLS-" & RS.Fields("DataDocumento").Value.ToString.Substring(8, 2) & "/" &
                                      Format(Val(RS.Fields("Protocollo").Value), "000000") & "-"
                End If


                ' GetGraphic(6) uses 6 pixels per module, and error correction level Q is applied.
                Dim generatoreQR = New QRCodeGenerator()
                Dim datiQR = generatoreQR.CreateQrCode(contenutoQRCode, QRCodeGenerator.ECCLevel.Q)
                Dim QRqr = New QRCode(datiQR)

                ' PicQRCode keeps the new bitmap, and the one it replaces is disposed. The
                ' generator objects are disposed once the bitmap exists.
                Dim immaginePrecedente = PicQRCode.Image
                PicQRCode.Image = QRqr.GetGraphic(6)
                If immaginePrecedente IsNot Nothing Then immaginePrecedente.Dispose()
                QRqr.Dispose()
                datiQR.Dispose()
                generatoreQR.Dispose()


                ' The QR code is scaled to 70x70 at (0,25), with its text to the right at x=75.
                e.Graphics.DrawImage(PicQRCode.Image, 0, 25, 70, 70)
                e.Graphics.DrawString(contenutoQRCode, _Font, defaultBrush, 75, 50)

                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina

                If _PDoc.PrinterSettings.ToPage = 0 Then
                    UltimaPagina = _currentPage
                    Label1.Text = "Pagina 1 di " & UltimaPagina
                End If

                RS.MoveNext()

                ' Leaving the loop after a single record is what limits each page to one label.
                Exit Do
            Loop

            If _PDoc.PrinterSettings.ToPage = 0 Then
                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina
            End If

            If RS.EOF Then
                e.HasMorePages = False
                RS.Close()
                Exit Sub
            End If

            ' Pages before FromPage are cleared and drawn over with the next record, so those
            ' records are used up without being printed.
            If _currentPage >= _PDoc.PrinterSettings.FromPage Then Exit Do

            e.Graphics.Clear(Color.White)

        Loop


        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
        Else
            e.HasMorePages = True
        End If


    End Sub

    ''' <summary>
    ''' Draws a string at an explicit x within width Lunghezza, cutting it until it measures no more
    ''' than Lunghezza-5. The optional frame is filled and then outlined. A shadow stretches the
    ''' frame 2 upward, adds a border offset 2 right and down, and moves the text 4 right. "D"
    ''' right-aligns with a 5-unit gap, and "C" centres in the width. For example, x=80 and width
    ''' 700 centre at 430. CurrentX is an Integer, so fractional offsets are rounded.
    ''' </summary>
    Private Sub StampaIntestazione(ByVal e As PrintPageEventArgs, ByVal CurrentX As Integer, Lunghezza As Integer, XFont As Font, XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing, Optional ombreggiato As Boolean = False)

        If Testo.Length <> 0 Then

            TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

            Do While TextMeasurement.Width > Lunghezza - 5
                Testo = Mid$(Testo, 1, Testo.Length - 1)
                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            Loop

        End If

        If StampaCornice Then
            Dim r As Rectangle
            Dim penna As Pen
            Dim myBrush As SolidBrush
            r = New Rectangle
            r.Y = CurrentY - 2
            r.X = CurrentX
            r.Width = Lunghezza
            r.Height = TextMeasurement.Height + 4
            penna = New Pen(colore, 5)
            myBrush = New SolidBrush(colore)
            e.Graphics.FillRectangle(myBrush, r)
            If ombreggiato Then
                Dim r1 = New Rectangle
                r.Y = r.Y - 2
                r.Height = r.Height + 2
                r1.Y = r.Y + 2
                r1.X = r.X + 2
                r1.Width = r.Width
                r1.Height = r.Height
                ControlPaint.DrawBorder(e.Graphics, r1, Color.Black, ButtonBorderStyle.Solid)
                CurrentX = CurrentX + 4
            End If
            ControlPaint.DrawBorder(e.Graphics, r, Color.Black, ButtonBorderStyle.Solid)
            penna.Dispose()
            myBrush.Dispose()
        End If

        If Allineamento = "D" Then CurrentX = CurrentX + (Lunghezza - TextMeasurement.Width - 5)

        If Allineamento = "C" Then
            CurrentX = CurrentX + Lunghezza / 2
            CurrentX = CurrentX - TextMeasurement.Width / 2
        End If

        e.Graphics.DrawString(Testo, XFont, XdefaultBrush, CurrentX, CurrentY)
    End Sub

    ''' <summary>
    ''' Draws the whole string at the column x without cutting it, and only handles "D" alignment,
    ''' which leaves a 5-unit gap. It returns CurrentY unchanged, so a caller's vertical position
    ''' does not move.
    ''' </summary>
    Private Function StampaMultilinea_Old(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Colonna As Integer, XFont As Font, XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing, Optional ombreggiato As Boolean = False) As Double


        Dim Colonna1 As Long = 50
        Dim mcol As Integer

        For mcol = 1 To Colonna - 1
            Colonna1 = Colonna1 + LCol(mcol)
        Next

        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

        If Allineamento = "D" Then
            Colonna1 = Colonna1 + LCol(Colonna)
            Colonna1 = Colonna1 - TextMeasurement.Width - 5
        End If

        If StampaCornice Then
            Dim l As Rectangle
            Dim penna As Pen
            Dim myBrush As SolidBrush
            l = New Rectangle
            l.Y = CurrentY
            l.X = Colonna1
            l.Width = TextMeasurement.Width
            l.Height = TextMeasurement.Height
            penna = New Pen(colore, 5)
            myBrush = New SolidBrush(colore)
            If Not ombreggiato Then
                ControlPaint.DrawBorder(e.Graphics, l, Color.Black, ButtonBorderStyle.Solid)
            Else
                ControlPaint.DrawBorder(e.Graphics, l, Color.Black, ButtonBorderStyle.Outset)
            End If
            e.Graphics.FillRectangle(myBrush, l)


        End If

        e.Graphics.DrawString(Testo, XFont, XdefaultBrush, Colonna1, CurrentY)

        Return CurrentY
    End Function

    Private Sub PrintPreviewControl1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PrintPreviewControl1.MouseWheel
    End Sub

    ''' <summary>
    ''' Gives the preview control focus on hover, because Windows Forms sends mouse-wheel input to
    ''' the focused control.
    ''' </summary>
    Private Sub PrintPreviewControl1_MouseHover(sender As Object, e As EventArgs) Handles PrintPreviewControl1.MouseHover

        PrintPreviewControl1.Focus()

    End Sub


End Class
