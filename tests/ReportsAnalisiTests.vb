Imports ClosedXML.Excel

''' <summary>
''' Frm_ReportsBCo's analyses: archive by job, consolidated detail in Excel, account
''' balances, movements and interest of the intragroup statement, customers' statements, the rate.
''' </summary>
Public Class ReportsAnalisiTests

    ''' <summary>
    ''' Companies H1 (DorbeVan_Net, SequenzaReport 17) and H2 (Briririo_Net, 18); the situation of
    ''' 28/09/2011: revenue H8RIC (H1 1000 general + 500 GENER001, H2 800), costs H8COS (H1 -400 on a job).
    ''' </summary>
    Private Shared Sub Dati()
        ' Rows of companies H1 and H2 are cleared and recreated. Only the 28/09/2011 archive is
        ' used by the window: the 7,777 of the earlier archive stays out. H1's revenue is 1,000 +
        ' 500 = 1,500, its job cost is −400, and H2's revenue is 800. The H8 rows in the
        ' aggregation tables place revenue at order 9801 and job costs at 9802.
        Sql("Delete from AA_Aziende where Codice in ('H1', 'H2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('H1', 'Hotto uno', 'DorbeVan_Net', 'H1 Spa', 17), ('H2', 'Hotto due', 'Briririo_Net', 'H2 Srl', 18)",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('H1', 'H2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('H1', 'H2')",
            "Delete from BCO_ZAggregaCosti where Liv2 like 'H8%'",
            "Delete from BCO_ZAggregaCosti_Commesse where Liv1 like 'H8%'",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('H1', '', 'H8RICAVI0001', '', '2011-09-28', 2011, 3, 1000), ('H1', 'GENER001', 'H8RICAVI0001', '', '2011-09-28', 2011, 4, 500), " &
            "('H1', 'H8JOB1', 'H8COSTI00001', '', '2011-09-28', 2011, 4, -400), ('H2', '', 'H8RICAVI0001', '', '2011-09-28', 2011, 5, 800), " &
            "('H1', '', 'H8RICAVI0001', '', '2011-06-30', 2011, 3, 7777)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg) Values ('H1', 'H8RICAVI0001', 'Ricavi H8', 'H8R', 'RICAVI H8'), " &
            "('H1', 'H8COSTI00001', 'Costi H8', 'H8C', 'COSTI H8'), ('H2', 'H8RICAVI0001', 'Ricavi H8', 'H8R', 'RICAVI H8')",
            "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('H8A', 'H8R', 'RICAVI'), ('H8B', 'H8C', 'COSTI VARIABILI')",
            "Insert into BCO_ZAggregaCosti_Commesse (Ordine, Liv0, Liv1, Liv2, Descri, Scratch) Values (9801, 'H8A', 'H8R', '', 'Ricavi generali H8', 1), (9802, 'H8B', 'H8C', 'C', 'Costi di commessa H8', 1)")
    End Sub

    Private Shared Function Apri() As Frm_ReportsBCo
        ' The archive date chosen here keeps the 7,777 of the other archive out of every analysis.
        Dim F = ApriReportsBCo("H1 - Hotto uno")
        F.ComboDataTrim.Text = "28/09/2011"
        Return F
    End Function

    ''' <summary>Clicks the button and returns the rows of the list it opens that hold the text.</summary>
    Private Shared Function Lista(ByVal b As Button, ByVal testo As String) As List(Of String)
        Dim Righe As New List(Of String)
        ' The list's rows are collected before the click. Filtering on the text keeps only this
        ' test's rows out of shared tables, and an empty text keeps every row.
        Elenco(Righe)
        b.PerformClick()
        Return Righe.Where(Function(r) r.Contains(testo)).ToList()
    End Function

    <Fact>
    Public Sub AnalisiPerCommessaListsTheSituationByJob()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' 1,500 is H1's general revenue plus the GENER001 revenue, listed as
                       ' general. The −400 is the job cost, under Liv2 'C'.
                       Assert.Equal({"9801|H8A|Ricavi generali H8||1500,0000", "9802|H8B|Costi di commessa H8|C|-400,0000"}, Lista(F.Button26, "H8"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ' Rows 8 and 14 the accounts, 9 and 15 the group subtotals, 11 and 17 the category totals, 19 the net income.
    <Fact>
    Public Sub ConsolidatoRiclassificatoIsWrittenToExcel()
        Esegui(Sub()
                   Dati()
                   Dim File = IO.Path.Combine(Environment.CurrentDirectory, "C:/vbexcel.xlsx")
                   ' The workbook is deleted first, so the asserts below can only pass on the file
                   ' this click writes.
                   IO.File.Delete(File)
                   Dim F = Apri()
                   ' SalvaExcel is set only around the click and reset in Finally, so other tests
                   ' do not write the file.
                   SalvaExcel = 1
                   Try
                       Msg()
                       F.Button29.PerformClick()
                   Finally
                       SalvaExcel = 0
                       F.Close()
                   End Try
                   Using X As New XLWorkbook(File)
                       Dim S = X.Worksheet(1)
                       ' Company columns are found by their header in row 5, so other companies in
                       ' AA_Aziende do not shift the asserts.
                       Dim Colonna = Function(n As String) S.Row(5).CellsUsed().Single(Function(c) c.GetString() = n).Address.ColumnNumber
                       Dim H1 = Colonna("H1"), H2 = Colonna("H2")
                       Assert.Equal("Archiviazione del: 28/09/2011", S.Cell(3, 1).GetString())
                       Assert.Equal({"Gruppo", "Liv0", "DescriLivo", "DescriLiv", "Riclassifica", "Pdc", "Descri"}, Enumerable.Range(1, 7).Select(Function(c) S.Cell(5, c).GetString()))
                       Assert.Equal("1|H8A|RICAVI|RICAVI H8|H8R|H8RICAVI0001|Ricavi H8", String.Join("|", Enumerable.Range(1, 7).Select(Function(c) S.Cell(8, c).GetString())))
                       Assert.Equal({1500.0, 800.0}, {S.Cell(8, H1).GetDouble(), S.Cell(8, H2).GetDouble()})
                       Assert.Equal("H8COSTI00001", S.Cell(14, 6).GetString())
                       Assert.Equal(-400.0, S.Cell(14, H1).GetDouble())
                       Assert.Equal("TOTALE RICAVI", S.Cell(11, 5).GetString())
                       Assert.Equal("TOTALE COSTI VARIABILI", S.Cell(17, 5).GetString())
                       Assert.Equal("NET INCOME", S.Cell(19, 5).GetString())
                       ' Net income for H1 is 1,500 − 400 = 1,100. H2 has only revenue, so its net
                       ' income equals its 800.
                       Assert.Equal({1500.0, 1100.0, 800.0}, {S.Cell(11, H1).GetDouble(), S.Cell(19, H1).GetDouble(), S.Cell(19, H2).GetDouble()})
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Account H8CONTO00001 of H1 in 2011: opening 1000, Dare 300 (March), Avere 100 (May); October,
    ''' a forecast entry (Nature 9306113) and 2010 stay out with "Mese fine" 9.
    ''' </summary>
    <Fact>
    Public Sub SaldiContiContabiliUpToTheEndMonth()
        Esegui(Sub()
                   Dati()
                   ' The rows include an opening of 1,000 (reason BIA), 300 Dare, 100 Avere, plus
                   ' 50 in October, 70 with nature 9306113 and 90 in 2010.
                   Sql("Delete from DorbeVan_Net.MA_JournalEntriesGLDetail where Account like 'H8%'",
                       "Delete from DorbeVan_Net.MA_ChartOfAccounts where Account like 'H8%'",
                       "Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('H8CONTO00001', 'Conto H8')",
                       "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, Nature, AccrualDate) Values " &
                       "(988001, 1, 'H8CONTO00001', 4980736, 1000, 'BIA', 0, '2011-01-01'), (988002, 1, 'H8CONTO00001', 4980736, 300, 'H8', 0, '2011-03-10'), " &
                       "(988003, 1, 'H8CONTO00001', 4980737, 100, 'H8', 0, '2011-05-10'), (988004, 1, 'H8CONTO00001', 4980736, 50, 'H8', 0, '2011-10-10'), " &
                       "(988005, 1, 'H8CONTO00001', 4980736, 70, 'H8', 9306113, '2011-04-10'), (988006, 1, 'H8CONTO00001', 4980736, 90, 'H8', 0, '2010-04-10')")
                   Dim F = Apri()
                   Try
                       F.ComboBoxMeseFine.Text = "9"
                       ' The balance is 1,000 + 300 − 100 = 1,200. The 50, 70 and 90 are excluded,
                       ' shown by the Dare column staying at 300.
                       Assert.Equal({"H8CONTO00001||Conto H8|1000,00|0,00|300,00|100,00|1200,00"}, Lista(F.Button28, "H8"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Account AC02H8IMP001 of H1 in 2029 at 3%: opening 10000, +2000 on 10/03, -500 on 15/06
    ''' (900 of 2028 stays out). Interest per month: January 25,83, March 8,33 + 21,00, June 15,00 + 14,38.
    ''' </summary>
    <Fact>
    Public Sub CheckMovimentiAndInterestPerMonth()
        Esegui(Sub()
                   Dati()
                   ' Deletes use '%H8%' because this account's code does not begin with H8.
                   Sql("Delete from DorbeVan_Net.MA_JournalEntriesGLDetail where Account like '%H8%'",
                       "Delete from DorbeVan_Net.MA_ChartOfAccountsBalances where Account like '%H8%'",
                       "Delete from DorbeVan_Net.MA_ChartOfAccounts where Account like '%H8%'",
                       "Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('AC02H8IMP001', 'Crediti impropri H8')",
                       "Insert into DorbeVan_Net.MA_ChartOfAccountsBalances (Account, BalanceYear, BalanceMonth, BalanceType, Debit, Credit) Values ('AC02H8IMP001', 2029, 1, 3145728, 10000, 0)",
                       "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, Notes, AccrualDate, ValueDate) Values " &
                       "(988011, 1, 'AC02H8IMP001', 4980736, 2000, 'H8', 'Versamento H8', '2029-03-10', '2029-03-10'), (988012, 1, 'AC02H8IMP001', 4980737, 500, 'H8', 'Rimborso H8', '2029-06-15', '2029-06-15'), " &
                       "(988013, 1, 'AC02H8IMP001', 4980736, 900, 'H8', 'Anno prima H8', '2028-06-15', '2028-06-15')")
                   Dim F = Apri()
                   Try
                       F.ComboBox3.SelectedItem = "AC02H8IMP001 - Crediti impropri H8"
                       F.ComboBox4.Text = "2029"
                       F.TextBox2.Text = "3"
                       ' Only the two 2029 movements are listed; the 900 of 2028 is not.
                       Assert.Equal({"10-03-2029|2000,00|0,00|988011|Versamento H8", "15-06-2029|0,00|500,00|988012|Rimborso H8"}, Lista(F.Button32, "H8"))
                       Dim Mesi = Lista(F.Button23, "")
                       Assert.Equal(12, Mesi.Count)
                       ' The figures match a 360-day year: January is 10,000 × 3% × 31 / 360 =
                       ' 25,83. March is 10,000 for 10 days (8,33) plus 12,000 for 21 days (21,00)
                       ' = 29,33. June is 12,000 for 15 days (15,00) plus 11,500 for 15 days
                       ' (14,38) = 29,38.
                       Assert.Equal({"1|25,83", "3|29,33", "6|29,38"}, Mesi.Where(Function(r) {"1|", "3|", "6|"}.Any(Function(m) r.StartsWith(m))))
                   Finally
                       F.Close()
                       ' The window selects the first improper account it finds: other tests' own first.
                       Sql("Delete from DorbeVan_Net.MA_ChartOfAccounts where Account = 'AC02H8IMP001'")
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Customers of H1: H8C01's schedule 8800001 (1000 + 500 due, 1000 collected) is open, 8800002
    ''' (300 due and collected) closed; H8C02's 8800003 (200) open; supplier H8F01's 8800004 not a customer's.
    ''' </summary>
    <Fact>
    Public Sub EstrattoContoClientiPerInstalmentAndPerCustomer()
        Esegui(Sub()
                   Dati()
                   ' Schedules 8800001 to 8800004 and customers H8C01/H8C02 are rebuilt. 8800001
                   ' has 1,500 due and 1,000 collected, 8800002 has 300 due and 300 collected, and
                   ' 8800003 has 200 due.
                   Sql("Delete from DorbeVan_Net.MA_PyblsRcvblsDetails where PymtSchedId between 8800001 and 8800004",
                       "Delete from DorbeVan_Net.MA_PyblsRcvbls where PymtSchedId between 8800001 and 8800004",
                       "Delete from DorbeVan_Net.MA_CustSupp where CustSupp like 'H8%'",
                       "Insert into DorbeVan_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName) Values (3211264, 'H8C01', 'Cliente H8'), (3211264, 'H8C02', 'Cliente due H8')",
                       "Insert into DorbeVan_Net.MA_PyblsRcvbls (PymtSchedId, CustSuppType, CustSupp, DocumentDate) Values (8800001, 3211264, 'H8C01', '2021-02-01'), (8800002, 3211264, 'H8C01', '2021-02-02'), " &
                       "(8800003, 3211264, 'H8C02', '2021-02-03'), (8800004, 3211265, 'H8F01', '2021-02-04')",
                       "Insert into DorbeVan_Net.MA_PyblsRcvblsDetails (PymtSchedId, InstallmentType, InstallmentDate, CustSuppType, CustSupp, DebitCreditSign, Amount) Values " &
                       "(8800001, 5505024, '2029-03-31', 3211264, 'H8C01', 4980736, 1000), (8800001, 5505024, '2029-04-30', 3211264, 'H8C01', 4980736, 500), " &
                       "(8800001, 5505025, '2029-04-02', 3211264, 'H8C01', 4980737, 1000), (8800002, 5505024, '2029-03-31', 3211264, 'H8C01', 4980736, 300), " &
                       "(8800002, 5505025, '2029-03-31', 3211264, 'H8C01', 4980737, 300), (8800003, 5505024, '2029-05-31', 3211264, 'H8C02', 4980736, 200), " &
                       "(8800004, 5505024, '2029-05-31', 3211265, 'H8F01', 4980737, 999)")
                   Dim F = Apri()
                   Try
                       ' Button30 starts hidden, and PerformClick does nothing on a control that
                       ' is not visible, so it is shown before Lista clicks it.
                       F.Button30.Visible = True
                       ' Only open schedules appear, one row per instalment in date order: 8800002
                       ' is fully collected and 8800004 belongs to a supplier.
                       Assert.Equal({"H8C01|Cliente H8|8800001|01-02-2021|31-03-2029|1000,00|0,00", "H8C01|Cliente H8|8800001|01-02-2021|02-04-2029|0,00|1000,00",
                                     "H8C01|Cliente H8|8800001|01-02-2021|30-04-2029|500,00|0,00", "H8C02|Cliente due H8|8800003|03-02-2021|31-05-2029|200,00|0,00"}, Lista(F.Button31, "H8"))
                       ' Per customer the rows are due, collected and balance: H8C01 has 1,500 −
                       ' 1,000 = 500, and H8C02 has 200 with nothing collected.
                       Assert.Equal({"H8C01|Cliente H8|1500,00|1000,00|500,00", "H8C02|Cliente due H8|200,00|0,00|200,00"}, Lista(F.Button30, "H8"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ' A rate typed is kept in AA_Parametri 16 and shown the next time; an incomplete one ("-") is
    ' not, nor the text the window sets itself.
    <Fact>
    Public Sub RateTypedIsKeptForTheNextTime()
        Esegui(Sub()
                   Dati()
                   ' Parameter 16 is set to a known value first, so the assert below can only pass
                   ' on what this test typed.
                   Sql("Update AA_Parametri set Valore = '1' where Id = 16")
                   Dim F = Apri()
                   Try
                       ' Focus is given before typing so the change counts as typed. The "-" that
                       ' follows is incomplete and must leave "4,25" stored.
                       F.TextBox2.Focus()
                       F.TextBox2.Text = "4,25"
                       F.TextBox2.Text = "-"
                   Finally
                       F.Close()
                   End Try
                   Assert.Equal("4,25", Righe("Select Valore from AA_Parametri where Id = 16"))
                   F = Apri()
                   Try
                       ' On reopening, the stored 4,25 is shown with three decimals.
                       Assert.Equal("4,250", F.TextBox2.Text)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
