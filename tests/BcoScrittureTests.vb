''' <summary>
''' Frm_BCo's jobs on entries and deferrals: budget deletion,
''' the deferrals (risconti) made, undone and deleted, the automatic links, and the lists of a BC
''' company (AB/SL), which read BC_MovimentiIndustriale/BC_MovimentiCoGe instead of the ERP.
''' </summary>
Public Class BcoScrittureTests

    ''' <summary>
    ''' The test year. Every row is written for Anno, and a few for Anno + 1, which must survive the
    ''' year's deletion. The expected string at 271 spells "2031" out, so changing Anno means
    ''' changing that string too.
    ''' </summary>
    Private Const Anno As Integer = 2031
    ''' <summary>The deferrals of the GL line 8810001/1 have RefNo "866E21-1…" (JournalEntryId in hex).</summary>
    Private Shared ReadOnly Rif As String = Hex(8810001) & "-1"

    ''' <summary>
    ''' Company K1 (ERP DorbeVan_Net), K2 (BC); job K8C1, account K8CONTO1 with the voce 8810011 and
    ''' its 12 months; a GL line 8810001/1 (use March-May) with its cost entry 8810001; a BC
    ''' movement 8810003 of K2 on account K8CONTO2 (job K8C2, voce 8810012).
    ''' </summary>
    Private Shared Sub Dati()
        ' Prefix for tables in the ERP database. It matches the DatabaseName given to K1 below,
        ' while K2 is a BC company (BC = 1) with an empty DatabaseName.
        Dim E = "DorbeVan_Net."
        ' Clears the earlier run's rows before inserting, children before parents: months, then
        ' voci, then budgets, and cost detail before cost entries. Rows are picked by company, by
        ' the id range 8810000–8819999 and by RefNo starting with Rif, so deferrals written by a
        ' previous run are removed too. The voci amounts agree with their months: 1200 = 12 × 100
        ' and 600 = 12 × 50.
        Sql("Delete from AA_Aziende where Codice in ('K1','K2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('K1','Prova K1','DorbeVan_Net',0,1,0," & Anno & "), ('K2','Prova K2','',1,1,0," & Anno & ")",
            "Delete from AA_Parametri where Id = 19", "Insert into AA_Parametri (Id, Valore) values (19, '" & Anno & "')",
            "Delete from BCO_MovBudgetRDVociTempi where IdMov between 8810000 and 8819999",
            "Delete from BCO_MovBudgetRDVoci where Azienda in ('K1','K2') or IdMov between 8810000 and 8819999",
            "Delete from BCO_MovBudgetRD where Azienda in ('K1','K2')",
            "Delete from BCO_MovBudgetRDVociMovAnaR where Azienda in ('K1','K2')",
            "Delete from BCO_MovBudgetRDVociUniche where Azienda in ('K1','K2')",
            "Delete from BCO_MovBudgetRDVociSingole where Azienda in ('K1','K2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az = 'K2'",
            "Delete from BCO_PNotaRGenRisc where IdPNota = 8810001",
            "Delete from BC_MovimentiIndustriale where Azienda = 'K2'",
            "Delete from BC_MovimentiCoGe where Azienda = 'K2'",
            "Delete from " & E & "MA_CostAccEntriesDetail where EntryId in (Select EntryId from " & E & "MA_CostAccEntries where RefNo like '" & Rif & "%' or EntryId between 8810000 and 8819999)",
            "Delete from " & E & "MA_CostAccEntries where RefNo like '" & Rif & "%' or EntryId between 8810000 and 8819999",
            "Delete from " & E & "MA_JournalEntries where RefNo like '" & Rif & "%' or JournalEntryId between 8810000 and 8819999",
            "Delete from " & E & "MA_JournalEntriesGLDetail where JournalEntryId between 8810000 and 8819999",
            "Delete from " & E & "MA_ChartOfAccounts where Account like 'K8%'",
            "Insert into " & E & "MA_ChartOfAccounts (Account, Description) values ('K8CONTO1','Conto prova K8')",
            "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('K1','K8C1','K8CONTO1'," & Anno & ",1200,1200), ('K1','K8C1','K8CONTO1'," & Anno + 1 & ",0,0), ('K2','K8C2','K8CONTO2'," & Anno & ",600,600)",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA) values " &
            "(8810011,'K1','K8C1','K8CONTO1'," & Anno & ",'','Voce K8',0,0,1200,0), (8810012,'K2','K8C2','K8CONTO2'," & Anno & ",'','Voce BC K8',0,0,600,0), (8810013,'K1','K8C1','K8CONTO1'," & Anno + 1 & ",'','Voce K8 dopo',0,0,0,0)")
        ' Twelve month rows per voce. IdMovTempi is offset by 0, 100 and 200 from 8810000, so the
        ' three voci never collide and stay inside the range cleared above. K1's 100 a month sums
        ' to the 1200 of its budget, and K2's 50 a month to 600.
        For m = 1 To 12
            Sql("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values " &
                "(" & 8810000 + m & ",8810011," & Anno & "," & m & "," & Anno & "," & m & ",100,0,100), (" & 8810100 + m & ",8810012," & Anno & "," & m & "," & Anno & "," & m & ",50,0,50), (" & 8810200 + m & ",8810013," & Anno + 1 & "," & m & "," & Anno + 1 & "," & m & ",0,0,0)")
        Next
        Sql("Insert into " & E & "MA_JournalEntries (JournalEntryId, RefNo, PostingDate) values (8810001, 'K8PN1', '" & Anno & "-03-10')",
            "Insert into " & E & "MA_JournalEntriesGLDetail (JournalEntryId, Line, SubId, Account, DebitCreditSign, Amount, PostingDate, AccrualDate, StartingOfUseDate, EndingOfUseDate, AccrualDeferralTot) values " &
            "(8810001, 1, 1, 'K8CONTO1', 4980736, 920, '" & Anno & "-03-10', '" & Anno & "-03-10', '" & Anno & "-03-01', '" & Anno & "-05-31', 920)",
            "Insert into " & E & "MA_CostAccEntries (EntryId, JournalEntryId, CrRefId, CrRefSubId, Account, CustSupp, CodeType, RefNo, Notes) values (8810001, 8810001, 8810001, 1, 'K8CONTO1', '', 0, 'K8R1', 'Nota K8')",
            "Insert into " & E & "MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, CodeType, DebitCreditSign, Amount, Perc, AccrualDate, PostingDate, Notes) values " &
            "(8810001, 1, 'K8CONTO1', 'K8C1', 'CC', 7995393, 4980736, 920, 100, '" & Anno & "-03-10', '" & Anno & "-03-10', 'Riga K8')",
            "Insert into BC_MovimentiCoGe (Azienda, Id, Account, ValueDate, DebitCreditSign, Amount, Descrizione, CliFor) values ('K2', 8810003, 'K8BANCA', '" & Anno & "-04-05', 4980737, 75, 'Fattura K8', 'K8F2')",
            "Insert into BC_MovimentiIndustriale (Azienda, Id, Account, ValueDate, DebitCreditSign, Amount, IdCOGE) values ('K2', 8810003, 'K8CONTO2', '" & Anno & "-04-05', 4980736, 75, 8810003)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri) values ('K2', 'K8CONTO2', 'Conto BC K8')")
    End Sub

    ''' <summary>
    ''' Opens the form on a company and selects the first row of ListView1 and then of ListView2,
    ''' clicking each, the same way the user does it. ListView2 is selected only after ListView1's
    ''' click, and Items(0) throws if either list is empty.
    ''' </summary>
    Private Shared Function Apri(ByVal azienda As String) As Frm_BCo
        Dim F = ApriBCo(azienda, Anno)
        F.ListView1.Items(0).Selected = True
        Clic(F.ListView1)
        F.ListView2.Items(0).Selected = True
        Clic(F.ListView2)
        Return F
    End Function

    ''' <summary>The company (typed in lower case) and year go, with their months; the next year stays.</summary>
    <Fact>
    Public Sub CancellazioneBudgetDeletesTheCompanyYear()
        ' Each test runs its body through Esegui and rebuilds the data with Dati first, so tests
        ' do not depend on one another's leftovers.
        Esegui(Sub()
                   Dati()
                   ' No company is passed: the job takes the company from the answers supplied by
                   ' Titoli. The answer "k1" is lower case, so the job has to find K1 regardless
                   ' of case.
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       Titoli("Cancellazione budget", "k1", Anno.ToString)
                       Msg(testi:=Testi)
                       F.ToolStripMenuItem3.PerformClick()
                       ' Single fails if the job shows any message other than the final one.
                       Assert.Equal("Elaborazione terminata", Testi.Single())
                       Assert.Equal("K8C1|K8CONTO1|" & Anno + 1, Righe("Select Commessa, PdC, Anno from BCO_MovBudgetRD where Azienda = 'K1'"))
                       Assert.Equal("8810013", Righe("Select IdMov from BCO_MovBudgetRDVoci where Azienda = 'K1'"))
                       ' In MySQL a comparison yields 0 or 1, so each Sum counts the month rows of
                       ' one voce. The result 0|12|12 means K1's months for Anno are gone, while
                       ' K2's months and K1's Anno + 1 months are all kept.
                       Assert.Equal("0|12|12", Righe("Select Sum(IdMov = 8810011), Sum(IdMov = 8810012), Sum(IdMov = 8810013) from BCO_MovBudgetRDVociTempi where IdMov between 8810000 and 8819999"))
                   Finally
                       ' Closed in Finally so that a failed assertion still closes the form before
                       ' the next test.
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Answers every MsgBox Yes (keeping its text) until stopped.</summary>
    Private Shared Function Sempre(ByVal testi As List(Of String)) As Timer
        ' Polls every 100 ms for open message boxes, so jobs that ask several questions run
        ' unattended. Callers must Stop the timer, as the tests do in Finally.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               ' ToList takes a snapshot, because answering a box closes it and
                               ' changes Application.OpenForms during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   ' A box is recognised only by the type name MessageBoxForm, and
                                   ' its text is read from the private field msgbox_text. If that
                                   ' field is absent, GetField returns Nothing and GetValue
                                   ' throws.
                                   If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                       ' Setting DialogResult on a modal form closes it with that
                                       ' result, so every question gets Yes.
                                       f.DialogResult = DialogResult.Yes
                                   End If
                               Next
                           End Sub
        ' The timer is started before it is returned, so the caller only has to stop it.
        T.Start()
        Return T
    End Function

    ''' <summary>The deferral movements of K1 (RefNo, amount, month of competence, entries), as the automatic deferrals write them.</summary>
    Private Shared Function Risconti() As String
        ' Groups the cost entries whose detail Notes are "K1-" and the year by RefNo, one row per
        ' deferral. It gives the summed amount, the month of the earliest accrual date and how
        ' many journal entries it has; the left join makes that count 0 when the journal is
        ' missing. The tests' expected strings show rows separated by ";" and columns by "|", and
        ' "" when there are none.
        Return Righe("Select C.RefNo, Cast(Sum(D.Amount) as Decimal(15,2)), Month(Min(D.AccrualDate)), Count(Distinct J.JournalEntryId) from DorbeVan_Net.MA_CostAccEntries as C " &
                     "inner join DorbeVan_Net.MA_CostAccEntriesDetail as D on C.EntryId = D.EntryId left join DorbeVan_Net.MA_JournalEntries as J on C.JournalEntryId = J.JournalEntryId " &
                     "where D.Notes = 'K1-" & Anno & "' Group By C.RefNo Order By C.RefNo")
    End Function

    ''' <summary>A cost line of the company's year whose use begins the year before is listed (every company is checked in its own AnnoBco year).</summary>
    <Fact>
    Public Sub ControlloDateCompetenzaListsTheLinesUsedBeforeTheYear()
        Esegui(Sub()
                   Dati()
                   Dim E = "DorbeVan_Net."
                   Sql("Update AA_Aziende set AnnoBco = " & Anno & " where AnnoBco is null",
                       "Insert into " & E & "MA_JournalEntriesGLDetail (JournalEntryId, Line, SubId, Account, PostingDate, StartingOfUseDate, EndingOfUseDate) values (8810002, 1, 1, 'K8CONTO1', '" & Anno & "-01-15', '" & Anno - 1 & "-11-01', '" & Anno & "-02-28')",
                       "Insert into " & E & "MA_CostAccEntries (EntryId, JournalEntryId, CrRefId, CrRefSubId, Account) values (8810002, 8810002, 8810002, 1, 'K8CONTO1')",
                       "Insert into " & E & "MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, PostingDate, Notes) values (8810002, 1, 'K8CONTO1', 'K8C1', 'CC', '" & Anno & "-01-15', 'Riga K8 anno prima')")
                   Dim F = ApriBCo("", Anno)
                   Dim Lista As New List(Of String)
                   Try
                       Elenco(Lista)
                       F.ToolStripMenuItem13.PerformClick()
                       ' Keeps K1's rows and their first two columns only: exactly one row,
                       ' K1|K8CONTO1, so only the line used before the year appears.
                       Assert.Equal({"K1|K8CONTO1"}, Lista.Where(Function(r) r.StartsWith("K1|")).Select(Function(r) String.Join("|", r.Split("|"c).Take(2))).ToArray())
                       Assert.Contains("Riga K8 anno prima", Lista.First(Function(r) r.StartsWith("K1|")))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The automatic deferrals make the deferral of the GL line (storno in March, 310/300/310 over March-May) and
    ''' marks it; Button21 "Cancella risconti" undoes it and drops the links of the entry
    ''' and of its deferral; made again, "Cancellazione risconti errati" deletes it by number.
    ''' </summary>
    <Fact>
    Public Sub RiscontiMadeUndoneAndDeleted()
        Esegui(Sub()
                   Dati()
                   ' K1 opened with its first account and voce selected, so ListView4 and
                   ' ListView5 refer to voce 8810011.
                   Dim F = Apri("K1")
                   Dim Testi As New List(Of String)
                   Dim T = Sempre(Testi)
                   Try
                       F.ToolStripMenuItem8.PerformClick()
                       ' Last, not Single, because the job may show more than one message before
                       ' it ends.
                       Assert.Equal("Operazione terminata", Testi.Last())
                       ' Stato OK on the GL line marks it as deferred. Button21 later needs this
                       ' row, and removing the deferral deletes it.
                       Assert.Equal("OK", Righe("Select Stato from BCO_PNotaRGenRisc where Azienda = 'K1' and IdPNota = 8810001 and Riga = 1"))
                       ' Worked from the 920 at 10 a day. The deferral with suffix -1 reverses
                       ' -920 in March, and -2, -3 and -4 put back 310, 300 and 310 in March,
                       ' April and May, each in one journal entry.
                       Dim Fatti = Rif & "-1|-920,00|3|1;" & Rif & "-2|310,00|3|1;" & Rif & "-3|300,00|4|1;" & Rif & "-4|310,00|5|1"
                       Assert.Equal(Fatti, Risconti())
                       ' The entry and the April deferral linked to the voce.
                       Sql("Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) Select 'K1', EntryId, 1, 8810011, " & Anno & ", 'OK' from DorbeVan_Net.MA_CostAccEntries where EntryId = 8810001 or RefNo = '" & Rif & "-3' and Notes = 'K1-" & Anno & "'")
                       ' Clicking the voce again reloads ListView5 with the two links just
                       ' written.
                       Clic(F.ListView2)
                       Assert.Equal(2, F.ListView5.Items.Count)
                       ' SubItems(9) holds the entry id; the BC test reads the same column.
                       F.ListView5.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(9).Text = "8810001").Selected = True
                       Testi.Clear()
                       F.Button21.PerformClick()
                       ' The only message is the confirmation question, answered Yes by the timer.
                       Assert.Equal("Storno i risconti?", Testi.Single())
                       ' Both links are removed, the entry's own and its April deferral's, even
                       ' though only the entry's row was selected.
                       Assert.Equal("0", Righe("Select Count(*) from BCO_MovBudgetRDVociMovAnaR where Azienda = 'K1'"))
                       Assert.Equal("", Risconti())
                       Assert.Equal("0", Righe("Select Count(*) from BCO_PNotaRGenRisc where Azienda = 'K1'"))
                       ' The original cost detail line stays; only the deferral entries go.
                       Assert.Equal("1", Righe("Select Count(*) from DorbeVan_Net.MA_CostAccEntriesDetail where EntryId = 8810001"))
                       Assert.Equal(0, F.ListView5.Items.Count)
                       ' The entry is unlinked again, so it moves from the linked list to the
                       ' unlinked one.
                       Assert.Equal(1, F.ListView4.Items.Count)
                       ' Made again, then deleted by its number.
                       F.ToolStripMenuItem8.PerformClick()
                       Assert.Equal(Fatti, Risconti())
                       ' The deferrals are deleted by the number Rif, with an empty second answer.
                       Titoli("Cancellazione risconti errati", Rif, "")
                       F.ToolStripMenuItem12.PerformClick()
                       Assert.Equal("", Risconti())
                       ' No cost entry with RefNo starting with Rif is left, so all four deferrals
                       ' are gone.
                       Assert.Equal("0", Righe("Select Count(*) from DorbeVan_Net.MA_CostAccEntries where RefNo like '" & Rif & "%'"))
                   Finally
                       ' The timer is stopped before the form is closed, so it cannot answer boxes
                       ' belonging to later tests.
                       T.Stop()
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The deferral jobs refuse what they cannot do: "Cancella risconti" with no row chosen and on an
    ''' entry with no deferral, "Cancellazione risconti errati" with no company.
    ''' </summary>
    <Fact>
    Public Sub RiscontiJobsRefuseWithoutRowDeferralOrCompany()
        Esegui(Sub()
                   Dati()
                   ' A link exists but no BCO_PNotaRGenRisc row, so the line has never been
                   ' deferred.
                   Sql("Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) values ('K1', 8810001, 1, 8810011, " & Anno & ", 'OK')")
                   Dim F = Apri("K1")
                   Dim Testi As New List(Of String)
                   Try
                       Msg(testi:=Testi)
                       ' The first click has no row selected in ListView5.
                       F.Button21.PerformClick()
                       F.ListView5.Items(0).Selected = True
                       Msg(testi:=Testi)
                       F.Button21.PerformClick()
                       ' The two refusals arrive in order, one per click, and the link survives
                       ' both.
                       Assert.Equal({"Selezionare la riga da cancellare", "Riga non riscontata......"}, Testi.ToArray())
                       Assert.Equal("1", Righe("Select Count(*) from BCO_MovBudgetRDVociMovAnaR where Azienda = 'K1'"))
                   Finally
                       Chiudi(F)
                   End Try
                   ' The same form variable is reused for a form opened with no company, so the
                   ' third refusal can be tested.
                   F = ApriBCo("", Anno)
                   Testi.Clear()
                   Try
                       Msg(testi:=Testi)
                       F.ToolStripMenuItem12.PerformClick()
                       Assert.Equal("Scegliere l'azienda su cui operare!", Testi.Single())
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Cancella risconti on line 1 leaves the link of a deferral of line 10 (RefNo "866E21-10-1").</summary>
    <Fact>
    Public Sub CancellaRiscontiLeavesTheDeferralsOfOtherLines()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into BCO_PNotaRGenRisc (Azienda, IdPNota, Riga, Stato) values ('K1', 8810001, 1, 'OK')",
                       "Insert into DorbeVan_Net.MA_CostAccEntries (EntryId, JournalEntryId, RefNo) values (8810005, 8810005, '" & Rif & "0-1')",
                       "Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) values ('K1', 8810001, 1, 8810011, " & Anno & ", 'OK'), ('K1', 8810005, 1, 8810011, " & Anno & ", 'OK')")
                   Dim F = Apri("K1")
                   Try
                       F.ListView5.Items(0).Selected = True
                       Msg()
                       F.Button21.PerformClick()
                       Assert.Equal("8810005", Righe("Select IdMovAna from BCO_MovBudgetRDVociMovAnaR where Azienda = 'K1'"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Controllo errori associazione deletes K1's link to a line gone from the ERP, and keeps K2's link to its BC movement.</summary>
    <Fact>
    Public Sub ControlloErroriAssociazioneDeletesOnlyTheOrphanLinks()
        Esegui(Sub()
                   Dati()
                   ' The K1 link points at entry 8810009, which is not in the ERP. The K2 link,
                   ' with Riga 0, points at BC movement 8810003, which exists in
                   ' BC_MovimentiIndustriale.
                   Sql("Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) values ('K1', 8810009, 1, 8810011, " & Anno & ", 'OK'), ('K2', 8810003, 0, 8810012, " & Anno & ", 'OK')")
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Dim T = Sempre(Testi)
                   Try
                       ' The list the job produces is thrown away; only the table is checked.
                       Elenco(New List(Of String))
                       F.ControlloErroriAssociazioneScrittureToolStripMenuItem.PerformClick()
                       Assert.Equal("Operazione completata", Testi.Last())
                       Assert.Equal("K2|8810003", Righe("Select Azienda, IdMovAna from BCO_MovBudgetRDVociMovAnaR where Azienda in ('K1','K2')"))
                   Finally
                       T.Stop()
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The unlinked lines of every company are linked to the voci that fit (ERP K1 through
    ''' BCO_MovBudgetRDVociUniche, BC K2 through BCO_MovBudgetRDVociSingole on the job ABIDO002),
    ''' and a voce with no months gets its 12.
    ''' </summary>
    <Fact>
    Public Sub AssociazioneAnaliticaLinksTheLinesOfEveryCompany()
        Esegui(Sub()
                   Dati()
                   ' K1 fits its voce through VociUniche on K8C1. K2's movement fits through
                   ' VociSingole on job ABIDO002 and goes to voce 8810014, not to 8810012 on K8C2.
                   ' Voce 8810014 is inserted without months.
                   Sql("Insert into BCO_MovBudgetRDVociUniche (Azienda, Anno, Pdc, Commessa) values ('K1'," & Anno & ",'K8CONTO1','K8C1')",
                       "Insert into BCO_MovBudgetRDVociSingole (Azienda, Anno, Pdc, Commessa, CliFor) values ('K2'," & Anno & ",'K8CONTO2','ABIDO002','')",
                       "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, CliFor, Descri) values (8810014,'K2','ABIDO002','K8CONTO2'," & Anno & ",'','Voce BC K8 senza mesi')")
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       Msg(testi:=Testi)
                       F.AssociazioneScrittureAnaliticaAToolStripMenuItem.PerformClick()
                       ' The single message starts with "Associate " followed by the result.
                       Assert.StartsWith("Associate ", Testi.Single())
                       ' The K1 link takes date, sign and 920 from its cost entry, with Riga 1.
                       ' The K2 link has Riga 0, and its sign 4980737 is the CoGe row's, not the
                       ' industrial row's 4980736. Rows are ordered by company.
                       Assert.Equal("K1|8810001|1|8810011|K8CONTO1|K8C1|2031-03-10|4980736|920,00|2031|OK;K2|8810003|0|8810014|K8CONTO2|ABIDO002|2031-04-05|4980737|75,00|2031|OK",
                                    Righe("Select Azienda, IdMovAna, Riga, IdMov, Pdc, Commessa, Date_Format(DtaComp, '%Y-%m-%d'), DebitCreditSign, Cast(Importo as Decimal(15,2)), Anno, Stato from BCO_MovBudgetRDVociMovAnaR where Azienda in ('K1','K2') Order By Azienda"))
                       ' The voce without months gets 12 rows from month 1 to 12, all with a
                       ' budget of 0.
                       Assert.Equal("12|1|12|0", Righe("Select Count(*), Min(MeseComp), Max(MeseFin), Cast(Sum(ImportoBudget) as Signed) from BCO_MovBudgetRDVociTempi where IdMov = 8810014 and AnnoComp = " & Anno))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' A BC company's lists (AB/SL branch): the account described from BCO_ZRiclassifica_PDC_DB, its
    ''' industrial movement with the CoGe description to link, the list of unlinked movements,
    ''' then the link and the month's actual cost.
    ''' </summary>
    <Fact>
    Public Sub BcCompanyListsReadTheBcMovements()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("K2")
                   Dim Elenco1 As New List(Of String)
                   Try
                       ' The account comes from the BC movement and its description from
                       ' BCO_ZRiclassifica_PDC_DB.
                       Assert.Equal("K8CONTO2|Conto BC K8", F.ListView1.Items(0).SubItems(1).Text & "|" & F.ListView1.Items(0).SubItems(2).Text)
                       Assert.Equal(1, F.ListView4.Items.Count)
                       ' The unlinked industrial movement shows its id in column 9 and, in column
                       ' 8, the description of the CoGe row it points to.
                       Assert.Equal("8810003|Fattura K8", F.ListView4.Items(0).SubItems(9).Text & "|" & F.ListView4.Items(0).SubItems(8).Text)
                       Elenco(Elenco1)
                       F.ElencoMovimentiNonAssociatiToolStripMenuItem1.PerformClick()
                       Assert.Single(Elenco1)
                       Assert.Contains("K8CONTO2", Elenco1(0))
                       ' Button1 and then Button4 link the selected movement to the voce, in that
                       ' order.
                       F.Button1.PerformClick()
                       F.Button4.PerformClick()
                       Assert.Equal(0, F.ListView4.Items.Count)
                       Assert.Equal("8810003", F.ListView5.Items(0).SubItems(9).Text)
                       ' Items(3) is the fourth row of ListView3. The movement, dated April 5,
                       ' shows there as -75,00 in column 6.
                       Assert.Equal("-75,00", F.ListView3.Items(3).SubItems(6).Text)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

End Class
