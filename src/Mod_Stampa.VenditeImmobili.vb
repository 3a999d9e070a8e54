' Builds a landscape A4 PDF report of the properties in CC_Immobili, grouped by Commessa and then
' by Destinazione, and hands the finished document to CreaPDF. One query returns every row already
' sorted, and a single loop draws the rows with PdfSharp. Before each row the loop compares the
' row's Commessa and Destinazione with the previous row's to decide whether to print subtotals,
' close the page and start a new page header. Three accumulator arrays carry running sums for each
' Destinazione, each Commessa and the whole report. The last group's subtotals and the grand
' totals are written after the loop ends.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PDFsharp
Imports System.Drawing

Partial Module Mod_Stampa

    ''' <summary>
    ''' Reads the whole property list, draws it page by page and ends with grand totals. Headers,
    ''' row positions and page breaks all depend on the shared Top cursor, which is in points from
    ''' the top of the current page. The Inizio and PrimaPagina flags control when a header is
    ''' drawn. Group breaks are found by comparing each row with the Commessa and Destinazione saved
    ''' from the row before.
    ''' </summary>
    Public Sub StampaVenditeImmobili()
        Dim RsImm As New ADODB.Recordset
        Dim RsImmRogitata As New ADODB.Recordset
        Dim RsImmPreliminati As New ADODB.Recordset
        Dim RsImmDaVendere As New ADODB.Recordset
        Dim NomePdf As PdfDocument
        Dim NuovaRiga As Long
        Dim Inizio As Boolean
        Dim ContaPagine As Integer
        Dim Numero As String
        Dim i As Integer
        Dim TestoStampa As String
        Dim Grigio As SolidBrush
        Dim GrigioPen As PdfSharp.Drawing.XPen
        Dim GigioChiaroPen As PdfSharp.Drawing.XPen

        Dim Page As PdfPage
        Dim gfx As XGraphics
        Dim xPen As XPen

        Dim Descrizione As String
        Dim NumeroColonne As Integer
        Dim Orizz As Double
        Dim xFont As XFont
        Dim Grassetto As Boolean


        Dim RigaIntestazione As Integer
        Dim xFontB As XFont
        Dim xFontS As XFont
        Dim Top As Double

        Dim Testo As String
        Dim Commessa As String
        Dim Destinazione As String
        Dim Tipo As String

        Dim X As Double
        Dim Y As Double


        Dim Colonne() As Double
        Dim TotaliCommessa() As Double
        Dim TotaliGenerali() As Double
        Dim PrimaPagina As Boolean


        Dim DataOra As Date
        Dim Criteri As String


        Dim AppoggioRecordset As ADODB.Recordset
        Dim DataAppoggio As Date

        Dim Condizione As String


        ' The first page is created here, before any row is read, so the break logic only adds
        ' pages for the second and later ones.
        NomePdf = New PdfDocument
        NomePdf.Info.Title = "Vendite immobili"

        Page = NomePdf.AddPage
        gfx = XGraphics.FromPdfPage(Page)
        xPen = New XPen(XColors.Black)


        Page.Orientation = PageOrientation.Landscape
        Page.Size = PageSize.A4


        Inizio = True
        ContaPagine = 0


        Grigio = New SolidBrush(Color.FromArgb(240, 240, 245))

        GrigioPen = New PdfSharp.Drawing.XPen(XColors.Black, 0.5)

        GigioChiaroPen = New PdfSharp.Drawing.XPen(XColors.LightGray, 0.5)

        ' DoEvents lets the wait cursor appear before the query and drawing block the UI thread.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        '*** DEFINIZIONE LARGHEZZA DELLE COLONNE ***
        ReDim Colonne(20)

        ' Each entry is the left x of a column, built by adding each column's width to the
        ' previous entry. Tracing the sums: 30, 80, 130, 150, 170, 197, 287, 337, 377, 434, 491,
        ' 548, 605, 662, 707, 807. The five money columns start at Colonne(8) = 377 and are 57
        ' points wide each. The outer border runs from x 28 with a width of 800, so it ends at
        ' 828, just past the last edge at 807.
        Colonne(0) = 30
        Colonne(1) = Colonne(0) + 50
        Colonne(2) = Colonne(1) + 50
        Colonne(3) = Colonne(2) + 20
        Colonne(4) = Colonne(3) + 20
        Colonne(5) = Colonne(4) + 27
        Colonne(6) = Colonne(5) + 90
        Colonne(7) = Colonne(6) + 50
        Colonne(8) = Colonne(7) + 40
        Colonne(9) = Colonne(8) + 57
        Colonne(10) = Colonne(9) + 57
        Colonne(11) = Colonne(10) + 57
        Colonne(12) = Colonne(11) + 57
        Colonne(13) = Colonne(12) + 57
        Colonne(14) = Colonne(13) + 45
        Colonne(15) = Colonne(14) + 100


        Dim RigaBoxIntestazione As Integer
        Dim PrimaIstanzaPagina As Boolean
        Dim Passi As Integer

        ' Index layout: TotaliCommessa 0..4 hold the Commessa totals and 5..9 hold the
        ' Destinazione subtotals. TotaliGenerali 0..4 hold the grand totals. In each group the
        ' five slots are, in order, Budget, rogito price, preliminary-only price, unsold price and
        ' IncassoPreliminare.
        ReDim TotaliCommessa(10)
        ReDim TotaliGenerali(10)

        ' PrimaPagina stays True until the first header is drawn, so the first row never triggers
        ' subtotals or a page break. The empty Commessa and Destinazione keys would otherwise
        ' differ from that row's values.
        PrimaPagina = True
        xFont = New XFont("Calibri", 10, XFontStyle.Bold)
        xFontS = New XFont("Calibri", 10, XFontStyle.Regular)
        Top = 20
        Commessa = ""
        Destinazione = ""
        Tipo = ""

        ' The three SELECTs label each row with Tipo. A means a preliminary date but no rogito, B
        ' means both dates, and C means neither date. Rows with a rogito but no preliminary date
        ' match none of the three and are not listed. The ORDER BY applies to the whole union and
        ' sorts by Commessa and Destinazione. Within a group it sorts by the dates in descending
        ' order, and this ordering is what makes the break checks in the loop valid.
        Testo = "Select Commessa, 'A' as Tipo, DataRogito, DataPreliminare, Edificio, Piano, Numero, Destinazione, Tipologia, " &
               "SuperficeCommerciale as Mq, Budget, PrezzoVendita, PrezzoMq, Nominativo, IncassoPreliminare " &
               "from CC_Immobili where DataRogito is Null and DataPreliminare is not Null " & vbCrLf &
               "Union all" & vbCrLf &
               "Select Commessa, 'B' as Tipo, DataRogito, DataPreliminare, Edificio, Piano, Numero, Destinazione, Tipologia, " &
               "SuperficeCommerciale as Mq, Budget, PrezzoVendita, PrezzoMq, Nominativo, IncassoPreliminare " &
               "from CC_Immobili where DataRogito is not Null and DataPreliminare is not Null " & vbCrLf &
               "Union all" & vbCrLf &
               "Select Commessa, 'C' as Tipo, DataRogito, DataPreliminare, Edificio, Piano, Numero, Destinazione, Tipologia, " &
               "SuperficeCommerciale as Mq, Budget, PrezzoVendita, PrezzoMq, Nominativo, IncassoPreliminare " &
               "from CC_Immobili where DataRogito is Null and DataPreliminare is Null " &
               "order by Commessa, Destinazione, DataRogito DESC, DataPreliminare DESC"

        ' The line breaks used to lay out the query text become spaces, so the UNION ALL keywords
        ' stay separated in the single-line command.
        Testo = Testo.Replace(Chr(13) & Chr(10), " ")
        ' The cursor is static and read-only, because the rows are only read forward once.
        RsImm.Open(Testo, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        While Not RsImm.EOF
            ' A change of Destinazione or Commessa flushes the Destinazione subtotals in slots
            ' 5..9 under the money columns. This line has no label. For example, two rows with
            ' Budget 100 and 200 in the same Destinazione print 300.00 under Budget before the
            ' next group starts.
            If (RsImm("Destinazione").Value <> Destinazione Or RsImm("Commessa").Value <> Commessa) And Not PrimaPagina Then
                Top = Top + 5


                ScriviStringa(gfx, Page, Format(TotaliCommessa(5), "#,##0.00"), xFontS, XBrushes.Black, Colonne(8) + 2, Top, Colonne(9) - Colonne(8) - 2, "D", True)
                ScriviStringa(gfx, Page, Format(TotaliCommessa(6), "#,##0.00"), xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(7), "#,##0.00"), xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(8), "#,##0.00"), xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(9), "#,##0.00"), xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12) - 2, "D", True)

                Top = Top + 20



                ' These slots are cleared only after printing, so the next group starts from zero.
                TotaliCommessa(5) = 0
                TotaliCommessa(6) = 0
                TotaliCommessa(7) = 0
                TotaliCommessa(8) = 0
                TotaliCommessa(9) = 0


            End If

            ' This check comes after the Destinazione flush, so when the Commessa changes, the
            ' last Destinazione line prints above the "Totali commessa" line.
            If RsImm("Commessa").Value <> Commessa And Not PrimaPagina Then

                Top = Top + 5

                ScriviStringa(gfx, Page, "Totali commessa", xFontS, XBrushes.Black, Colonne(6), Top, Colonne(7) - Colonne(6), "S")

                ScriviStringa(gfx, Page, Format(TotaliCommessa(0), "#,##0.00"), xFontS, XBrushes.Black, Colonne(8) + 2, Top, Colonne(9) - Colonne(8) - 2, "D", True)
                ScriviStringa(gfx, Page, Format(TotaliCommessa(1), "#,##0.00"), xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(2), "#,##0.00"), xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(3), "#,##0.00"), xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11) - 2, "D", True)

                ScriviStringa(gfx, Page, Format(TotaliCommessa(4), "#,##0.00"), xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12) - 2, "D", True)

                Top = Top + 20

                TotaliCommessa(0) = 0
                TotaliCommessa(1) = 0
                TotaliCommessa(2) = 0
                TotaliCommessa(3) = 0
                TotaliCommessa(4) = 0

            End If

            ' Starts a new page when fewer than 40 points remain below Top, or when the Commessa
            ' changes. Each Commessa therefore begins on its own page with its own header.
            If (Top + 40 > Page.Height Or RsImm("Commessa").Value <> Commessa) And Not PrimaPagina Then

                ' Closes the border that starts 12 points above the column-header row saved in
                ' RigaBoxIntestazione and reaches 5 points below the last line drawn.
                gfx.DrawRectangle(GrigioPen, 28, RigaBoxIntestazione - 12, 800, Top - RigaBoxIntestazione + 5)

                Top = Top + 10

                ScriviStringa(gfx, Page, "Ufficio Tesoreria, " & Now.ToString("dd/MM/yyyy hh:mm"), xFontS, XBrushes.Black, Colonne(0) + 2, Top, Colonne(1) - Colonne(0) - 2, "S", False)
                ' Later pages start their header at 30, while the first page starts at 20.
                Top = 30
                Page = NomePdf.AddPage
                Page.Orientation = PageOrientation.Landscape
                Page.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(Page)
                Inizio = True
            End If

            ' Inizio is True only for a fresh page. The header draws the logo, the title with the
            ' page number, the Commessa of the row that opened the page and a boxed row of column
            ' captions.
            If Inizio Then
                PrimaPagina = False
                ' The logo is drawn at half its on-screen size. The vertical advance, however, is
                ' taken from the height of PictureBox10.
                gfx.DrawImage(PrintForm.PictureBox8.Image, 20, Top, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
                Top = Top + (PrintForm.PictureBox10.Height * 0.5)

                Top = Top - 10
                ' ContaPagine counts headers drawn, so it matches the number of pages that have a
                ' header.
                ContaPagine = ContaPagine + 1

                Numero = "     Dettaglio immobili al " & Oggi() & " - Pagina " & ContaPagine

                ' xFontS is swapped to a bold 12-point font for the title, then back to 10-point
                ' for the Commessa line.
                xFontS = New XFont("Arial", 12, XFontStyle.Bold)

                ScriviStringa(gfx, Page, Numero, xFontS, XBrushes.Blue, Colonne(5) - 10, Top, 280, "S", True, True)
                Top = Top + 30
                xFontS = New XFont("Calibri", 10, XFontStyle.Regular)

                ScriviStringa(gfx, Page, "Commessa: " & RsImm("Commessa").Value, xFontS, XBrushes.Black, Colonne(0), Top, 100, "S", True)

                ' The 8-point font set here stays in xFontS for the captions, the data rows and
                ' all the totals printed after it.
                xFontS = New XFont("Calibri", 8, XFontStyle.Regular)

                Top = Top + 25
                ' Saves the y of the caption row, so the outer border drawn at the page break or
                ' at the end can start from it.
                RigaBoxIntestazione = Top

                gfx.DrawRectangle(GrigioPen, 28, Top - 12, 800, 15)

                ScriviStringa(gfx, Page, "Data rogito", xFontS, XBrushes.Black, Colonne(0), Top, Colonne(1) - Colonne(0), "S")
                ScriviStringa(gfx, Page, "Data prelim.", xFontS, XBrushes.Black, Colonne(1), Top, Colonne(2) - Colonne(1), "S")
                ScriviStringa(gfx, Page, "Edificio", xFontS, XBrushes.Black, Colonne(2), Top, Colonne(3) - Colonne(2), "D")
                ScriviStringa(gfx, Page, "Piano", xFontS, XBrushes.Black, Colonne(3), Top, Colonne(4) - Colonne(3), "D")
                ScriviStringa(gfx, Page, "Numero", xFontS, XBrushes.Black, Colonne(4), Top, Colonne(5) - Colonne(4), "D")
                ScriviStringa(gfx, Page, "Destinazione", xFontS, XBrushes.Black, Colonne(5), Top, Colonne(6) - Colonne(5), "S")
                ScriviStringa(gfx, Page, "Tipologia", xFontS, XBrushes.Black, Colonne(6), Top, Colonne(7) - Colonne(6), "S")
                ScriviStringa(gfx, Page, "Mq", xFontS, XBrushes.Black, Colonne(7), Top, Colonne(8) - Colonne(7), "D")
                ScriviStringa(gfx, Page, "Budget", xFontS, XBrushes.Black, Colonne(8), Top, Colonne(9) - Colonne(8), "D")

                ScriviStringa(gfx, Page, "Pzzo rogitato", xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9), "D")
                ScriviStringa(gfx, Page, "Pzzo preliminare", xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10), "D")
                ScriviStringa(gfx, Page, "Pzzo da vendere", xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11), "D")
                ScriviStringa(gfx, Page, "Incassi da prel.", xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12), "D")

                ScriviStringa(gfx, Page, "Pzzo Mq", xFontS, XBrushes.Black, Colonne(13), Top, Colonne(14) - Colonne(13), "D")
                ScriviStringa(gfx, Page, "Nominativo acquirente", xFontS, XBrushes.Black, Colonne(14), Top, Colonne(15) - Colonne(14), "S")

                Inizio = False
                Top = Top + 15
            End If


            ' When there is no rogito date, Tipo tells the two remaining cases apart: A shows "Da
            ' rogitare" and C shows "Invenduto".
            If Not IsDBNull(RsImm("DataRogito").Value) Then
                DataOra = RsImm("DataRogito").Value

                ScriviStringa(gfx, Page, DataOra.ToString("dd/MM/yyyy"), xFontS, XBrushes.Black, Colonne(0), Top, Colonne(1) - Colonne(0), "S")
            Else
                If RsImm("Tipo").Value = "A" Then
                    ScriviStringa(gfx, Page, "Da rogitare", xFontS, XBrushes.Black, Colonne(0), Top, Colonne(1) - Colonne(0), "S")
                Else
                    ScriviStringa(gfx, Page, "Invenduto", xFontS, XBrushes.Black, Colonne(0), Top, Colonne(1) - Colonne(0), "S")
                End If

            End If

            If Not IsDBNull(RsImm("DataPreliminare").Value) Then
                DataOra = RsImm("DataPreliminare").Value

                ScriviStringa(gfx, Page, DataOra.ToString("dd/MM/yyyy"), xFontS, XBrushes.Black, Colonne(1), Top, Colonne(2) - Colonne(1), "S")
            Else
                ' A blank string is written at the first column's position when there is no
                ' preliminary date.
                ScriviStringa(gfx, Page, "", xFontS, XBrushes.Black, Colonne(0), Top, Colonne(1) - Colonne(0), "S")

            End If

            ScriviStringa(gfx, Page, RsImm("Edificio").Value, xFontS, XBrushes.Black, Colonne(2), Top, Colonne(3) - Colonne(2), "D")
            ScriviStringa(gfx, Page, RsImm("Piano").Value, xFontS, XBrushes.Black, Colonne(3), Top, Colonne(4) - Colonne(3), "D")
            ScriviStringa(gfx, Page, RsImm("Numero").Value, xFontS, XBrushes.Black, Colonne(4), Top, Colonne(5) - Colonne(4), "D")

            ScriviStringa(gfx, Page, RsImm("Destinazione").Value, xFontS, XBrushes.Black, Colonne(5), Top, Colonne(6) - Colonne(5), "S")
            ScriviStringa(gfx, Page, RsImm("Tipologia").Value, xFontS, XBrushes.Black, Colonne(6), Top, Colonne(7) - Colonne(6), "S")
            ScriviStringa(gfx, Page, Format(RsImm("Mq").Value, "#,##0"), xFontS, XBrushes.Black, Colonne(7), Top, Colonne(8) - Colonne(7), "D")
            ScriviStringa(gfx, Page, Format(RsImm("Budget").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(8), Top, Colonne(9) - Colonne(8), "D")


            ' Budget is added to all three levels for every row, whatever its status.
            TotaliCommessa(0) += RsImm("Budget").Value
            TotaliCommessa(5) += RsImm("Budget").Value
            TotaliGenerali(0) += RsImm("Budget").Value

            ' Each row's PrezzoVendita goes into exactly one of three columns, by status. With a
            ' rogito it goes to column 9 and slots 1/6. Tipo A goes to column 10 and slots 2/7.
            ' Any other row goes to column 11 and slots 3/8.
            If Not IsDBNull(RsImm("DataRogito").Value) Then
                ScriviStringa(gfx, Page, Format(RsImm("PrezzoVendita").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(9), Top, Colonne(10) - Colonne(9), "D")
                TotaliCommessa(1) += RsImm("PrezzoVendita").Value
                TotaliCommessa(6) += RsImm("PrezzoVendita").Value

                TotaliGenerali(1) += RsImm("PrezzoVendita").Value
            Else
                If RsImm("Tipo").Value = "A" Then
                    ScriviStringa(gfx, Page, Format(RsImm("PrezzoVendita").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(10), Top, Colonne(11) - Colonne(10), "D")
                    TotaliCommessa(2) += RsImm("PrezzoVendita").Value
                    TotaliCommessa(7) += RsImm("PrezzoVendita").Value

                    TotaliGenerali(2) += RsImm("PrezzoVendita").Value

                Else
                    ScriviStringa(gfx, Page, Format(RsImm("PrezzoVendita").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(11), Top, Colonne(12) - Colonne(11), "D")
                    TotaliCommessa(3) += RsImm("PrezzoVendita").Value
                    TotaliCommessa(8) += RsImm("PrezzoVendita").Value

                    TotaliGenerali(3) += RsImm("PrezzoVendita").Value

                End If
            End If


            ' IncassoPreliminare is shown and summed only for rows without a rogito, which means
            ' types A and C.
            If IsDBNull(RsImm("DataRogito").Value) Then
                ScriviStringa(gfx, Page, Format(RsImm("IncassoPreliminare").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(12), Top, Colonne(13) - Colonne(12), "D")
                TotaliCommessa(4) += RsImm("IncassoPreliminare").Value
                TotaliCommessa(9) += RsImm("IncassoPreliminare").Value
                TotaliGenerali(4) += RsImm("IncassoPreliminare").Value

            End If


            ScriviStringa(gfx, Page, Format(RsImm("PrezzoMq").Value, "#,##0.00"), xFontS, XBrushes.Black, Colonne(13), Top, Colonne(14) - Colonne(13), "D")
            ScriviStringa(gfx, Page, RsImm("Nominativo").Value, xFontS, XBrushes.Black, Colonne(14), Top, Colonne(15) - Colonne(14), "S")

            Inizio = False

            Top = Top + 12

            ' These saved values are what the next iteration compares against to detect group
            ' breaks.
            Commessa = RsImm("Commessa").Value
            Destinazione = RsImm("Destinazione").Value
            Tipo = RsImm("Tipo").Value

            RsImm.MoveNext()
        End While

        RsImm.Close()

        ' The loop flushes a group only when the next row differs, so the last Destinazione and
        ' the last Commessa are printed here instead. With an empty result they print as zeros on
        ' the first page, which has no header.
        ScriviStringa(gfx, Page, Format(TotaliCommessa(5), "#,##0.00"), xFontS, XBrushes.Black, Colonne(8) + 2, Top, Colonne(9) - Colonne(8) - 2, "D", True)
        ScriviStringa(gfx, Page, Format(TotaliCommessa(6), "#,##0.00"), xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(7), "#,##0.00"), xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(8), "#,##0.00"), xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(9), "#,##0.00"), xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12) - 2, "D", True)

        Top = Top + 20


        ' The Commessa line follows the last Destinazione subtotals after a 20-point step,
        ' matching the order used inside the loop.
        ScriviStringa(gfx, Page, "Totali commessa", xFontS, XBrushes.Black, Colonne(6), Top, Colonne(7) - Colonne(6), "S")

        ScriviStringa(gfx, Page, Format(TotaliCommessa(0), "#,##0.00"), xFontS, XBrushes.Black, Colonne(8) + 2, Top, Colonne(9) - Colonne(8) - 2, "D", True)
        ScriviStringa(gfx, Page, Format(TotaliCommessa(1), "#,##0.00"), xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(2), "#,##0.00"), xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(3), "#,##0.00"), xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliCommessa(4), "#,##0.00"), xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12) - 2, "D", True)

        Top = Top + 20

        ' Closes the border of the last page before the grand totals, so those totals sit below
        ' the box.
        gfx.DrawRectangle(GrigioPen, 28, RigaBoxIntestazione - 12, 800, Top - RigaBoxIntestazione + 5)

        Top = Top + 5

        ' The grand totals are never reset, so they sum every row of the report.
        ScriviStringa(gfx, Page, "Totali generali", xFontS, XBrushes.Black, Colonne(6), Top, Colonne(7) - Colonne(6), "S")

        ScriviStringa(gfx, Page, Format(TotaliGenerali(0), "#,##0.00"), xFontS, XBrushes.Black, Colonne(8) + 2, Top, Colonne(9) - Colonne(8) - 2, "D", True)
        ScriviStringa(gfx, Page, Format(TotaliGenerali(1), "#,##0.00"), xFontS, XBrushes.Black, Colonne(9) + 2, Top, Colonne(10) - Colonne(9) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliGenerali(2), "#,##0.00"), xFontS, XBrushes.Black, Colonne(10) + 2, Top, Colonne(11) - Colonne(10) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliGenerali(3), "#,##0.00"), xFontS, XBrushes.Black, Colonne(11) + 2, Top, Colonne(12) - Colonne(11) - 2, "D", True)

        ScriviStringa(gfx, Page, Format(TotaliGenerali(4), "#,##0.00"), xFontS, XBrushes.Black, Colonne(12) + 2, Top, Colonne(13) - Colonne(12) - 2, "D", True)

        Top = Top + 10

        ScriviStringa(gfx, Page, "Ufficio Tesoreria, " & Now.ToString("dd/MM/yyyy hh:mm"), xFontS, XBrushes.Black, Colonne(0) + 2, Top, Colonne(1) - Colonne(0) - 2, "S", False)


        ' The document is complete only here. Every page, including the last page's footer, has
        ' been drawn before it is passed on.
        CreaPDF(NomePdf)

        Cursor.Current = Cursors.Default

    End Sub


End Module
