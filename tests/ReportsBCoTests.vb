''' <summary>The reports window Frm_ReportsBCo and the PDF reports its buttons run.</summary>
Public Class ReportsBCoTests

    ''' <summary>Companies R1/R2 on the ERP database DorbeVan_Net, their archives (budget 01/01/2019, forecast 30/06/2019) and the rate.</summary>
    Private Shared Sub Dati()
        ' Rate parameter 16 becomes 2.5. R1's budget archive of 01/01/2019 has revenues 1000
        ' (February) + 2000 (May) = 3000 and job costs −700 in April. The forecast archive of
        ' 30/06/2019 has 1300 + 2100 = 3400 and −900. Deleting first keeps reruns from doubling
        ' these sums.
        Sql("Delete from AA_Aziende where Codice in ('R1', 'R2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('R1', 'Rnove uno', 'DorbeVan_Net', 'R1 Costruzioni Spa', 1), ('R2', 'Rnove due', 'DorbeVan_Net', 'R2 Immobiliare Srl', 2)",
            "Update AA_Parametri set Valore = '2.5' where Id = 16",
            "Delete from BCO_ArchivioBudget where Azienda in ('R1', 'R2')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('R1', 'R2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('R1', 'R2')",
            "Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values " &
            "('R1', '', 'R9RICAVI0001', '2019-01-01', 2, 1000), ('R1', '', 'R9RICAVI0001', '2019-01-01', 5, 2000), ('R1', 'R9JOB1', 'R9COSTI00001', '2019-01-01', 4, -700)",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('R1', '', 'R9RICAVI0001', 'Ricavi vendite R9', '2019-06-30', 2019, 2, 1300), ('R1', '', 'R9RICAVI0001', 'Ricavi vendite R9', '2019-06-30', 2019, 5, 2100), ('R1', 'R9JOB1', 'R9COSTI00001', 'Costi cantiere R9', '2019-06-30', 2019, 4, -900)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values " &
            "('R1', 'R9RICAVI0001', 'Ricavi vendite R9', 'A1', 'RICAVI', 'RICAVI'), ('R1', 'R9COSTI00001', 'Costi cantiere R9', 'B7', 'COSTI', 'COSTI')")
        ' CreaPDF retries until it can save: its folder (below the runner's working folder) must exist.
        IO.Directory.CreateDirectory("C:/windows/temp")
    End Sub

    ''' <summary>The window as Frm_BCo's Reports › BCo opens it: the default instance, company R1 chosen.</summary>
    Private Shared Function Apri(Optional ByVal azienda As String = "R1 - Rnove uno") As Frm_ReportsBCo
        Dim F = ApriReportsBCo(azienda)
        ' Sets the trimester archive combo to the date of the forecast archive that Dati inserts.
        F.ComboDataTrim.Text = "30/06/2019"
        Return F
    End Function

    ''' <summary>The queries of AA_Queries 8 (Forecast YTD), 9 (Bilancio CEE) and 10 (Analisi dati direzionale).</summary>
    Private Shared Sub Query()
        ' Q8 unions the budget archive (amounts in Bdg, 0 in Act) with the forecast archive (0 in
        ' Bdg, amounts in Act). It sums them per account in cumulative quarters: B1/A1 up to
        ' March, B2/A2 up to June, B3/A3 up to September, B4/A4 the whole year. The left join
        ' keeps unclassified accounts, whose null level sorts last under DescriLivo Desc.
        Dim Q8 = "Select Pdc as Conto, DescriLivo, Descri," & vbCrLf &
            vbTab & "Sum(Case when MeseComp <= 3 then Bdg else 0 End) as B1, Sum(Case when MeseComp <= 6 then Bdg else 0 End) as B2, Sum(Case when MeseComp <= 9 then Bdg else 0 End) as B3, Sum(Bdg) as B4," & vbCrLf &
            vbTab & "Sum(Case when MeseComp <= 3 then Act else 0 End) as A1, Sum(Case when MeseComp <= 6 then Act else 0 End) as A2, Sum(Case when MeseComp <= 9 then Act else 0 End) as A3, Sum(Act) as A4" & vbCrLf &
            "from (Select A.Pdc, B.RiclAgg as DescriLivo, B.Descri, A.MeseComp, A.ImportoBudget as Bdg, 0 as Act from BCO_ArchivioBudget as A Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto where A.Azienda = 'AB' and Year(A.DataArchiviazione) = 1023" & vbCrLf &
            "Union All Select A.Pdc, B.RiclAgg, B.Descri, A.MeseComp, 0, A.ImportoBudget from BCO_ArchivioBudgetDinamico as A Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto where A.Azienda = 'AB' and CONVERT(VARCHAR, A.DataArchiviazione, 103) = '28/04/2023') as Tbl" & vbCrLf &
            "Group By Pdc, DescriLivo, Descri Order By DescriLivo Desc, Pdc"
        ' Q9 totals the forecast archive per CEE line and account, with descriptions taken from
        ' the reclassification table.
        Dim Q9 = "Select B.Riclassifica, B.RiclAgg as DescriLiv, A.Pdc as Cod, B.Descri as Descri_1, Sum(A.ImportoBudget) as Importo" & vbCrLf &
            "from BCO_ArchivioBudgetDinamico as A Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto" & vbCrLf &
            "where A.Azienda = 'AB' and CONVERT(VARCHAR, A.DataArchiviazione, 103) = '28/04/2023' Group By B.Riclassifica, B.RiclAgg, A.Pdc, B.Descri Order By B.Riclassifica, A.Pdc"
        ' Q10 totals the forecast archive per account and job within a range of competence months.
        Dim Q10 = "Select A.Pdc, A.Commessa, Sum(A.ImportoBudget) as Importo from BCO_ArchivioBudgetDinamico as A" & vbCrLf &
            "where A.Azienda = 'AB' and CONVERT(VARCHAR, A.DataArchiviazione, 103) = '28/04/2023' and A.AnnoComp = 1023 and A.MeseComp >= XX1 and A.MeseComp <= XX12 Group By A.Pdc, A.Commessa Order By A.Pdc"
        ' Old rows for the three queries are removed before they are inserted again.
        Sql("Delete from AA_Queries where Id in (8, 9, 10)")
        Dim C As New ADODB.Command
        C.ActiveConnection = Db
        ' The query texts are sent as positional parameters, so their single quotes need no
        ' doubling in the SQL string. The parameters bind to the ? marks in the order appended: 8,
        ' 9, 10.
        C.CommandText = "Insert into AA_Queries (Id, Query) Values (8, ?), (9, ?), (10, ?)"
        For Each q In {Q8, Q9, Q10}
            ' Each parameter is an input varchar of up to 4000 characters.
            C.Parameters.Append(C.CreateParameter("Q", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 4000, q))
        Next
        C.Execute()
    End Sub

    <Fact>
    Public Sub LoadFillsCompaniesYearsMonthsAndArchiveDates()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("")
                   Try
                       ' With no company given, the company list must still offer R1.
                       Assert.Contains("R1 - Rnove uno", F.ComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                       ' The defaults are the current year and the months 1 to 12.
                       Assert.Equal(CStr(Year(Now)), F.ComboAnnoBudget.Text)
                       Assert.Equal("1", F.ComboBoxMeseInizio.Text)
                       Assert.Equal("12", F.ComboBoxMeseFine.Text)
                       Dim Date1 = F.ComboData1.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
                       ' The forecast archive has three rows on 30/06/2019, yet the date must
                       ' appear only once. 01/01/2019 comes from the budget archive.
                       Assert.Single(Date1.Where(Function(d) d = "30/06/2019"))
                       Assert.Contains("01/01/2019", Date1)
                       Dim Rs As New ADODB.Recordset
                       ' Cursor type 3 and lock type 1 are ADO's static cursor and read-only lock.
                       ' The stored rate must be shown formatted with three decimals.
                       Rs.Open("Select Valore from AA_Parametri where Id = 16", Db, 3, 1)
                       Assert.Equal(CDbl(Rs!Valore.Value).ToString("0.000"), F.TextBox2.Text)
                       Rs.Close()
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LoadWithoutArchivesOpensWithNoArchiveDate()
        Esegui(Sub()
                   ' All archive rows are deleted inside a transaction that is rolled back, so the
                   ' other tests' archives come back afterwards.
                   Db.BeginTrans()
                   Try
                       Sql("Delete from BCO_ArchivioBudget", "Delete from BCO_ArchivioBudgetDinamico")
                       Dim F = ApriReportsBCo("")
                       ' Neither archive date combo gets items when both archives are empty.
                       Assert.Equal(0, F.ComboDataBudget.Items.Count + F.ComboDataTrim.Items.Count)
                       ' The rest of the Load ran: the stored rate is shown with three decimals.
                       Assert.Matches("^[0-9]+,[0-9]{3}$", F.TextBox2.Text)
                       F.Close()
                   Finally
                       Db.RollbackTrans()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ForecastYtdPrintsQuarterlyBudgetAndActual()
        Esegui(Sub()
                   Dati()
                   Query()
                   Dim F = Apri()
                   Try
                       ' Button1 prints the Forecast YTD. 3.000 is the budget revenue 1000 + 2000,
                       ' and 3.400 is the forecast 1300 + 2100, printed with a thousands point.
                       F.Button1.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("FORECAST YEAR TO DATE", T)
                       Assert.Contains("R1 Costruzioni Spa", T)
                       Assert.Contains("Ricavi vendite R9", T)
                       Assert.Contains("3.000", T)
                       Assert.Contains("3.400", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ForecastYtdGoesOnToANewPageAndClosesAnUnclassifiedLastAccount()
        Esegui(Sub()
                   Dati()
                   Query()
                   ' 60 COSTI accounts, more than one A3 page holds; R9SENZA00001 has no reclassification, so its level is null and it comes last.
                   Sql("Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values ('R1', '', 'R9SENZA00001', '2019-01-01', 1, 7777)" &
                       String.Concat(Enumerable.Range(1, 60).Select(Function(i) ", ('R1', '', 'R9X" & i.ToString("000") & "', '2019-01-01', 1, 1)")),
                       "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values " &
                       String.Join(", ", Enumerable.Range(1, 60).Select(Function(i) "('R1', 'R9X" & i.ToString("000") & "', 'Voce R9X" & i.ToString("000") & "', 'B7', 'COSTI', 'COSTI')")))
                   Dim F = Apri()
                   Try
                       F.Button1.PerformClick()
                       Dim T = TestoPdf()
                       ' The last classified account, printed after the page break, and the
                       ' unclassified 7777 after it must both reach the PDF.
                       Assert.Contains("Voce R9X060", T)
                       Assert.Contains("7.777", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub BilancioCeePrintsTheLinesOfQuery9()
        Esegui(Sub()
                   Dati()
                   Query()
                   Dim F = Apri()
                   Try
                       ' Button5 prints query 9: line A1 sums 1300 + 2100 = 3400, and line B7
                       ' holds −900, shown in parentheses.
                       F.Button5.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("FORECAST ECONOMICO CEE", T)
                       Assert.Contains("Costi cantiere R9", T)
                       Assert.Contains("3.400", T)
                       Assert.Contains("(900)", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AnalisiDatiListsQuery10AndExportRepeatsIt()
        Esegui(Sub()
                   Dati()
                   Query()
                   Dim F = Apri()
                   Try
                       ' Only months 3 to 12 are kept. The February forecast of 1300 drops out,
                       ' leaving 2100 for revenues and −900 for the job's April costs.
                       F.ComboBoxMeseInizio.Text = "3"
                       Dim Righe As New List(Of String)
                       Elenco(Righe)
                       F.Button16.PerformClick()
                       ' There is one row per account and job.
                       Assert.Equal(2, Righe.Count)
                       Assert.Contains("R9COSTI00001|R9JOB1|-900,0000", Righe)
                       Assert.Contains("R9RICAVI0001||2100,0000", Righe)
                       Dim Ancora As New List(Of String)
                       Elenco(Ancora)
                       ' Button14 exports the same data, and its listing must equal the one above
                       ' row for row.
                       F.Button14.PerformClick()
                       Assert.Equal(Righe, Ancora)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub NoCompanyChosenIsRefused()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("")
                   Try
                       Dim Msg As String = Nothing
                       Rispondi("MessageBoxForm", Sub(m)
                                                      Msg = m.Text
                                                      m.Close()
                                                  End Sub)
                       ' UltimoPDF is emptied so that a path left by an earlier report cannot pass
                       ' for one made by this click.
                       UltimoPDF = ""
                       F.Button1.PerformClick()
                       Assert.Equal("A T T E N Z I O N E !!!", Msg)
                       Assert.Equal("", UltimoPDF)
                       ' Dettaglio primanota PFN too.
                       Msg = Nothing
                       ' A new answer is registered for the second warning.
                       Rispondi("MessageBoxForm", Sub(m)
                                                      Msg = m.Text
                                                      m.Close()
                                                  End Sub)
                       ' The date is filled as in the primanota test, leaving the company as the
                       ' input that is missing.
                       F.TextBox1.Text = "31/03/2019"
                       F.Button19.PerformClick()
                       Assert.Equal("A T T E N Z I O N E !!!", Msg)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DirezionalePerCommessaComparesTwoSituations()
        Esegui(Sub()
                   Dati()
                   ' Two aggregation rows of level R9 are written: general revenues, and job costs
                   ' with Liv2 'C'.
                   Sql("Delete from BCO_ZAggregaCosti_Commesse where Liv0 = 'R9'",
                       "Insert into BCO_ZAggregaCosti_Commesse (Ordine, Liv0, Liv1, Liv2, Descri, Scratch) Values (9001, 'R9', 'RICAVI', '', 'Ricavi R9 generali', 1), (9002, 'R9', 'COSTI', 'C', 'Costi R9 di commessa', 1)")
                   Dim F = Apri()
                   Try
                       ' The budget archive date is compared with the forecast archive date.
                       F.ComboData1.Text = "01/01/2019"
                       F.ComboData2.Text = "30/06/2019"
                       ' The heading "Bdg R9" set here must then appear in the PDF.
                       Titoli("Intestazione colonne", "Bdg R9", "Fcs R9")
                       F.Button34.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("REPORT DIREZIONALE (per commesse)", T)
                       Assert.Contains("Bdg R9", T)
                       Assert.Contains("Ricavi R9 generali", T)
                       Assert.Contains("3.000", T)
                       Assert.Contains("3.400", T)
                       ' 3.000 and 3.400 are R1's revenues in the two archives. The budget's job
                       ' costs of −700 print as (700).
                       Assert.Contains("(700)", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PosizioneFinanziariaNettaWithAndWithoutDetail()
        Esegui(Sub()
                   Dati()
                   Giornale()
                   Dim F = Apri()
                   Try
                       ' Entries after 31/03/2019, such as the −800 of May, do not enter the
                       ' expected figures.
                       F.TextBox1.Text = "31/03/2019"
                       F.Button17.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("POSIZIONE FINANZIARIA NETTA", T)
                       Assert.Contains("R1 Costruzioni Spa", T)
                       ' 1.234 is the 2019 entry, and 3.766 equals 5000 − 1234, printed in
                       ' parentheses.
                       Assert.Contains("1.234", T)
                       Assert.Contains("(3.766)", T)
                       ' The summary print has no account codes, while Button18's detailed print
                       ' lists the cash account.
                       Assert.DoesNotContain("R9CASSA00001", T)
                       F.Button18.PerformClick()
                       Assert.Contains("R9CASSA00001", TestoPdf())
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>The detailed net financial position with forty more cash accounts of R1 (10 each on 01/02/2019) runs onto a second page.</summary>
    <Fact>
    Public Sub PosizioneFinanziariaNettaDetailGoesOnAfterAPageBreak()
        Esegui(Sub()
                   Dati()
                   Giornale()
                   ' The accounts run from R9CASSA00101 to R9CASSA00140, all mapped to line A.
                   ' Each has a debit of 10, with a journal id of 993 followed by its number.
                   Dim N = Enumerable.Range(101, 40)
                   Sql("Insert into BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (Id_Az, Conto, RigaDare, RigaAvere) Values " & String.Join(", ", N.Select(Function(i) "('R1', 'R9CASSA00" & i & "', 'A', 'A')")),
                       "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, AccrualDate) Values " & String.Join(", ", N.Select(Function(i) "(993" & i & ", 1, 'R9CASSA00" & i & "', 4980736, 10, 'R9', '2019-02-01')")))
                   Dim F = Apri()
                   Try
                       F.TextBox1.Text = "31/03/2019"
                       F.Button18.PerformClick()
                       Dim T = TestoPdf()
                       ' The items after the detail down to the closing total O are printed, and each page has its number.
                       Assert.Contains("Posizione finanziaria netta (J) + (N)", T)
                       Assert.Contains("Pagina 1", T)
                       Assert.Contains("Pagina 2", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>Cash account R9CASSA00001 of R1 (line A of the net financial position): 5000 in 2018, 1234 and -800 in 2019.</summary>
    Private Shared Sub Giornale()
        ' Deleting every R9 journal row and all R1 mappings also clears the forty extra accounts
        ' of the page-break test, so each run starts from the single cash account.
        Sql("Delete from DorbeVan_Net.MA_JournalEntriesGLDetail where Account like 'R9%'",
            "Delete from BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale where Id_Az = 'R1'",
            "Insert into BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (Id_Az, Conto, RigaDare, RigaAvere) Values ('R1', 'R9CASSA00001', 'A', 'A')",
            "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, AccrualDate) Values " &
            "(990001, 1, 'R9CASSA00001', 4980736, 5000, 'R9', '2018-11-20'), (990002, 1, 'R9CASSA00001', 4980736, 1234, 'R9', '2019-02-10'), (990003, 1, 'R9CASSA00001', 4980737, 800, 'R9', '2019-05-10')")
    End Sub

    <Fact>
    Public Sub DettaglioPrimanotaListsEntriesOfBothYears()
        Esegui(Sub()
                   Dati()
                   Giornale()
                   Dim F = Apri()
                   Try
                       ' Both the 2018 and the 2019 entries fall before this date, while 990003 of
                       ' May falls after it.
                       F.TextBox1.Text = "31/03/2019"
                       Dim Righe As New List(Of String)
                       Elenco(Righe)
                       F.Button19.PerformClick()
                       Dim Mie = Righe.Where(Function(r) r.Contains("R9CASSA00001")).ToList()
                       ' Only 990002 and 990001 are expected.
                       Assert.Equal(2, Mie.Count)
                       Assert.Contains(Mie, Function(r) r.Contains("|990002|") AndAlso r.Contains("|1234,00|0,00"))
                       ' The 2019 entry shows 1234 in the first of the two last columns, and the
                       ' 2018 entry shows 5000 in the last one.
                       Assert.Contains(Mie, Function(r) r.Contains("|990001|") AndAlso r.EndsWith("|0,00|5000,00"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
