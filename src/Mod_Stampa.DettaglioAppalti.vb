' Builds a landscape A4 PDF cash-flow report from the QryElenco recordset. Each row gives year,
' month and group, with receipts, payments and balance. Each row is followed by detail lines for
' the sale documents found through its journal entries. For each group row, XX_Actual supplies the
' journal-entry ids and the company database name, and that database is then queried for the
' documents. Riga is the vertical cursor in points, and Y1/Y2 mark the top and last row of the
' grid that is closed on each page break and at the end. Month subtotals are flushed only when
' year or month changes, so the main query must return rows grouped by AnnoFin and MeseFin.
Partial Module Mod_Stampa

    Public Sub DettaglioAppalti()

        Dim Rs As New ADODB.Recordset

        Dim Rp1 As New ADODB.Recordset
        Dim Rp2 As New ADODB.Recordset
        Dim Rp As New ADODB.Recordset


        Dim PDF_Document As New PdfSharp.Pdf.PdfDocument


        Dim q As Long

        PDF_Document.Info.Title = "Dettaglio appalti"


        Dim page As PdfSharp.Pdf.PdfPage
        Dim gfx As PdfSharp.Drawing.XGraphics
        Dim Thin_Pen As PdfSharp.Drawing.XPen

        page = PDF_Document.AddPage()
        gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
        Thin_Pen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.Black.ToArgb()))


        page.Orientation = PdfSharp.PageOrientation.Landscape
        page.Size = PdfSharp.PageSize.A4

        Dim Primo As Boolean = True
        Dim i As Integer = 0
        Dim Fondo As New SolidBrush(Color.FromArgb(240, 240, 245))

        Dim Pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.Black.ToArgb()), 0.5)
        Dim PenLight As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.LightGray.ToArgb()), 0.5)

        ' The wait cursor stays until the end of the method, and DoEvents lets it appear before
        ' the blocking queries start.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' These are column x positions in points: 50, 80, 110, 160, 215, 270, 325, 360, 460, 500,
        ' 550, 600 and 650. Column k spans Pos(k) to Pos(k+1), so "Incassi" gets 160 to 215, a
        ' width of 55. The grid box runs from x 48 with width 762, ending at 810.
        Dim Pos(20) As Double
        Pos(0) = 50
        Pos(1) = Pos(0) + 30
        Pos(2) = Pos(1) + 30
        Pos(3) = Pos(2) + 50
        Pos(4) = Pos(3) + 55
        Pos(5) = Pos(4) + 55
        Pos(6) = Pos(5) + 55
        Pos(7) = Pos(6) + 35
        Pos(8) = Pos(7) + 100
        Pos(9) = Pos(8) + 40
        Pos(10) = Pos(9) + 50
        Pos(11) = Pos(10) + 50
        Pos(12) = Pos(11) + 50

        Dim Y1 As Integer
        Dim Y2 As Integer

        ' Slots 0, 1 and 2 hold receipts, payments and balance. Tots is the month subtotal and is
        ' reset whenever it is printed. TotTipo keeps accumulating over the whole report.
        Dim Tots(10) As Double
        Dim TotTipo(10) As Double

        Dim Titolo As String

        ' This starts True so that the first row, which always differs from the initial 0/0 year
        ' and month, does not print an empty subtotal. Drawing the first header sets it to False.
        Dim TestataUnica As Boolean = True

        Dim Azienda As String
        Dim DbAzienda As String


        Dim Font As PdfSharp.Drawing.XFont = New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Bold)
        Dim Font2 As PdfSharp.Drawing.XFont = New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)

        ' Riga is the baseline of the current text line, measured from the page top. It starts at
        ' 20 on the first page and at 30 on later pages.
        Dim Riga As Double = 20

        Rs.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' AnnoFin and MeseFin hold the previous row's year and month. IdMov holds the last journal
        ' id handled, and it carries over between groups and months.
        Dim AnnoFin As Integer
        Dim MeseFin As Integer
        Dim SQL As String
        Dim IdMov As Long
        Do While Not Rs.EOF
            ' On a change of month, the previous month's totals are written in bold and a rule
            ' separates the months. A negative balance is printed red as its absolute value in
            ' parentheses, so -1500 becomes "(1,500)".
            If ((Rs!AnnoFin <> AnnoFin) Or (Rs!MeseFin <> MeseFin)) And Not TestataUnica Then
                Riga = Riga + 5
                ScriviStringa(gfx, page, Format(Tots(0), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(3), Riga, Pos(4) - Pos(3), "D")
                ScriviStringa(gfx, page, Format(Tots(1), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(4), Riga, Pos(5) - Pos(4), "D")
                If Tots(2) >= 0 Then
                    ScriviStringa(gfx, page, Format(Tots(2), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(5), Riga, Pos(6) - Pos(5), "D")
                Else
                    ScriviStringa(gfx, page, Format(-(Tots(2)), "(#,##0)"), Font, PdfSharp.Drawing.XBrushes.Red, Pos(5), Riga, Pos(6) - Pos(5), "D")
                End If
                Tots(0) = 0
                Tots(1) = 0
                Tots(2) = 0
                Riga = Riga + 20

                ' Riga + 2 - 12 places the rule 10 points above the new baseline, which is just
                ' above the next row's text.
                gfx.DrawLine(Thin_Pen, 50, Riga + 2 - 12, 810, Riga + 2 - 12)
            End If
            ' Space is checked before each job row, with 40 points kept free. The grid of the full
            ' page is closed before a new page is opened. Setting Primo forces the header to be
            ' drawn again.
            If Riga + 40 > page.Height Then
                ' The box height runs from the header top (Y1 - 12) to the current Riga. The three
                ' inner verticals separating the amount columns stop at Y2, the last row written.
                gfx.DrawRectangle(Pen, 48, Y1 - 12, 762, Riga - Y1 + 5)
                gfx.DrawLine(Pen, Pos(4), Y1 - 12, Pos(4), Y2 + 5)
                gfx.DrawLine(Pen, Pos(5), Y1 - 12, Pos(5), Y2 + 5)
                gfx.DrawLine(Pen, Pos(6), Y1 - 12, Pos(6), Y2 + 5)

                Riga = 30

                page = PDF_Document.AddPage()

                page.Orientation = PdfSharp.PageOrientation.Landscape
                page.Size = PdfSharp.PageSize.A4
                gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                Primo = True
            End If
            ' The header draws the image, the title and the boxed column captions. Y1 is set to
            ' the caption baseline so the grid closed later starts 12 points above it.
            If Primo Then

                TestataUnica = False
                gfx.DrawImage(PrintForm.PictureBox8.Image, 50, Riga, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
                Riga = Riga + (PrintForm.PictureBox10.Height * 0.5)
                Riga = Riga + 20

                i = i + 1

                Titolo = "     Dettaglio appalti Cashflow"

                ' Font2 holds the 18-point title font only for the title and is then reset to
                ' 8-point Calibri, which every later row uses.
                Font2 = New Drawing.Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)

                ScriviStringa(gfx, page, Titolo, Font2, PdfSharp.Drawing.XBrushes.Blue, Pos(5) - 10, Riga, 270, "S", True)
                Font2 = New PdfSharp.Drawing.XFont("Calibri", 8, PdfSharp.Drawing.XFontStyle.Regular)

                Riga = Riga + 25
                Y1 = Riga
                gfx.DrawRectangle(Pen, 48, Riga - 12, 762, 15)


                ScriviStringa(gfx, page, "Anno", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(0), Riga, Pos(1) - Pos(0), "S")
                ScriviStringa(gfx, page, "Mese", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(1), Riga, Pos(2) - Pos(1), "S")
                ScriviStringa(gfx, page, "Commessa", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(2), Riga, Pos(3) - Pos(2), "S")
                ScriviStringa(gfx, page, "Incassi", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(3), Riga, Pos(4) - Pos(3), "D")
                ScriviStringa(gfx, page, "Pagamenti", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(4), Riga, Pos(5) - Pos(4), "D")
                ScriviStringa(gfx, page, "Saldo", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(5), Riga, Pos(6) - Pos(5), "D")
                ScriviStringa(gfx, page, "Azienda", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(6) + 2, Riga, Pos(7) - Pos(6), "S")
                ScriviStringa(gfx, page, "Documento", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(7), Riga, Pos(8) - Pos(7), "S")
                ScriviStringa(gfx, page, "Cliente", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(8), Riga, Pos(9) - Pos(8), "S")
                ScriviStringa(gfx, page, "Lordo", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(9), Riga, Pos(10) - Pos(9), "D")
                ScriviStringa(gfx, page, "TAG e Acconti", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(10), Riga, Pos(11) - Pos(10), "D")
                ScriviStringa(gfx, page, "Netto", Font2, PdfSharp.Drawing.XBrushes.Black, Pos(11), Riga, Pos(12) - Pos(11), "D")

                Primo = False

                Riga = Riga + 15
            End If

            ' Year and month are written only on the first row of each month, because AnnoFin and
            ' MeseFin are updated at the end of every row.
            If (Rs!AnnoFin <> AnnoFin) Or (Rs!MeseFin <> MeseFin) Then
                ScriviStringa(gfx, page, Rs!AnnoFin, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(0), Riga, Pos(1) - Pos(0), "S")
                ScriviStringa(gfx, page, Rs!MeseFin, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(1), Riga, Pos(2) - Pos(1), "S")
            End If

            ScriviStringa(gfx, page, Rs!Gruppo, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(2), Riga, Pos(3) - Pos(2), "S")
            ScriviStringa(gfx, page, Format(Rs!Incassi, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(3), Riga, Pos(4) - Pos(3), "D")
            ScriviStringa(gfx, page, Format(Rs!Pagamenti, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(4), Riga, Pos(5) - Pos(4), "D")
            If Rs!Saldo >= 0 Then
                ScriviStringa(gfx, page, Format(Rs!Saldo, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(5), Riga, Pos(6) - Pos(5), "D")
            Else
                ScriviStringa(gfx, page, Format(-(Rs!Saldo), "(#,##0)"), Font2, PdfSharp.Drawing.XBrushes.Red, Pos(5), Riga, Pos(6) - Pos(5), "D")
            End If
            ' The row's amounts go into both the month subtotal and the report total.
            Tots(0) = Tots(0) + Rs!Incassi
            Tots(1) = Tots(1) + Rs!Pagamenti
            Tots(2) = Tots(2) + Rs!Saldo

            TotTipo(0) = TotTipo(0) + Rs!Incassi
            TotTipo(1) = TotTipo(1) + Rs!Pagamenti
            TotTipo(2) = TotTipo(2) + Rs!Saldo

            ' This selects journal entries with Riga = 2 for the same year and month whose group
            ' code or job equals Gruppo. Quotes are doubled, and concatenating with "" turns a
            ' null Gruppo into an empty string.
            SQL = "Select Azienda, IdMov, DataBaseName from XX_Actual as A " &
            "Left Join AA_Aziende as B on A.Azienda = B.Codice " &
            "Left Join DorbeVan_Net.dbo.MA_Jobs as C on A.Commessa = C.Job " &
            "where Riga = 2 and AnnoFin = " & Rs!AnnoFin & " and MeseFin = " & Rs!MeseFin & " and (GroupCode = '" & Replace(Rs!Gruppo & "", "'", "''") & "' or Commessa = '" & Replace(Rs!Gruppo & "", "'", "''") & "')"

            Rp1.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            Do While Not Rp1.EOF

                If Not Rp1.EOF Then

                    q = (Rp1!IdMov)
                    ' An id equal to the previous one is skipped. Only consecutive repeats are
                    ' caught, and because IdMov persists, the first id of a group can be skipped
                    ' if it matches the last id of the previous group.
                    If q <> IdMov Then

                        Azienda = Rp1!Azienda
                        DbAzienda = Rp1!DataBaseName

                        ' The inner query sums taxable amounts per document and Offset, putting
                        ' Offset values starting with CA into Lordo and the rest into
                        ' TAG_E_Acconti. The outer query collapses this to one row per document,
                        ' with Netto as their sum. The company code is returned as a literal
                        ' column, and the database name is prefixed to every table.
                        SQL = "Select '" & Replace(Azienda, "'", "''") & "' as Azienda, DocNo, DocumentDate, ExternalCode, CompanyName, Sum(Lordo) as Lordo, Sum(TAG_E_Acconti) as TAG_E_Acconti, Sum(Lordo)+Sum(TAG_E_Acconti) as Netto, SaleDocId from(

            Select B.SaleDocId, B.DocNo, B.DocumentDate, D.ExternalCode, D.CompanyName, Case When Offset Like 'CA%' then Sum(TaxableAmount) else 0 End As Lordo, Case when Offset not like 'CA%' then Sum(TaxableAmount) else 0 End As TAG_E_Acconti  from " & DbAzienda & ".dbo.MA_PyblsRcvblsDetails as A 
            Left Join " & DbAzienda & ".dbo.MA_SaleDoc as B on A.PymtSchedId = B.PymtSchedId
            Left Join " & DbAzienda & ".dbo.MA_SaleDocDetail as C on B.SaleDocId = C.SaleDocId
            Left Join " & DbAzienda & ".dbo.MA_CustSupp as D on B.CustSuppType = D.CustSuppType And B.CustSupp = D.CustSupp


            where A.JournalEntryId = " & q & "
            Group By B.SaleDocId, OffSet, B.DocNo, B.DocumentDate, D.ExternalCode, D.CompanyName) as Tbl Group By DocNo, DocumentDate, ExternalCode, CompanyName, SaleDocId"

                        ' The multi-line literal carries line breaks and indentation tabs, and
                        ' these are turned into spaces so the command is sent as one line.
                        SQL = SQL.Replace(vbCrLf, " ")
                        SQL = SQL.Replace(vbTab, " ")


                        ' PrimoPagamento stays True until a document line is printed for this id,
                        ' and the spacing after the loop depends on it.
                        Dim PrimoPagamento As Boolean = True

                        Rp2.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                        Do While Not Rp2.EOF

                            ' Documents whose Netto is below 1, including zero and negative
                            ' values, are left out of the report.
                            If Rp2!Netto >= 1 Then

                                ' A document line that would not fit goes on a new page, as the job
                                ' rows do; the grid goes on there without the header.
                                If Riga + 40 > page.Height Then
                                    ' Y2 is set here because the new page has no group row yet. Y1
                                    ' moves to the new page top so the next box closes there.
                                    Y2 = Riga
                                    gfx.DrawRectangle(Pen, 48, Y1 - 12, 762, Riga - Y1 + 5)
                                    gfx.DrawLine(Pen, Pos(4), Y1 - 12, Pos(4), Y2 + 5)
                                    gfx.DrawLine(Pen, Pos(5), Y1 - 12, Pos(5), Y2 + 5)
                                    gfx.DrawLine(Pen, Pos(6), Y1 - 12, Pos(6), Y2 + 5)
                                    Riga = 30
                                    Y1 = Riga
                                    page = PDF_Document.AddPage()
                                    page.Orientation = PdfSharp.PageOrientation.Landscape
                                    page.Size = PdfSharp.PageSize.A4
                                    gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                                End If

                                ScriviStringa(gfx, page, Rp2!Azienda, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(6) + 2, Riga, Pos(7) - Pos(6), "S")

                                ' If the document's first detail line with a non-empty Offset
                                ' references another sale document, that referenced document is
                                ' shown as "SAL" with its number and date. Otherwise the document
                                ' itself is shown as "FT.".
                                If Not IsDBNull(Rp2!SaleDocId.Value) Then
                                    SQL = "Select A.DocNo, A.DocumentDate from " & DbAzienda & ".dbo.MA_Saledoc as A " &
                      "Left Join (Select Top 1 SaledocId, ReferenceDocumentId from " & DbAzienda & ".dbo.MA_SaledocDetail where SaleDocId = " & Val(Rp2!SaleDocId) & " and OffSet <> '') as B on A.SaleDocId = B.ReferenceDocumentId " &
                      "where B.SaleDocId =  " & Val(Rp2!SaleDocId)
                                    Rp.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                                    If Not Rp.EOF Then
                                        ScriviStringa(gfx, page, "SAL " & Rp!DocNo & " " & Rp!DocumentDate, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(7), Riga, Pos(8) - Pos(7), "S")
                                    Else
                                        ScriviStringa(gfx, page, "FT. " & Rp2!DocNo & " " & Rp2!DocumentDate, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(7), Riga, Pos(8) - Pos(7), "S")
                                    End If
                                    Rp.Close()

                                Else
                                    ScriviStringa(gfx, page, "FT. " & Rp2!DocNo & " " & Rp2!DocumentDate, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(7), Riga, Pos(8) - Pos(7), "S")
                                End If

                                ' The customer code cell is left blank when the code is null.
                                If Not IsDBNull(Rp2!ExternalCode.Value) Then ScriviStringa(gfx, page, Rp2!ExternalCode, Font2, PdfSharp.Drawing.XBrushes.Black, Pos(8), Riga, Pos(9) - Pos(8), "S")
                                ScriviStringa(gfx, page, Format(Rp2!Lordo, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(9), Riga, Pos(10) - Pos(9), "D")
                                ScriviStringa(gfx, page, Format(Rp2!TAG_E_Acconti, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(10), Riga, Pos(11) - Pos(10), "D")

                                ScriviStringa(gfx, page, Format(Rp2!Netto, "#,##0"), Font2, PdfSharp.Drawing.XBrushes.Black, Pos(11), Riga, Pos(12) - Pos(11), "D")

                                Riga = Riga + 10
                                PrimoPagamento = False

                            End If


                            Rp2.MoveNext()

                        Loop

                        ' Each printed document advances 10, and this takes one step back because
                        ' the shared advance below adds it again. For example, 3 documents give 30
                        ' - 10 + 10 = 30, while 0 documents give only the 10 below, so each id
                        ' occupies at least one line.
                        If Not PrimoPagamento Then Riga = Riga - 10

                        Rp2.Close()

                    End If

                End If

                ' This advance also runs for ids skipped as repeats, so each of them leaves an
                ' empty 10-point line.
                Riga = Riga + 10

                IdMov = q

                Rp1.MoveNext()


            Loop

            Rp1.Close()


            ' A light rule closes the group block, spanning from just left of the job column to
            ' the grid's right edge.
            gfx.DrawLine(PenLight, Pos(2) - 5, Riga + 2, 810, Riga + 2)


            ' Y2 records the group's last line so the column verticals stop there, and the next
            ' group starts 14 points lower.
            Y2 = Riga
            Riga = Riga + 14

            ' The current year and month are stored here, after the row is drawn, so the next row
            ' can detect a change.
            AnnoFin = Rs!AnnoFin
            MeseFin = Rs!MeseFin

            Rs.MoveNext()

        Loop
        Rs.Close()

        ' The last month never triggers the change test, so its subtotal is written after the
        ' loop. An empty recordset prints zeros here.
        Riga = Riga + 5
        ScriviStringa(gfx, page, Format(Tots(0), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(3), Riga, Pos(4) - Pos(3), "D")
        ScriviStringa(gfx, page, Format(Tots(1), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(4), Riga, Pos(5) - Pos(4), "D")
        If Tots(2) >= 0 Then
            ScriviStringa(gfx, page, Format(Tots(2), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(5), Riga, Pos(6) - Pos(5), "D")
        Else
            ScriviStringa(gfx, page, Format(-(Tots(2)), "(#,##0)"), Font, PdfSharp.Drawing.XBrushes.Red, Pos(5), Riga, Pos(6) - Pos(5), "D")
        End If

        Y2 = Riga
        Riga = Riga + 12

        ' This closes the grid on the final page, with the box taller than the verticals by the 12
        ' points added above.
        gfx.DrawRectangle(Pen, 48, Y1 - 12, 762, Riga - Y1 + 5)
        gfx.DrawLine(Pen, Pos(4), Y1 - 12, Pos(4), Y2 + 5)
        gfx.DrawLine(Pen, Pos(5), Y1 - 12, Pos(5), Y2 + 5)
        gfx.DrawLine(Pen, Pos(6), Y1 - 12, Pos(6), Y2 + 5)

        Riga = Riga + 10

        ' Report totals from TotTipo go below the grid, using the same column layout and red
        ' parentheses for a negative balance.
        ScriviStringa(gfx, page, Format(TotTipo(0), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(3), Riga, Pos(4) - Pos(3), "D")
        ScriviStringa(gfx, page, Format(TotTipo(1), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(4), Riga, Pos(5) - Pos(4), "D")

        If TotTipo(2) >= 0 Then
            ScriviStringa(gfx, page, Format(TotTipo(2), "#,##0"), Font, PdfSharp.Drawing.XBrushes.Black, Pos(5), Riga, Pos(6) - Pos(5), "D")
        Else
            ScriviStringa(gfx, page, Format(-(TotTipo(2)), "(#,##0)"), Font, PdfSharp.Drawing.XBrushes.Red, Pos(5), Riga, Pos(6) - Pos(5), "D")
        End If

        CreaPDF(PDF_Document)

        Cursor.Current = Cursors.Default

    End Sub


End Module
