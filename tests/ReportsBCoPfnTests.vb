''' <summary>Frm_ReportsBCo: financial receivables of the net financial position and the intragroup statement.</summary>
Public Class ReportsBCoPfnTests

    ''' <summary>
    ''' Companies Y1 (DorbeVan_Net) and Y2 (Briririo_Net). Button21 joins the journals of every
    ''' company, so a company row without a database name (another test's) is dropped.
    ''' </summary>
    Private Shared Sub Dati()
        ' The first Delete also drops company rows left by other tests that have a report sequence
        ' but no database name, because Button21 reads the journal of every listed company and
        ' such a row has no database to join. Y1 and Y2 get sequence 0, so both enter that
        ' listing.
        Sql("Delete from AA_Aziende where Codice in ('Y1', 'Y2') or (SequenzaReport >= 0 and IFNULL(DatabaseName, '') = '')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('Y1', 'Ypsilon uno', 'DorbeVan_Net', 'Y1 Costruzioni Spa', 0), ('Y2', 'Ypsilon due', 'Briririo_Net', 'Y2 Immobiliare Srl', 0)")
        ' The same account pattern is cleared in both company databases, so journal rows, chart
        ' entries and opening balances written by earlier runs of these tests do not add to the
        ' expected figures.
        For Each d In {"DorbeVan_Net", "Briririo_Net"}
            Sql("Delete from " & d & ".MA_JournalEntriesGLDetail where Account like '%Y22%'",
                "Delete from " & d & ".MA_ChartOfAccounts where Account like '%Y22%'",
                "Delete from " & d & ".MA_ChartOfAccountsBalances where Account like '%Y22%'")
        Next
    End Sub

    <Fact>
    Public Sub CreditiFinanziariSumsTheAccountsOfEveryCompany()
        Esegui(Sub()
                   Dati()
                   ' Y1: 1000 + 300 - 100 by 31/03/2019; entries after the date, of 2018, of cause BIC and of other accounts stay out; BD08 nets to zero.
                   Sql("Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('AB03Y2200001', 'Crediti fin. Y22'), ('AC2020Y22001', 'Titoli Y22')",
                       "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, AccrualDate) Values " &
                       "(992201, 1, 'AB03Y2200001', 4980736, 1000, 'Y22', '2019-01-15'), (992202, 1, 'AB03Y2200001', 4980736, 300, 'Y22', '2019-03-31'), (992203, 1, 'AB03Y2200001', 4980737, 100, 'Y22', '2019-02-01'), " &
                       "(992204, 1, 'AB03Y2200001', 4980736, 5000, 'Y22', '2019-04-01'), (992205, 1, 'AB03Y2200001', 4980736, 7000, 'Y22', '2018-12-31'), (992206, 1, 'AB03Y2200001', 4980736, 9000, 'BIC', '2019-01-02'), " &
                       "(992207, 1, 'AC2020Y22001', 4980737, 250, 'Y22', '2019-02-02'), (992208, 1, 'BD08Y2200001', 4980736, 40, 'Y22', '2019-02-03'), (992209, 1, 'BD08Y2200001', 4980737, 40, 'Y22', '2019-02-04'), " &
                       "(992210, 1, 'AA01Y2200001', 4980736, 60, 'Y22', '2019-02-05')",
                       "Insert into Briririo_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, AccrualDate) Values (992211, 1, 'BD08Y2200002', 4980736, 77.5, 'Y22', '2019-03-01')")
                   ' No company is chosen, since Button21 covers all companies at once.
                   Dim F = ApriReportsBCo("")
                   Try
                       ' This is the cut-off date: the 5000 entry of 01/04/2019 falls after it and
                       ' is left out.
                       F.TextBox1.Text = "31/03/2019"
                       Dim Righe As New List(Of String)
                       ' Frm_CreditiPFN is answered when it appears during the click below: its
                       ' grid is copied one string per row, cells joined by '|', before the form
                       ' is closed.
                       Rispondi("Frm_CreditiPFN", Sub(c)
                                                      For Each r As DataGridViewRow In DirectCast(c, Frm_CreditiPFN).DataGridView1.Rows
                                                          ' Concatenating with "" turns an empty cell into an
                                                          ' empty string. That is why Y2's account, which is
                                                          ' absent from Briririo_Net's chart of accounts,
                                                          ' gives an empty description field in the expected
                                                          ' row.
                                                          Righe.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(x) CStr(x.Value & ""))))
                                                      Next
                                                      ' The user closes it with its own button.
                                                      DirectCast(c, Frm_CreditiPFN).CmdFine.PerformClick()
                                                  End Sub)
                       F.Button21.PerformClick()
                       ' Rows of other companies and accounts also reach the grid, so only this
                       ' test's Y22 rows of Y1 and Y2 are kept. Sorting makes the comparison
                       ' independent of the grid order.
                       Dim Mie = Righe.Where(Function(r) r.Contains("Y22") AndAlso (r.StartsWith("Y1|") OrElse r.StartsWith("Y2|"))).OrderBy(Function(r) r).ToList()
                       ' For AB03, 1000 + 300 − 100 = 1200. The title account's 250 carries the
                       ' subtracting sign and shows as −250. Y1's BD08 lines cancel (40 − 40) and
                       ' give no row, and AA01 gives none either. Y2 contributes 77,50 from its
                       ' own database.
                       Assert.Equal({"Y1|AB03Y2200001|Crediti fin. Y22|1200,00", "Y1|AC2020Y22001|Titoli Y22|-250,00", "Y2|BD08Y2200002||77,50"}, Mie)
                   Finally
                       ' The window is closed even when an assertion fails.
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>Account AC02Y2200IMP of Y1: opening 10000 (2019), 7000 (2018); +2000 on 10/03/2019, -500 on 15/06/2019; rate 3%.</summary>
    <Fact>
    Public Sub EstrattoContoComputesBalanceDaysAndInterest()
        Esegui(Sub()
                   Dati()
                   ' The account has openings of 10000 for 2019 and 7000 for 2018, and movements
                   ' on 10/03 and 15/06/2019. The 900 of 2018 must not reach the 2019 statement.
                   Sql("Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('AC02Y22IMP01', 'Crediti impropri Y22')",
                       "Insert into DorbeVan_Net.MA_ChartOfAccountsBalances (Account, BalanceYear, BalanceMonth, BalanceType, Debit, Credit) Values ('AC02Y22IMP01', 2019, 1, 3145728, 10000, 0), ('AC02Y22IMP01', 2018, 1, 3145728, 7000, 0)",
                       "Insert into DorbeVan_Net.MA_JournalEntriesGLDetail (JournalEntryId, Line, Account, DebitCreditSign, Amount, AccRsn, AccrualDate, ValueDate) Values " &
                       "(992221, 1, 'AC02Y22IMP01', 4980736, 2000, 'Y22', '2019-03-10', '2019-03-10'), (992222, 1, 'AC02Y22IMP01', 4980737, 500, 'Y22', '2019-06-15', '2019-06-15'), (992223, 1, 'AC02Y22IMP01', 4980736, 900, 'Y22', '2018-06-15', '2018-06-15')")
                   ' Choosing Y1 fills the account combo with the account inserted above, as the
                   ' next assertion checks.
                   Dim F = ApriReportsBCo("Y1 - Ypsilon uno")
                   Try
                       Assert.Equal("AC02Y22IMP01 - Crediti impropri Y22", F.ComboBox3.Text)
                       F.ComboBox4.Text = "2019"
                       F.TextBox2.Text = "3"
                       Dim Righe As New List(Of String)
                       ' Righe is registered before the click, and the assertions after it read
                       ' the listed rows. Each row holds date, the two movement columns, balance,
                       ' days, month and interest, joined by '|'.
                       Elenco(Righe)
                       F.Button24.PerformClick()
                       ' Days run from a row's date to the next row's date, and the month column
                       ' is that next row's month. Interest is balance × rate × days / 360: 10000
                       ' × 0.03 × 31 / 360 = 25,83, from 31/12/2018 to 31/01/2019.
                       Assert.Contains("31-12-2018|0,00|0,00|10000,00|31|1|25,83", Righe)
                       ' From 28/02 to the movement of 10/03 there are 10 days: 10000 × 0.03 × 10
                       ' / 360 = 8,33.
                       Assert.Contains("28-02-2019|0,00|0,00|10000,00|10|3|8,33", Righe)
                       ' The 2000 raises the balance to 12000, held 21 days to 31/03: 12000 × 0.03
                       ' × 21 / 360 = 21,00.
                       Assert.Contains("10-03-2019|0,00|2000,00|12000,00|21|3|21,00", Righe)
                       ' The 500 lowers it to 11500 for the 15 days to 30/06: 11500 × 0.03 × 15 /
                       ' 360 = 14,375, shown as 14,38.
                       Assert.Contains("15-06-2019|500,00|0,00|11500,00|15|6|14,38", Righe)
                       ' The last row of the year has no following row, so days and interest are
                       ' zero.
                       Assert.Contains("31-12-2019|0,00|0,00|11500,00|0|0|0,00", Righe)
                       ' "Calcola Budget": the balance is the previous year's opening only.
                       F.CheckBox1.Checked = True
                       Dim Budget As New List(Of String)
                       Elenco(Budget)
                       F.Button24.PerformClick()
                       ' Here 12,25 is 7000 × 0.03 × 21 / 360: the same 21 days, applied to the
                       ' smaller balance.
                       Assert.Contains("10-03-2019|0,00|2000,00|7000,00|21|3|12,25", Budget)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EstrattoContoWithoutCompanyIsRefused()
        Esegui(Sub()
                   Dati()
                   ' No company is chosen.
                   Dim F = ApriReportsBCo("")
                   Try
                       Dim Msg As String = Nothing
                       ' The warning box is answered by recording its title and closing it, so the
                       ' click below can return.
                       Rispondi("MessageBoxForm", Sub(m)
                                                      Msg = m.Text
                                                      m.Close()
                                                  End Sub)
                       Dim Righe As New List(Of String)
                       Elenco(Righe)
                       F.Button24.PerformClick()
                       ' The refusal shows both in the warning title and in the empty listing.
                       Assert.Equal("A T T E N Z I O N E !!!", Msg)
                       Assert.Empty(Righe)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' BC company AB: the movements of AC02AB8IMP01 come from BC_MovimentiCoGe (opening entry 10000 on 01/01/2019,
    ''' +2000 on 10/03, -500 on 15/06; 900 of 2018 stays out); the ERP opening balance (7000) counts 0.
    ''' </summary>
    <Fact>
    Public Sub EstrattoContoOfABReadsTheBcMovements()
        Esegui(Sub()
                   Dati()
                   ' AB is deleted and rewritten along with its BC movements, its chart entry and
                   ' its ERP balance, so repeated runs start from the same rows. The company row
                   ' has BC = 1, and the expected rows show the statement then takes its movements
                   ' from BC_MovimentiCoGe.
                   Sql("Delete from AA_Aziende where Codice = 'AB'",
                       "Delete from BC_MovimentiCoGe where Azienda = 'AB'",
                       "Delete from Briririo_Net.MA_ChartOfAccounts where Account = 'AC02AB8IMP01'",
                       "Delete from Briririo_Net.MA_ChartOfAccountsBalances where Account = 'AC02AB8IMP01'",
                       "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, SequenzaReport) Values ('AB', 'AB R8', 'Briririo_Net', 1, 0)",
                       "Insert into Briririo_Net.MA_ChartOfAccounts (Account, Description) Values ('AC02AB8IMP01', 'Crediti impropri AB8')",
                       "Insert into Briririo_Net.MA_ChartOfAccountsBalances (Account, BalanceYear, BalanceMonth, BalanceType, Debit, Credit) Values ('AC02AB8IMP01', 2019, 1, 3145728, 7000, 0)",
                       "Insert into BC_MovimentiCoGe (Azienda, Id, Account, ValueDate, DebitCreditSign, Amount, Debit, Credit) Values " &
                       "('AB', 1, 'AC02AB8IMP01', '2019-01-01', 4980736, 10000, 10000, 0), ('AB', 2, 'AC02AB8IMP01', '2019-03-10', 4980736, 2000, 2000, 0), " &
                       "('AB', 3, 'AC02AB8IMP01', '2019-06-15', 4980737, 500, 0, 500), ('AB', 4, 'AC02AB8IMP01', '2018-06-15', 4980736, 900, 900, 0)")
                   Dim F = ApriReportsBCo("AB - AB R8")
                   Try
                       ' Choosing AB fills the account combo with the account of Briririo_Net
                       ' inserted above.
                       Assert.Equal("AC02AB8IMP01 - Crediti impropri AB8", F.ComboBox3.Text)
                       F.ComboBox4.Text = "2019"
                       F.TextBox2.Text = "3"
                       Dim Righe As New List(Of String)
                       Elenco(Righe)
                       F.Button24.PerformClick()
                       ' Debits show under Entrata here; the 1 January row counts one day more (31).
                       Assert.Contains("31-12-2018|0,00|0,00|0,00|1|1|0,00", Righe)
                       ' The opening entry of 01/01/2019 is a movement with its own row. So the
                       ' 31/12/2018 row above holds a zero balance for 1 day, and this row carries
                       ' 10000 for 31 days: 25,83, as in the ERP test.
                       Assert.Contains("01-01-2019|10000,00|0,00|10000,00|31|1|25,83", Righe)
                       Assert.Contains("28-02-2019|0,00|0,00|10000,00|10|3|8,33", Righe)
                       ' The 2000 shows in the first movement column here, while the ERP statement
                       ' shows it in the second.
                       Assert.Contains("10-03-2019|2000,00|0,00|12000,00|21|3|21,00", Righe)
                       Assert.Contains("15-06-2019|0,00|500,00|11500,00|15|6|14,38", Righe)
                       Assert.Contains("31-12-2019|0,00|0,00|11500,00|0|0|0,00", Righe)
                       ' 31/12/2018, 12 month ends, 3 movement dates: nothing of 2018 nor of the ERP journal.
                       Assert.Equal(16, Righe.Count)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
