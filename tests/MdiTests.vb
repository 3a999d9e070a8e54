Imports System.Reflection

''' <summary>The main window's jobs: FrmMDI's menu items and toolbar.</summary>
Public Class MdiTests

    ''' <summary>Starts My.Forms' FrmMDI (as the program does), logged in as a TipoUtente 0 user.</summary>
    Private Shared Function Avvia() As FrmMDI
        ' A fresh start: no single-instance window is open.
        frm_CheckScritture_attivo = False : frm_Acconti_attivo = False : frm_RegFineMese_attivo = False
        frm_CashFlow_attivo = False : frm_AssociaConti_attivo = False
        ' Every test in this class logs in as M7ADMIN.
        Return AvviaMdi("M7ADMIN")
    End Function

    ''' <summary>Answers the InputBox with this caption with the text, as a user types it and presses OK.</summary>
    Private Shared Sub Scrivi(ByVal titolo As String, ByVal testo As String, Optional ByVal poi As Action = Nothing)
        Rispondi(titolo, Sub(f)
                      ' Only the first TextBox of the dialog is filled.
                      Dim Casella = Controlli(f).OfType(Of TextBox)().First()
                      Casella.Text = testo
                      ' poi runs before OK, so that the answer for the next window is already set
                      ' up when OK lets the program go on and open it.
                      If poi IsNot Nothing Then poi()
                      ' AcceptButton is the dialog's OK button, so this works the same way as the
                      ' Enter key.
                      f.AcceptButton.PerformClick()
                  End Sub)
    End Sub

    ''' <summary>Reads the next list window (caption, rows), then picks the row whose first column is scelta, or closes it.</summary>
    Private Shared Sub Elenco(ByVal letto As Action(Of String, List(Of String())), Optional ByVal scelta As String = Nothing, Optional ByVal poi As Action = Nothing)
        Rispondi("Frmelenco", Sub(f)
                           Dim Lv = DirectCast(f, Frmelenco).ListView1
                           ' Skip(1) drops the item's own text, so r(0) in each row is the
                           ' ListView's second column (SubItems(1)), the same column that scelta
                           ' is compared with.
                           Dim Righe = Lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(s) s.Text).ToArray()).ToList()
                           letto(f.Text, Righe)
                           ' As in Scrivi, poi sets up the answers for whatever the pick opens
                           ' before the pick is made.
                           If poi IsNot Nothing Then poi()
                           Dim Voce = Lv.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) scelta IsNot Nothing AndAlso i.SubItems(1).Text = scelta)
                           ' With no scelta, or a value that is not in the list, the window is
                           ' just closed, which ends a chain of reopened lists.
                           If Voce Is Nothing Then
                               f.Close()
                           Else
                               Voce.Selected = True
                               ' A ListView has no public way to raise a double-click, so the
                               ' protected Control.OnDoubleClick is invoked by reflection on the
                               ' selected item, reaching the window's handler as a user's
                               ' double-click would.
                               GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Lv, {EventArgs.Empty})
                           End If
                       End Sub)
    End Sub

    ''' <summary>
    ''' Caption of the InputBox that asks for the JournalEntryId of the picked schedule.
    ''' </summary>
    Private Const Sistemazione As String = "Sistemazione apertura partite senza riferimento a primanota"

    Private Shared Function Partita(ByVal id As Integer, ByVal cliente As String) As String
        ' JournalEntryId starts at 0, which is the value the later assertions read as "nothing
        ' written".
        Return "Insert into Briririo_Net.MA_PyblsRcvblsDetails (PymtSchedId, InstallmentType, OpeningDate, CustSuppType, CustSupp, CRRefType, JournalEntryId) Values (" & id & ", 5505024, '2021-05-03', 3211264, '" & cliente & "', 0, 0)"
    End Function

    Private Shared Function Coppia(ByVal voce As ToolStripMenuItem, ByVal f As Form) As Tuple(Of ToolStripMenuItem, Form)
        ' Tuple.Create keeps both types, so an array of pairs can be looped over with Item1
        ' clicked and Item2 checked.
        Return Tuple.Create(voce, f)
    End Function

    Private Shared Function Registrazione(ByVal id As Integer) As Integer
        ' CInt on Nothing gives 0, so a missing row would read the same as an unwritten id.
        Return CInt(Valore("Select JournalEntryId from Briririo_Net.MA_PyblsRcvblsDetails where PymtSchedId = " & id))
    End Function

    Private Shared Function Valore(ByVal testo As String) As Object
        Dim Rs As New ADODB.Recordset
        ' Cursor type 3 is a static cursor and lock type 1 is read-only, which is enough for
        ' reading a single value.
        Rs.Open(testo, Db, 3, 1)
        ' Only the first column of the first row is returned; an empty result gives Nothing.
        ' Assigning to the function name sets the return value, so the recordset can still be
        ' closed afterwards.
        Valore = If(Rs.EOF, Nothing, Rs.Fields(0).Value)
        Rs.Close()
    End Function

    ' The picked schedule gets the JournalEntryId typed in, in the ERP database; the list comes back without it.
    <Fact>
    Public Sub PaymentsWithoutJournalEntryGetTheIdTypedIn()
        Esegui(Sub()
            Sql("Delete from Briririo_Net.MA_PyblsRcvblsDetails where PymtSchedId in (7100001, 7100002)",
                Partita(7100001, "M7C01"), Partita(7100002, "M7C02"))
            Dim Mdi = Avvia()
            Try
                ' Each list window read adds its caption and rows, so Liste(0) is the first list
                ' and Liste(1) is the one shown again after the write.
                Dim Titoli As New List(Of String), Liste As New List(Of List(Of String()))
                Dim Leggi = Sub(t As String, r As List(Of String()))
                                Titoli.Add(t)
                                Liste.Add(r)
                            End Sub
                Elenco(Leggi, "7100001", Sub()
                                             ' Chain: pick 7100001, type 4242, answer True to the
                                             ' confirmation, then read the reopened list and close
                                             ' it.
                                             Scrivi(Sistemazione, "4242", Sub() Msg(True, poi:=Sub() Elenco(Leggi)))
                                         End Sub)
                Mdi.ElencoPartiteSenzaPrimanotaToolStripMenuItem.PerformClick()
                ' Two lists: the first one and the reopened one; because the second has no scelta,
                ' it is closed and the loop ends.
                Assert.Equal(2, Liste.Count)
                Assert.Equal("Elenco apertura partite senza riferimento a primanota", Titoli(0))
                Assert.Contains(Liste(0), Function(r) r(0) = "7100001" AndAlso r(1) = "M7C01")
                Assert.DoesNotContain(Liste(1), Function(r) r(0) = "7100001")
                Assert.Contains(Liste(1), Function(r) r(0) = "7100002")
                Assert.Equal(4242, Registrazione(7100001))
                ' The schedule that was not picked keeps its 0.
                Assert.Equal(0, Registrazione(7100002))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' A harmless mistake: the answer 0 writes nothing and the list comes back with the row.
    <Fact>
    Public Sub AnswerZeroToTheJournalEntryWritesNothing()
        Esegui(Sub()
            Sql("Delete from Briririo_Net.MA_PyblsRcvblsDetails where PymtSchedId = 7100003",
                Partita(7100003, "M7C03"))
            Dim Mdi = Avvia()
            Try
                Dim Liste As New List(Of List(Of String()))
                ' No confirmation answer sits between the typed 0 and the reopened list; the list
                ' comes back, still showing the row.
                Elenco(Sub(t, r) Liste.Add(r), "7100003", Sub() Scrivi(Sistemazione, "0", Sub() Elenco(Sub(t, r) Liste.Add(r))))
                Mdi.ElencoPartiteSenzaPrimanotaToolStripMenuItem.PerformClick()
                Assert.Equal(2, Liste.Count)
                Assert.Contains(Liste(1), Function(r) r(0) = "7100003")
                Assert.Equal(0, Registrazione(7100003))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' Two dates through ChiediData; the picked invoice gets RIF_PAGAMENTO, a refused confirmation writes nothing.
    <Fact>
    Public Sub InvoicesWithoutPaymentReferenceGetThePaymentDocument()
        Esegui(Sub()
            Sql("Delete from DW_Documenti where Id in (7100001, 7100002)",
                "Insert into DW_Documenti (Id, CodDocumento, Barcode, DataProtocollo, RIF_PAGAMENTO) Values (7100001, 'FTA', 'M7BAR1', '2031-03-15', ''), (7100002, 'FTE', 'M7BAR2', '2031-03-16', '')")
            Dim Mdi = Avvia()
            Try
                Dim Titoli As New List(Of String), Liste As New List(Of List(Of String()))
                Dim Leggi = Sub(t As String, r As List(Of String()))
                                Titoli.Add(t)
                                Liste.Add(r)
                            End Sub
                ' The first pick is refused at the confirmation, the second one is written.
                Dim Scegli = Sub(si As Boolean, poi As Action) Scrivi("Pagamenti", "42", Sub() Msg(si, poi:=poi))
                ' The two "Data" prompts are answered in order, start then end of the period: the
                ' second answer is set up inside the first.
                Scrivi("Data", "01/03/2031", Sub() Scrivi("Data", "31/03/2031"))
                ' Pick, type 42 and refuse, giving Liste(1) with the row still there; pick again,
                ' type 42 and confirm, giving Liste(2) without it. That makes three lists.
                Elenco(Leggi, "7100001", Sub() Scegli(False, Sub() Elenco(Leggi, "7100001", Sub() Scegli(True, Sub() Elenco(Leggi)))))
                Mdi.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.PerformClick()
                Assert.Equal(3, Liste.Count)
                Assert.Equal("Fatture senza riferimenti pagamento", Titoli(0))
                Assert.Contains(Liste(1), Function(r) r(0) = "7100001")
                Assert.DoesNotContain(Liste(2), Function(r) r(0) = "7100001")
                Assert.Contains(Liste(2), Function(r) r(0) = "7100002")
                ' The typed 42 is stored zero-padded as 00042 inside the reference.
                Assert.Equal("M7-TES-31/00042", Valore("Select RIF_PAGAMENTO from DW_Documenti where Id = 7100001"))
                Assert.Equal("", Valore("Select RIF_PAGAMENTO from DW_Documenti where Id = 7100002"))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' An empty document number (Cancel) shows the list again and writes nothing.
    <Fact>
    Public Sub InvoicesWithoutPaymentReferenceTakeAnEmptyDocumentNumber()
        Esegui(Sub()
            Sql("Delete from DW_Documenti where Id = 7100001",
                "Insert into DW_Documenti (Id, CodDocumento, Barcode, DataProtocollo, RIF_PAGAMENTO) Values (7100001, 'FTA', 'M7BAR1', '2031-03-15', '')")
            Dim Mdi = Avvia()
            Try
                Dim Liste As New List(Of List(Of String()))
                Scrivi("Data", "01/03/2031", Sub() Scrivi("Data", "31/03/2031"))
                ' An empty answer is what Cancel gives; the list reappears and no reference is
                ' written.
                Elenco(Sub(t, r) Liste.Add(r), "7100001", Sub() Scrivi("Pagamenti", "", Sub() Elenco(Sub(t, r) Liste.Add(r))))
                Mdi.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.PerformClick()
                ' Two lists: the first one and the reopened one.
                Assert.Equal(2, Liste.Count)
                Assert.Equal("", Valore("Select RIF_PAGAMENTO from DW_Documenti where Id = 7100001"))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ''' <summary>Clicks the item and returns the caption and rows of the list window it opens.</summary>
    Private Shared Function Lista(ByVal voce As ToolStripMenuItem, Optional ByVal prima As Action = Nothing) As Tuple(Of String, List(Of String()))
        Dim Letto As Tuple(Of String, List(Of String())) = Nothing
        ' prima runs before the click so that prompts shown before the list, such as a date,
        ' already have their answers.
        If prima IsNot Nothing Then prima()
        Elenco(Sub(t, r) Letto = Tuple.Create(t, r))
        voce.PerformClick()
        ' Letto stays Nothing if the click opened no list window, so this fails instead of
        ' returning an empty result.
        Assert.NotNull(Letto)
        Return Letto
    End Function

    ' The lists of XX_Partite.
    <Fact>
    Public Sub ListsOfTheOpenItems()
        Esegui(Sub()
            Sql("Delete from XX_Partite where Azienda = 'M1'", "Delete from AA_Commesse where Azienda = 'M1'",
                "Insert into AA_Commesse (Azienda, Commessa) Values ('M1', 'M7J3')",
                "Insert into XX_Partite (IdPartite, Azienda, Gruppo, Commessa, CliFor, Riga, Bloccata, TbModified) Values (7101, 'M1', '', 'M7J1', 'M7C1', 0, 0, '2031-01-10'), " &
                "(7102, 'M1', 'G', 'M7J2', 'M7C2', 5, 1, '2031-01-10'), (7103, 'M1', 'G', 'M7J3', 'M7C3', 4, 0, '2030-01-10')")
            Dim Mdi = Avvia()
            Try
                ' Rows of company M1 are those with "M1" in any column; only their first column is
                ' kept.
                Dim Nostre = Function(x As Tuple(Of String, List(Of String()))) x.Item2.Where(Function(r) r.Contains("M1")).Select(Function(r) r(0)).ToArray()
                Dim L = Lista(Mdi.ListaRigheIncompleteDaPartitariToolStripMenuItem)
                Assert.Equal("Righe incomplete partitari", L.Item1)
                Assert.Equal({"7101"}, Nostre(L))
                L = Lista(Mdi.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem)
                Assert.Equal("Clienti/Fornitori incompleti", L.Item1)
                Assert.Equal({"M1"}, Nostre(L))
                ' In this list the company comes first and the incomplete customer M7C1 second.
                Assert.Equal("M7C1", L.Item2.Single(Function(r) r(0) = "M1")(1))
                L = Lista(Mdi.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem)
                Assert.Equal("Righe partite con commessa errata", L.Item1)
                ' AA_Commesse holds only M7J3 for M1.
                Assert.Equal({"7101"}, Nostre(L))
                L = Lista(Mdi.ElencoPartiteBloccateToolStripMenuItem)
                Assert.Equal("Partite bloccate", L.Item1)
                Assert.Equal({"7102"}, Nostre(L))
                L = Lista(Mdi.ElencoPartiteAperteDalToolStripMenuItem, Sub() Scrivi("Data", "01/01/2031"))
                ' The typed date is also used in the caption.
                Assert.Equal("Partite aperte dal 01/01/2031", L.Item1)
                ' 7103 was last changed in 2030, before the date typed, and does not appear.
                Assert.Equal({"7101"}, Nostre(L))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' The lists of the menus (also an empty result).
    <Fact>
    Public Sub ListsOfAccountsEntriesAndBco()
        Esegui(Sub()
            Sql("Delete from XX_BilanciPerCommesse where Azienda = 'M1'", "Delete from XX_Actual where Azienda = 'M1'",
                "Delete from XX_BCORettificato_New where Azienda = 'M1'", "Delete from AA_Commesse where Azienda = 'M1'",
                "Delete from AA_PdC where Pdc like 'M7%'",
                "Insert into AA_Commesse (Azienda, Commessa) Values ('M1', 'M7J3')",
                "Insert into XX_BilanciPerCommesse (Azienda, Commessa, Account) Values ('M1', '', 'M7A1'), ('M1', 'M7J1', 'M7A2')",
                "Insert into XX_Actual (Azienda, Commessa, Gruppo, CliFor, Pdc, IdMov, Riga) Values ('M1', '', 'G1', 'M7C1', 'M7P1', 7101, 0), ('M1', 'M7J3', 'G1', 'M7C2', 'M7P1', 7102, 3)",
                "Insert into XX_BCORettificato_New (Azienda, Commessa, Pdc, Riga, MeseComp, Importo) Values ('M1', 'M7J1', 'M7P1', 0, 7, 200), ('M1', '', 'M7P2', 5, 7, 300), ('M1', 'M7J1', 'M7P3', 5, 7, 100)",
                "Insert into AA_PdC (Pdc, DescrizioneConto, PercIVA) Values ('M7P1', 'Conto M7', 22), ('M7P2', 'Conto M7 esente', 0)")
            Dim Mdi = Avvia()
            Try
                ' Column k of the rows whose first column is company M1.
                Dim Di = Function(x As Tuple(Of String, List(Of String())), k As Integer) x.Item2.Where(Function(r) r(0) = "M1").Select(Function(r) r(k)).ToArray()
                Dim L = Lista(Mdi.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem)
                Assert.Equal("Conti senza commessa", L.Item1)
                Assert.Equal({"M7A1"}, Di(L, 2))
                L = Lista(Mdi.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem)
                Assert.Equal("Clienti/Fornitori incompleti", L.Item1)
                Assert.Equal({"M7C1"}, Di(L, 1))
                L = Lista(Mdi.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem)
                Assert.Equal({"M7C1"}, Di(L, 3))
                L = Lista(Mdi.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem)
                Assert.Equal("Righe incomplete BCO", L.Item1)
                Assert.Equal({"M7P1"}, Di(L, 2))
                L = Lista(Mdi.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem)
                Assert.Equal({"M7P1", "M7P2"}, Di(L, 2))
                ' The BCO Rettificato prompt takes a company code: M1 lists all three of its rows,
                ' M7 lists none.
                L = Lista(Mdi.ToolStripMenuItem5, Sub() Scrivi("BCO Rettificato", "M1"))
                Assert.Equal({"M7P1", "M7P2", "M7P3"}, Di(L, 2))
                L = Lista(Mdi.ToolStripMenuItem5, Sub() Scrivi("BCO Rettificato", "M7"))
                ' An empty result still opens the list window, since Lista would fail otherwise.
                Assert.Empty(L.Item2)
                L = Lista(Mdi.ToolStripMenuItem6, Sub() Scrivi("Iterrogazione conteggi IVA", "7"))
                Assert.Equal("Interrogazione IVA", L.Item1)
                Dim Iva = L.Item2.Single(Function(r) r(0) = "M1")
                Assert.Equal("M7P1", Iva(1))
                ' M7P1's only row in month 7 has Importo 200 and PercIVA 22, so 200 × 22% = 44.
                Assert.Equal(44D, CDec(Iva(6)))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' Customers/suppliers of every company's ERP database; the prefix exclusions hold also without an options row.
    <Fact>
    Public Sub ErpCustomersWithoutCategoryOrJob()
        Esegui(Sub()
            Sql("Delete from AA_Aziende where Codice in ('M1', 'M2')",
                "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva) Values ('M1', 'Prova M1', 'Briririo_Net', 0, 1), ('M2', 'Prova M2', 'DorbeVan_Net', 0, 1)")
            For Each Erp In {"Briririo_Net", "DorbeVan_Net"}
                ' Both ERP databases are cleared because the list reads every company's database,
                ' and rows from earlier runs would add entries.
                Sql("Delete from " & Erp & ".MA_PyblsRcvbls where PymtSchedId between 7100010 and 7100019",
                    "Delete from " & Erp & ".MA_CustSupp where CustSupp in ('M7C01', 'FNM71', 'M7C02', 'M7F01', 'M7C05')",
                    "Delete from " & Erp & ".MA_CustSuppCustomerOptions where Customer = 'M7C02'", "Delete from " & Erp & ".MA_CustSuppSupplierOptions where Supplier = 'M7F01'")
            Next
            Sql("Insert into Briririo_Net.MA_PyblsRcvbls (PymtSchedId, CustSuppType, CustSupp, DocumentDate, Job) Values (7100011, 3211264, 'M7C01', '2023-02-01', ''), (7100012, 3211264, 'FNM71', '2023-02-01', ''), (7100013, 3211264, 'M7C02', '2023-02-01', 'M7J1'), (7100014, 3211265, 'M7F01', '2023-02-01', '')",
                "Insert into Briririo_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName) Values (3211264, 'M7C01', 'Cliente M7'), (3211264, 'FNM71', 'Escluso M7'), (3211264, 'M7C02', 'Con categoria M7')",
                "Insert into Briririo_Net.MA_CustSuppCustomerOptions (CustSuppType, Customer, Category) Values (3211264, 'M7C02', 'CAT')",
                "Insert into Briririo_Net.MA_CustSuppSupplierOptions (CustSuppType, Supplier, Category) Values (3211265, 'M7F01', '')",
                "Insert into DorbeVan_Net.MA_PyblsRcvbls (PymtSchedId, CustSuppType, CustSupp, DocumentDate, Job) Values (7100015, 3211264, 'M7C05', '2023-02-01', '')",
                "Insert into DorbeVan_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName) Values (3211264, 'M7C05', 'Cliente DorbeVan M7')")
            Dim Mdi = Avvia()
            Try
                ' Rows of M1 and M2 with all columns joined by "|".
                Dim Nostre = Function(x As Tuple(Of String, List(Of String()))) x.Item2.Where(Function(r) r(0) = "M1" OrElse r(0) = "M2").Select(Function(r) String.Join("|", r)).ToArray()
                Dim L = Lista(Mdi.ToolStripMenuItem9)
                Assert.Equal("CLI/FOR senza categoria", L.Item1)
                ' FNM71 is left out by its prefix even though it has no options row; M7C02 has
                ' category CAT; the supplier M7F01 has no CustSupp row, so its name is empty.
                Assert.Equal({"M1|C|M7C01|Cliente M7", "M1|F|M7F01|", "M2|C|M7C05|Cliente DorbeVan M7"}, Nostre(L))
                L = Lista(Mdi.ElencoClientiSenzaCommessaToolStripMenuItem)
                Assert.Equal("Clienti senza commessa", L.Item1)
                ' M7C02 has job M7J1, so it is not among the customers without a job.
                Assert.Equal({"M1|M7C01|Cliente M7", "M2|M7C05|Cliente DorbeVan M7"}, Nostre(L))
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ''' <summary>The table editor the item opens as a child of the main window.</summary>
    Private Shared Function Tabella(ByVal Mdi As FrmMDI, ByVal voce As ToolStripMenuItem, ByVal nome As String) As Frm_TabellaEdit
        voce.PerformClick()
        ' The pause gives the child window time to open before it is looked for.
        Attendi(100)
        ' Single throws if none or more than one editor with this caption is open, so each editor
        ' must be closed with CmdFine before the next one with the same caption opens.
        Return Mdi.MdiChildren.OfType(Of Frm_TabellaEdit)().Single(Function(f) f.Text = nome)
    End Function

    Private Shared Function Dati(ByVal f As Frm_TabellaEdit) As DataTable
        Return DirectCast(f.DataGridView1.DataSource, DataTable)
    End Function

    ' The Atti tables in the grid; rows added, changed and deleted on AT_Soggetti.
    <Fact>
    Public Sub AttiTablesAreEditedInTheGrid()
        Esegui(Sub()
            Sql("Delete from AT_Soggetti where Codice like 'M7%'", "Delete from AT_TipoAtto where CodiceTipoAtto like 'M7%'",
                "Delete from AT_Commesse where Codice like 'M7%'", "Delete from AT_Uffici where Ufficio like 'M7%'",
                "Insert into AT_Soggetti (Codice) Values ('M7S01'), ('M7S04')", "Insert into AT_TipoAtto (CodiceTipoAtto) Values ('M7T1')",
                "Insert into AT_Commesse (Codice) Values ('M7K1')", "Insert into AT_Uffici (Ufficio) Values ('M7 Ufficio')")
            Dim Mdi = Avvia()
            Try
                Dim F = Tabella(Mdi, Mdi.SoggettiToolStripMenuItem, "AT_Soggetti")
                Dim T = Dati(F)
                ' One row renamed, one deleted and one added, all saved together by CmdRegistra.
                T.Select("Codice = 'M7S01'")(0)("Codice") = "M7S03"
                T.Select("Codice = 'M7S04'")(0).Delete()
                T.Rows.Add("M7S02")
                F.CmdRegistra.PerformClick()
                F.CmdFine.PerformClick()
                ' M7S01 is now M7S03, M7S04 is gone and M7S02 is new, so the sorted list is
                ' "M7S02,M7S03".
                Assert.Equal("M7S02,M7S03", Valore("Select Group_Concat(Codice order by Codice) from AT_Soggetti where Codice like 'M7%'"))
                For Each V In {Tuple.Create(Mdi.ToolStripMenuItem11, "AT_TipoAtto", "M7T1"), Tuple.Create(Mdi.CommesseToolStripMenuItem, "AT_Commesse", "M7K1"),
                               Tuple.Create(Mdi.DestinatariAvvisiToolStripMenuItem, "AT_Uffici", "M7 Ufficio")}
                    F = Tabella(Mdi, V.Item1, V.Item2)
                    ' These three tables are only opened, checked for their seeded row and closed.
                    Assert.Contains(Dati(F).Rows.Cast(Of DataRow)(), Function(r) r(0).ToString = V.Item3)
                    F.CmdFine.PerformClick()
                Next
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' Each window opens once as a child; a second click says it is open.
    <Fact>
    Public Sub SingleInstanceWindowsOpenOnce()
        Esegui(Sub()
            Dim Mdi = Avvia()
            Try
                For Each V In {Coppia(Mdi.ToolStripMenuItem4, Finestre.FrmCashFlow),
                               Coppia(Mdi.ToolStripMenuItem7, Finestre.AssociaConti),
                               Coppia(Mdi.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem, Finestre.FrmCheckScritture),
                               Coppia(Mdi.GesationeAccontiToolStripMenuItem, Finestre.FrmAcconti),
                               Coppia(Mdi.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem, Finestre.FrmRegFineMese)}
                    V.Item1.PerformClick()
                    Assert.True(V.Item2.Visible, V.Item2.Name)
                    Assert.Same(Mdi, V.Item2.MdiParent)
                    Dim Avviso As Boolean = False
                    ' The second click's message is answered False, and its poi records that a
                    ' notice appeared.
                    Msg(False, poi:=Sub() Avviso = True)
                    V.Item1.PerformClick()
                    ' The pause lets the message from the second click appear before Avviso is
                    ' checked.
                    Attendi()
                    Assert.True(Avviso, V.Item2.Name)
                    ' The second click does not add another child of the same type.
                    Assert.Equal(1, Mdi.MdiChildren.Count(Function(f) f.GetType() Is V.Item2.GetType()))
                    ' Closing the window clears its flag, as the check after the loop expects for
                    ' four of them.
                    V.Item2.Close()
                Next
                Assert.Equal(1, TipoTrasferimentoFattureAcq)
                ' With every window closed, none of these four windows is marked open.
                Assert.False(frm_AssociaConti_attivo Or frm_CheckScritture_attivo Or frm_Acconti_attivo Or frm_RegFineMese_attivo)
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' The windows of the menus and Interrogazioni › BCo storico: each opens its window.
    <Fact>
    Public Sub MenuItemsOpenTheirWindows()
        Esegui(Sub()
            Sql("Delete from AA_Aziende where Codice in ('M1', 'M2')",
                "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva) Values ('M1', 'Prova M1', 'Briririo_Net', 0, 1)")
            Dim Mdi = Avvia()
            Try
                Dim Aperte As New List(Of String)
                ' The handler is set before the click because the window is modal: PerformClick
                ' returns only after the handler has closed it.
                Dim Modale = Sub(voce As ToolStripMenuItem, nome As String, controllo As Action(Of Form))
                                 Rispondi(nome, Sub(f)
                                                    Aperte.Add(nome)
                                                    If controllo IsNot Nothing Then controllo(f)
                                                    f.Close()
                                                End Sub)
                                 voce.PerformClick()
                             End Sub
                Dim Aziende As New List(Of String)
                Modale(Mdi.VociToolStripMenuItem, "Frm_ListaVoci", Sub(f) Aziende.AddRange(DirectCast(f, Frm_ListaVoci).ComboBox1.Items.Cast(Of Object).Select(Function(x) x.ToString)))
                Assert.Contains("M1 - Prova M1", Aziende)
                Modale(Mdi.ToolStripMenuItem8, "Frm_Fidi", Nothing)
                Dim Modo As Integer = 0
                ' ModoArchiviazione is read while the window is open.
                Modale(Mdi.EliminaUnelaborazioneToolStripMenuItem, "Frm_CancellaImportazione", Sub(f) Modo = ModoArchiviazione)
                Assert.Equal(1, Modo)
                Modale(Mdi.ToolStripMenuItem12, "Frm_TipoContratto_Atti", Nothing)
                Modale(Mdi.ToolStripMenuItem1, "Frm_BCoStorico", Nothing)
                Assert.Equal({"Frm_ListaVoci", "Frm_Fidi", "Frm_CancellaImportazione", "Frm_TipoContratto_Atti", "Frm_BCoStorico"}, Aperte)
                ' The last two windows are not modal, so they are checked through Visible and
                ' closed by hand.
                Mdi.GestioneDatialberghiToolStripMenuItem.PerformClick()
                Assert.True(Finestre.Frm_Plan.Visible)
                Finestre.Frm_Plan.Close()
                Mdi.GestioneScadenzeToolStripMenuItem.PerformClick()
                Assert.True(Finestre.Frm_Scadenze_Atti.Visible)
                Finestre.Frm_Scadenze_Atti.Close()
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' ToolBar1: "Cashflow" does what Cashflow › CashFlow does, "Fine programma" closes the main window.
    <Fact>
    Public Sub ToolbarButtonsDoWhatTheirMenuItemsDo()
        Esegui(Sub()
            Dim Mdi = Avvia()
            ' ToolBar's OnButtonClick is protected, so it is invoked by reflection to raise
            ' ButtonClick as a real press would.
            Dim Premi = Sub(b As ToolBarButton) GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Mdi.ToolBar1, {New ToolBarButtonClickEventArgs(b)})
            Try
                Premi(Mdi.ToolBarButton4)
                Assert.True(Finestre.FrmCashFlow.Visible)
                Assert.Same(Mdi, Finestre.FrmCashFlow.MdiParent)
                Premi(Mdi.ToolBarButton1)
                ' Fine programma closes the main window, so it is disposed here.
                Assert.True(Mdi.IsDisposed)
            Finally
                ' Closing a disposed form again is avoided.
                If Not Mdi.IsDisposed Then Mdi.Close()
            End Try
        End Sub)
    End Sub

    ' Approvazione ordini and Approva ordini run the stored procedure through SqlClient (SQL Server's protocol): here they fail to connect.
    <Fact>
    Public Sub OrderApprovalNeedsSqlServer()
        Esegui(Sub()
            Dim Mdi = Avvia()
            Try
                ' The failed connection surfaces as an exception thrown out of PerformClick.
                Assert.ThrowsAny(Of Exception)(Sub() Mdi.TestGestioneOrdiniToolStripMenuItem.PerformClick())
                Assert.ThrowsAny(Of Exception)(Sub() Mdi.ApprovaOrdiniToolStripMenuItem.PerformClick())
            Finally
                Mdi.Close()
            End Try
        End Sub)
    End Sub

End Class
