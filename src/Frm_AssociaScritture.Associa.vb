Partial Public Class Frm_AssociaScritture

    ''' <summary>
    ''' "Associa": collega le righe di analitica selezionate in ListView1 (EntryId SubItems(14),
    ''' Line SubItems(15)) alla voce di budget selezionata in ListView2 (IdMov SubItems(1)), con le
    ''' righe di BCO_MovBudgetRDVociMovAnaR scritte come dall'associazione automatica
    ''' (Frm_BCo.AssociaAnalitica.vb): segno e importo della riga di primanota collegata. Una voce senza mesi
    ''' riceve prima i suoi dodici mesi. Poi ricarica la lista delle scritture.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs)
        If ListView2.SelectedItems.Count <> 1 Then
            MsgBox("Selezionare la voce a cui associare le scritture.....")
            Exit Sub
        End If
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)
        Dim IdMov As Long = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        Dim N As Integer = 0

        Try
            Db.BeginTrans()
            Dim Rs As ADODB.Recordset = Comando("Select Count(*) as N from BCO_MovBudgetRDVociTempi where IdMov = ?", IdMov).Execute()
            Dim SenzaMesi As Boolean = (Rs("N").Value = 0)
            Rs.Close()
            If SenzaMesi Then
                Rs.Open("Select Coalesce(Max(IdMovTempi), 0) as IdMovTempi from BCO_MovBudgetRDVociTempi", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim T As Long = Rs("IdMovTempi").Value
                Rs.Close()
                For Mese As Integer = 1 To 12
                    Comando("Insert into BCO_MovBudgetRDVociTempi Values(?, ?, ?, ?, ?, ?, 0, 0, 0)", T + Mese, IdMov, Anno, Mese, Anno, Mese).Execute()
                Next
            End If

            For Each Riga As ListViewItem In ListView1.SelectedItems
                Comando("Insert INTO BCO_MovBudgetRDVociMovAnaR Select ?, A.EntryId, A.Line, ?, A.Account, A.Job, A.AccrualDate, IsNull(D.DebitCreditSign, 0), IsNull(D.Amount, 0), ?, 'OK' " &
                           "from " & NDataBase & ".dbo.MA_CostAccEntriesDetail as A Left Join " & NDataBase & ".dbo.MA_CostAccEntries as B on A.EntryId = B.EntryId " &
                           "Left Join " & NDataBase & ".dbo.MA_JournalEntriesGLDetail as D on B.CrRefId = D.JournalEntryId and B.CrRefSubId = D.SubId where A.EntryId = ? and A.Line = ?",
                           Azienda, IdMov, Anno, CLng(Riga.SubItems(14).Text), CInt(Riga.SubItems(15).Text)).Execute()
                N += 1
            Next
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        MsgBox("Associate " & N.ToString & " scrittura/e")
        RiempiLista()
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        ListView1.Focus()
    End Sub

End Class
