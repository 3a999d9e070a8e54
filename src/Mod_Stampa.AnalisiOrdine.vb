' Builds a two-section PDF analysis of one purchase authorization with PdfSharp, reading rows
' through ADODB. The first section runs whatever query QryElenco holds on entry. It prints a
' header with the authorized amount, one table row per record with a non-empty CompanyName, and
' then the executed total and the residual. The second section replaces QryElenco with a query
' built from NDatabase and NOrdine and lists delivery notes with their invoices, printing repeated
' note data once. Both sections share the graphics context, the y cursor, the box top ii, the
' Stampata header flag and the TotAnalisi totals, and paging is done by hand before the document
' is saved and opened.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa

    ''' <summary>
    ''' NOrdine is matched against InternalOrdNo only in the second query, and NDatabase prefixes
    ''' every table name in it; the first section does not use either argument.
    ''' </summary>
    Public Sub AnalisiOrdineServizio(NDatabase As String, NOrdine As String)
        Dim rs As New ADODB.Recordset

        Dim dd As New PdfSharp.Pdf.PdfDocument
        dd.Info.Title = "Analisi ordine servizio JALTAVEL"

        Dim pdfPage As PdfSharp.Pdf.PdfPage = dd.AddPage
        Dim g As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)
        Dim xpen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(System.Drawing.Color.Black.ToArgb()))

        ' Landscape A4 is set on every added page; all boxes run from x 48 with width 722, so
        ' their right edge is at 770.
        pdfPage.Orientation = PageOrientation.Landscape
        pdfPage.Size = PageSize.A4

        ' True means the logo, title and column header must be drawn at the current y before the
        ' next row; it starts True and is set again after every page break.
        Dim Stampata As Boolean = True
        Dim NumeroPagina As Integer = 0
        Dim NumeroRecord As Integer = 0

        Dim b As New SolidBrush(Color.FromArgb(240, 240, 245))
        Dim PN As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.Black.ToArgb()), 0.5)
        Dim PNL As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.LightGray.ToArgb()), 0.5)

        ' Only slots 0 and 1 are used: 0 sums executed amounts (Eseguito), 1 sums invoiced amounts
        ' (Fatturato and Fatturato2).
        Dim TotAnalisi(10) As Double

        ' DoEvents lets the wait cursor show before the long query and drawing work starts.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' Column left edges for the first table, each adding the previous column's width: 50, 210,
        ' 260, 320, 390, 450, 650, 710, so Contrattualizzato spans 650–710.
        Dim ColT(10) As Double
        ColT(0) = 50
        ColT(1) = ColT(0) + 160
        ColT(2) = ColT(1) + 50
        ColT(3) = ColT(2) + 60
        ColT(4) = ColT(3) + 70
        ColT(5) = ColT(4) + 60
        ColT(6) = ColT(5) + 200
        ColT(7) = ColT(6) + 60
        ColT(8) = ColT(7) + 60
        ColT(9) = ColT(8) + 65
        ColT(10) = ColT(9) + 65

        ' Label/value columns for the header block: labels at 50, values from 130; only the first
        ' three edges are set.
        Dim ColC(10) As Double
        ColC(0) = 50
        ColC(1) = ColC(0) + 80
        ColC(2) = ColC(1) + 200
        ColC(3) = ColC(2) + 150


        ' ii keeps the y of the table header row, so that the border box can be drawn from ii − 12
        ' down to the last row once a page or the section ends.
        Dim ii As Integer
        Dim j As Integer
        Dim DocumentoPrecedente As String

        Dim Font As New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)
        Dim y As Double = 20

        Dim Titolo As String
        Dim Importo As Double
        Dim iFine As Integer


        ii = 0
        j = 0

        ' Static read-only cursor over the query text currently in QryElenco; records with an
        ' empty CompanyName are skipped entirely.
        rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While rs.EOF = False

            If rs("CompanyName").Value <> "" Then
                ' Manual paging: if another 20-point row would pass the page height, the open box
                ' is closed on the old page, drawing restarts at y 30 on a new landscape page, and
                ' the header is requested again.
                If y + 20 > CType(pdfPage, PdfSharp.Pdf.PdfPage).Height Then
                    g.DrawRectangle(PN, 48, ii - 12, 722, (y - ii + 5))
                    y = 30
                    pdfPage = dd.AddPage
                    pdfPage.Orientation = PageOrientation.Landscape
                    pdfPage.Size = PageSize.A4
                    g = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)
                    Stampata = True
                End If

                If Stampata = True Then

                    ' The logo is drawn at half the picture box's size, and y moves down by that
                    ' same half height so the title sits under it.
                    g.DrawImage(PrintForm.PictureBox10.Image, 50, y, PrintForm.PictureBox10.Width * 0.5, PrintForm.PictureBox10.Height * 0.5)
                    y = y + PrintForm.PictureBox10.Height * 0.5
                    Stampata = False


                    y = y + 13
                    NumeroPagina = NumeroPagina + 1

                    Font = New PdfSharp.Drawing.XFont("Calibri", 12, PdfSharp.Drawing.XFontStyle.Regular)
                    ' The title uses the order number and date of the row that triggers the
                    ' header, so each new page repeats it from its first row.
                    Titolo = "Analisi autorizzazione numero " & rs("InternalOrdNo").Value & " del " & Convert.ToDateTime(rs("OrderDate").Value).ToString("dd/MM/yyyy") & " al " & Oggi()
                    g.DrawString(Titolo, Font, PdfSharp.Drawing.XBrushes.Black, 50, y)
                    y = y + 20

                    Font = New PdfSharp.Drawing.XFont("Calibri", 8, PdfSharp.Drawing.XFontStyle.Regular)
                    ScriviStringa(g, pdfPage, "Conto: ", Font, XBrushes.Black, ColC(0), y, ColC(1) - ColC(0), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, rs("Item").Value, Font, XBrushes.Black, ColC(1), y, ColC(2) - ColC(1), "S", False, False, 0, 1, False)

                    y = y + 10
                    ScriviStringa(g, pdfPage, "Descrizione spesa: ", Font, XBrushes.Black, ColC(0), y, ColC(1) - ColC(0), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, rs("Description").Value, Font, XBrushes.Black, ColC(1), y, 300, "S", False, False, 0, 1, False)

                    y = y + 10
                    ScriviStringa(g, pdfPage, "Autorizzato: ", Font, XBrushes.Black, ColC(0), y, ColC(1) - ColC(0), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDouble(rs("Ordinato").Value).ToString("#,##0.00"), Font, XBrushes.Black, ColC(1), y, ColC(2) - ColC(1), "S", False, False, 0, 1, False)
                    ' Importo is reloaded from Ordinato each time a header is drawn; the residual
                    ' at the end uses the value from the last header.
                    Importo = Convert.ToDouble(rs("Ordinato").Value)

                    y = y + 20
                    ' The header band is drawn from y − 12 with height 15, so the text baseline at
                    ' y sits inside it; for example at y 150 the band covers 138–153.
                    ii = y
                    g.DrawRectangle(PN, 48, CDbl(y - 12), 722, 15)

                    ScriviStringa(g, pdfPage, "Fornitore", Font, XBrushes.Black, ColT(0), y, ColT(1) - ColT(0), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "N.Documento", Font, XBrushes.Black, ColT(1), y, ColT(2) - ColT(1), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Data Doc.", Font, XBrushes.Black, ColT(2), y, ColT(3) - ColT(2), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "N.Doc.Forn.", Font, XBrushes.Black, ColT(3), y, ColT(4) - ColT(3), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Data Doc.Forn.", Font, XBrushes.Black, ColT(4), y, ColT(5) - ColT(4), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Descrizione", Font, XBrushes.Black, ColT(5), y, ColT(6) - ColT(5), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Contrattualizzato", Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)

                    Stampata = False

                    y = y + 15

                End If

                ' StampaMultilinea returns the y at which the rest of this row is drawn, so a
                ' supplier name wrapped over several lines moves the other cells of the row with
                ' it.
                y = StampaMultilinea(g, pdfPage, rs("CompanyName").Value, Font, ColT(0), y, ColT(1) - ColT(0), False, False)
                ScriviStringa(g, pdfPage, rs("DocNo").Value, Font, XBrushes.Black, ColT(1), y, ColT(2) - ColT(1), "S", False, False, 0, 1, False)
                ScriviStringa(g, pdfPage, Convert.ToDateTime(rs("DocumentDate").Value).ToString("dd/MM/yyyy"), Font, XBrushes.Black, ColT(2), y, ColT(3) - ColT(2), "S", False, False, 0, 1, False)
                ScriviStringa(g, pdfPage, rs("SupplierDocNo").Value, Font, XBrushes.Black, ColT(3), y, ColT(4) - ColT(3), "S", False, False, 0, 1, False)
                ScriviStringa(g, pdfPage, Convert.ToDateTime(rs("SupplierDocDate").Value).ToString("dd/MM/yyyy"), Font, XBrushes.Black, ColT(4), y, ColT(5) - ColT(4), "S", False, False, 0, 1, False)

                ' Line breaks in the delivery-note description become spaces before wrapping, so
                ' only StampaMultilinea decides where the text breaks.
                y = StampaMultilinea(g, pdfPage, Replace(rs("DescrizioneInBolla").Value, vbCrLf, " "), Font, ColT(5), y, ColT(6) - ColT(5), False, False)
                ScriviStringa(g, pdfPage, Convert.ToDouble(rs("Eseguito").Value).ToString("#,##0.00"), Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)

                ' Every printed row adds its Eseguito here; unlike the second section, this one
                ' has no check for repeated rows.
                TotAnalisi(0) += rs("Eseguito").Value

                iFine = y
                y = y + 12

                ' The light separator is drawn 8 points above the next row's y, under the row just
                ' printed.
                g.DrawLine(PNL, 50, y + 2 - 10, 770, y + 2 - 10)
                j = j + 1
            End If

            rs.MoveNext()

        End While

        rs.Close()




        ' Closes the box on the last page. If no record had a CompanyName, ii stays 0 and Importo
        ' 0, so a small box and zero totals are drawn near the top.
        g.DrawRectangle(PN, 48, CDbl(ii - 12), 722, (y - ii + 5))

        y = y + 5
        ScriviStringa(g, pdfPage, TotAnalisi(0).ToString("#,##0.00"), Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)

        y = y + 12
        ScriviStringa(g, pdfPage, "Residuo", Font, XBrushes.Black, ColT(5), y, ColT(6) - ColT(5), "D", False, False, 0, 1, False)
        ' Residuo is the authorized amount minus the executed total; for example, Ordinato
        ' 10,000.00 with rows of 3,000.00 and 2,500.00 prints 5,500.00 and then 4,500.00.
        ScriviStringa(g, pdfPage, (Importo - TotAnalisi(0)).ToString("#,##0.00"), Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)


        ' The second section always starts on a fresh page, even when the first page has room
        ' left.
        pdfPage = dd.AddPage
        pdfPage.Orientation = PageOrientation.Landscape
        pdfPage.Size = PageSize.A4
        g = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)


        Stampata = True

        ' One row per combination of order line, delivery-note line (C, document type 9830400) and
        ' invoice line (E via BillOfLadingId/Line), plus any matching row of
        ' GH_FattureExtraModuloAcquisti (Z). ISNULL turns missing joins into '' or 0. GROUP BY
        ' over every selected column removes duplicate rows, and HAVING keeps only the requested
        ' order number, with single quotes doubled so it stays inside the string literal.
        QryElenco = "SELECT
    			A.InternalOrdNo,
    			A.OrderDate,
    			B.Item,
    			B.Description,
    			B.TaxableAmount AS Ordinato,
    			C.Supplier,
    			ISNULL(G.CompanyName, '') as CompanyName,
    			ISNULL(D.DocNo, '') as DocNo,
    			ISNULL(D.DocumentDate, '') as DocumentDate,
    			ISNULL(D.SupplierDocNo, '') as SupplierDocNo,
    			ISNULL(D.SupplierDocDate, '') as SupplierDocDate,
    			ISNULL(C.Description, '') AS DescrizioneInBolla,
    			ISNULL(C.TaxableAmount,0) AS Eseguito,
                ISNULL(F.SupplierDocNo, 0) as Fattura,
                ISNULL(F.SupplierDocDate, '') as DataFattura,
    			ISNULL(E.TaxableAmount,0) AS Fatturato,
                ISNULL( Z.NFattura, 0 ) AS Fattura2,
    	        ISNULL( Z.DataFattura, '' ) AS DataFattura2,
    	        ISNULL( Z.Importo, 0 ) AS Fatturato2

    		FROM
    			" & NDatabase & ".dbo.MA_PurchaseOrd AS A
    			LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails AS B ON A.PurchaseOrdId = B.PurchaseOrdId  
    			AND B.ReferenceDocNo = 'OK'
    			LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS C ON A.PurchaseOrdId = C.PurchaseOrdId 
    			AND B.Position = C.PurchaseOrdPos 
    			AND C.DocumentType = 9830400
    			LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS D ON C.PurchaseDocId = D.PurchaseDocId
    			LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS E ON C.PurchaseDocId = E.BillOfLadingId 
    			AND C.Line = E.BillOfLadingLine
    			LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS F ON E.PurchaseDocId = F.PurchaseDocId
    			LEFT JOIN " & NDatabase & ".dbo.MA_CustSupp AS G ON D.Supplier = G.CustSupp 
    			AND G.CustSuppType = 3211265
    			LEFT JOIN (
    			SELECT
    				A.TaxableAmount,
    				E.InternalOrdNo,
    				F.DocNo,
    				E.PurchaseOrdId,
    				D.Line,
    				F.PurchaseDocId,
    				B.PurchaseDocId AS Fattura,
    				B.Line AS RigaFattura 
    			FROM
    				" & NDatabase & ".dbo.MA_PurchaseDocDetail AS A
    				LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS B ON A.ReferenceDocumentId = B.PurchaseDocId
    				AND A.ReferenceDocSubId = B.SubId
    				LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS C ON B.BillOfLadingId = C.PurchaseDocId 
    				AND B.BillOfLadingLine = B.SubId
    				LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails AS D ON C.PurchaseOrdId = D.PurchaseOrdId 
    				AND C.PurchaseOrdPos = D.Line
    				LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrd AS E ON D.PurchaseOrdId = E.PurchaseOrdId
    				LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS F ON C.PurchaseDocId = F.PurchaseDocId 
    			WHERE
    				A.ReferenceDocumentId <> 0 
    			) AS NoteCredito ON E.PurchaseDocId = NoteCredito.Fattura 
    			AND E.Line = NoteCredito.RigaFattura 

                    LEFT JOIN GH_FattureExtraModuloAcquisti as Z on B.PurchaseOrdId = Z.IdOrdine and B.Position = Z.RigaOrdine and C.PurchaseDocId = Z.IdBolla and C.Line = Z.RigaBolla


    		WHERE
    			B.LineType = 3538946 
    GROUP BY
    	A.InternalOrdNo,
    	A.OrderDate,
    	B.Item,
    	B.Description,
    	B.TaxableAmount,
    	C.Supplier,
    	G.CompanyName,
    	D.DocNo,
    	D.DocumentDate,
    	D.SupplierDocNo,
    	D.SupplierDocDate,
    	C.Description,
        C.TaxableAmount,
    	F.SupplierDocNo,
    	F.SupplierDocDate,
        E.TaxableAmount,
        Z.NFattura,
        Z.DataFattura,
        Z.Importo


    			HAVING A.InternalOrdNo = '" & Replace(NOrdine, "'", "''") & "'"

        ' Flattens the multi-line literal into one line of SQL; line breaks and tabs only separate
        ' tokens, so spaces keep the meaning.
        QryElenco = QryElenco.Replace(vbCrLf, " ")
        QryElenco = QryElenco.Replace(vbTab, " ")

        ' The new page starts at y 20 with the executed total cleared; TotAnalisi(1) is still 0
        ' because the first section never adds to it.
        y = 20
        TotAnalisi(0) = 0

        ' Second table layout: 50, 220, 270, 330, 530, 590, 640, 700, 760. Contrattualizzato sits
        ' at 530–590 and Fatturato at 700–760, inside the 770 box edge.
        ColT(0) = 50
        ColT(1) = ColT(0) + 170
        ColT(2) = ColT(1) + 50
        ColT(3) = ColT(2) + 60
        ColT(4) = ColT(3) + 200
        ColT(5) = ColT(4) + 60
        ColT(6) = ColT(5) + 50
        ColT(7) = ColT(6) + 60
        ColT(8) = ColT(7) + 60
        ColT(9) = ColT(8) + 65
        ColT(10) = ColT(9) + 65

        ' One delivery note line can come back as several rows, one per joined invoice line.
        ' Company and document are printed once per DocNo, and description and amount once per
        ' change of description or amount within it. Eseguito is added only when printed, so
        ' repeated rows of the same note line are counted once.
        DocumentoPrecedente = ""
        Dim DescrizionePrecedente As String = ""
        Dim EseguitoPrecedente As Double = 0

        rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While rs.EOF = False

            If rs("CompanyName").Value <> "" Then
                ' A separator is drawn only when a new delivery note begins, before the page
                ' check, so it marks the boundary between notes rather than between invoice lines.
                If rs("DocNo").Value <> DocumentoPrecedente Then
                    g.DrawLine(PNL, 50, y + 2 - 10, 770, y + 2 - 10)
                End If

                If y + 20 > CType(pdfPage, PdfSharp.Pdf.PdfPage).Height Then
                    ' The box uses the ii of the current page's header, so each page gets its own
                    ' border around just its rows.
                    g.DrawRectangle(PN, 48, CDbl(ii - 12), 722, (y - ii + 5))
                    y = 30
                    pdfPage = dd.AddPage
                    pdfPage.Orientation = PageOrientation.Landscape
                    pdfPage.Size = PageSize.A4
                    g = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage)
                    Stampata = True
                End If

                If Stampata = True Then

                    g.DrawImage(PrintForm.PictureBox10.Image, 50, y, PrintForm.PictureBox10.Width * 0.5, PrintForm.PictureBox10.Height * 0.5)
                    y = y + PrintForm.PictureBox10.Height * 0.5
                    Stampata = False


                    y = y + 13
                    NumeroPagina = NumeroPagina + 1

                    Font = New PdfSharp.Drawing.XFont("Calibri", 12, PdfSharp.Drawing.XFontStyle.Regular)
                    Titolo = "Analisi autorizzazione numero " & rs("InternalOrdNo").Value & " del " & Convert.ToDateTime(rs("OrderDate").Value).ToString("dd/MM/yyyy") & " al " & Oggi() & " - situazione bolle/fatture"

                    g.DrawString(Titolo, Font, PdfSharp.Drawing.XBrushes.Black, 50, y)
                    y = y + 20

                    Font = New PdfSharp.Drawing.XFont("Calibri", 8, PdfSharp.Drawing.XFontStyle.Regular)
                    ' ii is set here only, so the box top is the header row of the page being
                    ' filled.
                    ii = y
                    g.DrawRectangle(PN, 48, CDbl(y - 12), 722, 15)

                    ScriviStringa(g, pdfPage, "Fornitore", Font, XBrushes.Black, ColT(0), y, ColT(1) - ColT(0), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "N.Documento", Font, XBrushes.Black, ColT(1), y, ColT(2) - ColT(1), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Data Doc.", Font, XBrushes.Black, ColT(2), y, ColT(3) - ColT(2), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Descrizione", Font, XBrushes.Black, ColT(3), y, ColT(4) - ColT(3), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Contrattualizzato", Font, XBrushes.Black, ColT(4), y, ColT(5) - ColT(4), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "N.Fattura", Font, XBrushes.Black, ColT(5), y, ColT(6) - ColT(5), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Data fatture", Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, "Fatturato", Font, XBrushes.Black, ColT(7), y, ColT(8) - ColT(7), "D", False, False, 0, 1, False)

                    Stampata = False

                    y = y + 15

                End If

                If rs("DocNo").Value <> DocumentoPrecedente Then
                    ' Supplier, note number and note date appear once per DocNo; following rows of
                    ' the same note leave these columns blank.
                    y = StampaMultilinea(g, pdfPage, rs("CompanyName").Value, Font, ColT(0), y, ColT(1) - ColT(0), False, False)

                    ScriviStringa(g, pdfPage, rs("DocNo").Value, Font, XBrushes.Black, ColT(1), y, ColT(2) - ColT(1), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDateTime(rs("DocumentDate").Value).ToString("dd/MM/yyyy"), Font, XBrushes.Black, ColT(2), y, ColT(3) - ColT(2), "S", False, False, 0, 1, False)

                End If

                ' For example, two rows for note 12 with the same description and 100.00 but
                ' invoices A and B print the description and 100.00 once, and the second row shows
                ' only invoice B.
                If rs("DescrizioneInBolla").Value <> DescrizionePrecedente Or rs("Eseguito").Value <> EseguitoPrecedente Or rs("DocNo").Value <> DocumentoPrecedente Then

                    y = StampaMultilinea(g, pdfPage, Replace(rs("DescrizioneInBolla").Value, vbCrLf, " "), Font, ColT(3), y, ColT(4) - ColT(3), False, False)

                    ScriviStringa(g, pdfPage, Convert.ToDouble(rs("Eseguito").Value).ToString("#,##0.00"), Font, XBrushes.Black, ColT(4), y, ColT(5) - ColT(4), "D", False, False, 0, 1, False)
                    TotAnalisi(0) += rs("Eseguito").Value

                End If

                ' Invoice data is drawn on the same y as the note line it belongs to; a zero
                ' Fatturato means no invoice line was joined.
                If rs("Fatturato").Value <> 0 Then

                    ScriviStringa(g, pdfPage, rs("Fattura").Value, Font, XBrushes.Black, ColT(5), y, ColT(6) - ColT(5), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDateTime(rs("DataFattura").Value).ToString("dd/MM/yyyy"), Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDouble(rs("Fatturato").Value).ToString("#,##0.00"), Font, XBrushes.Black, ColT(7), y, ColT(8) - ColT(7), "D", False, False, 0, 1, False)
                    TotAnalisi(1) += rs("Fatturato").Value

                End If

                ' When a row has both a regular invoice and an entry from the extra invoice table,
                ' the second one moves down 12 points so the two do not overlap.
                If rs("Fatturato").Value <> 0 And rs("Fatturato2").Value <> 0 Then y += 12
                If rs("Fatturato2").Value <> 0 Then

                    ScriviStringa(g, pdfPage, rs("Fattura2").Value, Font, XBrushes.Black, ColT(5), y, ColT(6) - ColT(5), "S", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDateTime(rs("DataFattura2").Value).ToString("dd/MM/yyyy"), Font, XBrushes.Black, ColT(6), y, ColT(7) - ColT(6), "D", False, False, 0, 1, False)
                    ScriviStringa(g, pdfPage, Convert.ToDouble(rs("Fatturato2").Value).ToString("#,##0.00"), Font, XBrushes.Black, ColT(7), y, ColT(8) - ColT(7), "D", False, False, 0, 1, False)
                    TotAnalisi(1) += rs("Fatturato2").Value

                End If

                iFine = y
                y = y + 12
                j = j + 1
                ' The comparison keys are updated only for printed rows, so skipped rows with an
                ' empty CompanyName do not break the grouping.
                DocumentoPrecedente = rs("DocNo").Value
                DescrizionePrecedente = rs("DescrizioneInBolla").Value
                EseguitoPrecedente = rs("Eseguito").Value

            End If

            rs.MoveNext()

        End While

        rs.Close()


        g.DrawRectangle(PN, 48, CDbl(ii - 12), 722, (y - ii + 5))

        y = y + 5
        ' Totals are printed under Contrattualizzato (executed, counted once per note line) and
        ' under Fatturato (every invoiced amount drawn).
        ScriviStringa(g, pdfPage, TotAnalisi(0).ToString("#,##0.00"), Font, XBrushes.Black, ColT(4), y, ColT(5) - ColT(4), "D", False, False, 0, 1, False)
        ScriviStringa(g, pdfPage, TotAnalisi(1).ToString("#,##0.00"), Font, XBrushes.Black, ColT(7), y, ColT(8) - ColT(7), "D", False, False, 0, 1, False)


        y = y + 12

        Dim Chiave As Integer

        Chiave = 0

        Try
            ' Earlier temporary PDFs are deleted first; any error, such as no matching file, is
            ' ignored so that saving still goes ahead.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception
        End Try
        ' If saving or opening fails on a file that exists, the next number is tried: Temp_000.pdf,
        ' then Temp_001.pdf, and so on. Any other failure is passed on.
        Do
            Try
                ' Format(Chiave, "000") pads the counter to three digits, giving names such as
                ' Temp_000.pdf and Temp_001.pdf.
                Dim pdfPath As String = "C:\windows\temp\Temp_" & Format(Chiave, "000") & ".pdf"
                dd.Save(pdfPath)
                ' The path is wrapped in quotes so that xdg-open receives it as one argument even
                ' if it contains spaces.
                Process.Start("xdg-open", """" & pdfPath & """")
                Exit Do
            Catch ex As Exception
                If Not System.IO.File.Exists("C:\windows\temp\Temp_" & Format(Chiave, "000") & ".pdf") Then Throw
                Chiave += 1
            End Try

        Loop
        ' Restores the normal cursor after the document is saved and handed to the viewer; an
        ' exception passed on from the save loop leaves the wait cursor set.
        Cursor.Current = Cursors.Default

    End Sub


End Module
