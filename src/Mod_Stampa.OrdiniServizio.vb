' Builds two PDF reports with PDFsharp from ADODB recordsets opened on the Db connection: a
' chart-of-accounts listing and a table of service orders. Both walk their recordset one row at a
' time and track the vertical position in XOrd, which is passed as the y argument of the drawing
' calls. A new page starts when the next row would pass the page height, and the FirstPage flag
' then makes the loop redraw a logo and column header at the top. Text goes through the module's
' ScriviStringa and StampaMultilinea helpers. Each report is saved to disk and then opened with
' xdg-open.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa
    ''' <summary>
    ''' YY is the horizontal position and XOrd the vertical one, despite the names. Each row prints
    ''' Account at x 50 and Description twice, at x 150 and x 300.
    ''' </summary>
    Public Sub ListaPdC()
        Dim Rs As New ADODB.Recordset
        Dim Query As String

        ' All columns are read, but the loop uses only Account and Description.
        Query = "Select * from DorbeVan_Net.dbo.MA_ChartOfAccounts"

        Dim doc As PdfDocument = New PdfDocument()
        doc.Info.Title = "Created with PDFsharp"

        ' Create an empty page
        Dim page As PdfPage = doc.AddPage()
        ' Get an XGraphics object for drawing
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)
        Dim pen As XPen = New XPen(XColors.Black)

        page.Orientation = PageOrientation.Landscape
        page.Size = PageSize.A3

        Dim FirstPage As Boolean = True
        Dim NumPagina As Integer = 0
        Dim TotPagine As Integer = 0

        Dim FontSize As Integer = 10

        Dim YY As Double

        ' Each row adds 10 before the page check, so the first row's block begins at y 30.
        Dim XOrd As Double = 20
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim ArFont As XFont
        ArFont = New XFont("Calibri", FontSize, XFontStyle.Regular)
        Rs.Open(Query, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        While Not Rs.EOF
            YY = 50
            XOrd = XOrd + 10
            ' A page break happens when fewer than 20 points would remain below the row. The new
            ' page restarts at y 30, and FirstPage is set so the header is drawn again.
            If XOrd + 20 > page.Height Then
                XOrd = 30
                page = doc.AddPage()
                page.Orientation = PageOrientation.Landscape
                page.Size = PageSize.A3
                gfx = XGraphics.FromPdfPage(page)
                FirstPage = True
            End If

            If FirstPage Then
                ' The logo is drawn at its natural size, and XOrd moves down by the picture box's
                ' pixel height, treated as points.
                gfx.DrawImage(Frm_Esempi.PictureBox2.Image, YY, XOrd)
                XOrd = XOrd + Frm_Esempi.PictureBox2.Height
                FirstPage = False
                YY = 350
                XOrd = XOrd + 13
                NumPagina = NumPagina + 1
                gfx.DrawString("Piano dei conti", ArFont, XBrushes.Black, YY, XOrd)
                gfx.DrawString("Pagina " & CStr(NumPagina) & " di " & CStr(TotPagine), ArFont, XBrushes.Black, 950, XOrd)
                XOrd = XOrd + 13
                YY = 50
                gfx.DrawString("Conto", ArFont, XBrushes.Black, YY, XOrd)
                YY = 150
                gfx.DrawString("Descrizione", ArFont, XBrushes.Black, YY, XOrd)

                ' The frame starts 10 points above the header baseline and is 13 high, so it
                ' encloses the header text.
                gfx.DrawRectangle(pen, 47, XOrd - 10, 1000, 13)
                XOrd = XOrd + 13
            End If

            YY = 50
            gfx.DrawString(Rs.Fields("Account").Value, ArFont, XBrushes.Black, YY, XOrd)
            YY = 150
            ' StampaMultilinea returns the vertical position after wrapping the text to width 100,
            ' so a long description pushes the following rows down.
            XOrd = StampaMultilinea(gfx, page, Rs.Fields("Description").Value, ArFont, YY, XOrd, 100, True, True)
            YY = 300
            ' ScriviStringa's return value is discarded here, so only the previous call moves the
            ' row position. This copy is drawn at the position StampaMultilinea already advanced.
            ScriviStringa(gfx, page, Rs.Fields("Description").Value, ArFont, XBrushes.Black, YY, XOrd, 500, "S", True, True, 2, 1, False)


            XOrd = XOrd + 10

            Rs.MoveNext()
        End While
        Rs.Close()
        Dim FileNameOut As String
        FileNameOut = "IE-go!.pdf"
        Cursor.Current = Cursors.Default

        ' An exception from Save is ignored, so the viewer is launched whether or not the file was
        ' written.
        Try
            doc.Save(FileNameOut)
        Catch ex As Exception
        End Try
        ' The name is relative, so the file is written to and opened from the current working
        ' directory. The extra quotes keep it a single argument.
        Process.Start("xdg-open", """" & FileNameOut & """")
    End Sub

    ' "Situazione ordini servizi per JALTAVEL"
    Public Sub SituazioneOrdiniServizio()
        ' Prints one line per row of QryElenco. Under each order with more than one line it adds a
        ' subtotal of the authorized amount, and at the end it prints grand totals of the five
        ' amount columns.
        Dim Rs As New ADODB.Recordset

        Dim doc As PdfDocument = New PdfDocument()
        doc.Info.Title = "Stampa situazione ordini servizi JALTAVEL"

        ' Create an empty page
        Dim page As PdfPage = doc.AddPage()
        ' Get an XGraphics object for drawing
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)
        Dim pen As XPen = New XPen(XColors.Black)

        page.Orientation = PageOrientation.Landscape

        page.Size = PageSize.A4

        Dim FirstPage As Boolean = True
        Dim NumPagina As Integer = 0

        Dim SolidBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.FromArgb(240, 240, 245))

        Dim XOrd As Double = 20

        Dim BoxPen As XPen = New XPen(XColors.Black, 0.5)
        Dim RigaPen As XPen = New XPen(XColors.LightGray, 0.5)

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' Column left edges accumulate: 50, 100, 150, 210, 480, 545, 610, 675, 740, 805, 870. Each
        ' column's width is passed as XX(n+1) - XX(n), so the description column is 480 - 210 =
        ' 270 wide.
        Dim XX(10) As Double
        XX(0) = 50
        XX(1) = XX(0) + 50
        XX(2) = XX(1) + 50
        XX(3) = XX(2) + 60
        XX(4) = XX(3) + 270
        XX(5) = XX(4) + 65
        XX(6) = XX(5) + 65
        XX(7) = XX(6) + 65
        XX(8) = XX(7) + 65
        XX(9) = XX(8) + 65
        XX(10) = XX(9) + 65

        ' YBox is the header baseline on the current page, and YFineBox is the baseline of the
        ' last row drawn. Together they bound the frame and the vertical dividers.
        Dim YBox As Integer, YFineBox As Integer
        Dim OrdPrec As String = ""
        Dim RigheOrdine As Integer
        Dim TotOrdStampati As Double
        ' Only indexes 0 to 4 are used, one for each amount column in print order.
        Dim TotOrdinato(10) As Double
        Dim Testo As String

        Dim ArFont As XFont

        ArFont = New XFont("Calibri", 10, XFontStyle.Regular)

        XOrd = 20
        Rs.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        While Not Rs.EOF
            ' Rows of one order must arrive consecutively from QryElenco; a change of
            ' InternalOrdNo closes the previous order, so scattered rows would split its subtotal.
            ' On the first row OrdPrec is "" and RigheOrdine is 0, so only the separator is drawn.
            If Rs.Fields("InternalOrdNo").Value <> OrdPrec Then
                ' A one-line order gets no subtotal, since its single amount already shows it. The
                ' subtotal sits under a short rule drawn 10 points above the baseline in the
                ' Autorizzato column. Then XOrd moves down 12.
                If RigheOrdine > 1 Then
                    gfx.DrawLine(BoxPen, XX(4) + 5, XOrd + 2 - 12, XX(5) - 2, (XOrd + 2 - 12))
                    ScriviStringa(gfx, page, Format(TotOrdStampati, "#,##0.00"), ArFont, XBrushes.Black, XX(4), XOrd, XX(5) - XX(4), "D", False, False, 0, 1, False)
                    XOrd = XOrd + 12
                End If
                ' A light grey rule just above the row separates it from the previous order.
                gfx.DrawLine(RigaPen, 50, XOrd + 2 - 10, 810, XOrd + 2 - 10)

                RigheOrdine = 0
                TotOrdStampati = 0
            End If

            ' The order check runs first, so a subtotal stays on the page it belongs to. The frame
            ' bottom is XOrd - 7 (YBox - 12 plus the height XOrd - YBox + 5), while the dividers
            ' stop 5 below the last row's baseline.
            If XOrd + 40 > page.Height Then
                gfx.DrawRectangle(BoxPen, 48, YBox - 12, 762, XOrd - YBox + 5)
                gfx.DrawLine(BoxPen, XX(4), YBox - 12, XX(4), YFineBox + 5)
                gfx.DrawLine(BoxPen, XX(5) + 2, YBox - 12, XX(5) + 2, YFineBox + 5)
                gfx.DrawLine(BoxPen, XX(7) + 2, YBox - 12, XX(7) + 2, YFineBox + 5)
                XOrd = 30
                page = doc.AddPage()
                page.Orientation = PageOrientation.Landscape
                page.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(page)
                FirstPage = True
            End If

            If FirstPage Then
                ' The logo is scaled to half its picture box size, and XOrd advances by that
                ' scaled height.
                gfx.DrawImage(PrintForm.PictureBox10.Image, 50, XOrd, PrintForm.PictureBox10.Width * 0.5, PrintForm.PictureBox10.Height * 0.5)
                XOrd = XOrd + (PrintForm.PictureBox10.Height * 0.5)
                XOrd = XOrd + 13
                NumPagina = NumPagina + 1

                ' The 12-point font is used only for the title. The 8-point font set right after
                ' remains ArFont for the header, rows and totals.
                ArFont = New XFont("Calibri", 12, XFontStyle.Regular)
                Testo = "Situazione ordini servizio al " & Oggi()
                gfx.DrawString(Testo, ArFont, XBrushes.Black, 50, XOrd)

                ArFont = New XFont("Calibri", 8, XFontStyle.Regular)
                XOrd = XOrd + 20

                YBox = XOrd
                gfx.DrawRectangle(BoxPen, 48, XOrd - 12, 762, 15)

                ScriviStringa(gfx, page, "N.Ordine", ArFont, XBrushes.Black, XX(0), XOrd, XX(1) - XX(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Data ordine", ArFont, XBrushes.Black, XX(1), XOrd, XX(2) - XX(1), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Conto", ArFont, XBrushes.Black, XX(2), XOrd, XX(3) - XX(2), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Descrizione spesa", ArFont, XBrushes.Black, XX(3), XOrd, XX(4) - XX(3), "S", False, False, 0, 1, False)

                ' Amount columns pass "D" and text columns pass "S" as the alignment argument to
                ' ScriviStringa.
                ScriviStringa(gfx, page, "Autorizzato", ArFont, XBrushes.Black, XX(4), XOrd, XX(5) - XX(4), "D", False, False, 0, 1, False)

                ScriviStringa(gfx, page, "Contrattualizzato", ArFont, XBrushes.Black, XX(5), XOrd, XX(6) - XX(5), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "Delta", ArFont, XBrushes.Black, XX(6), XOrd, XX(7) - XX(6), "D", False, False, 0, 1, False)

                ScriviStringa(gfx, page, "Fatturato", ArFont, XBrushes.Black, XX(7), XOrd, XX(8) - XX(7), "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "In attesa fattura", ArFont, XBrushes.Black, XX(8), XOrd, XX(9) - XX(8), "D", False, False, 0, 1, False)
                FirstPage = False

                XOrd = XOrd + 15
            End If

            ScriviStringa(gfx, page, Rs.Fields("InternalOrdNo").Value, ArFont, XBrushes.Black, XX(0), XOrd, XX(1) - XX(0), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Rs.Fields("OrderDate").Value, ArFont, XBrushes.Black, XX(1), XOrd, XX(2) - XX(1), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Rs.Fields("Item").Value, ArFont, XBrushes.Black, XX(2), XOrd, XX(3) - XX(2), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, page, Rs.Fields("Description").Value, ArFont, XBrushes.Black, XX(3), XOrd, XX(4) - XX(3), "S", False, False, 0, 1, False)

            ScriviStringa(gfx, page, Format(Rs.Fields("Ordinato").Value, "#,##0.00"), ArFont, XBrushes.Black, XX(4), XOrd, XX(5) - XX(4), "D", False, False, 0, 1, False)

            ' A non-zero DiffEseguito marks the value with a trailing asterisk. DiffFatturato does
            ' the same for the invoiced column below.
            If Rs.Fields("DiffEseguito").Value = 0 Then
                ScriviStringa(gfx, page, Format(Rs.Fields("Eseguito").Value, "#,##0.00"), ArFont, XBrushes.Black, XX(5), XOrd, XX(6) - XX(5), "D", False, False, 0, 1, False)
            Else   ' se sono divesi metto il simbolo
                ScriviStringa(gfx, page, Format(Rs.Fields("Eseguito").Value, "#,##0.00") & " *", ArFont, XBrushes.Black, XX(5), XOrd, XX(6) - XX(5), "D", False, False, 0, 1, False)
            End If
            ScriviStringa(gfx, page, Format(Rs.Fields("DaEseguire").Value, "#,##0.00"), ArFont, XBrushes.Black, XX(6), XOrd, XX(7) - XX(6), "D", False, False, 0, 1, False)
            If Rs.Fields("DiffFatturato").Value = 0 Then
                ScriviStringa(gfx, page, Format(Rs.Fields("Fatturato").Value, "#,##0.00"), ArFont, XBrushes.Black, XX(7), XOrd, XX(8) - XX(7), "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, page, Format(Rs.Fields("Fatturato").Value, "#,##0.00") & " *", ArFont, XBrushes.Black, XX(7), XOrd, XX(8) - XX(7), "D", False, False, 0, 1, False)
            End If
            ScriviStringa(gfx, page, Format(Rs.Fields("InAttesaDiFattura").Value, "#,##0.00"), ArFont, XBrushes.Black, XX(8), XOrd, XX(9) - XX(8), "D", False, False, 0, 1, False)

            ' TotOrdStampati holds only the current order's Ordinato sum and is reset on each
            ' change of order. TotOrdinato accumulates across the whole report.
            TotOrdStampati = TotOrdStampati + Rs.Fields("Ordinato").Value
            TotOrdinato(0) += Rs.Fields("Ordinato").Value
            TotOrdinato(1) += Rs.Fields("Eseguito").Value
            TotOrdinato(2) += Rs.Fields("DaEseguire").Value
            TotOrdinato(3) += Rs.Fields("Fatturato").Value
            TotOrdinato(4) += Rs.Fields("InAttesaDiFattura").Value

            ' The baseline is recorded before the advance, so the dividers end just under the last
            ' printed row.
            YFineBox = XOrd
            XOrd = XOrd + 12

            OrdPrec = Rs.Fields("InternalOrdNo").Value
            RigheOrdine = RigheOrdine + 1

            Rs.MoveNext()
        End While
        Rs.Close()

        ' These draws close the frame on the final page, the same way a page break does.
        gfx.DrawRectangle(BoxPen, 48, YBox - 12, 762, XOrd - YBox + 5)
        gfx.DrawLine(BoxPen, XX(4), YBox - 12, XX(4), YFineBox + 5)
        gfx.DrawLine(BoxPen, XX(5) + 2, YBox - 12, XX(5) + 2, YFineBox + 5)
        gfx.DrawLine(BoxPen, XX(7) + 2, YBox - 12, XX(7) + 2, YFineBox + 5)

        ' The grand totals go 5 points below the last row, aligned with the five amount columns.
        XOrd = XOrd + 5

        ScriviStringa(gfx, page, Format(TotOrdinato(0), "#,##0.00"), ArFont, XBrushes.Black, XX(4), XOrd, XX(5) - XX(4), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(TotOrdinato(1), "#,##0.00"), ArFont, XBrushes.Black, XX(5), XOrd, XX(6) - XX(5), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(TotOrdinato(2), "#,##0.00"), ArFont, XBrushes.Black, XX(6), XOrd, XX(7) - XX(6), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(TotOrdinato(3), "#,##0.00"), ArFont, XBrushes.Black, XX(7), XOrd, XX(8) - XX(7), "D", False, False, 0, 1, False)
        ScriviStringa(gfx, page, Format(TotOrdinato(4), "#,##0.00"), ArFont, XBrushes.Black, XX(8), XOrd, XX(9) - XX(8), "D", False, False, 0, 1, False)

        ' tentativo numbers the candidate file names: 0 gives Temp_000.pdf, 1 gives Temp_001.pdf.
        Dim tentativo As Integer = 0
        Dim FileNameOut As String
        Try
            ' Earlier Temp*.pdf files are deleted first. An error here, such as a locked file, is
            ' ignored, and the retry loop below steps past any name still taken.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
    Riprova:
        Try
            ' A failed save or open of a name whose file exists moves to the next name, e.g.
            ' Temp_000.pdf still open in the viewer, then Temp_001.pdf; any other failure is passed on.
            FileNameOut = "C:\windows\temp\" & "Temp_" & Format(tentativo, "000") & ".pdf"
            doc.Save(FileNameOut)
            Process.Start("xdg-open", """" & FileNameOut & """")
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace.
            If Not System.IO.File.Exists(FileNameOut) Then Throw
            tentativo += 1
            GoTo Riprova
        End Try

        ' The wait cursor set at the start is cleared only after the viewer has been launched.
        Cursor.Current = Cursors.Default

    End Sub


End Module
