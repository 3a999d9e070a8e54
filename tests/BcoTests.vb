''' <summary>The budget-control window Frm_BCo and Frm_AssociaScritture (issue "The budget-control windows").</summary>
Public Class BcoTests

    Private Const Anno As Integer = 2031

    ''' <summary>Company B1 (ERP Briririo_Net), B2 (BC); job B8C1, account B8CONTO1 with one voce of 12 months and an ERP entry.</summary>
    Private Shared Sub Dati()
        Sql("Delete from AA_Aziende where Codice in ('B1','B2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('B1','Prova B1','Briririo_Net',0,1,0," & Anno & "), ('B2','Prova B2','',1,1,0," & Anno & ")",
            "Delete T from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVoci where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRD where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVociMovAnaR where Azienda in ('B1','B2')",
            "Delete from BCO_MovBudgetRDVociMovAnaRCompleto where Azienda in ('B1','B2')",
            "Delete from Briririo_Net.MA_CostAccEntriesDetail where Job like 'B8%'",
            "Delete from Briririo_Net.MA_CostAccEntries where Account like 'B8%'",
            "Delete from Briririo_Net.MA_ChartOfAccounts where Account like 'B8%'",
            "Insert into Briririo_Net.MA_ChartOfAccounts (Account, Description) values ('B8CONTO1','Conto prova B8')",
            "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('B1','B8C1','B8CONTO1'," & Anno & ",1200,1200)",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA) values (8800001,'B1','B8C1','B8CONTO1'," & Anno & ",'','Voce prova','',0,1200,0)")
        For m = 1 To 12
            Sql("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values (" & 8800000 + m & ",8800001," & Anno & "," & m & "," & Anno & "," & m & ",100,0,100)")
        Next
        Sql("Insert into Briririo_Net.MA_CostAccEntries (EntryId, JournalEntryId, Account, CustSupp, CodeType, RefNo, Notes) values (8800001, 8800001, 'B8CONTO1', '', 0, 'B8R1', 'Nota B8')",
            "Insert into Briririo_Net.MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, CodeType, DebitCreditSign, Amount, Perc, AccrualDate, PostingDate, Notes) values (8800001, 1, 'B8CONTO1', 'B8C1', 'CC', 7995393, 4980736, 150, 100, '" & Anno & "-03-10', '" & Anno & "-03-10', 'Riga B8')")
    End Sub

    ''' <summary>Opens Frm_BCo from Frm_Menu's button (a child of the main window) and picks company, year, job and account.</summary>
    Private Shared Function Apri(Optional ByVal azienda As String = "B1") As Frm_BCo
        Dim Mdi As New Form With {.IsMdiContainer = True}
        Mdi.Show()
        Finestre.Frm_Menu.MdiParent = Mdi
        Finestre.Frm_Menu.Show()
        Finestre.Frm_Menu.Button1.PerformClick()
        Dim F = Finestre.Frm_BCo
        F.ComboBox3.SelectedItem = Anno.ToString
        For Each a As String In F.ComboBox1.Items
            If a.StartsWith(azienda) Then F.ComboBox1.SelectedItem = a
        Next
        If F.ListView1.Items.Count > 0 Then
            F.ListView1.Items(0).Selected = True
            Clic(F.ListView1)
        End If
        Return F
    End Function

    ''' <summary>A user's click on a control that has no PerformClick (a list).</summary>
    Private Shared Sub Clic(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Private Shared Sub Chiudi(ByVal f As Form)
        Dim Mdi = f.MdiParent
        f.Close()
        Finestre.Frm_Menu.Close()
        If Mdi IsNot Nothing Then Mdi.Close()
    End Sub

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
                       Assert.Equal("B8CONTO1", F.ListView1.Items(0).SubItems(1).Text)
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

End Class
