' Builds a landscape A4 PDF summary of service orders from the rows of QryElenco, saves it under a
' numbered temporary name and opens it. Each record becomes one row with account, description and
' five amounts, and those amounts are added into running totals. A page header with image, title
' and column captions is drawn whenever DallaRiga is set, which happens at the start and after
' every page break. After the last record the routine draws the outer frame, the column separators
' and the totals row, then saves and launches the file.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports ADODB

Partial Module Mod_Stampa
#Region "Stampa Situazione Ordini Servizio"
    ''' <summary>
    ''' Tipo changes only the title: a value of 2 appends the directional-situation suffix to the
    ''' header line.
    ''' </summary>
    Public Sub SituazioneOrdiniServizioSintetica(Tipo As Integer)
        Dim Rec As New ADODB.Recordset
        Dim doc As New PdfDocument
        doc.Info.Title = "Stampa situazione ordini servizi JALTAVEL"
        Dim page As PdfPage = doc.AddPage()
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)
        Dim PdfPen = New XPen(XColors.Black)
        page.Orientation = PageOrientation.Landscape
        page.Size = PageSize.A4
        Dim DallaRiga As Boolean = True
        Dim NumeroPagina As Integer = 0
        Dim D As Integer = 0
        Dim Scritto As Boolean
        Dim NumeroRiga As Integer = 0
        Dim Colore As SolidBrush = New SolidBrush(Color.FromArgb(240, 240, 245))
        Dim PenRettangoli As New XPen(XColors.Black, 0.5)
        Dim PenGriglia As New XPen(XColors.LightGray, 0.5)
        Dim Somma(10) As Double
        Dim ImportoCr As Double
        Dim ImportoDb As Single

        ' DoEvents lets the form repaint so that the wait cursor appears before the query and
        ' drawing begin.
        Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()


        Dim ColX(10) As Double

        ' Column left edges in points, giving 50, 51, 52, 112, 430, 495, 560, 625, 690, 755 and
        ' 820. The account column is 60 wide, the description column is 318 wide and each amount
        ' column is 65 wide.
        ColX(0) = 50
        ColX(1) = ColX(0) + 1
        ColX(2) = ColX(1) + 1
        ColX(3) = ColX(2) + 60
        ColX(4) = ColX(3) + 318
        ColX(5) = ColX(4) + 65
        ColX(6) = ColX(5) + 65
        ColX(7) = ColX(6) + 65
        ColX(8) = ColX(7) + 65
        ColX(9) = ColX(8) + 65
        ColX(10) = ColX(9) + 65

        Dim R As Integer
        Dim R1 As Integer
        Dim Numero As Integer
        Dim PenLine As New XPen(XColors.Black, 1)
        Dim PdfFont As New XFont("Calibri", 10, XFontStyle.Regular)
        Dim rowTestata As String
        Dim Y As Double = 20


        Rec.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Do Until Rec.EOF
            ' When the next row would come within 20 points of the page bottom, a new landscape
            ' page is started with a fresh XGraphics, and the header is requested again.
            If Y + 20 > page.Height Then
                Y = 30
                page = doc.AddPage()
                page.Orientation = PageOrientation.Landscape
                page.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(page)
                DallaRiga = True
            End If

            If DallaRiga = True Then
                ' The image is drawn at half its on-screen size, and Y moves down by that half
                ' height plus 13 to reach the title baseline.
                gfx.DrawImage(PrintForm.PictureBox10.Image, 50, Y, PrintForm.PictureBox10.Width * 0.5, PrintForm.PictureBox10.Height * 0.5)
                Y = Y + (PrintForm.PictureBox10.Height * 0.5)
                DallaRiga = False
                Y = Y + 13
                NumeroPagina = NumeroPagina + 1

                PdfFont = New XFont("Calibri", 12, XFontStyle.Regular)
                rowTestata = "Situazione ordini servizio al " & Oggi()
                If Tipo = 2 Then
                    rowTestata = rowTestata & " - Situazione direzionale"
                End If
                gfx.DrawString(rowTestata, PdfFont, XBrushes.Black, 50, Y)
                PdfFont = New XFont("Calibri", 8, XFontStyle.Regular)

                Y = Y + 20

                ' R remembers the baseline of the caption row so that the frame drawn after the
                ' loop can start 12 points above it.
                R = Y
                ' The caption box runs from x 48 to 760 and from 12 points above the text
                ' baseline, so it encloses the 8-point caption text.
                gfx.DrawRectangle(PenRettangoli, 48, Y - 12, 712, 15)
                ' Text columns pass "S" and amount columns pass "D" to ScriviStringa, along with
                ' the column's left edge and its width (next edge minus this edge).
                ScriviStringa(gfx, page, "Conto", PdfFont, XBrushes.Black, ColX(2), Y, ColX(3) - ColX(2), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Descrizione spesa", PdfFont, XBrushes.Black, ColX(3), Y, ColX(4) - ColX(3), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Autorizzato", PdfFont, XBrushes.Black, ColX(4), Y, ColX(5) - ColX(4), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Contrattualizzato", PdfFont, XBrushes.Black, ColX(5), Y, ColX(6) - ColX(5), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Delta", PdfFont, XBrushes.Black, ColX(6), Y, ColX(7) - ColX(6), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Fatturato", PdfFont, XBrushes.Black, ColX(7), Y, ColX(8) - ColX(7), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "In attesa fattura", PdfFont, XBrushes.Black, ColX(8), Y, ColX(9) - ColX(8), "D", False, False, 0, 1, False)

                DallaRiga = False
                Y = Y + 15
            End If

            ScriviStringa(gfx, page, Rec.Fields("Item").Value, PdfFont, XBrushes.Black, ColX(2), Y, ColX(3) - ColX(2), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Rec.Fields("Description").Value, PdfFont, XBrushes.Black, ColX(3), Y, ColX(4) - ColX(3), "S", False, False, 0, 1, False)
            ' Amounts use the pattern "#,##0.00", so 1234.5 prints as 1,234.50 with the culture's
            ' separators.
            ScriviStringa(gfx, page, Format(Rec.Fields("Ordinato").Value, "#,##0.00"), PdfFont, XBrushes.Black, ColX(4), Y, ColX(5) - ColX(4), "D", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Format(Rec.Fields("Eseguito").Value, "#,##0.00"), PdfFont, XBrushes.Black, ColX(5), Y, ColX(6) - ColX(5), "D", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Format(Rec.Fields("DaEseguire").Value, "#,##0.00"), PdfFont, XBrushes.Black, ColX(6), Y, ColX(7) - ColX(6), "D", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Format(Rec.Fields("Fatturato").Value, "#,##0.00"), PdfFont, XBrushes.Black, ColX(7), Y, ColX(8) - ColX(7), "D", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Format(Rec.Fields("InAttesaDiFattura").Value, "#,##0.00"), PdfFont, XBrushes.Black, ColX(8), Y, ColX(9) - ColX(8), "D", False, False, 0, 1, False)


            ' Somma(0) to Somma(4) hold the running totals for the five amount columns, in the
            ' same order, and are printed under the table after the loop.
            Somma(0) += Rec.Fields("Ordinato").Value
            Somma(1) += Rec.Fields("Eseguito").Value
            Somma(2) += Rec.Fields("DaEseguire").Value
            Somma(3) += Rec.Fields("Fatturato").Value
            Somma(4) += Rec.Fields("InAttesaDiFattura").Value

            ImportoCr += Rec.Fields("Ordinato").Value

            ' A light grey rule is drawn 8 points above each row's baseline to separate it from
            ' the row above.
            gfx.DrawLine(PenGriglia, 50, Y + 2 - 10, 760, Y + 2 - 10)

            ' R1 keeps the baseline of the last drawn row, which is where the column separators
            ' below end.
            R1 = Y
            Y = Y + 12
            Numero = Numero + 1

            Rec.MoveNext()
        Loop

        Rec.Close()

        ' The frame and the separators at x 430, 497 and 627 are drawn only on the current, last
        ' page, from that page's caption row R down to the end of the rows.
        gfx.DrawRectangle(PenRettangoli, 48, R - 12, 712, (Y) - R + 5)
        gfx.DrawLine(PenRettangoli, ColX(4), R - 12, ColX(4), R1 + 5)
        gfx.DrawLine(PenRettangoli, ColX(5) + 2, R - 12, ColX(5) + 2, R1 + 5)
        gfx.DrawLine(PenRettangoli, ColX(7) + 2, R - 12, ColX(7) + 2, R1 + 5)

        ' The totals row sits 5 points below the last row advance and uses the same column edges
        ' and formatting as the detail rows.
        Y += 5
        ScriviStringa(gfx, page, Format(Somma(0), "#,##0.00"), PdfFont, XBrushes.Black, ColX(4), Y, ColX(5) - ColX(4), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(Somma(1), "#,##0.00"), PdfFont, XBrushes.Black, ColX(5), Y, ColX(6) - ColX(5), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(Somma(2), "#,##0.00"), PdfFont, XBrushes.Black, ColX(6), Y, ColX(7) - ColX(6), "D", False, False, 0, 1, False)

        ScriviStringa(gfx, page, Format(Somma(3), "#,##0.00"), PdfFont, XBrushes.Black, ColX(7), Y, ColX(8) - ColX(7), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(Somma(4), "#,##0.00"), PdfFont, XBrushes.Black, ColX(8), Y, ColX(9) - ColX(8), "D", False, False, 0, 1, False)


        Dim I As Integer = 0
        Try
            ' Kill removes earlier temporary PDFs that match the wildcard, and any error, such as
            ' no match or a file in use, is ignored.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try

        ' Tries Temp_000.pdf, Temp_001.pdf and so on, moving to the next number when saving or
        ' opening fails on a file that exists, until one file is both saved and opened.
        Do
            Try
                Dim NomeDoc As String = "C:\windows\temp\Temp_" & Format((I), "000") & ".pdf"
                doc.Save(NomeDoc)
                Process.Start("xdg-open", """" & NomeDoc & """")
            Catch ex As Exception
                ' A failure that leaves no file on disk is rethrown, so only a clash with an
                ' existing numbered file moves on to the next number.
                If Not System.IO.File.Exists("C:\windows\temp\Temp_" & Format((I), "000") & ".pdf") Then Throw
                I += 1
                Continue Do
            End Try
            Exit Do
        Loop

        Cursor.Current = Cursors.Default

    End Sub
#End Region

End Module
