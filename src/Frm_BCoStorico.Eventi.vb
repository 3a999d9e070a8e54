Imports ADODB

''' <summary>
''' BCo storico: la finestra di Frm_BCo sul budget archiviato. ComboBox5 sceglie l'archiviazione
''' (DataArchiviazione): quelle del 01/01 stanno in BCO_ArchivioBudget (senza voci né anno di
''' competenza: l'anno è quello dell'archiviazione), le altre in BCO_ArchivioBudgetDinamico, come
''' nei report (Mod_Stampa.DirezionaleCommesse). ListView1 conti (1 Conto, 2 Descrizione, 3 Budget), ListView2 voci
''' (1 Voce, 2 Budget), ListView3 mesi (1 AnnoComp, 2 MeseComp, 3 Budget). Un archivio non ha
''' movimenti associati: ListView4 e ListView5 restano vuote.
''' </summary>
Partial Public Class Frm_BCoStorico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from the BC column of AA_Aziende when a company is chosen. CaricaLista reads it to pick
    ''' where account descriptions come from: the ERP chart of accounts in nDataBase when False,
    ''' BCO_ZRiclassifica_PDC_DB when True.
    ''' </summary>
    Dim BC As Boolean
    ''' <summary>
    ''' The line (column 1 of ListView2) that Archiviate filters on when its Voce argument is True.
    ''' ScriviMese writes it as Descri, and SelezionaConto reselects the ListView2 row whose text
    ''' equals it.
    ''' </summary>
    Dim UltimaVoce As String

    Private Sub Frm_BCoStorico_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Rs As New Recordset

        ' Frm_BCo riapre sempre la stessa istanza, che alla chiusura non è distrutta: ogni Load riempie liste vuote.
        For Each Lista As ComboBox In New ComboBox() {ComboBox1, ComboBox3, ComboBox5, ComboBoxMeseInizio, ComboBoxMeseFine}
            Lista.Items.Clear()
        Next
        ' Each item is "Codice - Descrizione", and every later query takes the first two
        ' characters of ComboBox1.Text as the company code.
        Rs.Open("Select Codice, Descrizione from AA_Aziende where SequenzaReport >= 0 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            ComboBox1.Items.Add(Rs.Fields("Codice").Value & " - " & Rs.Fields("Descrizione").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()

        ' The year list is fixed at 2010-2040, so the current year set below only matches an item
        ' inside that range.
        For Anno As Integer = 2010 To 2040
            ComboBox3.Items.Add(Anno.ToString)
        Next
        For Mese As Integer = 1 To 12
            ComboBoxMeseInizio.Items.Add(Mese.ToString)
            ComboBoxMeseFine.Items.Add(Mese.ToString)
        Next
        ComboBox3.Text = Year(Now).ToString

        ' ComboBox1 is still empty here, so when selecting the first date raises
        ' ComboBox5.SelectedIndexChanged, CaricaCommesse stops at its guard. Nothing is loaded
        ' until a company is picked.
        CaricaDate()
        If ComboBox5.Items.Count > 0 Then ComboBox5.SelectedIndex = 0
        Inizio = False
    End Sub

    ''' <summary>
    ''' ComboBox5, le date delle archiviazioni delle due tabelle, dalla più recente, una volta per
    ''' giorno; all'entrata nella lista torna a leggerle (un archivio fatto o tolto nel frattempo),
    ''' tenendo la data scelta se c'è ancora.
    ''' </summary>
    Private Sub CaricaDate() Handles ComboBox5.Enter
        Dim Rs As New Recordset
        Dim Date5 As New List(Of String)
        ' The positional arguments 3 and 1 are the ADODB values of adOpenStatic and
        ' adLockReadOnly. The Union is sorted on the full DataArchiviazione value, newest first.
        Rs.Open("Select DataArchiviazione from BCO_ArchivioBudgetDinamico Group By DataArchiviazione Union " &
                "Select DataArchiviazione from BCO_ArchivioBudget Group By DataArchiviazione order by DataArchiviazione Desc", Db, 3, 1)
        Do While Not Rs.EOF
            ' Two archives of the same day with different times come back as two rows, for example
            ' 08:00 and 17:00. Both format to the same dd/MM/yyyy text, and the Contains check
            ' keeps only the first, so each day appears once and the newest-first order is kept.
            If Not Date5.Contains(Format(Rs.Fields("DataArchiviazione").Value, "dd/MM/yyyy")) Then Date5.Add(Format(Rs.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
            Rs.MoveNext()
        Loop
        Rs.Close()
        ' When the dates have not changed, the items are left alone, so entering the list does not
        ' clear the current choice or reload the commesse.
        If Date5.SequenceEqual(ComboBox5.Items.Cast(Of String)) Then Exit Sub
        ' The chosen text is saved before Clear empties the list, so it can be put back if that
        ' day is still archived.
        Dim Scelta As String = ComboBox5.Text
        ComboBox5.Items.Clear()
        ComboBox5.Items.AddRange(Date5.ToArray())
        If Date5.Contains(Scelta) Then ComboBox5.SelectedItem = Scelta
    End Sub

    Private Sub Frm_BCoStorico_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        rsx.ResizeAllControls(Me)
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "" Then Exit Sub
        Dim Rs As Recordset = Comando("Select DatabaseName, BC from AA_Aziende where Codice = ?", ComboBox1.Text.Substring(0, 2)).Execute()
        ' Appending "" turns a Null DatabaseName into an empty string instead of failing on the
        ' assignment.
        nDataBase = Rs.Fields("DatabaseName").Value & ""
        ' Any non-zero BC value counts as True.
        BC = Rs.Fields("BC").Value <> 0
        Rs.Close()
        ' A new company changes both the database name and the description source, so the commesse
        ' and then the accounts are reloaded.
        CaricaCommesse()
    End Sub

    ''' <summary>
    ''' Changing the archive date can also switch the table, because Tabella reads ComboBox5. Both
    ''' the year and the date therefore reload the commesse list.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged, ComboBox5.SelectedIndexChanged
        CaricaCommesse()
    End Sub

    ''' <summary>
    ''' Choosing a commessa and the two buttons all reload ListView1 with the current TextBox2
    ''' filter.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged, Button3.Click, Button20.Click
        CaricaLista(TextBox2.Text)
    End Sub

    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        ' Unlike Frm_BCo, no selection history is kept. Only the account code is remembered for
        ' the queries built by Archiviate.
        UltimoConto = ListView1.SelectedItems(0).SubItems(1).Text
        SelezionaConto()
        ListView1.Focus()
    End Sub

    ''' <summary>Invio sul conto lo sceglie, come il clic.</summary>
    Private Sub ListView1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView1.KeyDown
        ' The Click handler is called directly with the KeyEventArgs, so the check for a selected
        ' row has to happen here.
        If e.KeyCode = Keys.Enter AndAlso ListView1.SelectedItems.Count > 0 Then ListView1_Click(sender, e)
    End Sub

    Private Sub ListView1_LostFocus(sender As Object, e As EventArgs) Handles ListView1.LostFocus

    End Sub

    ''' <summary>La voce scelta, col clic o coi tasti.</summary>
    Private Sub ListView2_Click(sender As Object, e As EventArgs) Handles ListView2.Click, ListView2.SelectedIndexChanged
        ' SelectedIndexChanged also fires when the old row is deselected. SelezionaVoce then
        ' clears ListView3 and returns, and the following event loads the new line.
        SelezionaVoce()
    End Sub

    ''' <summary>Il mese scelto (col clic o coi tasti) passa nel campo "Importo" di GroupBox2, che Button9 registra.</summary>
    Private Sub ListView3_Click(sender As Object, e As EventArgs) Handles ListView3.Click, ListView3.KeyUp
        If ListView3.SelectedItems.Count = 0 Then Exit Sub
        ' Column 3 of ListView3 is the month's budget, copied as text without reformatting.
        TextBoxImportoTempi.Text = ListView3.SelectedItems(0).SubItems(3).Text
    End Sub

    ''' <summary>Nuovo importo del mese scelto della voce, nell'archivio; ricalcola il totale del conto.</summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim TotaleVoci As Double

        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' The month position is taken from the row index. It is used only to move the selection to
        ' the next row afterwards.
        UltimoMese = ListView3.SelectedItems(0).Index + 1
        UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text

        ' The amount is the first parameter because its ? comes before the WHERE. Archiviate
        ' appends its values after it, and MeseComp comes last. For "12,5", Replace gives "12.5",
        ' Val gives 12.5 and Str.Trim gives "12.5", whatever the culture.
        Dim Valori As New List(Of Object) From {Str(Val(Replace(TextBoxImportoTempi.Text, ",", "."))).Trim}
        ' Archiviate's filter uses UltimoConto, which SelezionaConto set when the account was
        ' chosen. The final parameter order is amount, company, commessa, date, year, account,
        ' line, month.
        Dim Sql As String = "Update " & Tabella() & " set ImportoBudget = ? " & Archiviate(Valori, True) & " and MeseComp = ?"
        Valori.Add(ListView3.SelectedItems(0).SubItems(2).Text)
        Comando(Sql, Valori.ToArray()).Execute()

        ' SelezionaConto reads the line totals again from the archive, so the sum below already
        ' includes the amount just written.
        SelezionaConto()
        For Each Voce As ListViewItem In ListView2.Items
            ' Column 2 of ListView2 is each line's total. The sum becomes the account's budget in
            ' column 3 of ListView1.
            TotaleVoci += CDbl(Voce.SubItems(2).Text)
        Next
        ListView1.SelectedItems(0).SubItems(3).Text = Format(TotaleVoci, "#,##0.00")

        SelezionaVoce()
        ' The limit is the number of month rows actually listed, not 12. A line with only 3
        ' archived months stops at its third row.
        If UltimoMese < ListView3.Items.Count Then
            UltimoMese += 1
            ListView3.Items(UltimoMese - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' AC: l'anno di competenza del mese scelto della voce, nell'archivio (il budget del 01/01 non
    ''' ha anno di competenza: è quello dell'archiviazione).
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' Only the dynamic table has an AnnoComp column. For the 01/01 table, Colonna turns the
        ' year into Year(DataArchiviazione).
        If Tabella() <> "BCO_ArchivioBudgetDinamico" Then
            MsgBox("Il budget d'inizio anno non ha l'anno di competenza......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text
        ' Archiviate still filters on the ComboBox3 year. A month moved to another year therefore
        ' no longer matches, and it disappears from ListView3 after SelezionaVoce.
        Dim Valori As New List(Of Object) From {CInt(ComboBoxModificaAC.Text)}
        Dim Sql As String = "Update BCO_ArchivioBudgetDinamico set AnnoComp = ? " & Archiviate(Valori, True) & " and MeseComp = ?"
        Valori.Add(ListView3.SelectedItems(0).SubItems(2).Text)
        Comando(Sql, Valori.ToArray()).Execute()
        SelezionaVoce()
    End Sub

    ''' <summary>Nuovo conto (TextBoxPdCNew) nell'archivio scelto, per azienda, commessa e anno: dodici mesi a zero, senza voce.</summary>
    Private Sub CmdPdcNew_Click(sender As Object, e As EventArgs) Handles CmdPdcNew.Click
        If ComboBox1.Text = "" Or ComboBox2.Text = "" Or TextBoxPdCNew.Text.Trim = "" Then
            MsgBox("Indicare azienda, commessa e conto", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' UltimoConto must be set before Archiviate and ScriviMese read it.
        UltimoConto = TextBoxPdCNew.Text.Trim
        UltimaVoce = ""
        Dim Valori As New List(Of Object)
        ' Without Voce, the count covers every row of this account for the chosen company,
        ' commessa, archive date and year.
        Dim Rs As Recordset = Comando("Select Count(*) as N from " & Tabella() & " " & Archiviate(Valori), Valori.ToArray()).Execute()
        Dim Esiste As Boolean = Rs("N").Value <> 0
        Rs.Close()
        ' The twelve zero months are added only when the account has no archived rows yet, so
        ' pressing the button again adds nothing.
        If Not Esiste Then
            For Mese As Integer = 1 To 12
                ScriviMese(CInt(ComboBox3.Text), Mese, 0)
            Next
        End If
        CaricaLista(TextBox2.Text)
    End Sub

    ''' <summary>Seleziona / deseleziona tutte le righe dei movimenti (l'archivio non ne ha).</summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click
        For Each Riga As ListViewItem In ListView4.Items
            Riga.Selected = (sender Is Button1)
        Next
        ListView4.Focus()
    End Sub

    ''' <summary>
    ''' I lavori su movimenti associati e manifestazioni finanziarie, che un archivio non ha: lo
    ''' dicono e basta.
    ''' </summary>
    Private Sub NonNelloStorico_Click(sender As Object, e As EventArgs) Handles Button4.Click, Button5.Click, Button6.Click, Button10.Click, Button18.Click, Button11.Click, Button13.Click, CmdManFin.Click
        If sender Is Button11 Or sender Is Button13 Or sender Is CmdManFin Then
            MsgBox("L'archivio non ha le manifestazioni finanziarie......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
        Else
            MsgBox("L'archivio non ha movimenti contabili......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
        End If
    End Sub

    Private Sub ComboBoxModificaMF_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxModificaMF.SelectedIndexChanged

    End Sub

    Private Sub CmdCancella_Click(sender As Object, e As EventArgs) Handles CmdCancella.Click
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da eliminare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        If MsgBox("Si è sicuri di voler elimenare questa ""Voce""?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Cancellazione voce di budget") = MsgBoxResult.Yes Then
            ' With Voce True, the delete removes every month of this line under the current
            ' account, date and year. For BCO_ArchivioBudget, Colonna puts a constant in place of
            ' the line column.
            UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text
            Dim Valori As New List(Of Object)
            Comando("Delete from " & Tabella() & " " & Archiviate(Valori, True), Valori.ToArray()).Execute()
            SelezionaConto()
        Else
            MsgBox("Operazione annullata", MsgBoxStyle.Information, "Cancellazione voce di budget")
        End If

        ' The buttons are reset whether the delete was confirmed or cancelled.
        GroupBox1.Enabled = False
        CmdSalva.Enabled = False
        CmdRinuncia.Enabled = False

        CmdNuovo.Enabled = True
        CmdModifica.Enabled = True
        CmdCancella.Enabled = True
        CmdDuplica.Enabled = True
        TextBoxCliFor.Focus()
        Button12.Enabled = True
    End Sub

    Private Sub CmdPdCCancella_Click(sender As Object, e As EventArgs) Handles CmdPdCCancella.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare il conto da Cancellare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        If MsgBox("Si è sicuri di voler cancellare il conto selezionato?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Elimina un conto........") = MsgBoxResult.Yes Then
            ' Voce is False, so every line and month of the account in the chosen archive,
            ' company, commessa and year is removed.
            UltimoConto = ListView1.SelectedItems(0).SubItems(1).Text
            Dim Valori As New List(Of Object)
            Comando("Delete from " & Tabella() & " " & Archiviate(Valori, False), Valori.ToArray()).Execute()
        End If

        ' The list is reloaded even when the user cancels.
        CaricaLista(TextBox2.Text)
    End Sub

    ''' <summary>Le icone dicono cosa fanno col loro Tag.</summary>
    Private Sub Icone_MouseHover(sender As Object, e As EventArgs) Handles CmdCancella.MouseHover, CmdDuplica.MouseHover, CmdManFin.MouseHover, CmdModifica.MouseHover, CmdNuovo.MouseHover, CmdRinuncia.MouseHover, CmdSalva.MouseHover
        ' The tooltip text is whatever each button keeps in its Tag.
        tTip.SetToolTip(sender, sender.Tag)
    End Sub

    Private Sub RadioButtonPerData_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPerData.CheckedChanged, RadioButtonPerMese.CheckedChanged
        ' Both radio buttons share this handler. Only the fields of the active mode stay enabled,
        ' and Button12 reads that mode to choose its period.
        TextBoxDataInizio.Enabled = RadioButtonPerData.Checked
        TextBoxDataFine.Enabled = RadioButtonPerData.Checked
        Label13.Enabled = RadioButtonPerData.Checked
        Label14.Enabled = RadioButtonPerData.Checked
        ComboBoxMeseInizio.Enabled = RadioButtonPerMese.Checked
        ComboBoxMeseFine.Enabled = RadioButtonPerMese.Checked
    End Sub

    ''' <summary>Nuova voce archiviata del conto scelto: campi vuoti, dodici mesi.</summary>
    Private Sub CmdNuovo_Click(sender As Object, e As EventArgs) Handles CmdNuovo.Click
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
        GroupBox1.Enabled = True
        CmdRinuncia.Enabled = True
        CmdCancella.Enabled = False
        CmdDuplica.Enabled = False
        CmdNuovo.Enabled = False
        CmdModifica.Enabled = False
        CmdSalva.Enabled = False
        Button12.Enabled = True
        ' With NuovaVoce True, Button12 adds rows without deleting any, and CmdSalva does nothing.
        NuovaVoce = True
        TextBoxCliFor.Focus()
    End Sub

    Private Sub CmdDuplica_Click(sender As Object, e As EventArgs) Handles CmdDuplica.Click
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da duplicare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ComboBoxMeseInizio.Text = "1"
        ComboBoxMeseFine.Text = "12"
        GroupBox1.Enabled = True
        CmdRinuncia.Enabled = True
        CmdCancella.Enabled = False
        CmdDuplica.Enabled = False
        CmdNuovo.Enabled = False
        CmdModifica.Enabled = False
        CmdSalva.Enabled = False
        Button12.Enabled = True
        ' The amount goes back to 0 and the period to 1-12. The description is kept, so on the
        ' dynamic table a copy saved under the same description is summed with the original in
        ' ListView2, because SelezionaConto groups by Descri.
        TextBoxImporto.Text = "0"
        ' Button12 will add the copy's months rather than replace the selected line's months.
        NuovaVoce = True
        CorreggiManFin = False
    End Sub

    ''' <summary>Modifica della voce scelta: Registra ne cambia la descrizione, Genera anche i mesi.</summary>
    Private Sub CmdModifica_Click(sender As Object, e As EventArgs) Handles CmdModifica.Click
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da modificare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        TextBoxDescrizione.Text = ListView2.SelectedItems(0).SubItems(1).Text
        ' CmdDuplica sets the amount to 0 and NuovaVoce to True, so the amount and NuovaVoce must
        ' be set again after this call.
        CmdDuplica_Click(sender, e)
        TextBoxImporto.Text = ListView2.SelectedItems(0).SubItems(2).Text
        ' Duplica left CmdSalva disabled. Only an edit can rename a line.
        CmdSalva.Enabled = True
        NuovaVoce = False
    End Sub

    Private Sub CmdRinuncia_Click(sender As Object, e As EventArgs) Handles CmdRinuncia.Click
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

    ''' <summary>
    ''' Registra: la descrizione della voce. L'archivio non ha Cli/For, Man. Fin., sposta mesi e
    ''' % IVA; il budget del 01/01 non ha voci.
    ''' </summary>
    Private Sub CmdSalva_Click(sender As Object, e As EventArgs) Handles CmdSalva.Click
        ' A new or duplicated line has no archived rows until Button12 writes them, so there is
        ' nothing here to rename.
        If NuovaVoce Or ListView2.SelectedItems.Count = 0 Then Exit Sub
        ' The old description is read first, because the WHERE has to find the rows under their
        ' current name.
        UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text
        If Tabella() = "BCO_ArchivioBudgetDinamico" Then
            Dim Valori As New List(Of Object) From {TextBoxDescrizione.Text}
            Comando("Update BCO_ArchivioBudgetDinamico set Descri = ? " & Archiviate(Valori, True), Valori.ToArray()).Execute()
            ' The new name becomes UltimaVoce so that SelezionaConto reselects the renamed line.
            UltimaVoce = TextBoxDescrizione.Text
        End If
        CmdRinuncia_Click(sender, e)
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>
    ''' Genera: scrive nell'archivio i dodici mesi della voce (nuova, o la scelta in modifica, i cui
    ''' mesi sostituisce); l'importo va in parti uguali sui mesi da inizio a fine (per mese, o i
    ''' mesi delle due date).
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim Anno As Integer = CInt(ComboBox3.Text)
        Dim Dal As Integer, Al As Integer
        If RadioButtonPerData.Checked Then
            If Not IsDate(TextBoxDataInizio.Text) Or Not IsDate(TextBoxDataFine.Text) Then
                MsgBox("Date non valide", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
                Exit Sub
            End If
            ' A start date in an earlier year than ComboBox3 starts from January, and an end date
            ' in a later year ends in December. With year 2024, 15/10/2023 to 10/03/2025 gives
            ' months 1-12.
            Dal = If(Year(CDate(TextBoxDataInizio.Text)) < Anno, 1, Month(CDate(TextBoxDataInizio.Text)))
            Al = If(Year(CDate(TextBoxDataFine.Text)) > Anno, 12, Month(CDate(TextBoxDataFine.Text)))
        Else
            ' Non-numeric text gives 0, which the period check below rejects.
            Dal = CInt(Val(ComboBoxMeseInizio.Text))
            Al = CInt(Val(ComboBoxMeseFine.Text))
        End If
        If Dal < 1 Or Al > 12 Or Al < Dal Or ListView1.SelectedItems.Count = 0 Then
            MsgBox("Periodo non valido", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' Dots are removed as thousands separators and the comma becomes the decimal point.
        ' "1.200,50" becomes "1200.50", which gives 1200.5.
        Dim Importo As Double = CDbl(Val(Replace(Replace(TextBoxImporto.Text, ".", ""), ",", ".")))
        Dim Dinamico As Boolean = Tabella() = "BCO_ArchivioBudgetDinamico"
        UltimoConto = ListView1.SelectedItems(0).SubItems(1).Text

        ' The delete of the old months and the twelve inserts are done as one transaction.
        Db.BeginTrans()
        Try
            If Not NuovaVoce Then
                ' In edit mode, the selected line's months are found under its old description and
                ' deleted before the new ones are written.
                UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text
                Dim Vecchie As New List(Of Object)
                Comando("Delete from " & Tabella() & " " & Archiviate(Vecchie, True), Vecchie.ToArray()).Execute()
            End If
            ' The new rows and the reselect afterwards use the description typed in the form. The
            ' 01/01 table has no line column.
            UltimaVoce = If(Dinamico, TextBoxDescrizione.Text, "")
            For Mese As Integer = 1 To 12
                ' Each month in the period gets the amount divided by the number of months,
                ' rounded to 2 decimals, and the others get 0. For example, 100 over months 1-3
                ' gives 33.33 each, a total of 99.99.
                ScriviMese(Anno, Mese, If(Mese >= Dal And Mese <= Al, Math.Round(Importo / (Al - Dal + 1), 2), 0))
            Next
            Db.CommitTrans()
        Catch ex As Exception
            ' The rollback also restores any deleted months. Exit Sub leaves the form in edit mode
            ' so the input can be corrected.
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        CmdRinuncia_Click(sender, e)
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>Un mese archiviato del conto UltimoConto e della voce UltimaVoce (il 01/01 non ha voce né anno di competenza).</summary>
    Private Sub ScriviMese(Anno As Integer, Mese As Integer, Importo As Double)
        ' The amount is written with Str, so its decimal separator is always a dot. The dynamic
        ' table also takes the description and the competence year.
        If Tabella() = "BCO_ArchivioBudgetDinamico" Then
            Comando("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values (?, ?, ?, ?, ?, ?, ?, ?)",
                    ComboBox1.Text.Substring(0, 2), ComboBox2.Text, UltimoConto, UltimaVoce, CDate(ComboBox5.Text), Anno, Mese, Str(Importo).Trim).Execute()
        Else
            ' The 01/01 table has no year column: its year is the year of DataArchiviazione, which
            ' is the chosen archive day.
            Comando("Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) values (?, ?, ?, ?, ?, ?)",
                    ComboBox1.Text.Substring(0, 2), ComboBox2.Text, UltimoConto, CDate(ComboBox5.Text), Mese, Str(Importo).Trim).Execute()
        End If
    End Sub

    Private Sub Campi_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxCliFor.KeyPress, TextBoxDataFine.KeyPress, TextBoxDataInizio.KeyPress, TextBoxDescrizione.KeyPress, TextBoxImporto.KeyPress, TextBoxImportoTempi.KeyPress, TextBoxSpostaMesi.KeyPress
        WindowsApplication1.Text.KeyP(sender, e)
    End Sub

    Private Sub Campi_Leave(sender As Object, e As EventArgs) Handles TextBoxCliFor.Leave, TextBoxDataFine.Leave, TextBoxDataInizio.Leave, TextBoxDescrizione.Leave, TextBoxImporto.Leave, TextBoxImportoTempi.Leave, TextBoxSpostaMesi.Leave
        ' LostF receives the numeric value of the field's Tag.
        WindowsApplication1.Text.LostF(sender, Val(sender.Tag), Nothing, 2)
    End Sub

    Private Sub Campi_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBoxCliFor.KeyUp, TextBoxDataFine.KeyUp, TextBoxDataInizio.KeyUp, TextBoxDescrizione.KeyUp, TextBoxImporto.KeyUp, TextBoxImportoTempi.KeyUp, TextBoxSpostaMesi.KeyUp
        WindowsApplication1.Text.KeyU(sender, e, Nothing)
    End Sub

    Private Sub Campi_Click(sender As Object, e As EventArgs) Handles TextBoxCliFor.Click, TextBoxDataFine.Click, TextBoxDataInizio.Click, TextBoxDescrizione.Click, TextBoxImporto.Click, TextBoxImportoTempi.Click, TextBoxSpostaMesi.Click
        WindowsApplication1.Text.GotF(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Invio passa al campo successivo (modulo Text, come il KeyUp dei campi di testo), MF e AF
    ''' compresi, che l'archivio non ha; nell'importo del mese preme Button9, che lo registra.
    ''' </summary>
    Private Sub Campi_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyDown, ComboBox2.KeyDown, ComboBox3.KeyDown, ComboBox5.KeyDown, ComboBoxManFin.KeyDown, ComboBoxMeseInizio.KeyDown, ComboBoxMeseFine.KeyDown, ComboBoxPercIVA.KeyDown, ComboBoxModificaMF.KeyDown, ComboBoxModificaAF.KeyDown, TextBoxImporto.KeyDown, Label26.KeyDown, TextBoxImportoTempi.KeyDown
        ' Only the month amount field passes Button9, so Enter there saves the amount.
        WindowsApplication1.Text.KeyD(sender, e, If(sender Is TextBoxImportoTempi, Button9, Nothing))
    End Sub

    ''' <summary>L'archiviazione del 01/01 è il budget d'inizio anno (BCO_ArchivioBudget).</summary>
    Private Function Tabella() As String
        ' ComboBox5 holds dd/MM/yyyy texts, so any archive made on 1 January of any year selects
        ' the start-of-year table.
        Return If(ComboBox5.Text.StartsWith("01/01"), "BCO_ArchivioBudget", "BCO_ArchivioBudgetDinamico")
    End Function

    ''' <summary>Le colonne voce e anno: BCO_ArchivioBudget non ha voci e il suo anno è quello dell'archiviazione.</summary>
    Private Function Colonna(Nome As String) As String
        ' Every call passes either "Descri" or "AnnoComp". For the 01/01 table, the first becomes
        ' a constant and the second becomes the archive year.
        If Tabella() = "BCO_ArchivioBudgetDinamico" Then Return Nome
        Return If(Nome = "Descri", "''", "Year(DataArchiviazione)")
    End Function

    ''' <summary>
    ''' WHERE delle righe archiviate di azienda, commessa, data e anno scelti; con Conto anche del
    ''' conto UltimoConto, con Voce anche della voce UltimaVoce. Aggiunge a Valori i parametri.
    ''' </summary>
    Private Function Archiviate(Valori As List(Of Object), Optional Voce As Boolean = False, Optional Conto As Boolean = True) As String
        ' The parameter values are added to Valori in the order of the ? marks. A caller whose own
        ' ? comes before this WHERE must add its value first, and values for conditions added
        ' after it must be appended afterwards.
        Dim Sql As String = "where Azienda = ? and Commessa = ? and Cast(DataArchiviazione as Date) = ? and " & Colonna("AnnoComp") & " = ? "
        ' The archive date is passed as the dd/MM/yyyy text and compared with the date part only,
        ' so the time of the archive does not matter.
        Valori.AddRange(New Object() {ComboBox1.Text.Substring(0, 2), ComboBox2.Text, ComboBox5.Text, ComboBox3.Text})
        If Conto Then
            Sql &= "and Pdc = ? "
            Valori.Add(UltimoConto)
        End If
        If Voce Then
            Sql &= "and " & Colonna("Descri") & " = ? "
            Valori.Add(UltimaVoce)
        End If
        Return Sql
    End Function

    ''' <summary>Commesse dell'archivio per azienda e anno (ComboBox2), quindi i loro conti.</summary>
    Private Sub CaricaCommesse()
        ' Without a company, a year and an archive date there is nothing to filter on, so the
        ' commesse list is left as it is.
        If ComboBox1.Text = "" OrElse Val(ComboBox3.Text) = 0 OrElse ComboBox5.Text = "" Then Exit Sub
        ' The year filter goes through Colonna, so for the 01/01 table it is the archive year.
        Dim Rs As Recordset = Comando("Select Commessa from " & Tabella() & " where Azienda = ? and Cast(DataArchiviazione as Date) = ? and " & Colonna("AnnoComp") & " = ? Group By Commessa Order By Commessa",
                                      ComboBox1.Text.Substring(0, 2), ComboBox5.Text, ComboBox3.Text).Execute()
        ComboBox2.Items.Clear()
        ComboBox2.Text = ""
        Do While Not Rs.EOF
            ComboBox2.Items.Add(Rs.Fields("Commessa").Value & "")
            Rs.MoveNext()
        Loop
        Rs.Close()
        ' Setting SelectedIndex raises ComboBox2_SelectedIndexChanged, which loads the accounts.
        ' With no commesse, CaricaLista is called directly so the old accounts are cleared.
        If ComboBox2.Items.Count > 0 Then
            ComboBox2.SelectedIndex = 0
        Else
            CaricaLista(TextBox2.Text)
        End If
    End Sub

    ''' <summary>ListView1, conti archiviati il cui codice o descrizione contiene Filtro, con il budget archiviato.</summary>
    Private Sub CaricaLista(Filtro As String)
        Dim Valori As New List(Of Object)
        Dim Sql As String

        ' All five lists are cleared before the guard, so they are empty even when the query is
        ' not run.
        For Each Lista As ListView In New ListView() {ListView1, ListView2, ListView3, ListView4, ListView5}
            Lista.Items.Clear()
        Next
        If ComboBox1.Text = "" OrElse Val(ComboBox3.Text) = 0 OrElse ComboBox5.Text = "" Then Exit Sub

        Sql = "Select A.Pdc as Conto, P.Description as Descrizione, Cast(Sum(A.ImportoBudget) as Decimal(15,2)) as Budget from " & Tabella() & " as A "
        If BC = False Then
            Sql &= "Left Join " & nDataBase & ".dbo.MA_ChartOfAccounts as P on A.Pdc = P.Account "
        Else
            ' Max(Descri) grouped by Conto gives one description per account, so the join cannot
            ' repeat archive rows and inflate the sums.
            Sql &= "Left Join (Select Conto as Account, Max(Descri) as Description from BCO_ZRiclassifica_PDC_DB where Id_AZ = ? Group By Conto) as P on A.Pdc = P.Account "
            ' The company value is added before Archiviate's values, because this ? comes earlier
            ' in the SQL.
            Valori.Add(ComboBox1.Text.Substring(0, 2))
        End If
        ' Conto is False so that every account is listed. The LIKE filter matches the code or the
        ' description, and an empty filter gives "%%", which matches any non-null code.
        Sql &= Archiviate(Valori, Conto:=False) & "and (A.Pdc like ? or P.Description like ?) Group By A.Pdc, P.Description Order By A.Pdc"
        Valori.AddRange(New Object() {"%" & Filtro & "%", "%" & Filtro & "%"})

        ' The parameterised command is the source, so no connection argument is passed.
        RSElenco.Open(Comando(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView1, "")
        RSElenco.Close()
    End Sub

    ''' <summary>ListView2, voci archiviate del conto scelto in ListView1; torna selezionata UltimaVoce.</summary>
    Private Sub SelezionaConto()
        Dim Valori As New List(Of Object)

        For Each Lista As ListView In New ListView() {ListView2, ListView3, ListView4, ListView5}
            Lista.Items.Clear()
        Next
        ' Without a selected account, ListView2 and the lists below it stay empty.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        UltimoConto = ListView1.SelectedItems(0).SubItems(1).Text

        ' For the 01/01 table the line column is a constant, so all of an account's rows collapse
        ' into a single row.
        Dim Sql As String = "Select " & Colonna("Descri") & " as Voce, Cast(Sum(ImportoBudget) as Decimal(15,2)) as Budget from " & Tabella() & " " &
                            Archiviate(Valori) & "Group By " & Colonna("Descri") & " Order By " & Colonna("Descri")
        RSElenco.Open(Comando(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView2, "")
        RSElenco.Close()
        ' The line whose description equals UltimaVoce is selected again after the reload.
        For Each Voce As ListViewItem In ListView2.Items
            If Voce.SubItems(1).Text = UltimaVoce Then Voce.Selected = True
        Next
    End Sub

    ''' <summary>ListView3, mesi archiviati della voce scelta in ListView2.</summary>
    Private Sub SelezionaVoce()
        Dim Valori As New List(Of Object)

        ListView3.Items.Clear()
        ListView5.Items.Clear()
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        ' UltimaVoce follows the selection, so Button9, Button14 and CmdCancella work on this
        ' line.
        UltimaVoce = ListView2.SelectedItems(0).SubItems(1).Text

        ' Rows are grouped by year and month, so archived rows that share a month show as one
        ' summed row.
        Dim Sql As String = "Select " & Colonna("AnnoComp") & " as AnnoComp, MeseComp, Cast(Sum(ImportoBudget) as Decimal(15,2)) as Budget from " & Tabella() & " " &
                            Archiviate(Valori, True) & "Group By " & Colonna("AnnoComp") & ", MeseComp Order By MeseComp"
        RSElenco.Open(Comando(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView3, "")
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' "Aggiorna lo storico": l'archivio scelto (ComboBox5) di azienda, commessa e anno riscritto dal
    ''' budget attuale (come Crea archivio di Frm_BCo), se confermato.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If ComboBox1.Text = "" Or ComboBox2.Text = "" Or ComboBox5.Text = "" Then
            MsgBox("Indicare azienda, commessa e archiviazione", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' Any answer other than Yes leaves the archive as it is.
        If MsgBox("L'archivio del " & ComboBox5.Text & " della commessa " & ComboBox2.Text & " sarà sostituito dal budget attuale: procedo?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Aggiorna lo storico") <> MsgBoxResult.Yes Then Exit Sub

        Db.BeginTrans()
        Try
            Dim Valori As New List(Of Object)
            ' Conto is False, so every account of this company, commessa, date and year is removed
            ' before the new copy is written.
            Comando("Delete from " & Tabella() & " " & Archiviate(Valori, Conto:=False), Valori.ToArray()).Execute()
            ' Archivia is called inside the same transaction, with the archive date text, a filter
            ' and its three values in the order of its ? marks.
            Frm_BCo.Archivia(ComboBox5.Text, "Azienda = ? and Commessa = ? and Anno = ?", ComboBox1.Text.Substring(0, 2), ComboBox2.Text, CInt(ComboBox3.Text))
            Db.CommitTrans()
        Catch ex As Exception
            ' The rollback puts back the archive rows deleted above, so a failure does not leave
            ' this archive empty.
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        CaricaLista(TextBox2.Text)
    End Sub

End Class
