''' <summary>The budget-control window Frm_BCo and Frm_AssociaScritture.</summary>
Public Class BcoTests

    ''' <summary>
    ''' Anno is written into AnnoBco of both companies and into every budget row, and Apri opens the
    ''' window on it.
    ''' </summary>
    Private Const Anno As Integer = 2031

    ''' <summary>Company B1 (ERP Briririo_Net), B2 (BC); job B8C1, account CB8CONTO1 with one voce of 12 months and an ERP entry.</summary>
    Private Shared Sub Dati()
        ' Month rows are deleted through a join on the voci before the voci themselves. Once the
        ' voci are gone, their month rows could no longer be found by company. Entry ids
        ' 8800000–8899999 are reserved for these tests.
        Sql("Delete from AA_Aziende where Codice in ('B1','B2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('B1','Prova B1','Briririo_Net',0,1,0," & Anno & "), ('B2','Prova B2','',1,1,0," & Anno & ")",
            "Delete T from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVoci where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRD where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVociMovAnaR where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVociMovAnaRCompleto where Azienda in ('B1','B2')",
            "Delete from Briririo_Net.MA_CostAccEntriesDetail where Job like 'B8%'",
            "Delete from Briririo_Net.MA_CostAccEntries where EntryId between 8800000 and 8899999",
            "Delete from Briririo_Net.MA_ChartOfAccounts where Account like 'CB8%'",
            "Insert into Briririo_Net.MA_ChartOfAccounts (Account, Description) values ('CB8CONTO1','Conto prova B8')",
            "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('B1','B8C1','CB8CONTO1'," & Anno & ",1200,1200)",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA) values (8800001,'B1','B8C1','CB8CONTO1'," & Anno & ",'','Voce prova','',0,1200,0)")
        ' Month rows get ids 8800001–8800012, 100 each, with competence and payment in the same
        ' month. Together they equal the 1200 of the voce and its account row. The addition runs
        ' before the & concatenation.
        For m = 1 To 12
            Sql("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values (" & 8800000 + m & ",8800001," & Anno & "," & m & "," & Anno & "," & m & ",100,0,100)")
        Next
        ' One ERP cost entry of 150 on CB8CONTO1, job B8C1, dated March of Anno. It appears as the
        ' unlinked entry and, once linked, as −150,00 in the month 3 row.
        Sql("Insert into Briririo_Net.MA_CostAccEntries (EntryId, JournalEntryId, Account, CustSupp, CodeType, RefNo, Notes) values (8800001, 8800001, 'CB8CONTO1', '', 0, 'B8R1', 'Nota B8')",
            "Insert into Briririo_Net.MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, CodeType, DebitCreditSign, Amount, Perc, AccrualDate, PostingDate, Notes) values (8800001, 1, 'CB8CONTO1', 'B8C1', 'CC', 7995393, 4980736, 150, 100, '" & Anno & "-03-10', '" & Anno & "-03-10', 'Riga B8')")
    End Sub

    ''' <summary>Opens Frm_BCo from Frm_Menu's button (a child of the main window) and picks company, year, job and account.</summary>
    Private Shared Function Apri(Optional ByVal azienda As String = "B1") As Frm_BCo
        ' ApriBCo opens Frm_BCo on the company and year.
        Dim F = ApriBCo(azienda, Anno)
        ' The first account is clicked so the voci and entry lists load. With no company the list
        ' is empty and nothing is clicked.
        If F.ListView1.Items.Count > 0 Then
            F.ListView1.Items(0).Selected = True
            Clic(F.ListView1)
        End If
        Return F
    End Function

    ''' <summary>Answers the next InputBox with the text (then the action registers what follows).</summary>
    Private Shared Sub Scrivi(ByVal testo As String, Optional ByVal poi As Action = Nothing)
        Rispondi("InputBoxForm", Sub(f)
                                     ' Controlli gives the nested controls, and the first TextBox
                                     ' is the InputBox's input field.
                                     Controlli(f).OfType(Of TextBox)().First().Text = testo
                                     ' poi runs before the InputBox is accepted, so the handler
                                     ' for the next window is in place when it appears.
                                     If poi IsNot Nothing Then poi()
                                     f.AcceptButton.PerformClick()
                                 End Sub)
    End Sub

    ''' <summary>Selects the row of the list whose column c holds the text, and clicks it.</summary>
    Private Shared Sub Scegli(ByVal lista As ListView, ByVal testo As String, Optional ByVal c As Integer = 1)
        ' Column 1 by default. AssociaScritturePairsLinesWithAVoce searches column 14 of its list
        ' of lines.
        lista.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(c).Text = testo).Selected = True
        Clic(lista)
    End Sub

    ''' <summary>
    ''' Answers every window the jobs open until stopped: lists are read (caption: rows) and closed, a
    ''' MsgBox is recorded and answered No, an InputBox gets the next text of Testi (else its default).
    ''' </summary>
    Private Shared Function Automatico(ByVal log As List(Of String), ByVal testi As Queue(Of String)) As Timer
        ' A WinForms Timer ticks on the UI thread, so it keeps firing while modal windows run
        ' their own message loops. The timer is returned so the caller can stop it.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               ' The forms are copied with ToList because closing one changes
                               ' Application.OpenForms during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If Not f.Visible Then Continue For
                                   If TypeOf f Is Frmelenco Then
                                       ' Each list is logged as "L:rows:" followed by rows joined
                                       ' by ";", with each row's columns from 1 on joined by "|"
                                       ' (e.g. "L:1:B8C1|CB8CONTO1|").
                                       log.Add("L:" & DirectCast(f, Frmelenco).ListView1.Items.Count & ":" & String.Join(";", DirectCast(f, Frmelenco).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(x) x.Text)))))
                                       f.Close()
                                   ElseIf f.GetType().Name = "MessageBoxForm" Then
                                       log.Add("M:" & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                       ' Setting DialogResult on a modal form closes it, here with
                                       ' the answer No.
                                       f.DialogResult = DialogResult.No
                                   ElseIf f.AcceptButton IsNot Nothing AndAlso Controlli(f).OfType(Of TextBox)().Any() AndAlso f.Modal Then
                                       ' When the queue is empty, the box keeps its default text.
                                       If testi.Count > 0 Then Controlli(f).OfType(Of TextBox)().First().Text = testi.Dequeue()
                                       log.Add("I:" & f.GetType().Name)
                                       f.AcceptButton.PerformClick()
                                   End If
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a Long. CLng rounds, so fractional amounts
    ''' cannot be checked with it.
    ''' </summary>
    Private Shared Function Conta(ByVal testo As String) As Long
        Dim Rs As New ADODB.Recordset
        Rs.Open(testo, Db, 3, 1)
        Conta = CLng(Rs.Fields(0).Value)
        Rs.Close()
    End Function

    <Fact>
    Public Sub LoadFillsAccountsVociAndMonths()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       Assert.Equal("B8C1", F.ComboBox2.Text)
                       ' One account, one voce in ListView2 and one unlinked ERP entry in
                       ' ListView4, all from Dati.
                       Assert.Equal("CB8CONTO1", F.ListView1.Items(0).SubItems(1).Text)
                       Assert.Equal(1, F.ListView2.Items.Count)
                       Assert.Equal(1, F.ListView4.Items.Count)
                       F.ListView2.Items(0).Selected = True
                       Clic(F.ListView2)
                       Assert.Equal(12, F.ListView3.Items.Count)
                       Assert.Equal("1", F.ListView3.Items(0).SubItems(2).Text)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MonthEditsUpdateTheVoceMonths()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' The voce is picked by its IdMov in column 1, and the month by its number
                       ' in column 2.
                       Scegli(F.ListView2, "8800001")
                       Scegli(F.ListView3, "3", 2)
                       F.TextBoxImportoTempi.Text = "250"
                       F.Button9.PerformClick()
                       Assert.Equal(250, Conta("Select ImportoBudget from BCO_MovBudgetRDVociTempi where IdMov = 8800001 and MeseComp = 3"))
                       ' 1200 − 100 + 250 = 1350, shown in column 4 with a dot for thousands and a
                       ' comma for decimals.
                       Assert.Equal("1.350,00", F.ListView1.Items(0).SubItems(4).Text)
                       ' After Button9 the selection moves on to month 4.
                       Assert.Equal("4", F.ListView3.SelectedItems(0).SubItems(2).Text)
                       ' Button11 sets the payment month, Button13 the payment year and Button14
                       ' the competence year. Month 4 is selected again before each change.
                       F.ComboBoxModificaMF.Text = "7" : F.Button11.PerformClick()
                       Scegli(F.ListView3, "4", 2)
                       F.ComboBoxModificaAF.Text = "2032" : F.Button13.PerformClick()
                       Scegli(F.ListView3, "4", 2)
                       F.ComboBoxModificaAC.Text = "2030" : F.Button14.PerformClick()
                       ' All three changes land on the same month 4 row.
                       Assert.Equal(1, Conta("Select Count(*) from BCO_MovBudgetRDVociTempi where IdMov = 8800001 and MeseComp = 4 and MeseFin = 7 and AnnoFin = 2032 and AnnoComp = 2030"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub NewVoceDuplicateEditAndDelete()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       F.CmdNuovo.PerformClick()
                       F.TextBoxDescrizione.Text = "Nuova B8"
                       ' Months 4–6 with 300 give 100 each. SpostaMesi 1 sets each payment month
                       ' one after the competence month, as checked below.
                       F.ComboBoxMeseInizio.Text = "4" : F.ComboBoxMeseFine.Text = "6"
                       F.TextBoxImporto.Text = "300"
                       F.TextBoxSpostaMesi.Text = "1"
                       F.Button12.PerformClick()
                       Dim Nuova = Conta("Select IdMov from BCO_MovBudgetRDVoci where Descri = 'Nuova B8'")
                       Assert.Equal(3, Conta("Select Count(*) from BCO_MovBudgetRDVociTempi where IdMov = " & Nuova & " and ImportoBudget = 100 and MeseFin = MeseComp + 1"))
                       Assert.Equal(2, F.ListView2.Items.Count)
                       ' Duplicate: a third voce with the same description over the whole year.
                       F.CmdDuplica.PerformClick()
                       ' CmdDuplica keeps the description, so the copy counts as a second voce
                       ' named "Nuova B8".
                       F.TextBoxImporto.Text = "1200"
                       F.Button12.PerformClick()
                       Assert.Equal(2, Conta("Select Count(*) from BCO_MovBudgetRDVoci where Descri = 'Nuova B8'"))
                       ' Edit the header only.
                       Scegli(F.ListView2, Nuova.ToString)
                       F.CmdModifica.PerformClick()
                       F.TextBoxDescrizione.Text = "Cambiata B8"
                       F.CmdSalva.PerformClick()
                       Assert.Equal(1, Conta("Select Count(*) from BCO_MovBudgetRDVoci where Descri = 'Cambiata B8' and IdMov = " & Nuova))
                       ' Delete, refused first.
                       Scegli(F.ListView2, Nuova.ToString)
                       ' The first confirmation is refused, and poi registers the answer to the
                       ' message that follows.
                       Msg(False, poi:=Sub() Msg())
                       F.CmdCancella.PerformClick()
                       ' The refused delete leaves the voce in place.
                       Assert.Equal(1, Conta("Select Count(*) from BCO_MovBudgetRDVoci where IdMov = " & Nuova))
                       Msg()
                       F.CmdCancella.PerformClick()
                       ' A confirmed delete removes the month rows too. The original voce and the
                       ' duplicate remain in the list.
                       Assert.Equal(0, Conta("Select Count(*) from BCO_MovBudgetRDVociTempi where IdMov = " & Nuova))
                       Assert.Equal(2, F.ListView2.Items.Count)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LinkAndUnlinkEntriesOfTheVoce()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       Scegli(F.ListView2, "8800001")
                       ' Button1 then Button4 moves the ERP entry from ListView4 (unlinked) to
                       ' ListView5 (linked).
                       F.Button1.PerformClick()
                       F.Button4.PerformClick()
                       Assert.Equal(0, F.ListView4.Items.Count)
                       Assert.Equal(1, F.ListView5.Items.Count)
                       ' Row 2 is March, the entry's month, and column 6 shows the linked 150 as
                       ' −150,00.
                       Assert.Equal("-150,00", F.ListView3.Items(2).SubItems(6).Text)
                       ' A voce with linked entries cannot be deleted.
                       Dim Testi As New List(Of String)
                       Msg(testi:=Testi)
                       F.CmdCancella.PerformClick()
                       ' With a linked entry the delete is refused, with a message starting "Prima
                       ' di cancellare".
                       Assert.StartsWith("Prima di cancellare", Testi(0))
                       F.ListView5.Items(0).Selected = True
                       ' Button5 unlinks the selected entry, which removes its link row and puts
                       ' it back in ListView4.
                       F.Button5.PerformClick()
                       Assert.Equal(0, Conta("Select Count(*) from BCO_MovBudgetRDVociMovAnaR where Azienda = 'B1'"))
                       Assert.Equal(1, F.ListView4.Items.Count)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub NewAccountAndAccountDelete()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       F.TextBoxPdCNew.Text = "CB8CONTO2"
                       ' CmdPdcNew adds the typed account to ListView1, next to CB8CONTO1.
                       F.CmdPdcNew.PerformClick()
                       Assert.Equal(2, F.ListView1.Items.Count)
                       Scegli(F.ListView1, "CB8CONTO1")
                       ' A refused deletion keeps the account's voce.
                       Msg(False)
                       F.CmdPdCCancella.PerformClick()
                       Assert.Equal(1, Conta("Select Count(*) from BCO_MovBudgetRDVoci where IdMov = 8800001"))
                       Scegli(F.ListView1, "CB8CONTO1")
                       Msg()
                       F.CmdPdCCancella.PerformClick()
                       ' A confirmed deletion removes the account's voce with its month rows,
                       ' leaving only CB8CONTO2.
                       Assert.Equal(0, Conta("Select Count(*) from BCO_MovBudgetRDVociTempi where IdMov = 8800001"))
                       Assert.Equal(1, F.ListView1.Items.Count)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The list jobs of the menus: each shows its list.</summary>
    <Fact>
    Public Sub ListJobsShowTheirLists()
        Esegui(Sub()
                   Dati()
                   ' Parameter row 19 is rewritten to hold Anno before the window opens.
                   Sql("Delete from AA_Parametri where Id = 19", "Insert into AA_Parametri (Id, Valore) values (19, '" & Anno & "')")
                   Dim F = Apri()
                   Dim Log As New List(Of String), Testi As New Queue(Of String)
                   ' The timer answers every window the jobs open, so a PerformClick on a modal
                   ' job returns.
                   Dim T = Automatico(Log, Testi)
                   Dim Esiti As New List(Of String)
                   Try
                       For Each Voce In {F.ElencoMovimentiNonAssociatiToolStripMenuItem1, F.RiepilogoVociTempiToolStripMenuItem1, F.CommesseConScrittureDaAssociareToolStripMenuItem1,
                                         F.ToolStripMenuItem4, F.ToolStripMenuItem9, F.VerificaAssociazionericlassificazioneContiToolStripMenuItem, F.ConfrontoAnaliticaPrimanotaToolStripMenuItem,
                                         F.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem, F.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem,
                                         F.ControlloErroriAssociazioneScrittureToolStripMenuItem, F.TestDispalmaAutomaticoToolStripMenuItem, F.VerificaNumerazioniContiContabiliToolStripMenuItem,
                                         F.GeneraBilancioPerPROFISToolStripMenuItem, F.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem, F.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem}
                           ' Log and Testi are reset for each item, so each result holds only the
                           ' windows of its own job.
                           Log.Clear()
                           Testi.Clear()
                           ' The queued texts answer the job's InputBoxes in the order they
                           ' appear.
                           If Voce Is F.VerificaNumerazioniContiContabiliToolStripMenuItem Then Testi.Enqueue("B8") : Testi.Enqueue("")
                           If Voce Is F.GeneraBilancioPerPROFISToolStripMenuItem Then Testi.Enqueue("0") : Testi.Enqueue("12") : Testi.Enqueue(Anno.ToString)
                           ' An exception is logged as "E:" instead of ending the loop, so every
                           ' item runs and the failures show together.
                           Try
                               Voce.PerformClick()
                           Catch ex As Exception
                               Log.Add("E:" & ex.Message)
                           End Try
                           ' The wait gives the 100 ms timer at least two ticks to handle windows
                           ' still open after PerformClick returns.
                           Attendi(200)
                           Esiti.Add(Voce.Name & " => " & String.Join(" / ", Log))
                       Next
                   Finally
                       ' The timer is stopped before Chiudi so it does not answer windows raised
                       ' while Frm_BCo closes.
                       T.Stop()
                       Chiudi(F)
                   End Try
                   Dim Tutto = String.Join(vbLf, Esiti)
                   Assert.DoesNotContain("E:", Tutto)
                   Assert.Contains("ElencoMovimentiNonAssociatiToolStripMenuItem1 => L:1:B8C1|CB8CONTO1|", Tutto)
                   ' The voce's summary row: company, account, an empty column, job, year, and the
                   ' 100 of one month.
                   Assert.Contains("RiepilogoVociTempiToolStripMenuItem1 => L:1:B1|CB8CONTO1||B8C1|2031|100,0000", Tutto)
                   ' The total count of "L:" must equal the 15 menu items.
                   Assert.Equal(15, Global.System.Text.RegularExpressions.Regex.Matches(Tutto, "L:").Count)
               End Sub)
    End Sub

    ''' <summary>The windows the menus open, and Fine.</summary>
    <Fact>
    Public Sub MenusOpenTheirWindows()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Dim Aperte As New List(Of String)
                   Try
                       For Each Voce In {F.GestioneDirettaDelleTabelleToolStripMenuItem, F.GestioneScritturePerConsolidatoToolStripMenuItem, F.PlanQuinquennaleToolStripMenuItem,
                                         F.ElencoContiperControlloNonRiclassificatiToolStripMenuItem, F.ElencoCompletoTempiToolStripMenuItem1, F.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem,
                                         F.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem, F.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem,
                                         F.AssociaScrittureToolStripMenuItem, F.BCoToolStripMenuItem, F.BCToolStripMenuItem1}
                           ' A snapshot of the open forms lets the tick recognise only the window
                           ' opened by this item.
                           Dim Prima = Application.OpenForms.Cast(Of Form)().ToList()
                           Dim T As New Timer With {.Interval = 150}
                           AddHandler T.Tick, Sub()
                                                  For Each w In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible And Not Prima.Contains(x)).ToList()
                                                      ' The timer stops at the first new window, but the
                                                      ' loop still closes every new window it found.
                                                      T.Stop()
                                                      Aperte.Add(w.GetType().Name)
                                                      ' For Frm_ReportsBCo the company in its combo is
                                                      ' recorded. The expected array requires it to equal
                                                      ' the company chosen in Frm_BCo.
                                                      If TypeOf w Is Frm_ReportsBCo Then Aperte.Add(DirectCast(w, Frm_ReportsBCo).ComboBox1.Text)
                                                      w.Close()
                                                  Next
                                              End Sub
                           T.Start()
                           ' PerformClick returns once the timer has closed the window, whether it
                           ' is modal or not.
                           Voce.PerformClick()
                           T.Stop()
                       Next
                       Assert.Equal({"Frm_GesTab", "Frm_Consolidato", "Frm_Plan", "Frm_RiclassificaConti_Economico", "Frm_EstraiArchiviazione", "Frm_TabellaEdit", "Frm_TabellaEdit", "Frm_TabellaEdit",
                                     "Frm_AssociaScritture", "Frm_ReportsBCo", F.ComboBox1.Text, "Frm_ReportsBC"}, Aperte.ToArray())
                       ' CmdFine closes and disposes Frm_BCo. Chiudi in Finally still runs
                       ' afterwards.
                       F.CmdFine.PerformClick()
                       Assert.True(F.IsDisposed)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>A job that needs a company says so when none is chosen.</summary>
    <Fact>
    Public Sub JobsWithoutCompanyAreRefused()
        Esegui(Sub()
                   Dati()
                   ' With no company, ListView1 is empty and Apri clicks no account.
                   Dim F = Apri("")
                   Dim Testi As New List(Of String)
                   Try
                       ' Each job shows one message, so one answer is registered before each
                       ' click.
                       Msg(testi:=Testi)
                       F.ElencoMovimentiNonAssociatiToolStripMenuItem1.PerformClick()
                       Msg(testi:=Testi)
                       F.RiepilogoVociTempiToolStripMenuItem1.PerformClick()
                       Assert.Equal({"Scegliere l'azienda su cui operare!", "Scegliere azienda e anno........"}, Testi.ToArray())
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Frm_AssociaScritture: the company's unlinked lines, "Avanti" to the voci, "Associa".</summary>
    <Fact>
    Public Sub AssociaScritturePairsLinesWithAVoce()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' The answer is registered before the menu click because
                       ' Frm_AssociaScritture opens modally.
                       Rispondi("Frm_AssociaScritture", Sub(w)
                                                            Dim A = DirectCast(w, Frm_AssociaScritture)
                                                            Try
                                                                A.ComboBox1.SelectedItem = A.ComboBox1.Items.Cast(Of String)().First(Function(x) x.StartsWith("B1"))
                                                                ' The unlinked line is found by the entry id 8800001
                                                                ' in column 14.
                                                                Scegli(A.ListView1, "8800001", 14)
                                                                ' Button15 ("Avanti") moves on to the voci, where
                                                                ' the voce 8800001 is chosen.
                                                                A.Button15.PerformClick()
                                                                Scegli(A.ListView2, "8800001")
                                                                ' Msg answers the confirmation that Button4
                                                                ' ("Associa") raises.
                                                                Msg()
                                                                A.Button4.PerformClick()
                                                            Finally
                                                                ' The window is closed in Finally so the
                                                                ' PerformClick below returns even if a step fails.
                                                                A.Close()
                                                            End Try
                                                        End Sub)
                       F.AssociaScrittureToolStripMenuItem.PerformClick()
                       ' Exactly one link row ties voce 8800001 to entry 8800001 for B1 and Anno.
                       Assert.Equal(1, Conta("Select Count(*) from BCO_MovBudgetRDVociMovAnaR where Azienda = 'B1' and IdMov = 8800001 and IdMovAna = 8800001 and Anno = " & Anno))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

End Class
