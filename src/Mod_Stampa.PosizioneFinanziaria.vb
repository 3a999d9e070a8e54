' Builds a landscape A4 PDF report of net financial position for the company chosen in
' Frm_ReportsBCo, setting amounts at the date typed in TextBox1 against the previous year-end
' column. StampaPosizioneFinanziariaNetta walks twelve fixed report items in order. For each item
' it runs a summary query (Sql1) and, when detail is requested, a per-account or per-counterparty
' query (Sql2) against the database named by NDataBase, over the connection Db. Item amounts are
' added into the Dare array, and the subtotal rows D, I, J, N and O printed after certain items
' read from it, so item order and these sums depend on each other. When less than 50 points would
' remain at the bottom, the page gets its footer and a new page starts with the same header, and
' the finished document goes to CreaPDF.
Imports System.Data.OleDb
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing.Layout

Partial Module Mod_Stampa

    ''' <summary>
    ''' StampaDettaglio adds, under each item row, one line per account or counterparty with its two
    ''' amounts, and decides whether Sql2 is run at all.
    ''' </summary>
    Public Sub StampaPosizioneFinanziariaNetta(ByVal StampaDettaglio As Boolean)

        ' Rs is reused in turn for each item's Sql1 and Sql2, and each must be closed before the
        ' next Open; Rs1 serves only the company-name lookup in the header.
        Dim Rs As New ADODB.Recordset
        Dim Rs1 As New ADODB.Recordset

        Dim NoIntestazione As Boolean = True
        Dim Pagina As Integer
        Dim Raggruppamento As String
        Dim PrimaStampa As Boolean = True
        Dim TotMese(0 To 20) As Double
        Dim TotMeseC(0 To 20) As Double
        Dim TotAnno(0 To 20) As Double


        ' DoEvents lets the wait cursor appear before the queries block the UI thread.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Application.DoEvents()

        Dim Sql1 As String
        Dim Sql2 As String

        Dim Fnt9 As XFont = New XFont("Calibri", 10, XFontStyle.Regular)
        Dim Fnt10 As XFont = New XFont("Calibri", 10, XFontStyle.Bold)
        Dim Fnt11 As XFont = New XFont("Calibri", 10, XFontStyle.Bold)
        Dim Fnt100 As XFont = New XFont("Calibri", 8, XFontStyle.Regular)

        ' X positions in points: 50 item letter, 70 description (300 wide), 370 current amount,
        ' 470 prior year-end, 570 change, 670 percent, 770 right edge of rules and bands.
        Dim Colonna(0 To 100) As Double
        Colonna(0) = 50
        Colonna(1) = Colonna(0) + 20
        Colonna(2) = Colonna(1) + 300
        Colonna(3) = Colonna(2) + 100
        Colonna(4) = Colonna(3) + 100
        Colonna(5) = Colonna(4) + 100
        Colonna(6) = Colonna(5) + 100

        Dim riga As Double

        Dim MyDoc As PdfDocument = New PdfDocument
        MyDoc.Info.Title = "Posizione finanziaria netta"
        Dim MyPage As PdfPage = MyDoc.AddPage()

        MyPage.Orientation = PdfSharp.PageOrientation.Landscape
        MyPage.Size = PdfSharp.PageSize.A4

        ' gfx draws only on this page; every page break replaces both MyPage and gfx, so later
        ' drawing must use the replaced pair.
        Dim gfx As XGraphics = XGraphics.FromPdfPage(MyPage)

        Dim penNero As New XPen(XColors.Black)
        Dim penBluSottile As New XPen(XColors.Blue, 0.2)
        Dim penBlu As New XPen(XColors.Blue)

        ' The TextBox1 text must convert to a date; its year drives every query filter and the
        ' prior-year column heading.
        Dim AnnoCorrente As Integer = Year(Frm_ReportsBCo.TextBox1.Text)

        riga = 20
        Pagina = 0
        NoIntestazione = True
        Raggruppamento = ""
        PrimaStampa = True

        ' The logo is drawn at half the PictureBox size, and the header later moves riga down by
        ' that same half height plus 10 so the title clears it.
        gfx.DrawImage(PrintForm.PictureBox8.Image, 50, riga, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
        riga = 40

        ' The company code is the first two characters of the ComboBox1 text, with single quotes
        ' doubled for the SQL literal; a shorter text makes Substring throw.
        Rs1.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ScriviStringa(gfx, MyPage, "Società:", Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "S", False, False, 0, 1, False)
        riga = riga + 14

        ' Reads RagSociale from the current row, so the header expects AA_Aziende to hold a row
        ' for the code.
        ScriviStringa(gfx, MyPage, Rs1!RagSociale, Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "C", True, True, 0, 1, False)
        Rs1.Close()
        riga = riga + PrintForm.PictureBox8.Height * 0.5 + 10

        ScriviStringa(gfx, MyPage, "POSIZIONE FINANZIARIA NETTA", Fnt11, XBrushes.DarkBlue, Colonna(0), riga, Colonna(2) - Colonna(0), "C", True, True, 1, 1, False)

        ScriviStringa(gfx, MyPage, Frm_ReportsBCo.TextBox1.Text, Fnt11, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "C", True, True, 1, 1, False)
        ' The comparison column is headed with the last day of the year before AnnoCorrente,
        ' matching the prior-year filter of the queries.
        ScriviStringa(gfx, MyPage, "31/12/" & (AnnoCorrente - 1), Fnt11, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3), "C", True, True, 1, 1, False)

        ScriviStringa(gfx, MyPage, "Variazione (importo)", Fnt11, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4), "C", True, True, 1, 1, False)
        ScriviStringa(gfx, MyPage, "Variazione (%)", Fnt11, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5), "C", True, True, 1, 1, False)
        riga = riga + 15


        NoIntestazione = False
        ' Pagina is 1 once the first header is drawn, so the first footer reads "Pagina 1".
        Pagina = Pagina + 1

        Dim k As Integer
        Dim Voce As String = ""
        Dim Conto As String = ""
        ' Dare(0) and Dare(1) sum the current group for the current and prior columns; Dare(2) and
        ' Dare(3) carry D, then E, then I, so that they hold J.
        Dim Dare(0 To 3) As Double
        Dim Mese As String = ""
        Dim MeseC As String = ""
        Dim ImportoAC As Double
        Dim Importo As Double

        ' Each k is one item, and the subtotal blocks below are tied to k = 3, 8, 9 and 12, so
        ' adding or reordering items shifts every subtotal.
        For k = 1 To 12

            ' This check runs before each item row, so an item row never starts below the 50-point
            ' margin.
            If riga + 50 > MyPage.Height Then NuovaPaginaPFN(MyDoc, MyPage, gfx, riga, Pagina, Fnt9, Fnt11, Colonna, AnnoCorrente)

            Select Case k
                Case 1
                    Voce = "A"
                    Conto = "Cassa"
                Case 2
                    Voce = "B"
                    Conto = "Altre disponibilità liquide (conti correnti bancari e postali)"
                Case 3
                    Voce = "C"
                    Conto = "Titoli detenuti per la negoziazione"
                Case 4
                    Voce = "E"
                    Conto = "Crediti finanziari correnti"
                Case 5
                    Voce = "CC"
                    Conto = "INTERCOMPANY"

                Case 6
                    Voce = "F"
                    Conto = "Debiti bancari correnti"
                Case 7
                    Voce = "G"
                    Conto = "Parte corrente dell'indebitamento non corrente"
                    ' Mese and MeseC persist across later iterations but are read only in the k =
                    ' 7 and k = 10 branch: at k = 7 with AnnoCorrente Y, Importo takes
                    ' installments due in year Y and ImportoAC those due in Y+1.
                    Mese = "= " & AnnoCorrente
                    MeseC = "= " & AnnoCorrente + 1
                Case 8
                    Voce = "H"
                    Conto = "Altri debiti finanziari correnti"

                Case 9
                    Voce = "CC2"
                    Conto = "INTERCOMPANY"

                Case 10
                    Voce = "K"
                    Conto = "Debiti bancari non correnti"
                    ' At k = 10 the filters become strictly greater than Y and strictly greater
                    ' than Y+1, so these instalments never overlap the k = 7 ones in the same
                    ' column.
                    Mese = "> " & AnnoCorrente
                    MeseC = "> " & AnnoCorrente + 1

                Case 11
                    Voce = "L"
                    Conto = "Obbligazioni emesse"
                Case 12
                    Voce = "M"
                    Conto = "Altri debiti non correnti"
            End Select


            ' Items G and K are read from the payment schedule, not from the general ledger like
            ' the others.
            If k = 7 Or k = 10 Then

                ' Two aggregated selects each fill one column with the other set to 0, and the
                ' outer Sum merges them into one row. Rows with DebitCreditSign 4980737 count
                ' negative, and Decimal(10,0) rounds to whole units. Only rows with CustSuppType
                ' 3211265, CustSupp starting with MU, InstallmentType 5505024 and Payment other
                ' than BLOCCO are counted.
                Sql1 = "Select Sum(Importo) as Importo, Sum(ImportoAC) as ImportoAC from (" & vbCrLf & vbCrLf &
                "Select Cast(SUM ( CASE WHEN DebitCreditSign = 4980737 " &
                "THEN - Amount ELSE Amount END ) as Decimal(10,0)) AS Importo, 0 as ImportoAC " &
                " FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A " &
                "left Join " & NDataBase & ".dbo.Ma_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId " &
                "WHERE  " &
                "A.CustSuppType = 3211265   AND " &
                "A.CustSupp LIKE 'MU%'   AND " &
                "YEAR ( InstallmentDate ) " & Mese & "  " &
                " AND InstallmentType = 5505024 and Payment <> 'BLOCCO' " & vbCrLf & vbCrLf &
                "Union all" & vbCrLf &
                "Select 0 as Importo, Cast(SUM ( CASE WHEN DebitCreditSign = 4980737 " &
                "THEN - Amount ELSE Amount END ) as Decimal(10,0)) AS ImportoAC " &
                " FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A " &
                "left Join " & NDataBase & ".dbo.Ma_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId " &
                "WHERE  " &
                "A.CustSuppType = 3211265   AND " &
                "A.CustSupp LIKE 'MU%'   AND " &
                "YEAR ( InstallmentDate ) " & MeseC & "  " &
                " AND InstallmentType = 5505024 and Payment <> 'BLOCCO') as Tbl"

                ' Per-counterparty detail, with names taken from the fixed DorbeVan_Net database
                ' rather than NDataBase. There is no ORDER BY, so detail row order is up to the
                ' server.
                Sql2 = "SELECT Tbl.CustSupp as Account, CompanyName as Description, Sum(ImportoAC) as A, Sum(Importo) as B from (" & vbCrLf & vbCrLf &
                "Select A.CustSupp, Cast(SUM ( CASE WHEN DebitCreditSign = 4980737 " &
                "THEN - Amount ELSE Amount END ) as Decimal(10,0)) AS Importo, 0 as ImportoAC " &
                " FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A " &
                "left Join " & NDataBase & ".dbo.Ma_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId " &
                "WHERE  " &
                "A.CustSuppType = 3211265   AND " &
                "A.CustSupp LIKE 'MU%'   AND " &
                "YEAR ( InstallmentDate ) " & Mese & "  " &
                " AND InstallmentType = 5505024 and Payment <> 'BLOCCO' Group By A.CustSupp " & vbCrLf & vbCrLf &
                "Union all" & vbCrLf &
                "Select A.CustSupp, 0 as Importo, Cast(SUM ( CASE WHEN DebitCreditSign = 4980737 " &
                "THEN - Amount ELSE Amount END ) as Decimal(10,0)) AS ImportoAC " &
                " FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A " &
                "left Join " & NDataBase & ".dbo.Ma_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId " &
                "WHERE  " &
                "A.CustSuppType = 3211265   AND " &
                "A.CustSupp LIKE 'MU%'   AND " &
                "YEAR ( InstallmentDate ) " & MeseC & "  " &
                " AND InstallmentType = 5505024 and Payment <> 'BLOCCO' Group By A.CustSupp) as Tbl " & vbCrLf &
                "Left Join DorbeVan_Net.dbo.Ma_CustSupp as B on Tbl.CustSupp = B.CustSupp and B.CustSuppType = 3211265 " &
                "GROUP BY Tbl.CustSupp, CompanyName"

            Else
                ' The first two parts take ledger entries of AnnoCorrente - 1 into B (prior
                ' column), and the last two take entries of AnnoCorrente up to the TextBox1 date
                ' into A (current column). Each account joins this item through RigaDare when its
                ' balance is positive and through RigaAvere when it is negative. Entries with
                ' DebitCreditSign 4980736 count positive, others negative. Entries with AccRsn BIC
                ' are left out, and the outer casts round to whole units.
                Sql1 = "Select Cast(Sum(A) as Decimal (10,0)) as ImportoAC, Cast(Sum(B) as Decimal (10,0)) as Importo " & vbCrLf &
                "from (" & vbCrLf &
                "Select Account, RigaDare as Riga, 0 as A, " &
                "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As B " &
                "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                "where Year(AccrualDate) = " & AnnoCorrente - 1 &
                " and AccRsn <> 'BIC' and RigaDare = '" & Voce & "' Group By Account, RigaDare" &
                " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) > 0" & vbCrLf &
                "Union all" & vbCrLf &
                "Select Account, RigaAvere as Riga, 0 as A, " &
                "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As B " &
                "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                "where Year(AccrualDate) = " & AnnoCorrente - 1 &
                " and AccRsn <> 'BIC' and RigaAvere = '" & Voce & "' Group By Account, RigaAvere" &
                " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) < 0" & vbCrLf &
                "Union all" & vbCrLf &
                "Select Account, RigaDare as Riga, " &
                "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As A, " &
                "0 as B " &
                "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                "where Year(AccrualDate) = " & AnnoCorrente &
                " and AccrualDate <= " & DataXSql(Frm_ReportsBCo.TextBox1.Text) &
                " and AccRsn <> 'BIC' and RigaDare = '" & Voce & "' Group By Account, RigaDare" &
                " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) > 0" & vbCrLf &
                "Union all" & vbCrLf &
                "Select Account, RigaDare as Riga, " &
                "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As A, " &
                "0 as B " &
                "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                "where Year(AccrualDate) = " & AnnoCorrente &
                " and AccrualDate <= " & DataXSql(Frm_ReportsBCo.TextBox1.Text) &
                " and AccRsn <> 'BIC' and RigaAvere = '" & Voce & "' Group By Account, RigaDare" &
                " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) < 0" & vbCrLf &
                ") as Tbl "

                ' Same four-part union as Sql1, but kept per account, with Description from
                ' MA_ChartOfAccounts and rows ordered by account; the amounts are not rounded
                ' here, so detail prints two decimals.
                Sql2 = "Select Tbl.Account, Description, Sum(A) as A, Sum(B) as B from (" & vbCrLf & vbCrLf &
                "Select Account, RigaDare as Riga, 0 as A, " &
                "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As B " &
                "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
               "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
               "where Year(AccrualDate) = " & AnnoCorrente - 1 &
                    " and AccRsn <> 'BIC'  and RigaDare = '" & Voce & "' Group By Account, RigaDare" &
                    " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) > 0" & vbCrLf &
                    "Union all" & vbCrLf &
                    "Select Account, RigaAvere as Riga, 0 as A, " &
                    "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As B " &
                    "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                    "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                    "where Year(AccrualDate) = " & AnnoCorrente - 1 &
                    " and AccRsn <> 'BIC'  and RigaAvere = '" & Voce & "' Group By Account, RigaAvere" &
                    " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) < 0" & vbCrLf &
                    "Union all" & vbCrLf &
                    "Select Account, RigaDare as Riga, " &
                    "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As A, " &
                    "0 as B " &
                    "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                    "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                    "where Year(AccrualDate) = " & AnnoCorrente &
                    " and AccrualDate <= " & DataXSql(Frm_ReportsBCo.TextBox1.Text) &
                    " and AccRsn <> 'BIC'  and RigaDare = '" & Voce & "' Group By Account, RigaDare" &
                    " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) > 0" & vbCrLf &
                    "Union all" & vbCrLf &
                    "Select Account, RigaDare as Riga, " &
                    "Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) As A, " &
                    "0 as B " &
                    "from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as A " &
                    "Left Join BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale as B on A.Account = B.Conto and B.Id_Az = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " &
                    "where Year(AccrualDate) = " & AnnoCorrente &
                    " and AccrualDate <= " & DataXSql(Frm_ReportsBCo.TextBox1.Text) &
                    " and AccRsn <> 'BIC'  and RigaAvere = '" & Voce & "' Group By Account, RigaDare" &
                    " having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) < 0" & vbCrLf &
                    ") as Tbl " &
                    "Left Join " & NDataBase & ".dbo.MA_ChartOfAccounts as B on Tbl.Account = B.Account " &
                    "GROUP BY Tbl.Account, Description Order By Tbl.Account"

            End If

            ' Both queries become single-line text; the vbCrLf breaks are the only separators
            ' between some fragments, so they are replaced by spaces rather than removed.
            Sql2 = Sql2.Replace(vbCrLf, " ")
            Sql2 = Sql2.Replace(vbTab, " ")


            Sql1 = Sql1.Replace(vbCrLf, " ")
            Sql1 = Sql1.Replace(vbTab, " ")

            ' Sql1 aggregates with no GROUP BY, so it always returns exactly one row; when nothing
            ' matches, its columns are NULL.
            Rs.Open(Sql1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            '' Riga del conto
            ScriviStringa(gfx, MyPage, Voce & ".", Fnt9, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, MyPage, Conto, Fnt9, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)

            ' A NULL sum prints as 0 and adds nothing to Dare; a negative value is printed red as
            ' its absolute value in parentheses, for example -1234 as (1,234) with the culture's
            ' thousands separator.
            If Not IsDBNull(Rs!ImportoAC.Value) Then
                If Rs!ImportoAC >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Rs!ImportoAC, "#,##0"), Fnt9, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Rs!ImportoAC, "(#,##0)"), Fnt9, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2) - 2, "D", False, False, 0, 1, False)
                End If
                ' Item E adds only into Dare(2), and the intercompany items at k = 5 and k = 9 are
                ' in neither list, so they appear on their own lines but in no subtotal.
                Select Case k
                    Case 1, 2, 3, 6, 7, 8, 10, 11, 12
                        Dare(0) += Rs!ImportoAC
                    Case 4
                        Dare(2) += Rs!ImportoAC
                End Select
                ' ImportoAC and Importo keep the values with NULL turned into 0, so the variation
                ' below never reads a DBNull.
                ImportoAC = Rs!ImportoAC
            Else
                ScriviStringa(gfx, MyPage, "0", Fnt9, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2) - 2, "D", False, False, 0, 1, False)
                ImportoAC = 0
            End If

            If Not IsDBNull(Rs!Importo.Value) Then
                If Rs!Importo >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Rs!Importo, "#,##0"), Fnt9, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Rs!Importo, "(#,##0)"), Fnt9, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                Select Case k
                    Case 1, 2, 3, 6, 7, 8, 10, 11, 12
                        Dare(1) += Rs!Importo
                    Case 4
                        Dare(3) += Rs!Importo
                End Select
                Importo = Rs!Importo
            Else
                ScriviStringa(gfx, MyPage, "0", Fnt9, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Importo = 0
            End If

            ' Variation is current minus prior: ImportoAC 1200 and Importo 1000 give 200.
            If ImportoAC - Importo >= 0 Then
                ScriviStringa(gfx, MyPage, Format(ImportoAC - Importo, "#,##0"), Fnt9, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, MyPage, Format(-(ImportoAC - Importo), "(#,##0)"), Fnt9, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
            End If
            ' The percentage is left blank when the prior amount is 0; with a negative base the
            ' sign follows the division, so -1200 against -1000 gives -200 / -1000 = 20.0%.
            If Importo <> 0 Then
                ScriviStringa(gfx, MyPage, Format((ImportoAC - Importo) / Importo * 100, "#,##0.0") & "%", Fnt9, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
            End If

            ' Rs is closed here because the detail query reopens the same Recordset.
            Rs.Close()
            ' The rule sits 5 points below the text line, before riga moves on 15.
            gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
            riga = riga + 15

            If StampaDettaglio = True Then
                Rs.Open(Sql2, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                ' Detail lines use the 8-point font and advance 12 points, against 15 for item
                ' rows.
                While Not Rs.EOF

                    '' Riga del conto

                    ScriviStringa(gfx, MyPage, Rs!Account & " - " & Rs!Description, Fnt100, XBrushes.Black, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                    ' A holds the current-period column and B the prior one, in the same order as
                    ' the item row.
                    ScriviStringa(gfx, MyPage, Format(Rs!A, "#,##0.00"), Fnt100, XBrushes.Black, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, MyPage, Format(Rs!B, "#,##0.00"), Fnt100, XBrushes.Black, Colonna(3), riga, Colonna(4) - Colonna(3), "D", False, False, 0, 1, False)
                    riga = riga + 12

                    ' Page overflow is checked here, after detail rows, and also before each item
                    ' row and before the totals. The check leaves 50 points free at the bottom.
                    If riga + 50 > MyPage.Height Then
                        ' The inline break does the same steps as NuovaPaginaPFN: footer on the
                        ' old page, Pagina raised, new landscape page and gfx, then logo, company
                        ' and column headings.
                        ScriviStringa(gfx, MyPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Fnt9, XBrushes.DarkBlue, 20, Val(MyPage.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
                        ScriviStringa(gfx, MyPage, "Pagina " & Pagina, Fnt9, XBrushes.DarkBlue, 722, Val(MyPage.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)
                        Pagina = Pagina + 1
                        MyPage = MyDoc.AddPage()
                        MyPage.Orientation = PdfSharp.PageOrientation.Landscape
                        MyPage.Size = PdfSharp.PageSize.A4
                        gfx = XGraphics.FromPdfPage(MyPage)
                        NoIntestazione = True
                        riga = 20


                        gfx.DrawImage(PrintForm.PictureBox8.Image, 50, riga, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
                        riga = 40


                        Rs1.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                        ScriviStringa(gfx, MyPage, "Società:", Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "S", False, False, 0, 1, False)
                        riga = riga + 14

                        ScriviStringa(gfx, MyPage, Rs1!RagSociale, Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "C", True, True, 0, 1, False)
                        Rs1.Close()
                        riga = riga + PrintForm.PictureBox8.Height * 0.5 + 10

                        ScriviStringa(gfx, MyPage, "POSIZIONE FINANZIARIA NETTA", Fnt11, XBrushes.DarkBlue, Colonna(0), riga, Colonna(2) - Colonna(0), "C", True, True, 1, 1, False)

                        ScriviStringa(gfx, MyPage, Frm_ReportsBCo.TextBox1.Text, Fnt11, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "C", True, True, 1, 1, False)
                        ScriviStringa(gfx, MyPage, "31/12/" & (AnnoCorrente - 1), Fnt11, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3), "C", True, True, 1, 1, False)

                        ScriviStringa(gfx, MyPage, "Variazione (importo)", Fnt11, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4), "C", True, True, 1, 1, False)
                        ScriviStringa(gfx, MyPage, "Variazione (%)", Fnt11, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5), "C", True, True, 1, 1, False)
                        riga = riga + 15

                    End If

                    ' MoveNext comes after the possible page break, so the next detail row lands
                    ' on the new page.
                    Rs.MoveNext()

                End While

                ' Closing here leaves Rs free for the next item's Sql1.
                Rs.Close()
                ' A 20-point gap separates a detail block from what follows.
                riga = riga + 20
            End If

            ' Checked again before the totals so a subtotal band is not split off the bottom of
            ' the page.
            If riga + 50 > MyPage.Height Then NuovaPaginaPFN(MyDoc, MyPage, gfx, riga, Pagina, Fnt9, Fnt11, Colonna, AnnoCorrente)

            ' Totali
            If k = 3 Then
                ' The grey band runs from 9 points above the text line for 13 points and is drawn
                ' first so the text stays on top.
                gfx.DrawRectangle(XBrushes.LightGray, Colonna(0), riga - 9, Colonna(6) - Colonna(0), 13)

                ScriviStringa(gfx, MyPage, "D.", Fnt10, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, MyPage, "Liquidità (A) + (B) + (C)", Fnt10, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                If Dare(0) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(0), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                End If
                If Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(1), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(0) - Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0) - Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-(Dare(0) - Dare(1)), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(1) <> 0 Then
                    ScriviStringa(gfx, MyPage, Format((Dare(0) - Dare(1)) / Dare(1) * 100, "#,##0.0") & "%", Fnt10, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
                End If
                gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
                riga = riga + 15
                ' D = A + B + C is moved into Dare(2)/Dare(3), and Dare(0)/Dare(1) restart at zero
                ' for items F, G and H; E is then added on top of D at k = 4.
                Dare(2) = Dare(0) : Dare(0) = 0
                Dare(3) = Dare(1) : Dare(1) = 0
            End If

            If k = 8 Then
                gfx.DrawRectangle(XBrushes.LightGray, Colonna(0), riga - 9, Colonna(6) - Colonna(0), 13)

                ScriviStringa(gfx, MyPage, "I.", Fnt10, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, MyPage, "Indebitamento finanziario corrente (F) + (G) + (H)", Fnt10, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                If Dare(0) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(0), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                End If
                If Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(1), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(0) - Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0) - Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-(Dare(0) - Dare(1)), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(1) <> 0 Then
                    ScriviStringa(gfx, MyPage, Format((Dare(0) - Dare(1)) / Dare(1) * 100, "#,##0.0") & "%", Fnt10, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
                End If
                gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
                riga = riga + 15
                Dare(2) += Dare(0) : Dare(0) = 0
                Dare(3) += Dare(1) : Dare(1) = 0
            End If

            ' J is printed after the CC2 line at k = 9, and Dare(0)/Dare(1), already reset at k =
            ' 8, gather K, L and M from k = 10.
            If k = 9 Then
                gfx.DrawRectangle(XBrushes.LightGray, Colonna(0), riga - 9, Colonna(6) - Colonna(0), 13)

                ScriviStringa(gfx, MyPage, "J.", Fnt10, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, MyPage, "Posizione finanziaria netta corrente (I) + (E) + (D)", Fnt10, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                If Dare(2) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(2), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(2), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                End If
                If Dare(3) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(3), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(3), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(2) - Dare(3) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(2) - Dare(3), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-(Dare(2) - Dare(3)), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(3) <> 0 Then
                    ScriviStringa(gfx, MyPage, Format((Dare(2) - Dare(3)) / Dare(3) * 100, "#,##0.0") & "%", Fnt10, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
                End If
                gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
                riga = riga + 15
            End If

            ' N is Dare(0)/Dare(1) as summed over K, L and M.
            If k = 12 Then
                gfx.DrawRectangle(XBrushes.LightGray, Colonna(0), riga - 9, Colonna(6) - Colonna(0), 13)

                ScriviStringa(gfx, MyPage, "N.", Fnt10, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, MyPage, "Indebitamento finanziario non corrente (K) + (L) + (M)", Fnt10, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                If Dare(0) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(0), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                End If
                If Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(1), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(0) - Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0) - Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-(Dare(0) - Dare(1)), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(1) <> 0 Then
                    ScriviStringa(gfx, MyPage, Format((Dare(0) - Dare(1)) / Dare(1) * 100, "#,##0.0") & "%", Fnt10, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
                End If
                gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
                riga = riga + 15
                ' O = N + J: with J -200 and N -1000, O prints as (1,200) in red.
                Dare(0) += Dare(2)
                Dare(1) += Dare(3)

                gfx.DrawRectangle(XBrushes.LightGray, Colonna(0), riga - 9, Colonna(6) - Colonna(0), 13)

                ScriviStringa(gfx, MyPage, "O.", Fnt10, XBrushes.DarkBlue, Colonna(0), riga, Colonna(1) - Colonna(0), "S", False, False, 0, 1, False)
                ScriviStringa(gfx, MyPage, "Posizione finanziaria netta (J) + (N)", Fnt10, XBrushes.DarkBlue, Colonna(1), riga, Colonna(2) - Colonna(1), "S", False, False, 0, 1, False)
                If Dare(0) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(0), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(2), riga, Colonna(3) - Colonna(2), "D", False, False, 0, 1, False)
                End If
                If Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-Dare(1), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(3), riga, Colonna(4) - Colonna(3) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(0) - Dare(1) >= 0 Then
                    ScriviStringa(gfx, MyPage, Format(Dare(0) - Dare(1), "#,##0"), Fnt10, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, MyPage, Format(-(Dare(0) - Dare(1)), "(#,##0)"), Fnt10, XBrushes.Red, Colonna(4), riga, Colonna(5) - Colonna(4) - 2, "D", False, False, 0, 1, False)
                End If
                If Dare(1) <> 0 Then
                    ScriviStringa(gfx, MyPage, Format((Dare(0) - Dare(1)) / Dare(1) * 100, "#,##0.0") & "%", Fnt10, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5) - 2, "D", False, False, 0, 1, False)
                End If
                gfx.DrawLine(penNero, Colonna(0), riga + 5, Colonna(6), riga + 5)
                riga = riga + 15


            End If

        Next

        ' This footer goes on the last page; earlier pages receive theirs at each page break,
        ' where Pagina is incremented.
        ScriviStringa(gfx, MyPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Fnt9, XBrushes.DarkBlue, 20, Val(MyPage.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
        ScriviStringa(gfx, MyPage, "Pagina " & Pagina, Fnt9, XBrushes.DarkBlue, 722, Val(MyPage.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)

        ' The footer above must be drawn before the document is handed over, or the last page has
        ' none.
        CreaPDF(MyDoc)

        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ' Closes the current page with its footer and opens a new one carrying the report header.
    Private Sub NuovaPaginaPFN(ByVal MyDoc As PdfDocument, ByRef MyPage As PdfPage, ByRef gfx As XGraphics, ByRef riga As Double, ByRef Pagina As Integer, ByVal Fnt9 As XFont, ByVal Fnt11 As XFont, ByVal Colonna() As Double, ByVal AnnoCorrente As Integer)
        ' MyPage, gfx, riga and Pagina are ByRef so the caller keeps drawing on the new page at
        ' the row after the header.
        Dim Rs1 As New ADODB.Recordset

        ScriviStringa(gfx, MyPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Fnt9, XBrushes.DarkBlue, 20, Val(MyPage.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
        ScriviStringa(gfx, MyPage, "Pagina " & Pagina, Fnt9, XBrushes.DarkBlue, 722, Val(MyPage.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)
        ' The footer shows the number before the increment, so each page carries its own number.
        Pagina = Pagina + 1

        MyPage = MyDoc.AddPage()
        MyPage.Orientation = PdfSharp.PageOrientation.Landscape
        MyPage.Size = PdfSharp.PageSize.A4
        gfx = XGraphics.FromPdfPage(MyPage)
        riga = 20

        gfx.DrawImage(PrintForm.PictureBox8.Image, 50, riga, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
        riga = 40

        ' Same company lookup as the first page, using the same first two characters of ComboBox1
        ' and requiring a matching AA_Aziende row.
        Rs1.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ScriviStringa(gfx, MyPage, "Società:", Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "S", False, False, 0, 1, False)
        riga = riga + 14

        ScriviStringa(gfx, MyPage, Rs1!RagSociale, Fnt9, XBrushes.Black, Colonna(0) + 250, riga, 150, "C", True, True, 0, 1, False)
        Rs1.Close()
        riga = riga + PrintForm.PictureBox8.Height * 0.5 + 10

        ScriviStringa(gfx, MyPage, "POSIZIONE FINANZIARIA NETTA", Fnt11, XBrushes.DarkBlue, Colonna(0), riga, Colonna(2) - Colonna(0), "C", True, True, 1, 1, False)

        ScriviStringa(gfx, MyPage, Frm_ReportsBCo.TextBox1.Text, Fnt11, XBrushes.DarkBlue, Colonna(2), riga, Colonna(3) - Colonna(2), "C", True, True, 1, 1, False)
        ScriviStringa(gfx, MyPage, "31/12/" & (AnnoCorrente - 1), Fnt11, XBrushes.DarkBlue, Colonna(3), riga, Colonna(4) - Colonna(3), "C", True, True, 1, 1, False)

        ScriviStringa(gfx, MyPage, "Variazione (importo)", Fnt11, XBrushes.DarkBlue, Colonna(4), riga, Colonna(5) - Colonna(4), "C", True, True, 1, 1, False)
        ScriviStringa(gfx, MyPage, "Variazione (%)", Fnt11, XBrushes.DarkBlue, Colonna(5), riga, Colonna(6) - Colonna(5), "C", True, True, 1, 1, False)
        ' riga ends at 40 + 14 + half the logo height + 10 + 15, the same place the first page's
        ' body starts.
        riga = riga + 15
    End Sub

End Module
