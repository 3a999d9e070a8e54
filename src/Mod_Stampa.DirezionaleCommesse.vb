' Builds a landscape A3 PDF that compares two archived snapshots, chosen by two archive dates,
' category by category, for each reporting company and for their aggregate. It first sets the
' column headings and source tables from the day/month of each date. It then makes three passes:
' companies with SequenzaReport 1–10 on page one, 11–20 on page two, and an aggregate of all
' listed companies placed after page two's last company, which adds delta and percentage cells.
' Each pass runs one query per company, and every query returns the same Ordine-ordered category
' rows, so the columns line up. The company in slot 1 also draws the page header and the row
' labels. The running sums Totali (per category) and TotOrd (cumulative) drive the subtotals, the
' margin lines and net income, and the finished document goes to CreaPDF.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Partial Module Mod_Stampa

    ''' <summary>
    ''' Takes no arguments and reads all its input from the current state of Frm_ReportsBCo (the two
    ''' archive dates, month range, year, reclassification radio) and the header image on Frm_BCo,
    ''' so those must be filled in before it is called; it queries through Db.
    ''' </summary>
    Public Sub StampaConfrontoDirezionale_Commesse()
        Dim i As Integer
        Dim riga As Double
        Dim Pos As Integer
        Dim Rs As New ADODB.Recordset
        Dim Rs1 As New ADODB.Recordset
        Dim primavolta As Boolean = True
        Dim Aziende As Integer
        Dim sommariga As String
        Dim primacat As Boolean = True
        Dim query As String
        Dim DaImportare As Long
        Dim Testo As String
        Dim AppoggioMese As Integer
        Dim Appoggio As Double

        ' The wait cursor plus DoEvents lets the UI repaint before the long query and drawing
        ' work; the default cursor is set back at the end.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        ' These two 8-point fonts serve every cell: regular for row values, bold for subtotals,
        ' cumulative lines and percentages.
        Dim fontbloccosx As XFont = New XFont("Calibri", 8, XFontStyle.Regular)
        Dim fontbloccosxBold As XFont = New XFont("Calibri", 8, XFontStyle.Bold)
        Dim riempimento As XBrush

        Dim riga1 As Double

        ' Create a new PDF document
        Dim document As PdfDocument = New PdfDocument
        document.Info.Title = "Confronto direzionale per commesse"
        ' Page one is A3 landscape; page two is added with the same settings after the first pass,
        ' and xgr is then pointed at it.
        Dim pdfPage As PdfPage = document.AddPage
        pdfPage.Orientation = PageOrientation.Landscape
        pdfPage.Size = PageSize.A3
        Dim xgr As XGraphics = xgr.FromPdfPage(pdfPage)
        Dim Penna1 As New XPen(XColors.Black)
        Dim Penna2 As New XPen(XColors.Blue)
        ' Light grey fill for the header boxes, given as RGB components.
        Dim Grigiolo As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(&HF0, &HF0, &HF5))
        ' Totali holds the current company's running sums for the open category: index 0 is column
        ' 1 (query field Budget), 1 is column 2 (field Actual), 2 is their difference. TotOrd
        ' collects the closed category sums into cumulative figures. Only indexes 0 to 2 are used.
        Dim Totali(40) As Double
        Dim TotOrd(40) As Double
        Dim Conta As Integer = 10
        ' MesePrima becomes the 1-based column slot of the company being printed; slot 1 is also
        ' the one that draws the header and the row labels.
        Dim MesePrima As Integer = 1

        Aziende = 0

        Dim RifA As String
        Dim RifB As String
        ' Only the first five characters (day/month in dd/MM form) decide labels and source
        ' tables, so both date texts must be at least five characters long or Substring throws.
        RifA = Frm_ReportsBCo.ComboData1.Text.Substring(0, 5)
        RifB = Frm_ReportsBCo.ComboData2.Text.Substring(0, 5)


        ' These defaults are overwritten by the date rules below. For example, 01/01 vs 30/06
        ' gives Budget/Forecast, 31/12 vs 01/01 gives Actual/Budget, 30/06 vs 31/12 gives
        ' Forecast/Actual, and 30/06 vs 30/09 gives Fcs 30/06 / Fcs 30/09.
        Dim Azi1 As String = "Forecast"
        Dim Azi2 As String = "Budget"

        If RifA = "01/01" Then
            Azi1 = "Budget"
            Azi2 = "Forecast"
        End If

        If RifA = "31/12" Then
            Azi1 = "Actual"
            Azi2 = "Forecast"
            If RifB = "01/01" Then Azi2 = "Budget"
        End If


        ' This check runs after the RifA checks and resets both labels, so when date 2 is 31/12
        ' column 1 reads Forecast unless date 1 is 01/01; 01/01 vs 31/12 ends as Budget/Actual.
        If RifB = "31/12" Then
            Azi1 = "Forecast"
            Azi2 = "Actual"
            If RifA = "01/01" Then Azi1 = "Budget"
        End If

        ' Tab1 is the archive read for column 1: the static budget table when date 1 starts 01/01,
        ' the dynamic table otherwise. Tab2 is chosen the same way for column 2 from date 2.
        Dim Tab1 As String = "BCO_ArchivioBudgetDinamico"

        If Frm_ReportsBCo.ComboData1.Text.Substring(0, 5) = "01/01" Then
            Tab1 = "BCO_ArchivioBudget"

        End If

        Dim Tab2 As String = "BCO_ArchivioBudgetDinamico"

        If Frm_ReportsBCo.ComboData2.Text.Substring(0, 5) = "01/01" Then
            Tab2 = "BCO_ArchivioBudget"

        End If

        ' Only when neither date is 01/01 or 31/12 are both columns labelled as dated forecasts.
        If RifA <> "01/01" And RifB <> "01/01" And RifA <> "31/12" And RifB <> "31/12" Then
            Azi1 = "Fcs " & RifA
            Azi2 = "Fcs " & RifB

        End If

        Dim BudgetDinamicoDB As String = "Forecast"
        Dim ActualDB As String = "Actual"
        ' Testa holds the previous row's Liv0, and a change in it marks a category break. It is
        ' not cleared between companies, but primacat suppresses the break on each company's first
        ' row.
        Dim Testa As String = ""

        ' The user may edit the computed headings; whatever is returned is printed above every
        ' company column and the aggregate.
        Azi1 = InputBox("Titolo colonna 1", "Intestazione colonne", Azi1)
        Azi2 = InputBox("Titolo colonna 2", "Intestazione colonne", Azi2)

        Dim SQL As String = ""
        Dim Rs2 As New ADODB.Recordset
        ' Companies are paged ten per sheet by SequenzaReport: 1–10 first, then the range shifts
        ' by ten after the first pass.
        Dim aziendePartenza As Integer = 1
        Dim aziendeArrivo As Integer = 10
        Dim ListaAziende As String = "("

        'Costruzione lista aziende
        Rs2.Open("Select Codice from AA_Aziende where SequenzaReport >= 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        While Not Rs2.EOF
            ' Each code is quoted, with embedded apostrophes doubled. The closing 'XXX' entry ends
            ' the list without a trailing comma and keeps it non-empty when no company qualifies;
            ' codes A1 and B2 give ('A1', 'B2', 'XXX').
            ListaAziende = ListaAziende & "'" & Replace(Rs2.Fields("Codice").Value & "", "'", "''") & "', "
            Rs2.MoveNext()
        End While
        ListaAziende = ListaAziende & "'XXX')"
        Rs2.Close()

        ' NDB is the number of reporting companies. After pass 1 it is reduced by 10 and used to
        ' place the aggregate column after page two's last company.
        Rs2.Open("Select Count(*) as N from AA_Aziende where SequenzaReport >= 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim NDB As Object
        NDB = Rs2.Fields("N").Value
        Rs2.Close()


        ' Pass 1 prints companies 1–10 on page one, pass 2 companies 11–20 on page two, and pass 3
        ' the aggregate. Passes 2 and 3 use the same range, because it only shifts after pass 1.
        For q As Integer = 1 To 3
            If q <= 2 Then
                Rs2.Open("Select * from AA_Aziende where SequenzaReport >= " & aziendePartenza & " and SequenzaReport <= " & aziendeArrivo & " Order By SequenzaReport", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Else
                ' Top 1 makes the aggregate pass run its body once. The fetched company row only
                ' triggers it, since the pass-3 query filters by ListaAziende. When no company has
                ' a sequence in 11–20, no aggregate is printed.
                Rs2.Open("Select Top 1 * from AA_Aziende where SequenzaReport >= " & aziendePartenza & " and SequenzaReport <= " & aziendeArrivo & " Order By SequenzaReport", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            End If


            While Not Rs2.EOF

                ' Maps SequenzaReport to a slot on its page: 3 stays 3 and 13 becomes 3. Only a
                ' company whose sequence is 1 or 11 lands in slot 1.
                MesePrima = Rs2.Fields("SequenzaReport").Value
                If MesePrima > 10 Then MesePrima = MesePrima - 10

                ' In the per-company query, the inner UNION ALL sums ImportoBudget from Tab1 at
                ' date 1 into Budget and from Tab2 at date 2 into Actual, for the chosen month
                ' range, mapped through the reclassification table onto categories of
                ' BCO_ZAggregaCosti_Commesse. A job flag splits rows: Commessa GENER001 or empty
                ' gives '', anything else gives 'C', matched against Liv2. The outer query starts
                ' from every Scratch = 1 category and left joins the sums with ISNULL to 0. Every
                ' company therefore returns the same rows in Ordine order.
                If q <= 2 Then

                    ' -------------------- inizio modifica 20/01/2024
                    SQL = "SELECT
	Ordine,
	Liv0,
	Descri,
	Sum(Budget) AS Budget,
	Sum(Actual) AS Actual
FROM (Select A.Ordine, A.Liv0, A.Descri, ISNULL(TblGen.Budget, 0) as Budget, ISNULL(TblGen.Actual, 0) as Actual from BCO_ZAggregaCosti_Commesse as A Left Join (SELECT Ordine, Liv0, Descri, SUM ( Budget ) AS Budget, SUM ( Actual ) AS Actual, Job  from ("

                    SQL = SQL & "SELECT Azienda, C.Liv0, Ordine, C.Descri, SUM ( ImportoBudget ) AS Budget, 0 as Actual, CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN '' ELSE 'C' END AS Job  
FROM  " & Tab1 & " as A LEFT JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto  "

                    ' RadioButton2 picks which reclassification column links accounts to category
                    ' Liv1. The same choice is repeated in both halves of the union and in every
                    ' pass.
                    If Frm_ReportsBCo.RadioButton2.Checked Then
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.Riclassifica_GS_C = C.Liv1 "
                    Else
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.RiclAgg = C.Liv1 "
                    End If

                    ' CONVERT style 103 renders DataArchiviazione as dd/mm/yyyy, and that text
                    ' must equal the whole combo value for rows to match. CInt keeps the month
                    ' bounds numeric and throws on non-numeric text.
                    SQL = SQL & " and (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) = C.Liv2 
WHERE CONVERT ( VARCHAR, DataArchiviazione, 103 ) = '" & Frm_ReportsBCo.ComboData1.Text.Replace("'", "''") & "'  and MeseComp >= " & CInt(Frm_ReportsBCo.ComboBoxMeseInizio.Text) & " and MeseComp <= " & CInt(Frm_ReportsBCo.ComboBoxMeseFine.Text) & "  AND A.Azienda = '" & Replace(Rs2.Fields("Codice").Value & "", "'", "''") & "' Group By Azienda, C.Liv0, Ordine, C.Descri, (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) 
Union all                                   
Select Azienda, C.Liv0, Ordine, C.Descri, 0 as Budget, SUM ( ImportoBudget ) AS Actual, CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN '' ELSE 'C' END AS Job 
FROM " & Tab2 & " as A Left Join BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az And A.Pdc = B.Conto  "

                    If Frm_ReportsBCo.RadioButton2.Checked Then
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.Riclassifica_GS_C = C.Liv1 "
                    Else
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.RiclAgg = C.Liv1 "
                    End If

                    ' The second half has the same shape, but it reads Tab2 at date 2 and puts its
                    ' sum in Actual with 0 in Budget, so summing the union yields both columns per
                    ' category.
                    SQL = SQL & " and (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) = C.Liv2 
WHERE CONVERT ( VARCHAR, DataArchiviazione, 103 ) = '" & Frm_ReportsBCo.ComboData2.Text.Replace("'", "''") & "'  and MeseComp >= " & CInt(Frm_ReportsBCo.ComboBoxMeseInizio.Text) & " and MeseComp <= " & CInt(Frm_ReportsBCo.ComboBoxMeseFine.Text) & "  AND A.Azienda = '" & Replace(Rs2.Fields("Codice").Value & "", "'", "''") & "' Group By Azienda, C.Liv0, Ordine, C.Descri, (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END)  "
                    ' TblGen sums both halves per category and job flag. The join on Ordine and
                    ' Liv2 = Job puts each sum on its matching category row, and the outer GROUP
                    ' BY collapses the result to one row per Ordine, Liv0 and Descri.
                    SQL = SQL & ") as TblGen Group By Ordine, Liv0, Descri, Job)  as TblGen On A.Ordine = TblGen.Ordine and A.Liv2 = TblGen.Job where A.Scratch = 1 Group By A.Ordine, A.Liv0, A.Descri, Budget, Actual) as T Group By Ordine,
	Liv0,
	Descri 
ORDER BY
	Ordine"
                    ' -------------------- fine modifica 20/01/2024

                Else

                    ' The aggregate query is the same as the per-company one, except that
                    ' companies are filtered with IN ListaAziende, so all reporting companies are
                    ' summed together.
                    SQL = "SELECT
	Ordine,
	Liv0,
	Descri,
	Sum(Budget) AS Budget,
	Sum(Actual) AS Actual
FROM (Select A.Ordine, A.Liv0, A.Descri, ISNULL(TblGen.Budget, 0) as Budget, ISNULL(TblGen.Actual, 0) as Actual from BCO_ZAggregaCosti_Commesse as A Left Join (SELECT Ordine, Liv0, Descri, SUM ( Budget ) AS Budget, SUM ( Actual ) AS Actual, Job  from ("

                    SQL = SQL & "SELECT Azienda, C.Liv0, Ordine, C.Descri, SUM ( ImportoBudget ) AS Budget, 0 as Actual, CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN '' ELSE 'C' END AS Job  
FROM  " & Tab1 & " as A LEFT JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto "

                    If Frm_ReportsBCo.RadioButton2.Checked Then
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.Riclassifica_GS_C = C.Liv1 "
                    Else
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.RiclAgg = C.Liv1 "
                    End If

                    SQL = SQL & "  and (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) = C.Liv2 
WHERE CONVERT ( VARCHAR, DataArchiviazione, 103 ) = '" & Frm_ReportsBCo.ComboData1.Text.Replace("'", "''") & "'  and MeseComp >= " & CInt(Frm_ReportsBCo.ComboBoxMeseInizio.Text) & " and MeseComp <= " & CInt(Frm_ReportsBCo.ComboBoxMeseFine.Text) & "  AND Azienda in " & ListaAziende & " Group By Azienda, C.Liv0, Ordine, C.Descri, (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) 
Union all                                   
Select Azienda, C.Liv0, Ordine, C.Descri, 0 as Budget, SUM ( ImportoBudget ) AS Actual, CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN '' ELSE 'C' END AS Job 
FROM " & Tab2 & " as A Left Join BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az And A.Pdc = B.Conto "

                    If Frm_ReportsBCo.RadioButton2.Checked Then
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.Riclassifica_GS_C = C.Liv1 "
                    Else
                        SQL = SQL & "Left Join BCO_ZAggregaCosti_Commesse as C on B.RiclAgg = C.Liv1 "
                    End If

                    SQL = SQL & "  and (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END) = C.Liv2 
WHERE CONVERT ( VARCHAR, DataArchiviazione, 103 ) = '" & Frm_ReportsBCo.ComboData2.Text.Replace("'", "''") & "'  and MeseComp >= " & CInt(Frm_ReportsBCo.ComboBoxMeseInizio.Text) & " and MeseComp <= " & CInt(Frm_ReportsBCo.ComboBoxMeseFine.Text) & "  AND Azienda in " & ListaAziende & " Group By Azienda, C.Liv0, Ordine, C.Descri, (CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN'' ELSE 'C' END)  "

                    SQL = SQL & ") as TblGen Group By Ordine, Liv0, Descri, Job)  as TblGen On A.Ordine = TblGen.Ordine and A.Liv2 = TblGen.Job where A.Scratch = 1 Group By A.Ordine, A.Liv0, A.Descri, Budget, Actual ) as T Group By Ordine,
	Liv0,
	Descri 
ORDER BY
	Ordine"

                    ' Puts the aggregate in the slot right after page two's companies. With 14
                    ' companies NDB is 4 here, giving slot 5 at x = 190 + 4 * 100 = 590.
                    MesePrima = NDB + 1

                End If


                ' The SQL literals span several lines and contain tabs; both are turned into
                ' spaces so the command text is a single line.
                SQL = SQL.Replace(ControlChars.CrLf, " ")
                SQL = SQL.Replace(ControlChars.Tab, " ")
                Rs.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ' riga is the current y position in points, and 10 is the top margin for the
                ' header image.
                riga = 10
                primavolta = True
                sommariga = ""
                ' primavolta marks the first row (header drawing and y reset); primacat suppresses
                ' a category break until one row of this company has been printed.
                primacat = True

                Dim imp1 As Double
                Dim imp2 As Double
                Dim imp3 As Double

                Dim Appo(40) As Double


                primavolta = True

                While Not Rs.EOF

                    ' Only the company in slot 1 draws the page header, so a page with no
                    ' SequenzaReport of 1 or 11 gets no header and no row labels.
                    If primavolta And MesePrima = 1 Then


                        ' The image is drawn at 90% of its on-screen size, but riga advances by
                        ' the full height.
                        xgr.DrawImage(Frm_BCo.PictureBox2.Image, 30, riga, Frm_BCo.PictureBox2.Width * 0.9, Frm_BCo.PictureBox2.Height * 0.9)
                        riga = riga + Frm_BCo.PictureBox2.Height
                        Dim fontTitolo As XFont = New XFont("Calibri", 12, XFontStyle.Bold)
                        ScriviStringa(xgr, pdfPage, "REPORT DIREZIONALE (per commesse) HOLDING ESEMPIO YTD", fontTitolo, XBrushes.DarkBlue, 172, riga - 20, 400, "C", True, True, 1, 1, False)
                        Dim Mes As String = ""
                        Dim Mesenumero As String = Frm_ReportsBCo.ComboBoxMeseFine.Text
                        ' Mesenumero is text and is compared to numeric cases through VB
                        ' conversion; a value outside 1–12 leaves Mes empty.
                        Select Case Mesenumero
                            Case 1
                                Mes = "Gennaio"
                            Case 2
                                Mes = "Febbraio"
                            Case 3
                                Mes = "Marzo"
                            Case 4
                                Mes = "Aprile"
                            Case 5
                                Mes = "Maggio"
                            Case 6
                                Mes = "Giugno"
                            Case 7
                                Mes = "Luglio"
                            Case 8
                                Mes = "Agosto"
                            Case 9
                                Mes = "Settembre"
                            Case 10
                                Mes = "Ottobre"
                            Case 11
                                Mes = "Novembre"
                            Case 12
                                Mes = "Dicembre"

                        End Select

                        ScriviStringa(xgr, pdfPage, Mes, fontTitolo, XBrushes.DarkBlue, 580, riga - 20, 60, "C", True, True, 1, 1, False)
                        ScriviStringa(xgr, pdfPage, Frm_ReportsBCo.ComboAnnoBudget.Text, fontTitolo, XBrushes.DarkBlue, 650, riga - 20, 40, "C", True, True, 1, 1, False)

                        ' The left header box covers the label column (x 20 to 180). Company
                        ' blocks start at x 190 and step 100 per slot; each block is 90 wide, with
                        ' two 45-wide sub-columns headed Azi1 and Azi2.
                        xgr.DrawRectangle(Penna2, Grigiolo, 20, riga, 160, 35)
                        ScriviStringa(xgr, pdfPage, "SOCIETA'", fontbloccosx, XBrushes.DarkBlue, 140, riga + 10, 90, "L", False, False, 0, 1, False)
                        ScriviStringa(xgr, pdfPage, "DESCRIZIONE", fontbloccosx, XBrushes.DarkBlue, 30, riga + 30, 90, "L", False, False, 0, 1, False)

                        Pos = 0
                        ' Reads every company on this page so that all column headings are drawn
                        ' at once; the other companies' passes then draw only their values. Pos
                        ' ends up as the number of companies on the page.
                        Rs1.Open("Select * From AA_Aziende where SequenzaReport >= " & aziendePartenza & " and SequenzaReport <= " & aziendeArrivo & " order By SequenzaReport", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                        While Not Rs1.EOF
                            Pos = Pos + 1
                            xgr.DrawRectangle(Penna2, Grigiolo, 190 + ((Pos - 1) * 100), riga, 90, 35)
                            xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga + 20, 190 + ((Pos - 1) * 100) + (90), riga + 20)
                            Dim Scarto As Long = 190 + ((Pos - 1) * 100) + (90)

                            ScriviStringa(xgr, pdfPage, Rs1.Fields("RagSociale").Value, fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100), riga + 10, 92, "C", False, False, 0, 1, False)

                            ScriviStringa(xgr, pdfPage, Azi1, fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100), riga + 30, 45, "C", False, False, 0, 1, False)
                            ScriviStringa(xgr, pdfPage, Azi2, fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100) + 45, riga + 30, 45, "C", False, False, 0, 1, False)
                            Rs1.MoveNext()
                        End While
                        Rs1.Close()

                        ' Aziende counts the headers drawn. The second header belongs to page two,
                        ' so only that page gets the AGGREGATO heading, placed in the slot after
                        ' the last company (Pos + 1).
                        Aziende = Aziende + 1
                        If Aziende = 2 Then

                            Pos = Pos + 1
                            ' The aggregate heading box is 205 wide, starting 5 points left of the
                            ' slot, with four 50-wide captions. The values below use 45-wide cells
                            ' at offsets 0, 45, 90 and 135.
                            xgr.DrawRectangle(Penna2, Grigiolo, 190 + ((Pos - 1) * 100) - 5, riga, 205, 35)

                            xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100) - 5, riga + 20, 190 + ((Pos - 1) * 100) + 200, riga + 20)

                            ScriviStringa(xgr, pdfPage, "AGGREGATO", fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100), riga + 10, 200, "C", False, False, 0, 1, False)

                            ScriviStringa(xgr, pdfPage, Azi1, fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100), riga + 30, 50, "C", False, False, 0, 1, False)
                            ScriviStringa(xgr, pdfPage, Azi2, fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100) + 50, riga + 30, 50, "C", False, False, 0, 1, False)
                            ScriviStringa(xgr, pdfPage, "DELTA", fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100) + 100, riga + 30, 50, "C", False, False, 0, 1, False)
                            ScriviStringa(xgr, pdfPage, "%", fontbloccosx, XBrushes.DarkBlue, 190 + ((Pos - 1) * 100) + 150, riga + 30, 50, "C", False, False, 0, 1, False)

                        End If

                    End If

                    ' Every company's rows start at y 110 whatever the header height, which keeps
                    ' rows from different queries aligned; the header has to fit above 110.
                    If primavolta Then
                        primavolta = False
                        riga = 110
                    End If


                    ' Maps the previous row's Liv0 to the label used by the subtotal and the
                    ' margin lines. A code not listed keeps the previous label.
                    Select Case Testa
                        Case "A01"
                            sommariga = "RICAVI"
                        Case "A2"
                            sommariga = "COSTI VARIABILI"
                        Case "B1"
                            sommariga = "RICAVI"
                        Case "B2"
                            sommariga = "COSTI FISSI"
                        Case "C1"
                            sommariga = "AMMORTAMENTI E GEST.STRAORD."
                        Case "C2"
                            sommariga = "GESTIONE FINANZIARIA"
                        Case "C3"
                            sommariga = "IMPOSTE"
                    End Select

                    ' Each row is placed 9 points below the previous one.
                    riga = riga + 9


                    ' A category break is a change in Liv0 after at least one printed row. Only
                    ' slot 1 writes the label, 5 points lower, and riga is then restored.
                    If Testa <> Rs.Fields("Liv0").Value And Not primacat Then
                        If MesePrima = 1 Then
                            riga = riga + 5
                            ScriviStringa(xgr, pdfPage, "TOTALE " & sommariga, fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                            riga = riga - 5
                        End If

                    End If


                    If Testa <> Rs.Fields("Liv0").Value And Not primacat Then


                        ' Draws a double rule under the category's rows across the two value cells
                        ' (90 wide). The aggregate pass adds a 135-wide pair that also covers the
                        ' delta cell.
                        xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 5, 190 + ((Pos - 1) * 100) + (90), riga - 5)
                        xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 4, 190 + ((Pos - 1) * 100) + (90), riga - 4)
                        riga = riga + 5


                        ' A negative amount is printed in red as its absolute value in
                        ' parentheses, and the format rounds to whole units; -1234.4 prints as
                        ' (1,234).
                        If Totali(0) >= 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Totali(0), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(xgr, pdfPage, Format(-Totali(0), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                        End If

                        If Totali(1) >= 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Totali(1), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(xgr, pdfPage, Format(-Totali(1), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                        End If

                        If q = 3 Then

                            riga = riga - 5

                            xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 5, 190 + ((Pos - 1) * 100) + (135), riga - 5)
                            xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 4, 190 + ((Pos - 1) * 100) + (135), riga - 4)
                            riga = riga + 5

                            If Totali(2) >= 0 Then
                                ScriviStringa(xgr, pdfPage, Format(Totali(2), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(xgr, pdfPage, Format(-Totali(2), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                            End If

                            ' The percentage is |column 2 − column 1| / column 1, so 200 and 150
                            ' give 25.0%. Both branches yield the same unsigned value, and nothing
                            ' is printed when column 1 is 0.
                            If Totali(1) - Totali(0) >= 0 Then
                                If Totali(0) <> 0 Then
                                    ScriviStringa(xgr, pdfPage, Format(Math.Abs((Totali(1) - Totali(0)) / Totali(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                                End If
                            Else
                                If Totali(0) <> 0 Then
                                    ScriviStringa(xgr, pdfPage, Format(Math.Abs((-Totali(1) + Totali(0)) / Totali(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)

                                End If
                            End If


                        End If

                        ' Category sums roll into TotOrd, which then holds the cumulative result
                        ' from the first category up to this break; Totali restarts for the next
                        ' category.
                        TotOrd(0) += Totali(0)
                        TotOrd(1) += Totali(1)
                        TotOrd(2) += Totali(2)

                        Totali(0) = 0
                        Totali(1) = 0
                        Totali(2) = 0

                        riga = riga + 10
                        ' After the variable-cost, fixed-cost, depreciation and financial
                        ' categories, slot 1 labels the cumulative line with the matching margin
                        ' name.
                        If MesePrima = 1 Then
                            If sommariga = "COSTI VARIABILI" Then
                                ScriviStringa(xgr, pdfPage, "--- MARGINE CONTRIBUZIONE ---", fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                            End If
                            If sommariga = "COSTI FISSI" Then
                                ScriviStringa(xgr, pdfPage, "--- EBITDA ---", fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                            End If
                            If sommariga = "AMMORTAMENTI E GEST.STRAORD." Then
                                ScriviStringa(xgr, pdfPage, "--- EBIT ---", fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                            End If
                            If sommariga = "GESTIONE FINANZIARIA" Then
                                ScriviStringa(xgr, pdfPage, "--- EBT ---", fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                            End If


                        End If


                        ' The cumulative line is skipped after revenues, where it would repeat the
                        ' subtotal. For example, a revenue subtotal of 1000 followed by a category
                        ' subtotal of -600 prints a cumulative 400.
                        If sommariga <> "RICAVI" Then

                            If TotOrd(0) >= 0 Then
                                ScriviStringa(xgr, pdfPage, Format(TotOrd(0), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(xgr, pdfPage, Format(-TotOrd(0), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                            End If

                            If TotOrd(1) >= 0 Then
                                ScriviStringa(xgr, pdfPage, Format(TotOrd(1), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(xgr, pdfPage, Format(-TotOrd(1), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                            End If

                            If q = 3 Then
                                If TotOrd(2) >= 0 Then
                                    ScriviStringa(xgr, pdfPage, Format(TotOrd(2), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(xgr, pdfPage, Format(-TotOrd(2), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                                End If
                                If TotOrd(1) - TotOrd(0) >= 0 Then
                                    If TotOrd(0) <> 0 Then
                                        ScriviStringa(xgr, pdfPage, Format(Math.Abs((TotOrd(1) - TotOrd(0)) / TotOrd(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                                    End If
                                Else
                                    If TotOrd(0) <> 0 Then
                                        ScriviStringa(xgr, pdfPage, Format(Math.Abs((-TotOrd(1) + TotOrd(0)) / TotOrd(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)

                                    End If
                                End If


                            End If


                            ' Leaves room below the cumulative line before the next category's
                            ' first row.
                            riga = riga + 11

                        End If
                    End If

                    ' Only slot 1 writes the row description; the other slots rely on their rows
                    ' coming in the same Ordine order at the same y.
                    If MesePrima = 1 Then ScriviStringa(xgr, pdfPage, Rs.Fields("Descri").Value, fontbloccosx, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)

                    ' Pos is overwritten with this company's slot, so every cell and rule below
                    ' lands in its column block.
                    Pos = MesePrima

                    If Rs.Fields("Budget").Value >= 0 Then
                        ScriviStringa(xgr, pdfPage, Format(Rs.Fields("Budget").Value, "#,##0"), fontbloccosx, XBrushes.Black, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(xgr, pdfPage, Format(-Rs.Fields("Budget").Value, "(#,##0)"), fontbloccosx, XBrushes.Red, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                    End If

                    If Rs.Fields("Actual").Value >= 0 Then
                        ScriviStringa(xgr, pdfPage, Format(Rs.Fields("Actual").Value, "#,##0"), fontbloccosx, XBrushes.Black, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(xgr, pdfPage, Format(-Rs.Fields("Actual").Value, "(#,##0)"), fontbloccosx, XBrushes.Red, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                    End If

                    ' Row amounts feed the open category's sums for columns 1 and 2.
                    Totali(0) += Rs.Fields("Budget").Value
                    Totali(1) += Rs.Fields("Actual").Value

                    ' Delta and percentage cells exist only in the aggregate pass. Delta is column
                    ' 1 − column 2, so 200 and 150 give 50 in black, and 150 and 200 give (50) in
                    ' red.
                    If q = 3 Then
                        If Rs.Fields("Budget").Value - Rs.Fields("Actual").Value >= 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Rs.Fields("Budget").Value - Rs.Fields("Actual").Value, "#,##0"), fontbloccosx, XBrushes.Black, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(xgr, pdfPage, Format(-Rs.Fields("Budget").Value + Rs.Fields("Actual").Value, "(#,##0)"), fontbloccosx, XBrushes.Red, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)

                        End If
                        ' Totali(2) sums the row deltas, so a category's delta subtotal equals
                        ' Totali(0) − Totali(1).
                        Totali(2) += Rs.Fields("Budget").Value - Rs.Fields("Actual").Value


                        ' The row percentage follows the subtotal rule, is left blank when column
                        ' 1 is 0, and uses the bold font unlike the row's other cells.
                        If Rs.Fields("Actual").Value - Rs.Fields("Budget").Value >= 0 Then
                            If Rs.Fields("Budget").Value <> 0 Then
                                ScriviStringa(xgr, pdfPage, Format(Math.Abs((Rs.Fields("Actual").Value - Rs.Fields("Budget").Value) / Rs.Fields("Budget").Value), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                            End If
                        Else
                            If Rs.Fields("Budget").Value <> 0 Then
                                ScriviStringa(xgr, pdfPage, Format(Math.Abs((-Rs.Fields("Actual").Value + Rs.Fields("Budget").Value) / Rs.Fields("Budget").Value), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                            End If
                        End If

                    End If



                    ' Remembered for the next row's break test; clearing primacat makes later Liv0
                    ' changes count as breaks.
                    Testa = Rs.Fields("Liv0").Value
                    primacat = False

                    Rs.MoveNext()

                End While

                ' After the last row, the final category is closed the same way as a break: its
                ' subtotal is always drawn and then added to TotOrd for the net income line.
                riga = riga + 9
                ' The rule width follows the pass: 135 in the aggregate pass to cover the delta
                ' cell, 90 otherwise.
                xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 5, 190 + ((Pos - 1) * 100) + If(q = 3, 135, 90), riga - 5)
                xgr.DrawLine(Penna2, 190 + ((Pos - 1) * 100), riga - 4, 190 + ((Pos - 1) * 100) + If(q = 3, 135, 90), riga - 4)

                If MesePrima = 1 Then

                    ' Testa now holds the last row's Liv0, so this picks the label for the final
                    ' category.
                    Select Case Testa
                        Case "A01"
                            sommariga = "RICAVI"
                        Case "A2"
                            sommariga = "COSTI VARIABILI"
                        Case "B1"
                            sommariga = "RICAVI"
                        Case "B2"
                            sommariga = "COSTI FISSI"
                        Case "C1"
                            sommariga = "AMMORTAMENTI E GEST.STRAORD."
                        Case "C2"
                            sommariga = "GESTIONE FINANZIARIA"
                        Case "C3"
                            sommariga = "IMPOSTE"
                    End Select
                    riga = riga + 5
                    ScriviStringa(xgr, pdfPage, "TOTALE " & sommariga, fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                    riga = riga - 5


                End If

                riga = riga + 5

                If Totali(0) >= 0 Then
                    ScriviStringa(xgr, pdfPage, Format(Totali(0), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(xgr, pdfPage, Format(-Totali(0), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100), riga, 45, "D", False, False, 0, 1, False)
                End If

                If Totali(1) >= 0 Then
                    ScriviStringa(xgr, pdfPage, Format(Totali(1), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(xgr, pdfPage, Format(-Totali(1), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", False, False, 0, 1, False)
                End If

                If q = 3 Then

                    If Totali(2) >= 0 Then
                        ScriviStringa(xgr, pdfPage, Format(Totali(2), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(xgr, pdfPage, Format(-Totali(2), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                    End If

                    If Totali(1) - Totali(0) >= 0 Then
                        If Totali(0) <> 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Math.Abs((Totali(1) - Totali(0)) / Totali(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)

                        End If
                    Else
                        If Totali(0) <> 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Math.Abs((-Totali(1) + Totali(0)) / Totali(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)

                        End If

                    End If

                End If

                TotOrd(0) += Totali(0)
                TotOrd(1) += Totali(1)
                TotOrd(2) += Totali(2)

                ' Net income is TotOrd after all categories, which is the sum of every row in the
                ' column.
                riga = riga + 14

                If MesePrima = 1 Then
                    ScriviStringa(xgr, pdfPage, "--- NET INCOME ---", fontbloccosxBold, XBrushes.Black, 25, riga, 100, "S", False, False, 0, 1, False)
                End If

                ' The net-income amounts pass different trailing arguments to ScriviStringa than
                ' other cells; the aggregate delta and percentage below use the usual ones.
                If TotOrd(0) >= 0 Then
                    ScriviStringa(xgr, pdfPage, Format(TotOrd(0), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100), riga, 45, "D", True, False, 0, 0.2, False)
                Else
                    ScriviStringa(xgr, pdfPage, Format(-TotOrd(0), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100), riga, 45, "D", True, False, 0, 0.2, False)
                End If

                If TotOrd(1) >= 0 Then
                    ScriviStringa(xgr, pdfPage, Format(TotOrd(1), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", True, False, 0, 0.2, False)
                Else
                    ScriviStringa(xgr, pdfPage, Format(-TotOrd(1), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 45, riga, 45, "D", True, False, 0, 0.2, False)
                End If

                If q = 3 Then

                    If TotOrd(2) >= 0 Then
                        ScriviStringa(xgr, pdfPage, Format(TotOrd(2), "#,##0"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(xgr, pdfPage, Format(-TotOrd(2), "(#,##0)"), fontbloccosxBold, XBrushes.Red, 190 + ((Pos - 1) * 100) + 90, riga, 45, "D", False, False, 0, 1, False)
                    End If

                    If TotOrd(1) - TotOrd(0) >= 0 Then
                        If TotOrd(0) <> 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Math.Abs((TotOrd(1) - TotOrd(0)) / TotOrd(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                        End If
                    Else
                        If TotOrd(0) <> 0 Then
                            ScriviStringa(xgr, pdfPage, Format(Math.Abs((-TotOrd(1) + TotOrd(0)) / TotOrd(0)), "#,##0.0%"), fontbloccosxBold, XBrushes.Black, 190 + ((Pos - 1) * 100) + 135, riga, 45, "D", False, False, 0, 1, False)
                        End If
                    End If

                End If
                ' Resets the accumulators and flags so that the next company's column starts from
                ' zero, with sommariga preset to RICAVI.
                TotOrd(0) = 0
                TotOrd(1) = 0
                TotOrd(2) = 0
                Totali(0) = 0
                Totali(1) = 0
                Totali(2) = 0
                primacat = True
                sommariga = "RICAVI"
                ' Rs is closed here because the same Recordset object is reopened for the next
                ' company.
                Rs.Close()
                Rs2.MoveNext()
            End While
            Rs2.Close()


            ' After pass 1 only: add page two, shift the range to 11–20, and reduce NDB so it
            ' counts the companies beyond the first ten. Passes 2 and 3 both draw on this page.
            If q = 1 Then

                pdfPage = document.AddPage
                pdfPage.Orientation = PageOrientation.Landscape
                pdfPage.Size = PageSize.A3
                xgr = xgr.FromPdfPage(pdfPage)

                aziendePartenza += 10
                aziendeArrivo += 10
                NDB = NDB - 10


            End If

        Next

        CreaPDF(document)

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


End Module
