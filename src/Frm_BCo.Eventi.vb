Imports ADODB

''' <summary>
''' Gestori dei controlli della finestra BCo che nessun pezzo del primo commit gestiva: finestre
''' collegate, scelta di commessa e conti, modifica delle voci, associazione delle scritture alla
''' voce, storico delle selezioni, campi di testo (modulo Text).
''' </summary>
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    Private Sub AssociaScrittureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AssociaScrittureToolStripMenuItem.Click
        Frm_AssociaScritture.ShowDialog()
    End Sub

    Private Sub BCoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BCoToolStripMenuItem.Click
        Frm_ReportsBCo.ShowDialog()
    End Sub

    Private Sub BCToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BCToolStripMenuItem1.Click
        Frm_ReportsBC.ShowDialog()
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Close()
    End Sub

    ''' <summary>Commessa scelta, icona accanto alla commessa, filtro dei conti, "Tutte le commesse": ricaricano ListView1.</summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged, Button3.Click, Button20.Click, CheckBox2.Click
        CaricaLista(TextBox2.Text)
    End Sub

    ''' <summary>Le icone dicono cosa fanno col loro Tag.</summary>
    Private Sub Icone_MouseHover(sender As Object, e As EventArgs) Handles CmdCancella.MouseHover, CmdDuplica.MouseHover, CmdManFin.MouseHover, CmdModifica.MouseHover, CmdNuovo.MouseHover, CmdRinuncia.MouseHover, CmdSalva.MouseHover
        tTip.SetToolTip(sender, sender.Tag)
    End Sub

    Private Sub RadioButtonPerData_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPerData.CheckedChanged, RadioButtonPerMese.CheckedChanged
        TextBoxDataInizio.Enabled = RadioButtonPerData.Checked
        TextBoxDataFine.Enabled = RadioButtonPerData.Checked
        Label13.Enabled = RadioButtonPerData.Checked
        Label14.Enabled = RadioButtonPerData.Checked
        ComboBoxMeseInizio.Enabled = RadioButtonPerMese.Checked
        ComboBoxMeseFine.Enabled = RadioButtonPerMese.Checked
    End Sub

    ''' <summary>Nuova voce del conto scelto: campi vuoti, dodici mesi.</summary>
    Private Sub CmdNuovo_Click(sender As Object, e As EventArgs) Handles CmdNuovo.Click
        ' A new item takes its account from the row selected in ListView1, because Button12 reads
        ' that row's SubItems(1) as the PdC when it inserts.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare il conto della nuova ""Voce"".....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        TextBoxCliFor.Text = ""
        TextBoxDescrizione.Text = ""
        TextBoxSpostaMesi.Text = "0"
        ComboBoxManFin.Text = ""
        ComboBoxPercIVA.Text = "0"
        ComboBoxMeseInizio.Text = "1"
        ComboBoxMeseFine.Text = "12"
        TextBoxImporto.Text = "0"
        ' Only Genera (Button12) and Rinuncia stay usable. Registra is off because CmdSalva exits
        ' while NuovaVoce is True. NuovaVoce = True makes Button12 insert a new item instead of
        ' updating the selected one.
        GroupBox1.Enabled = True
        CmdRinuncia.Enabled = True
        CmdCancella.Enabled = False
        CmdDuplica.Enabled = False
        CmdNuovo.Enabled = False
        CmdModifica.Enabled = False
        CmdSalva.Enabled = False
        Button12.Enabled = True
        NuovaVoce = True
        TextBoxCliFor.Focus()
    End Sub

    ''' <summary>Modifica della voce scelta: i suoi dati nei campi; Registra ne salva la testata, Genera anche i mesi.</summary>
    Private Sub CmdModifica_Click(sender As Object, e As EventArgs) Handles CmdModifica.Click
        ' The fields are loaded from ListView2 columns 2 to 6 and the amount from column 7. Column
        ' 1 holds the IdMov that Registra and Genera later read.
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da modificare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        With ListView2.SelectedItems(0)
            TextBoxCliFor.Text = .SubItems(2).Text
            TextBoxDescrizione.Text = .SubItems(3).Text
            ComboBoxManFin.Text = .SubItems(4).Text
            TextBoxSpostaMesi.Text = .SubItems(5).Text
            ComboBoxPercIVA.Text = .SubItems(6).Text
        End With
        CmdDuplica_Click(sender, e)
        ' The amount is set after the duplicate handler runs, so the list's value replaces
        ' whatever that handler leaves in TextBoxImporto.
        TextBoxImporto.Text = ListView2.SelectedItems(0).SubItems(7).Text
        CmdSalva.Enabled = True
        ' With NuovaVoce False, Button12 updates this item and rewrites its months, and CmdSalva
        ' is allowed to run.
        NuovaVoce = False
    End Sub

    Private Sub CmdRinuncia_Click(sender As Object, e As EventArgs) Handles CmdRinuncia.Click
        ' Leaves edit mode and restores the command buttons. Registra and Genera call this after a
        ' successful write, so the form returns to browsing.
        GroupBox1.Enabled = False
        CmdSalva.Enabled = False
        CmdRinuncia.Enabled = False
        CmdNuovo.Enabled = True
        CmdModifica.Enabled = True
        CmdCancella.Enabled = True
        CmdDuplica.Enabled = True
        Button12.Enabled = True
        NuovaVoce = False
    End Sub

    ''' <summary>Registra: la testata della voce (Cli/For, descrizione, Man. Fin., sposta mesi, % IVA).</summary>
    Private Sub CmdSalva_Click(sender As Object, e As EventArgs) Handles CmdSalva.Click
        ' Registra writes only the header. Importo and the month rows are untouched, so a changed
        ' amount needs Genera.
        If NuovaVoce Or ListView2.SelectedItems.Count = 0 Then Exit Sub
        ' The id goes into UltimoIdMovCreato, which the association handlers and Genera also set
        ' before their writes.
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        ' The VAT text has its comma turned into a dot before Val. For example, "22,5" becomes
        ' 22.5 and Str gives " 22.5". Val of "3x" for Sposta mesi gives 3.
        ComandoSql("Update BCO_MovBudgetRDVoci set CliFor = ?, Descri = ?, TipoManFin = ?, SpostaMesi = ?, PercIVA = ?, DataAgg = Now(), Utente = ? where IdMov = ?",
                   TextBoxCliFor.Text, TextBoxDescrizione.Text, ComboBoxManFin.Text, CInt(Val(TextBoxSpostaMesi.Text)), Str(Val(Replace(ComboBoxPercIVA.Text, ",", "."))), NomeUtente & "", UltimoIdMovCreato).Execute()
        CmdRinuncia_Click(sender, e)
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>
    ''' Genera: scrive la voce (nuova, o la scelta in modifica) e i suoi dodici mesi dell'anno;
    ''' l'importo va in parti uguali sui mesi da inizio a fine (per mese, o i mesi delle due date),
    ''' la manifestazione finanziaria è il mese spostato di "Sposta mesi".
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' A year box that isn't numeric throws here, before any transaction is opened.
        Dim Anno As Integer = CInt(ComboBox3.Text)
        Dim Dal As Integer, Al As Integer
        If RadioButtonPerData.Checked Then
            If Not IsDate(TextBoxDataInizio.Text) Or Not IsDate(TextBoxDataFine.Text) Then
                MsgBox("Date non valide", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
                Exit Sub
            End If
            ' Dates are clamped to Anno. A start in an earlier year gives month 1, and an end in a
            ' later year gives 12. March to June inside Anno gives Dal 3, Al 6.
            Dal = If(Year(CDate(TextBoxDataInizio.Text)) < Anno, 1, Month(CDate(TextBoxDataInizio.Text)))
            Al = If(Year(CDate(TextBoxDataFine.Text)) > Anno, 12, Month(CDate(TextBoxDataFine.Text)))
        Else
            ' In month mode an empty combo gives Val 0, which the period check below rejects.
            Dal = CInt(Val(ComboBoxMeseInizio.Text))
            Al = CInt(Val(ComboBoxMeseFine.Text))
        End If
        ' The range must be 1 to 12 with Al not before Dal, and an account must be selected in
        ' ListView1 because a new item takes its PdC from there.
        If Dal < 1 Or Al > 12 Or Al < Dal Or ListView1.SelectedItems.Count = 0 Then
            MsgBox("Periodo non valido", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' A dot is always taken as a thousands separator and a comma as the decimal mark.
        ' "1.234,56" becomes "1234,56", then "1234.56", so 1234.56. "1234.5" reads as 12345.
        Dim Importo As Double = CDbl(Val(Replace(Replace(TextBoxImporto.Text, ".", ""), ",", ".")))
        Dim Sposta As Integer = CInt(Val(TextBoxSpostaMesi.Text))
        Dim Rs As New Recordset

        ' Header and month rows are written in one transaction, so a failure leaves neither.
        Db.BeginTrans()
        Try
            If NuovaVoce Then
                ' The new id is the current maximum plus one, read inside the transaction. An
                ' empty table gives 0, so the first id is 1.
                Rs.Open("Select Coalesce(Max(IdMov), 0) as IdMov from BCO_MovBudgetRDVoci", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                UltimoIdMovCreato = Rs("IdMov").Value + 1
                Rs.Close()
                InserisciVoce(UltimoIdMovCreato, ComboBox1.Text.Substring(0, 2), ComboBox2.Text, ListView1.SelectedItems(0).SubItems(1).Text, Anno, 0, TextBoxCliFor.Text, TextBoxDescrizione.Text,
                              ComboBoxManFin.Text, Sposta, Importo, Val(Replace(ComboBoxPercIVA.Text, ",", ".")))
            Else
                ' In modify mode every month row of the item is deleted and then rewritten below
                ' with the new split.
                UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
                ComandoSql("Update BCO_MovBudgetRDVoci set CliFor = ?, Descri = ?, TipoManFin = ?, SpostaMesi = ?, Importo = ?, PercIVA = ?, DataAgg = Now(), Utente = ? where IdMov = ?",
                           TextBoxCliFor.Text, TextBoxDescrizione.Text, ComboBoxManFin.Text, Sposta, Str(Importo), Str(Val(Replace(ComboBoxPercIVA.Text, ",", "."))), NomeUtente & "", UltimoIdMovCreato).Execute()
                ComandoSql("Delete from BCO_MovBudgetRDVociTempi where IdMov = ?", UltimoIdMovCreato).Execute()
            End If
            ' Month ids run from the current maximum plus 1 to plus 12, one per month.
            Rs.Open("Select Coalesce(Max(IdMovTempi), 0) as IdMovTempi from BCO_MovBudgetRDVociTempi", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Dim IdTempi As Long = Rs("IdMovTempi").Value
            Rs.Close()
            For Mese As Integer = 1 To 12
                ' The financial month is the competence month moved by Sposta. Month 11 with
                ' Sposta 3 gives month 2 of the next year, and a negative Sposta moves it earlier.
                Dim Fin As Date = New Date(Anno, Mese, 1).AddMonths(Sposta)
                ' Months outside Dal..Al get 0. Each share is rounded on its own, and the
                ' remainder is not spread: 1000 over 3 months gives 333.33 each, 999.99 in total.
                Dim Quota As Double = If(Mese >= Dal And Mese <= Al, Math.Round(Importo / (Al - Dal + 1), 2), 0)
                ' All twelve months are always written, including the zero ones.
                InserisciMese(IdTempi + Mese, UltimoIdMovCreato, Anno, Mese, Fin.Year, Fin.Month, Quota)
            Next
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        CmdRinuncia_Click(sender, e)
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>Nuovo conto (TextBoxPdCNew) nel budget di azienda, commessa e anno.</summary>
    Private Sub CmdPdcNew_Click(sender As Object, e As EventArgs) Handles CmdPdcNew.Click
        If ComboBox1.Text = "" Or ComboBox2.Text = "" Or TextBoxPdCNew.Text.Trim = "" Then
            MsgBox("Indicare azienda, commessa e conto", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' The account is added only if no row exists yet for this company, job, account and year,
        ' so a repeated click adds nothing.
        Dim Rs As Recordset = ComandoSql("Select Count(*) as N from BCO_MovBudgetRD where Azienda = ? and Commessa = ? and PdC = ? and Anno = ?", ComboBox1.Text.Substring(0, 2), ComboBox2.Text, TextBoxPdCNew.Text.Trim, CInt(ComboBox3.Text)).Execute()
        Dim Esiste As Boolean = Rs("N").Value <> 0
        Rs.Close()
        If Not Esiste Then ComandoSql("Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values (?, ?, ?, ?, 0, 0)", ComboBox1.Text.Substring(0, 2), ComboBox2.Text, TextBoxPdCNew.Text.Trim, CInt(ComboBox3.Text)).Execute()
        CaricaLista(TextBox2.Text)
    End Sub

    ''' <summary>Seleziona / deseleziona tutte le righe dei movimenti da associare.</summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click
        For Each Riga As ListViewItem In ListView4.Items
            ' Button1 selects every row and Button2 clears the selection; the sender decides
            ' which.
            Riga.Selected = (sender Is Button1)
        Next
        ListView4.Focus()
    End Sub

    ''' <summary>Associa le righe selezionate di ListView4 (EntryId SubItems(9), Line SubItems(10)) alla voce scelta.</summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If ListView2.SelectedItems.Count = 0 Or ListView4.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la voce e le righe da associare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' AssociaRighe reads UltimoIdMovCreato, so it must be set before the loop.
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        ' All selected rows are associated in one transaction, and any failure rolls back every
        ' row.
        Db.BeginTrans()
        Try
            For Each Riga As ListViewItem In ListView4.SelectedItems
                AssociaRighe(CLng(Riga.SubItems(9).Text), CInt(Riga.SubItems(10).Text))
            Next
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>
    ''' Associa alla voce UltimoIdMovCreato le righe del movimento analitico EntryId (la sola riga
    ''' Line, se data) non ancora associate nell'anno, come l'associazione di Frm_AssociaScritture.
    ''' </summary>
    Private Sub AssociaRighe(EntryId As Long, Optional Line As Integer = -1)
        ' In BC mode the source is a derived table over BC_MovimentiIndustriale that has the same
        ' columns. Its Id serves as EntryId, Line is always 0 and the job comes from a parameter.
        ' Otherwise the source is the cost-accounting detail table of nDataBase.
        Dim Fonte As String = If(BC, "(Select Id as EntryId, 0 as Line, Account, ? as Job, ValueDate as AccrualDate, DebitCreditSign, Amount from BC_MovimentiIndustriale where Azienda = ?)",
                                 nDataBase & ".dbo.MA_CostAccEntriesDetail")
        ' The values follow the order of the ? marks in the text. First come company, IdMov and
        ' year for the select list. In BC mode the job and company for Fonte come next, since
        ' Fonte follows "from". Then come EntryId, company and year for the check, and last the
        ' optional Line.
        Dim Valori As New List(Of Object)({ComboBox1.Text.Substring(0, 2), UltimoIdMovCreato, CInt(ComboBox3.Text)})
        If BC Then Valori.AddRange({ComboBox2.Text, ComboBox1.Text.Substring(0, 2)})
        Valori.AddRange({EntryId, ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text)})
        ' The not exists check matches company, entry, line and year but not IdMov. A line already
        ' linked to any item in that year is therefore skipped without a message.
        Dim Sql As String = "Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Pdc, Commessa, DtaComp, DebitCreditSign, Importo, Anno, Stato) " &
                            "Select ?, A.EntryId, A.Line, ?, A.Account, A.Job, A.AccrualDate, A.DebitCreditSign, A.Amount, ?, 'OK' from " & Fonte & " as A where A.EntryId = ? " &
                            "and not exists (Select * from BCO_MovBudgetRDVociMovAnaR as L where L.Azienda = ? and L.IdMovAna = A.EntryId and L.Riga = A.Line and L.Anno = ?)"
        ' The default of -1 links every line of the entry. A line of 0 or more restricts it to
        ' that line.
        If Line >= 0 Then
            Sql &= " and A.Line = ?"
            Valori.Add(Line)
        End If
        ComandoSql(Sql, Valori.ToArray()).Execute()
    End Sub

    ''' <summary>Sgancia dalla voce scelta le righe selezionate di ListView5 (Button5) o tutte (Button6).</summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click, Button6.Click
        ' Button5 needs a selection in ListView5, while Button6 works on all of its rows.
        If ListView2.SelectedItems.Count = 0 Or (sender Is Button5 And ListView5.SelectedItems.Count = 0) Then
            MsgBox("Selezionare le righe da sganciare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        For Each Riga As ListViewItem In If(sender Is Button5, ListView5.SelectedItems, ListView5.Items)
            ' The delete matches the entry id and not the line, so every line of that entry linked
            ' to this item goes. Each delete runs on its own, outside a transaction.
            ComandoSql("Delete from BCO_MovBudgetRDVociMovAnaR where Azienda = ? and IdMov = ? and IdMovAna = ? and Anno = ?",
                       ComboBox1.Text.Substring(0, 2), UltimoIdMovCreato, CLng(Riga.SubItems(9).Text), CInt(ComboBox3.Text)).Execute()
        Next
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>Refresh lista movimenti, e il filtro di ListView4 (Button18, TextBox1).</summary>
    Private Sub Button23_Click(sender As Object, e As EventArgs) Handles Button23.Click, Button18.Click
        ' The selected item's id is kept before the lists are reloaded.
        If ListView2.SelectedItems.Count > 0 Then UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        SelezionaConto()
        SelezionaVoce()
    End Sub

    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click
        ' Works on the row selected in ListView4, as Button21 on ListView5.
        CancellaRisconti(ListView4)
    End Sub

    ''' <summary>Indietro (Button26) e avanti (Button27) fra le selezioni di conto fatte in ListView1.</summary>
    Private Sub Button26_Click(sender As Object, e As EventArgs) Handles Button26.Click, Button27.Click
        ' Moves through the history one step back or forward. Steps outside 1..MaxSelezione are
        ' ignored. Selezioni holds company, job, year and account in rows 1 to 4.
        Dim N As Integer = NSelezione + If(sender Is Button26, -1, 1)
        If N < 1 Or N > MaxSelezione Then Exit Sub
        NSelezione = N
        ComboBox1.Text = Selezioni(1, N)
        ' The year is set before the job because the year combo's change handler reloads the list
        ' of jobs.
        ComboBox3.Text = Selezioni(3, N)
        ComboBox2.Text = Selezioni(2, N)
        CaricaLista("")
        ' Reselects the account saved in this history step by matching ListView1 column 1.
        For Each Conto As ListViewItem In ListView1.Items
            If Conto.SubItems(1).Text = Selezioni(4, N) Then
                Conto.Selected = True
                Conto.EnsureVisible()
            End If
        Next
        SelezionaConto()
    End Sub

    Private Sub Campi_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxCliFor.KeyPress, TextBoxDataFine.KeyPress, TextBoxDataInizio.KeyPress, TextBoxDescrizione.KeyPress, TextBoxImporto.KeyPress, TextBoxImportoTempi.KeyPress, TextBoxSpostaMesi.KeyPress
        ' All seven fields share these handlers, which pass the events on to the Text module.
        WindowsApplication1.Text.KeyP(sender, e)
    End Sub

    Private Sub Campi_Leave(sender As Object, e As EventArgs) Handles TextBoxCliFor.Leave, TextBoxDataFine.Leave, TextBoxDataInizio.Leave, TextBoxDescrizione.Leave, TextBoxImporto.Leave, TextBoxImportoTempi.Leave, TextBoxSpostaMesi.Leave
        ' Val of the field's Tag is passed on, so a Tag that isn't numeric gives 0.
        WindowsApplication1.Text.LostF(sender, Val(sender.Tag), Nothing, 2)
    End Sub

    Private Sub Campi_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBoxCliFor.KeyUp, TextBoxDataFine.KeyUp, TextBoxDataInizio.KeyUp, TextBoxDescrizione.KeyUp, TextBoxImporto.KeyUp, TextBoxImportoTempi.KeyUp, TextBoxSpostaMesi.KeyUp
        WindowsApplication1.Text.KeyU(sender, e, Nothing)
    End Sub

    Private Sub Campi_Click(sender As Object, e As EventArgs) Handles TextBoxCliFor.Click, TextBoxDataFine.Click, TextBoxDataInizio.Click, TextBoxDescrizione.Click, TextBoxImporto.Click, TextBoxImportoTempi.Click, TextBoxSpostaMesi.Click
        WindowsApplication1.Text.GotF(sender, Nothing)
    End Sub

End Class
