Imports System.Drawing.Printing
Imports System.Reflection

''' <summary>
''' Building sites (issue "Building sites"): Frm_Operativo, Frm_CommesseIntercompany, Stampe_Cantieri,
''' Frm_ControlloScadenze_US and PrintForm, through the buttons on rows written here (companies O1/O2,
''' jobs O10…).
''' </summary>
Public Class OperativoTests

    ''' <summary>What went wrong while a modal window was being answered (read by the test after the click).</summary>
    Private Shared Errore As Exception

    Private Shared Function Campo(ByVal f As Object, ByVal nome As String) As Object
        Dim T = f.GetType()
        Dim c = T.GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance)
        If c IsNot Nothing Then Return c.GetValue(f)
        Return T.GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>
    ''' The pages PrintForm's document draws for its preview, each into a bitmap (Mono refuses to
    ''' print or preview without an installed printer, so the events are raised as the preview
    ''' raises them), then its totals row (TotOrdine) as drawn; the form is closed.
    ''' </summary>
    Private Shared Function Anteprima(ByVal f As Form, ByRef Totali As Double(), Optional ByVal Somme As String = "TotOrdine") As Integer
        Dim Doc = DirectCast(Campo(f, "_PDoc"), PrintDocument)
        Dim Evento = Function(n As String, a As EventArgs) GetType(PrintDocument).GetMethod(n, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Doc, {a})
        Dim Pagine As Integer = 0
        ' Without a printer Mono's preview control fails with a message "No printers are installed"
        ' (window "Error") over its status window ("Printing"): a user closes them.
        For Each w In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Error" Or x.Text = "Printing").ToList()
            w.Close()
        Next
        Try
        Evento("OnBeginPrint", New PrintEventArgs)
        Do
            Pagine += 1
            Using Foglio As New Bitmap(1170, 1170), G = Graphics.FromImage(Foglio)
                Dim E As New PrintPageEventArgs(G, New Rectangle(50, 50, 1070, 730), New Rectangle(0, 0, 1169, 830), Doc.DefaultPageSettings)
                Evento("OnPrintPage", E)
                If Not E.HasMorePages Or Pagine > 20 Then Exit Do
            End Using
        Loop
        Evento("OnEndPrint", New PrintEventArgs)
        Totali = DirectCast(Campo(f, Somme), Double()).ToArray()
        Catch ex As Exception
            Errore = ex
            Totali = {}
        End Try
        f.Close()
        Return Pagine
    End Function

    Private Shared Sub Dati()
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
        Finestre.Frm_Menu.Button2.PerformClick()
        Dim F = Finestre.Frm_Operativo
        F.ComboBox1.SelectedIndex = F.ComboBox1.FindString(Job & " - ")
        Return F
    End Function

    ''' <summary>The next PrintForm is rendered as its preview: report kind, pages, totals.</summary>
    Private Shared Sub Stampa(ByVal Esito As List(Of Object), Optional ByVal Somme As String = "TotOrdine", Optional ByVal poi As Action = Nothing)
        Rispondi("PrintForm", Sub(p)
                                  Dim T As Double() = Nothing
                                  Esito.Add(TipoStampa)
                                  Esito.Add(Anteprima(p, T, Somme))
                                  Esito.Add(T)
                                  If poi IsNot Nothing Then poi()
                              End Sub)
    End Sub

    Private Shared Sub Msg(ByVal si As Boolean, ByVal testi As List(Of String), Optional ByVal poi As Action = Nothing)
        Rispondi("MessageBoxForm", Sub(m)
                                       testi.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)))
                                       If poi IsNot Nothing Then poi()
                                       m.DialogResult = If(si, DialogResult.Yes, DialogResult.No)
                                   End Sub)
    End Sub

    ''' <summary>Reads the rows (columns from 1, joined by |) of the next list window; picks the row starting with scelta, if any.</summary>
    Private Shared Sub Elenco(ByVal righe As List(Of String), Optional ByVal scelta As String = Nothing, Optional ByVal poi As Action = Nothing)
        Rispondi("Frmelenco", Sub(f)
                                  Dim L = DirectCast(f, Frmelenco).ListView1
                                  For Each i As ListViewItem In L.Items
                                      righe.Add(String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(x) x.Text)))
                                      If scelta IsNot Nothing AndAlso righe.Last().StartsWith(scelta) Then i.Selected = True
                                  Next
                                  If poi IsNot Nothing Then poi()
                                  If scelta IsNot Nothing Then GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(L, {EventArgs.Empty}) Else f.Close()
                              End Sub)
    End Sub

    Private Shared Sub Scrivi(ByVal testo As String, Optional ByVal poi As Action = Nothing)
        Rispondi("InputBoxForm", Sub(f)
                                     Controlli(f).OfType(Of TextBox)().First().Text = testo
                                     If poi IsNot Nothing Then poi()
                                     f.AcceptButton.PerformClick()
                                 End Sub)
    End Sub

    Private Shared Function Controlli(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controlli(x)))
    End Function

    <Fact>
    Public Sub Ope01_PerSupplierPreviewForTheJobThenItsGroup()
        Esegui(Sub()
                   Dati()
                   Dim F = Operativo("O10A")
                   Dim R As New List(Of Object)
                   Stampa(R, , Sub() Stampa(R))
                   F.Button6.PerformClick()
                   If Errore IsNot Nothing Then Throw Errore
                   ' Supplier lines up to now: ordered 50,000 + 8,000, SAL 20,000; then the group O10G.
                   Assert.Equal(1004, R(0))
                   Assert.Equal(1, R(1))
                   Assert.Equal(58000, R(2)(3))
                   Assert.Equal(20000, R(2)(4))
                   Assert.Equal(3004, R(3))
                   Assert.Equal("'O10A', 'O10B'", GruppoX)
                   Assert.Equal("", Gruppo)
                   ' A job that is its own group prints alone and leaves no group set (slip A1).
                   R.Clear()
                   F.ComboBox1.SelectedIndex = F.ComboBox1.FindString("O10C - ")
                   Stampa(R)
                   F.Button6.PerformClick()
                   Assert.Equal(3, R.Count)
                   Assert.Equal("", Gruppo)
                   F.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Ope02_AuthorisedOrderedOfTheChosenCostCentre()
        Esegui(Sub()
                   Dati()
                   Dim F = Operativo("O10A")
                   F.ComboBox2.SelectedIndex = F.ComboBox2.FindString("0O12 - ")
                   Dim R As New List(Of Object)
                   Stampa(R, "TotFornitore")
                   F.Button7.PerformClick()
                   If Errore IsNot Nothing Then Throw Errore
                   Assert.Equal(1005, R(0))
                   Assert.Equal({9000.0, 8000.0, 0.0}, {R(2)(6), R(2)(7), R(2)(9)})
                   F.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Ope03_ProgressOfTheYearAsPdf()
        Esegui(Sub()
                   Dati()
                   Dim F = Operativo("O10A")
                   F.ComboBox3.SelectedItem = "2024"
                   F.TextBox1.Text = "10"
                   F.Button9.PerformClick()
                   Dim Testo = TestoPdf()
                   Console.WriteLine(Testo)
                   Assert.Contains("20.000", Testo)
                   Assert.Contains("22.000", Testo)
                   F.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Ope04_ActiveSideOfTheSecondCompany()
        Esegui(Sub()
                   Dati()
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
                   F.RadioButton2.Checked = True
                   Assert.Equal("DorbeVan_Net", NDataBase)
                   Dim R As New List(Of Object)
                   Stampa(R)
                   F.Button24.PerformClick()
                   If Errore IsNot Nothing Then Throw Errore
                   Assert.Equal(5014, R(0))
                   Assert.Equal({100000.0, 80000.0, 30000.0}, {R(2)(5), R(2)(6), R(2)(7)})
                   F.RadioButton1.Checked = True
                   F.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Ope05_DocumentWithoutScheduleGetsTheIdOnlyAfterYes()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into Briririo_Net.MA_PurchaseDoc (PurchaseDocId, DocumentType, DocNo, DocumentDate, Supplier, CostCenter, JournalEntryId, PymtSchedId, Invoiced) Values (910010, 9830401, 'FT-O10', '2024-04-01', 'O10F1', '0O11', 1, 0, 0)",
                       "Insert into Briririo_Net.MA_PurchaseDocDetail (PurchaseDocId, Line, DocumentType, Job, CostCenter, TaxableAmount) Values (910010, 1, 9830401, 'O10A', '0O11', 1500)")
                   Dim F = Operativo("O10A")
                   Dim Righe As New List(Of String), Msgs As New List(Of String)
                   ' Refused first: nothing is written and the list comes back; then Yes writes 4711.
                   Elenco(Righe, "Fattura|910010", Sub() Scrivi("4711", Sub() Msg(False, Msgs, Sub() Elenco(Righe, "Fattura|910010", Sub() Scrivi("4711", Sub() Msg(True, Msgs, Sub() Elenco(Righe)))))))
                   F.Button25.PerformClick()
                   Assert.Contains("Fattura|910010|FT-O10|01/04/2024 00:00:00|O10F1|Fornitore Uno|O10A|0|1500,00", Righe)
                   Assert.Equal(2, Msgs.Count)
                   Dim Rs As New ADODB.Recordset
                   Rs.Open("Select PymtSchedId from Briririo_Net.MA_PurchaseDoc where PurchaseDocId = 910010", Db)
                   Assert.Equal(4711, CInt(Rs.Fields(0).Value))
                   Rs.Close()
                   F.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Ope06And07_PartiteWindowAndOpenSals()
        Esegui(Sub()
                   Dati()
                   Sql("Delete from DW_Documenti where IdDoc = 910001",
                       "Insert into DW_Documenti (IdDoc, CodDocumento, Stato_DW) Values (910001, 'SAL', 'Da approvare')")
                   Dim F = Operativo("O10A")
                   Dim Aperta As Boolean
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

End Class
