Imports System.Drawing.Printing
Imports System.Reflection

''' <summary>
''' Building sites: Frm_Operativo, Frm_CommesseIntercompany, Stampe_Cantieri,
''' Frm_ControlloScadenze_US and PrintForm, through the buttons on rows written here (companies O1/O2,
''' jobs O10…).
''' </summary>
Public Class OperativoTests

    ''' <summary>What went wrong while a modal window was being answered (read by the test after the click).</summary>
    Private Shared Errore As Exception

    Private Shared Function Campo(ByVal f As Object, ByVal nome As String) As Object
        Dim T = f.GetType()
        ' Campo reads a private instance field by name first and, when no field has that name,
        ' falls back to a private instance property of the same name, so a test can reach form
        ' state that has no public accessor.
        Dim c = T.GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance)
        If c IsNot Nothing Then Return c.GetValue(f)
        Return T.GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>
    ''' The pages PrintForm's document draws for its preview, each into a bitmap (Mono refuses to
    ''' print or preview without an installed printer, so the events are raised as the preview
    ''' raises them), then its totals row (TotOrdine) as drawn; the form is closed.
    ''' </summary>
    Private Shared Function Anteprima(ByVal f As Form, ByRef Totali As Double(), Optional ByVal Somme As String = "TotOrdine", Optional ByVal Chiudi As Boolean = True) As Integer
        Dim Doc = DirectCast(Campo(f, "_PDoc"), PrintDocument)
        ' Evento invokes the protected OnBeginPrint, OnPrintPage and OnEndPrint methods of
        ' PrintDocument on the form's document, so the form's own handlers run exactly as they
        ' would under a real preview or print.
        Dim Evento = Function(n As String, a As EventArgs) GetType(PrintDocument).GetMethod(n, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Doc, {a})
        Dim Pagine As Integer = 0
        ' Without a printer Mono's preview control fails with a message "No printers are installed"
        ' (window "Error") over its status window ("Printing"): a user closes them.
        For Each w In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Error" Or x.Text = "Printing").ToList()
            w.Close()
        Next
        ' Any failure while the pages are drawn is stored in Errore with empty totals, and the
        ' form is still closed below, so the test's click returns and the test rethrows the error
        ' afterwards.
        Try
        ' With a printer the preview control has already read (and closed) the rows: as the Print
        ' button does, QuerySet opens them again.
        If Campo(Campo(f, "RS"), "Righe") Is Nothing Then f.GetType().GetMethod("QuerySet", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        ' OnBeginPrint is raised once before the first page and OnEndPrint once after the last,
        ' the order a real print follows.
        Evento("OnBeginPrint", New PrintEventArgs)
        Do
            Pagine += 1
            ' The bitmap is at least as large as the page bounds given below, 1169 by 830. The
            ' margin rectangle leaves 50 on each side: 50 + 1070 = 1120 and 50 + 730 = 780, both
            ' inside the page.
            Using Foglio As New Bitmap(1170, 1170), G = Graphics.FromImage(Foglio)
                Dim E As New PrintPageEventArgs(G, New Rectangle(50, 50, 1070, 730), New Rectangle(0, 0, 1169, 830), Doc.DefaultPageSettings)
                Evento("OnPrintPage", E)
                ' Drawing stops when the form reports no more pages, or after 21 pages as a guard
                ' against a document that never stops; Exit Do inside Using still disposes the
                ' bitmap and its Graphics.
                If Not E.HasMorePages Or Pagine > 20 Then Exit Do
            End Using
        Loop
        Evento("OnEndPrint", New PrintEventArgs)
        ' The totals array is read by the name passed in Somme (TotOrdine by default, TotFornitore
        ' for the cost-centre report) and copied with ToArray, so the values are kept after the
        ' form is closed.
        Totali = DirectCast(Campo(f, Somme), Double()).ToArray()
        Catch ex As Exception
            Errore = ex
            Totali = {}
        End Try
        If Chiudi Then f.Close()
        ' The count includes the page that was being drawn when an error occurred, so callers
        ' check Errore before trusting it.
        Return Pagine
    End Function

    Private Shared Sub Dati()
        Errore = Nothing
        ' Every delete is limited to the O10 and 0O1 prefixes or the ids 910000–910099, and it
        ' runs before the inserts, so each test starts from the same rows. Jobs O10A and O10B
        ' share group O10G, while O10C is its own group. Job O10A has quotas 60,000 and 9,000,
        ' orders 50,000 and 8,000, and one SAL of 20,000 on cost centre 0O11 against order 910001.
        Sql("Delete from Briririo_Net.MA_Jobs where Job like 'O10%'",
            "Delete from Briririo_Net.MA_CostCenters where CostCenter like '0O1%'",
            "Delete from Briririo_Net.MA_CustSupp where CustSupp like 'O10%'",
            "Delete from Briririo_Net.MA_SuppQuotas where SuppQuotaId between 910000 and 910099",
            "Delete from Briririo_Net.MA_SuppQuotasDetail where SuppQuotaId between 910000 and 910099",
            "Delete from Briririo_Net.MA_PurchaseOrd where PurchaseOrdId between 910000 and 910099",
            "Delete from Briririo_Net.MA_PurchaseOrdDetails where PurchaseOrdId between 910000 and 910099",
            "Delete from Briririo_Net.MA_PurchaseDoc where PurchaseDocId between 910000 and 910099",
            "Delete from Briririo_Net.MA_PurchaseDocDetail where PurchaseDocId between 910000 and 910099",
            "Delete from Briririo_Net.MA_SaleDocDetail where Job like 'O10%'",
            "Delete from Briririo_Net.MA_CustQuotasDetail where Job like 'O10%'",
            "Insert into Briririo_Net.MA_Jobs (Job, Description, GroupCode, ProjectCode) Values ('O10A', 'Cantiere Alfa', 'O10G', 'ATTIVO'), ('O10B', 'Cantiere Beta', 'O10G', ''), ('O10C', 'Cantiere Gamma', 'O10C', '')",
            "Insert into Briririo_Net.MA_CostCenters Values ('0O11', 'Scavi'), ('0O12', 'Murature')",
            "Insert into Briririo_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName) Values (3211265, 'O10F1', 'Fornitore Uno'), (3211265, 'O10F2', 'Fornitore Due'), (3211264, 'O10K', 'Cliente Kappa')",
            "Insert into Briririo_Net.MA_SuppQuotas Values (910001, 'Q1', '2024-01-10', 'O10F1'), (910002, 'Q2', '2024-01-10', 'O10F2')",
            "Insert into Briririo_Net.MA_SuppQuotasDetail (SuppQuotaId, Supplier, Job, CostCenter, TaxableAmount) Values (910001, 'O10F1', 'O10A', '0O11', 60000), (910002, 'O10F2', 'O10A', '0O12', 9000)",
            "Insert into Briririo_Net.MA_PurchaseOrd (PurchaseOrdId, InternalOrdNo, OrderDate, Supplier) Values (910001, 'ORD1', '2024-02-01', 'O10F1'), (910002, 'ORD2', '2024-02-01', 'O10F2')",
            "Insert into Briririo_Net.MA_PurchaseOrdDetails (PurchaseOrdId, Line, Job, CostCenter, SuppQuotaId, Supplier, TaxableAmount) Values (910001, 1, 'O10A', '0O11', 910001, 'O10F1', 50000), (910002, 1, 'O10A', '0O12', 910002, 'O10F2', 8000)",
            "Insert into Briririo_Net.MA_PurchaseDoc (PurchaseDocId, DocumentType, DocNo, DocumentDate, Supplier, CostCenter, JournalEntryId, PymtSchedId, Invoiced) Values (910001, 9830400, 'SAL1', '2024-03-05', 'O10F1', '0O11', 0, 0, 0)",
            "Insert into Briririo_Net.MA_PurchaseDocDetail (PurchaseDocId, Line, DocumentType, DocumentDate, Supplier, Job, CostCenter, PurchaseOrdId, BillOfLadingId, TaxableAmount) Values (910001, 1, 9830400, '2024-03-05', 'O10F1', 'O10A', '0O11', 910001, 0, 20000)")
    End Sub

    ''' <summary>Frm_Operativo as Frm_Menu opens it, with the job chosen.</summary>
    Private Shared Function Operativo(ByVal Job As String) As Frm_Operativo
        Finestre.Frm_Menu.Show()
        ' Button2 of Frm_Menu opens Frm_Operativo, which is then reached through Finestre.
        Finestre.Frm_Menu.Button2.PerformClick()
        Dim F = Finestre.Frm_Operativo
        ' FindString matches the first item that starts with the code followed by " - ", so a code
        ' is not mistaken for a longer code that begins the same way.
        F.ComboBox1.SelectedIndex = F.ComboBox1.FindString(Job & " - ")
        Return F
    End Function

    ''' <summary>The next PrintForm is rendered as its preview: report kind, pages, totals.</summary>
    Private Shared Sub Stampa(ByVal Esito As List(Of Object), Optional ByVal Somme As String = "TotOrdine", Optional ByVal poi As Action = Nothing)
        ' The handler is registered before the button that prints is clicked. Each preview adds
        ' three entries to Esito: the report kind, the page count and the totals. So with two
        ' chained prints, R(0) to R(2) belong to the first and R(3) onward to the second.
        Rispondi("PrintForm", Sub(p)
              Dim T As Double() = Nothing
              ' TipoStampa is read while the PrintForm is open, before a following print can
              ' change it.
              Esito.Add(TipoStampa)
              Esito.Add(Anteprima(p, T, Somme))
              Esito.Add(T)
              ' poi runs after the preview has been closed. This lets a caller register the answer
              ' for the next PrintForm only once the first one has been handled.
              If poi IsNot Nothing Then poi()
          End Sub)
    End Sub

    Private Shared Sub Scrivi(ByVal testo As String, Optional ByVal poi As Action = Nothing)
        ' The first TextBox of the window gets the text. poi runs before AcceptButton is pressed
        ' because the click can open the next modal window, and that window's answer must already
        ' be registered.
        Rispondi("Sistemazione SAL senza partite", Sub(f)
                 Controlli(f).OfType(Of TextBox)().First().Text = testo
                 If poi IsNot Nothing Then poi()
                 f.AcceptButton.PerformClick()
             End Sub)
    End Sub

    <Fact>
    Public Sub PerSupplierPreviewForTheJobThenItsGroup()
        Esegui(Sub()
            Dati()
            Dim F = Operativo("O10A")
            Dim R As New List(Of Object)
            ' The second Stampa is registered only from within the first, so the job report and
            ' the group report that follows it are answered in that order.
            Stampa(R, , Sub() Stampa(R))
            F.Button6.PerformClick()
            If Errore IsNot Nothing Then Throw Errore
            ' Supplier lines up to now: ordered 50,000 + 8,000, SAL 20,000; then the group O10G.
            Assert.Equal(1004, R(0))
            Assert.Equal(1, R(1))
            ' 58,000 is the two order lines, 50,000 + 8,000. The SAL column holds the single
            ' 20,000 line of 910001.
            Assert.Equal(58000, R(2)(3))
            Assert.Equal(20000, R(2)(4))
            Assert.Equal(3004, R(3))
            ' GruppoX holds both jobs of group O10G, while Gruppo is left empty once the group
            ' print is done.
            Assert.Equal("'O10A', 'O10B'", GruppoX)
            Assert.Equal("", Gruppo)
            ' A job that is its own group prints alone and leaves no group set (slip A1).
            R.Clear()
            F.ComboBox1.SelectedIndex = F.ComboBox1.FindString("O10C - ")
            Stampa(R)
            F.Button6.PerformClick()
            ' Three entries means exactly one preview ran: O10C's group code is its own code, so
            ' no group report follows.
            Assert.Equal(3, R.Count)
            Assert.Equal("", Gruppo)
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub AuthorisedOrderedOfTheChosenCostCentre()
        Esegui(Sub()
            Dati()
            Dim F = Operativo("O10A")
            ' Cost centre 0O12 has the 9,000 quota and the 8,000 order of supplier O10F2, and no
            ' SAL.
            F.ComboBox2.SelectedIndex = F.ComboBox2.FindString("0O12 - ")
            Dim R As New List(Of Object)
            Stampa(R, "TotFornitore")
            F.Button7.PerformClick()
            If Errore IsNot Nothing Then Throw Errore
            Assert.Equal(1005, R(0))
            ' Index 6 is the authorised 9,000, index 7 is the ordered 8,000, and index 9 is 0
            ' because no SAL line is on 0O12.
            Assert.Equal({9000.0, 8000.0, 0.0}, {R(2)(6), R(2)(7), R(2)(9)})
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub ProgressOfTheYearAsPdf()
        Esegui(Sub()
            Dati()
            Dim F = Operativo("O10A")
            ' The year and the percentage entered here drive the PDF: 20,000 of cost at +10 %
            ' gives 22,000 of revenue and 22,000 − 20,000 = 2,000 of profit.
            F.ComboBox3.SelectedItem = "2024"
            F.TextBox1.Text = "10"
            F.Button9.PerformClick()
            ' The report is written to this fixed path and its text is read back to check the
            ' amounts.
            Dim Testo = TestoPdf("C:/windows/temp/Temp_000.pdf")
            ' March 20,000 of SAL, the revenue at +10 % and the profit.
            Assert.Matches("0O11 +Scavi +0,00 +0,00 +20\.000,00 .* 20\.000,00", Testo)
            Assert.Matches("RICAVO CANTIERI COMMERCIALI .* 22\.000,00", Testo)
            Assert.Matches("UTILE .* 2\.000,00", Testo)
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub ActiveSideOfTheSecondCompany()
        Esegui(Sub()
            Dati()
            ' This test's rows in the second database use the same O10 and 910000 ranges and are
            ' cleared first. Job O10D gets a 100,000 cost entry, an 80,000 quota and a 30,000 sale
            ' line.
            Sql("Delete from DorbeVan_Net.MA_Jobs where Job like 'O10%'",
                "Delete from DorbeVan_Net.MA_CostAccEntries where EntryId between 910000 and 910099",
                "Delete from DorbeVan_Net.MA_CostAccEntriesDetail where EntryId between 910000 and 910099",
                "Delete from DorbeVan_Net.MA_CustQuotasDetail where Job like 'O10%'",
                "Delete from DorbeVan_Net.MA_SaleDocDetail where Job like 'O10%'",
                "Insert into DorbeVan_Net.MA_Jobs (Job, Description, GroupCode, ProjectCode) Values ('O10D', 'Cantiere Delta', '', 'ATTIVO')",
                "Insert into DorbeVan_Net.MA_CostAccEntries (EntryId, CustSuppType, CustSupp, CodeType, TotalAmount) Values (910001, 6094848, 'O10K', 7995392, 100000)",
                "Insert into DorbeVan_Net.MA_CostAccEntriesDetail (EntryId, Line, Job, CostCenter, CodeType) Values (910001, 1, 'O10D', '0O11', 7995392)",
                "Insert into DorbeVan_Net.MA_CustQuotasDetail Values ('O10K', 'O10D', 80000)",
                "Insert into DorbeVan_Net.MA_SaleDocDetail (SaleDocId, DocumentType, CustSupp, Job, OffSet, TaxableAmount) Values (910001, 3407873, 'O10K', 'O10D', 'CA01020101', 30000)")
            Dim F = Operativo("O10A")
            ' RadioButton2 switches the window to the second company's database, which NDataBase
            ' reflects. RadioButton1 is set back before the form closes so later tests work on the
            ' first company.
            F.RadioButton2.Checked = True
            Assert.Equal("DorbeVan_Net", NDataBase)
            Dim R As New List(Of Object)
            Stampa(R)
            F.Button24.PerformClick()
            If Errore IsNot Nothing Then Throw Errore
            Assert.Equal(5014, R(0))
            ' Indexes 5, 6 and 7 hold the 100,000 entry, the 80,000 quota and the 30,000 sale of
            ' the one active job O10D.
            Assert.Equal({100000.0, 80000.0, 30000.0}, {R(2)(5), R(2)(6), R(2)(7)})
            F.RadioButton1.Checked = True
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub DocumentWithoutScheduleGetsTheIdOnlyAfterYes()
        Esegui(Sub()
            Dati()
            ' Invoice 910010 has a JournalEntryId of 1 and a PymtSchedId of 0, the document the
            ' window lists for a schedule id to be entered.
            Sql("Insert into Briririo_Net.MA_PurchaseDoc (PurchaseDocId, DocumentType, DocNo, DocumentDate, Supplier, CostCenter, JournalEntryId, PymtSchedId, Invoiced) Values (910010, 9830401, 'FT-O10', '2024-04-01', 'O10F1', '0O11', 1, 0, 0)",
                "Insert into Briririo_Net.MA_PurchaseDocDetail (PurchaseDocId, Line, DocumentType, Job, CostCenter, TaxableAmount) Values (910010, 1, 9830401, 'O10A', '0O11', 1500)")
            Dim F = Operativo("O10A")
            Dim Righe As New List(Of String), Msgs As New List(Of String)
            ' Refused first: nothing is written and the list comes back; then Yes writes 4711.
            Elenco(Righe, "Fattura|910010", Sub() Scrivi("4711", Sub() Msg(False, Msgs, Sub() Elenco(Righe, "Fattura|910010", Sub() Scrivi("4711", Sub() Msg(True, Msgs, Sub() Elenco(Righe)))))))
            F.Button25.PerformClick()
            ' The eighth field is the schedule id of the row in each of the three lists shown: 0
            ' after the refusal and 4711 only after Yes.
            Assert.Equal({"0", "0", "4711"}, Righe.Where(Function(r) r.StartsWith("Fattura|910010|FT-O10|01/04/2024|O10F1|Fornitore Uno|O10A|")).Select(Function(r) r.Split("|"c)(7)))
            Assert.Equal(2, Msgs.Count)
            Dim Rs As New ADODB.Recordset
            ' The database is read directly to show that the Yes answer wrote 4711 to the
            ' document.
            Rs.Open("Select PymtSchedId from Briririo_Net.MA_PurchaseDoc where PurchaseDocId = 910010", Db)
            Assert.Equal(4711, CInt(Rs.Fields(0).Value))
            Rs.Close()
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub PartiteWindowAndOpenSals()
        Esegui(Sub()
            Dati()
            ' A row in DW_Documenti for SAL 910001 gives it a state, 'Da approvare', which the
            ' open-SAL list shows at the end of its row.
            Sql("Delete from DW_Documenti where IdDoc = 910001",
                "Insert into DW_Documenti (IdDoc, CodDocumento, Stato_DW) Values (910001, 'SAL', 'Da approvare')")
            Dim F = Operativo("O10A")
            Dim Aperta As Boolean
            ' The handler records that Frm_SituazionePartite opened and closes it, so the click
            ' returns.
            Rispondi("Frm_SituazionePartite", Sub(w)
                                                  Aperta = True
                                                  w.Close()
                                              End Sub)
            F.Button26.PerformClick()
            Assert.True(Aperta)
            Dim Righe As New List(Of String)
            Elenco(Righe)
            F.Button27.PerformClick()
            Assert.Contains(Righe, Function(r) r.StartsWith("OL||SAL1|05/03/2024") And r.EndsWith("Fornitore Uno|Da approvare"))
            F.Close()
        End Sub)
    End Sub

    ''' <summary>Job O10I of companies O1 (Briririo_Net, client and design) and O2 (DorbeVan_Net, whose supplier to O1 is O10F1).</summary>
    Private Shared Sub Gruppo2()
        Dati()
        ' Companies O1 and O2 are recreated with job O10I. O1 is both client and designer, and O2
        ' is listed with O10F1 as its supplier code toward O1. The budgets are 100,000/110,000 and
        ' 50,000/55,000. The per-company CC_PAGATO_DAPAGARE tables are created with the layout of
        ' the _CC table only when missing. SAL 910001 is moved to job O10I and supplier O10F2.
        Sql("Delete from AA_Aziende where Codice in ('O1', 'O2')",
            "Delete from CC_CommesseGruppo where Commessa = 'O10I'",
            "Delete from CC_CommesseGruppo_Budget where Commessa = 'O10I'",
            "Delete from Briririo_Net.MA_CustSuppSupplierOptions where Supplier like 'O10%'",
            "Create Table if not exists CC_PAGATO_DAPAGARE_O1 like CC_PAGATO_DAPAGARE_CC",
            "Create Table if not exists CC_PAGATO_DAPAGARE_O2 like CC_PAGATO_DAPAGARE_CC",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, Docuware, RagSociale, SequenzaControllo, SequenzaReport) Values ('O1', 'Uno', 'Briririo_Net', 0, 0, 0, 'Azienda Uno Srl', 0, 0), ('O2', 'Due', 'DorbeVan_Net', 0, 0, 0, 'Azienda Due Spa', 0, 0)",
            "Insert into CC_CommesseGruppo (Commessa, Azienda, Sequenza, DescrizioneAttività, CodFornCommittente, NomeDatabase, Budget, Committente, Progettazione, AnnoPartenza) Values ('O10I', 'O1', 1, 'COSTRUZIONE', '', 'Briririo_Net', 0, 1, 1, 2024), ('O10I', 'O2', 2, 'IMPIANTI', 'O10F1', 'DorbeVan_Net', 0, 0, 0, 2024)",
            "Insert into CC_CommesseGruppo_Budget Values ('O1', 'O10I', 100000, 110000), ('O2', 'O10I', 50000, 55000)",
            "Insert into Briririo_Net.MA_CustSuppSupplierOptions (Supplier, SupplierSpecification) Values ('O10F2', 'EDIL')",
            "Update Briririo_Net.MA_PurchaseDocDetail set Job = 'O10I', Supplier = 'O10F2', Packing = 'XX' where PurchaseDocId = 910001")
        Finestre.Frm_Menu.Show()
        ' Button3 of Frm_Menu opens Frm_CommesseIntercompany, and choosing O10I loads the job for
        ' the reports.
        Finestre.Frm_Menu.Button3.PerformClick()
        Finestre.Frm_CommesseIntercompany.ComboBox1.SelectedItem = "O10I"
    End Sub

    <Fact>
    Public Sub DirectionAndClientReportsAsPdf()
        Esegui(Sub()
            Gruppo2()
            Dim F = Finestre.Frm_CommesseIntercompany
            F.CmdStampa.PerformClick()
            ' Both reports write the same file, so each one is read right after its own click.
            Dim Testo = TestoPdf("C:/windows/temp/Temp_000.pdf")
            Assert.Contains("QUADRO ECONOMICO - CICLO PASSIVO DI COMMESSA", Testo)
            Assert.Matches("01 - COSTRUZIONE +100\.000 +110\.000", Testo)
            Assert.Matches("02 - IMPIANTI +50\.000 +55\.000", Testo)
            F.Button4.PerformClick()
            Testo = TestoPdf("C:/windows/temp/Temp_000.pdf")
            ' One row per company; O1's expense-note SAL (ExtraFatturato) counts in full as paid.
            Assert.Contains("QUADRO COMITTENTE - COMMESSA", Testo)
            ' O1's row shows its budget pair, then the 20,000 SAL both as amount and in
            ' parentheses.
            Assert.Matches("AZIENDA UNO SRL +100\.000 +110\.000 .* 20\.000 +\(20\.000\)", Testo)
            Assert.Matches("AZIENDA DUE SPA +50\.000 +55\.000", Testo)
            F.Close()
        End Sub)
    End Sub

    <Fact>
    Public Sub ExpenseNotesOfEveryCompanyAndNoJobChosen()
        Esegui(Sub()
            Gruppo2()
            Dim F = Finestre.Frm_CommesseIntercompany
            Dim Righe As New List(Of String)
            Elenco(Righe)
            F.Button5.PerformClick()
            ' The list has a single row: the 20,000 SAL of O10F2, under company O1.
            Assert.Equal({"O1|O10F2|Fornitore Due|05/03/2024|SAL1|20000,0000"}, Righe)
            Assert.False(Finestre.Frm_Attesa.Visible)
            ' Without a job the message says so and nothing is printed.
            Dim Msgs As New List(Of String)
            ' With no job selected, CmdStampa must only show the message; Msg answers it and
            ' collects the text.
            F.ComboBox1.SelectedIndex = -1
            Msg(True, Msgs)
            F.CmdStampa.PerformClick()
            Assert.Equal({"Scegliere la commessa....."}, Msgs)
            ' The Tag fields: a number keeps two decimals when the field is left.
            F.TextBox3.Text = "12,5"
            ' OnLeave is raised by reflection because the test never moves focus. "12,5" becomes
            ' "12,50", two decimals with a comma separator.
            GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TextBox3, {EventArgs.Empty})
            Assert.Equal("12,50", F.TextBox3.Text)
            F.Close()
        End Sub)
    End Sub

    ''' <summary>A minimal SMTP sink: every DATA block received is one message.</summary>
    Private Shared Sub Ricevi(ByVal Posta As Net.Sockets.TcpListener, ByVal Messaggi As Concurrent.ConcurrentQueue(Of String))
        Try
            Do
                ' One client is served at a time. The reader and writer share the stream, and
                ' replies end with CRLF as SMTP requires.
                Using C = Posta.AcceptTcpClient(), S = C.GetStream(), L As New IO.StreamReader(S), W As New IO.StreamWriter(S) With {.AutoFlush = True, .NewLine = vbCrLf}
                    W.WriteLine("220 sink")
                    Dim Dati As System.Text.StringBuilder = Nothing
                    Do
                        Dim Riga = L.ReadLine()
                        If Riga Is Nothing Then Exit Do
                        If Dati IsNot Nothing Then
                            ' Once DATA has been seen, lines are collected until a lone "." closes
                            ' the message, which is queued and answered with 250.
                            If Riga = "." Then Messaggi.Enqueue(Dati.ToString()) : Dati = Nothing : W.WriteLine("250 ok") Else Dati.AppendLine(Riga)
                        ElseIf Riga.StartsWith("DATA") Then
                            Dati = New System.Text.StringBuilder : W.WriteLine("354 go")
                        ElseIf Riga.StartsWith("QUIT") Then
                            W.WriteLine("221 bye") : Exit Do
                        Else
                            ' Every other command, such as HELO, MAIL FROM or RCPT TO, is simply
                            ' accepted with 250.
                            W.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub OneMailPerOfficeFromTheMenu()
        Esegui(Sub()
            ' Port 0 lets the system pick a free port. The environment variables below then point
            ' the mail code to it.
            Dim Posta As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            Posta.Start()
            Environment.SetEnvironmentVariable("WA1_SMTP_HOST", "127.0.0.1")
            Environment.SetEnvironmentVariable("WA1_SMTP_PORT", CStr(DirectCast(Posta.LocalEndpoint, Net.IPEndPoint).Port))
            Dim Messaggi As New Concurrent.ConcurrentQueue(Of String)
            ' The sink runs on a background thread. Posta.Stop makes AcceptTcpClient fail, and the
            ' empty Catch ends the thread.
            Dim Sink As New Threading.Thread(Sub() Ricevi(Posta, Messaggi)) With {.IsBackground = True}
            Sink.Start()
            ' The yesterday date in SC_UltimoControlloScadenze and the lock of 0 let the check run
            ' today. The deadlines are relative to now: 40 days for the rent and 5 days for the
            ' crane, which produce a first notice and a third notice.
            Sql("Delete from SC_Scadenze where Codice between 91001 and 91099",
                "Delete from AA_Uffici where Ufficio like 'O10%'",
                "Delete from SC_UltimoControlloScadenze where Id = 1",
                "Delete from SC_LockControlloScadenze where Id = 1",
                "Insert into SC_UltimoControlloScadenze Values (1, CURDATE() - INTERVAL 1 DAY)",
                "Insert into SC_LockControlloScadenze Values (1, 0)",
                "Insert into AA_Uffici Values ('O10 Legale', 'legale@o10.example;'), ('O10 Tecnico', 'tecnico@o10.example;;capo@o10.example')",
                "Insert into SC_Scadenze (Codice, Azienda, Oggetto, RagSocSoggetto, UfficioCompetente, Scadenza, GG_Preavviso, Rinnovato, ContrattoChiuso, Avviso1, Avviso2, Avviso3) Values " &
                "(91001, 'O1', 'Affitto O10', 'Locatore', 'O10 Legale', DATE_ADD(NOW(), INTERVAL 40 DAY), 0, 0, 0, 0, 0, 0), " &
                "(91002, 'O1', 'Gru O10', 'Noleggi', 'O10 Tecnico', DATE_ADD(NOW(), INTERVAL 5 DAY), 0, 0, 0, 0, 0, 0), " &
                "(91003, 'O1', 'Pozzo O10', 'Idraulici', 'O10 Assente', DATE_ADD(NOW(), INTERVAL 40 DAY), 0, 0, 0, 0, 0, 0)")
            Finestre.Frm_Menu.Show()
            ' Yesterday's run is compared with today's date on a month-first machine; the office
            ' 'O10 Assente', first in order, has no row in AA_Uffici and gets no mail.
            Dim Cultura = Threading.Thread.CurrentThread.CurrentCulture
            ' The culture is restored in Finally even if the click fails, so later tests keep the
            ' machine's format.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Try
                Finestre.Frm_Menu.Button4.PerformClick()
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = Cultura
            End Try
            Dim Fine = Now.AddSeconds(10)
            ' Mail can arrive after the click returns, so the test waits up to 10 seconds for the
            ' two expected messages.
            Do While Messaggi.Count < 2 And Now < Fine
                Attendi(100)
            Loop
            Posta.Stop()
            Dim M = Messaggi.ToArray()
            Assert.Equal(2, M.Length)
            Assert.Contains("To: legale@o10.example", M(0))
            Assert.Contains("PRIMO AVVISO PER:", M(0))
            Assert.Contains("Oggetto: Affitto O10", M(0))
            ' The office's address list with an empty entry between two addresses is sent as two
            ' recipients separated by a comma.
            Assert.Contains("tecnico@o10.example, capo@o10.example", M(1))
            Assert.Contains("TERZO AVVISO PER:", M(1))
            Dim Rs As New ADODB.Recordset
            Rs.Open("Select Avviso1, Avviso3 from SC_Scadenze where Codice = 91002", Db)
            ' For the 5-day deadline both Avviso1 and Avviso3 are set to 1, not just the third
            ' notice.
            Assert.Equal({1, 1}, {CInt(Rs.Fields(0).Value), CInt(Rs.Fields(1).Value)})
            Rs.Close()
            Attendi()
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(x) TypeOf x Is Frm_ControlloScadenze_US)
            ' The windows that the wait window's modal loop disabled are usable again.
            Assert.True(Finestre.Frm_Menu.Enabled)
        End Sub)
    End Sub

    ''' <summary>The PDFs the PDF printer of print/cups.sh has written (WA1_CUPS_DIR, default /tmp/wa1-cups).</summary>
    Private Shared Function Stampati() As String()
        ' Only the pdf subfolder of the CUPS directory is listed, and the directory defaults when
        ' WA1_CUPS_DIR is unset.
        Return IO.Directory.GetFiles(If(Environment.GetEnvironmentVariable("WA1_CUPS_DIR"), "/tmp/wa1-cups") & "/pdf", "*.pdf")
    End Function

    ''' <summary>The pages of the first new PDF (within 30 s) whose text holds testo; 0 if none.</summary>
    Private Shared Function NuovoStampato(ByVal prima As String(), ByVal testo As String) As Integer
        Dim Fine = Now.AddSeconds(30)
        Do While Now < Fine
            Attendi(300)
            ' Files already present in prima are skipped, so only PDFs written after the snapshot
            ' count.
            For Each Pdf In Stampati().Except(prima)
                Dim T = TestoPdf(Pdf)
                ' The page count is the number of form-feed characters in the text: a text split
                ' into three pieces has two pages.
                If T.Contains(testo) Then Return T.Split(ChrW(12)).Length - 1
            Next
        Loop
        Return 0
    End Function

    Private Shared Sub Prova(ByVal P As PrintForm, ByVal Esiti As List(Of String))
        Try
            ' Mono's preview control draws the pages on the default printer (the PDF printer).
            Dim Fine = Now.AddSeconds(20)
            ' page_infos stays Nothing until the preview control has drawn the pages, so the test
            ' polls it for up to 20 seconds.
            Do While Campo(P.PrintPreviewControl1, "page_infos") Is Nothing And Now < Fine
                Attendi(100)
            Loop
            Esiti.Add(DirectCast(Campo(P.PrintPreviewControl1, "page_infos"), PreviewPageInfo()).Length & " " & P.Label1.Text)
            ' Button5 moves to the next page and Button2 back to the first. The combo sets the
            ' zoom, so 50% gives a Zoom of 0.5.
            P.Button5.PerformClick()
            Esiti.Add(P.PrintPreviewControl1.StartPage & " " & P.Label1.Text)
            P.Button2.PerformClick()
            P.Combo1.Text = "50%"
            Esiti.Add(P.PrintPreviewControl1.StartPage & " " & P.PrintPreviewControl1.Zoom)
            ' Stampa: the pages again, on the printer chosen in the list.
            Dim Prima = Stampati()
            P.Button10.PerformClick()
            Esiti.Add(CStr(NuovoStampato(Prima, "O10J099")))
            ' Invia a Docuware (hidden for this report; no caller opens one that shows it): no
            ' printer's name holds StampanteDW, so it prints on the printer already set.
            Prima = Stampati()
            ' Button12 is hidden, and PerformClick does nothing on a control that is not visible,
            ' so its OnClick is raised by reflection.
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P.Button12, {EventArgs.Empty})
            Esiti.Add(CStr(NuovoStampato(Prima, "O10J099")))
            ' PDF: no printer is named "Microsoft Print to PDF", so the print fails once, with a message.
            Dim Msgs As New List(Of String)
            Msg(True, Msgs)
            P.Button11.PerformClick()
            Esiti.Add(CStr(Msgs.Count))
        Catch ex As Exception
            Errore = ex
        End Try
        ' The preview is closed whether or not a step failed, so the click in the test returns.
        ' Any error is already in Errore.
        P.Close()
    End Sub

    <Fact>
    Public Sub Prn_PreviewNavigationZoomStampaAndDocuwareOnThePdfPrinter()
        Esegui(Sub()
            Dati()
            Sql("Delete from DorbeVan_Net.MA_Jobs where Job like 'O10%'")
            ' One hundred active jobs, O10J000 to O10J099, make the report run to two pages.
            ' O10J099, the last one inserted, is the text the printed PDFs are searched for.
            For k = 0 To 99
                Sql("Insert into DorbeVan_Net.MA_Jobs (Job, Description, GroupCode, ProjectCode) Values ('O10J" & k.ToString("000") & "', 'Lavoro', '', 'ATTIVO')")
            Next
            ' As FrmMDI's start reads it from the INI.
            StampanteDW = "Docuware Printer"
            Dim F = Operativo("O10A")
            F.RadioButton2.Checked = True
            Dim Esiti As New List(Of String)
            Rispondi("PrintForm", Sub(p) Prova(DirectCast(p, PrintForm), Esiti))
            F.Button24.PerformClick()
            If Errore IsNot Nothing Then Throw Errore
            F.RadioButton1.Checked = True
            F.Close()
            ' In order: 2 pages and page 1 of 2; start page 1 with page 2 of 2; start page 0 at
            ' 0.5 zoom; 2 pages printed by Stampa and 2 by the Docuware button; and one message
            ' from the PDF button.
            Assert.Equal({"2 Pagina 1 di 2", "1 Pagina 2 di 2", "0 0,5", "2", "2", "1"}, Esiti)
        End Sub)
    End Sub

End Class
