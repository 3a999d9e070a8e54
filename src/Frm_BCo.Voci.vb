' Event handlers for a form that edits budget entries for accounts, keyed by a company code (the
' first two characters of ComboBox1), a job (ComboBox2) and a year (ComboBox3). ListView1 lists
' accounts, ListView2 lists the entries of the chosen account, and ListView3 holds the monthly
' rows of the chosen entry. Each handler builds SQL text with single quotes doubled and runs it
' through Db.Execute or an ADODB Recordset. Monthly edits update the table, copy the new value
' into the selected ListView3 row, and then call SelezionaVoce.
Imports System.Data.Odbc
Imports System.ComponentModel
Imports ADODB
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices
Imports System.Math


Imports MstGrid

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Deletes the selected entry's rows from BCO_MovBudgetRDVoci and BCO_MovBudgetRDVociTempi,
    ''' matched by the IdMov in ListView2 column 1. It refuses when nothing is selected or when
    ''' ListView5 still has items.
    ''' </summary>
    Private Sub CmdCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancella.Click

        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da eliminare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        ' Any item left in ListView5 blocks the delete, so the user has to remove those links
        ' first.
        If ListView5.Items.Count <> 0 Then
            MsgBox("Prima di cancellare questa voce è necessario disassociare le scritture contabili (MAGO)!", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        ' DefaultButton2 makes "No" the default answer, so pressing Enter does not delete.
        If MsgBox("Si è sicuri di voler elimenare questa ""Voce""?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Cancellazione voce di budget") = MsgBoxResult.Yes Then

            ' CLng throws if column 1 is not numeric, and that happens before any row is removed.
            Db.Execute("Delete FROM BCO_MovBudgetRDVoci where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text))
            Db.Execute("Delete FROM BCO_MovBudgetRDVociTempi where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text))
            ' SelezionaConto is called only after both tables have lost the entry's rows.
            SelezionaConto()


        Else
            MsgBox("Operazione annullata", MsgBoxStyle.Information, "Cancellazione voce di budget")
        End If

        ' This is reached after a confirmed delete and after a cancel, so both paths return the
        ' buttons to the same browse state.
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

    ''' <summary>
    ''' Writes nothing to the database. It only opens the edit group for a copy, with months reset
    ''' to 1–12, amount 0, NuovaVoce True and CorreggiManFin False. Among the command buttons, only
    ''' Rinuncia and Button12 stay enabled.
    ''' </summary>
    Private Sub CmdDuplica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDuplica.Click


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

        TextBoxImporto.Text = "0"

        NuovaVoce = True
        CorreggiManFin = False


    End Sub




    ''' <summary>
    ''' Rebuilds BCO_MovBudgetRDVociMovAnaRCompleto for the chosen company and year from
    ''' BCO_MovBudgetRDVociMovAnaR. It then lists the cost-accounting lines that have no matching
    ''' row in that table and shows them in Frmelenco.
    ''' </summary>
    Private Sub CmdMovNonAssociati_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMovNonAssociati.Click
        Dim StringaSql As String

        ' The old rows are cleared first, so repeated clicks do not pile up duplicates in the
        ' table.
        Db.Execute("Delete from BCO_MovBudgetRDVociMovAnaRCompleto where Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' and Anno = " & CInt(ComboBox3.Text))

        StringaSql = "SELECT IdMovAna, Riga, Stato, IdMov FROM BCO_MovBudgetRDVociMovAnaR where Year(DtaComp) = " & CInt(ComboBox3.Text) & " and Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "'"

        ' RSElenco is shared; it is closed after the copy loop so that it can be reopened for the
        ' listing query.
        ModVariabili.RSElenco.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        While ModVariabili.RSElenco.EOF = False
            ' The VALUES list is positional (company, IdMovAna, Riga, Stato, IdMov, year).
            ' Appending "" turns a Null Stato into an empty string before Replace runs.
            Db.Execute("Insert INTO BCO_MovBudgetRDVociMovAnaRCompleto Values('" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "', " & ModVariabili.RSElenco.Fields("IdMovAna").Value & ", " & ModVariabili.RSElenco.Fields("Riga").Value & ", '" & Replace(ModVariabili.RSElenco.Fields("Stato").Value & "", "'", "''") & "', " & ModVariabili.RSElenco.Fields("IdMov").Value & ", " & CInt(ComboBox3.Text) & ")")
            ModVariabili.RSElenco.MoveNext()
        End While
        ModVariabili.RSElenco.Close()

        ' Amounts are split by DebitCreditSign: 4980736 puts Amount in Dare, 4980737 puts
        ' Abs(Amount) in Avere, and any other sign gives 0 in both.
        StringaSql = "Select Job as Commessa, TblB.Account as Conto, TbPdC.Description as DescrizioneConto, CostCenter as Centro, " &
                    "TblA.AccrualDate as DtaComp, Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2))as Dare, "
        StringaSql = StringaSql & "Cast(Case When TblA.DebitCreditSign = 4980737 then Abs(Amount) else 0 End as Decimal(15,2)) as Avere, TblA.Notes as NoteSTD "

        ' When BC is False, the lines come from the detail and header tables in the database named
        ' by nDataBase.
        If BC = False Then
            StringaSql = StringaSql & "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
        Else
            ' BC_MovimentiIndustriale is reshaped to the same column names. Id serves as both
            ' EntryId and RefNo, Line is always 0, Job is the ComboBox2 text, and ValueDate stands
            ' in for AccrualDate.
            StringaSql = StringaSql & "FROM (Select *, Id as EntryId, 0 as Line, '" & Replace(ComboBox2.Text, "'", "''") & "' as Job, 0 as CodeType, '' as CostCenter, " &
                "ValueDate as AccrualDate, Id as RefNo, 0 as Perc, '' as Notes from BC_MovimentiIndustriale where Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "') as TblA "

            StringaSql = StringaSql & "Left Join (Select Id, '' as Notes from BC_MovimentiIndustriale where Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "') as TblB on TblA.Id = TblB.Id "
        End If

        If BC = False Then
            StringaSql = StringaSql & "LEFT JOIN " & nDataBase & ".dbo.MA_ChartOfAccounts as TbPdC on TblB.Account = TbPdC.account "
        Else
            ' Account descriptions are taken from BCO_ZRiclassifica_PDC_DB, filtered on Id_AZ by
            ' company code.
            StringaSql = StringaSql & "LEFT JOIN (Select Conto, Descri as Description from BCO_ZRiclassifica_PDC_DB where Id_AZ = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "') as TbPdC on TblB.Account = TbPdC.Conto "
        End If
        ' This left join matches on EntryId and Line against IdMovAna and Riga. Together with
        ' "IdMovAna is Null" below, it keeps only the lines without a row in the rebuilt table. On
        ' the BC path, Line is 0, so only rows with Riga 0 can match.
        StringaSql = StringaSql & "LEFT JOIN BCO_MovBudgetRDVociMovAnaRCompleto as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and TblC.Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' and Anno = " & CInt(ComboBox3.Text)

        StringaSql = StringaSql & "where Year(TblA.PostingDate) = " & CInt(ComboBox3.Text) & " and IdMovAna is Null Order By TblB.Account"

        ' The final query text is stored in QryElenco, and the same text then opens RSElenco.
        QryElenco = StringaSql

        ModVariabili.RSElenco.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' riempio_elenco is called while RSElenco is open, and the recordset is closed before the
        ' dialog is shown.
        Mod_ListView.riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        ModVariabili.RSElenco.Close()
        Frmelenco.ShowDialog()

    End Sub

    Private Sub ListView2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.Click

        SelezionaVoce()

    End Sub

    ''' <summary>
    ''' Records company, job, year and account as selection number NSelezione in Selezioni.
    ''' MaxSelezione is set equal to it, so the recorded range ends here. For example, if NSelezione
    ''' was 3, it becomes 4 and MaxSelezione becomes 4. An empty selection throws at
    ''' SelectedItems(0).
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click

        UltimoConto = ListView1.SelectedItems(0).SubItems(1).Text
        NSelezione += 1
        Selezioni(1, NSelezione) = ComboBox1.Text
        Selezioni(2, NSelezione) = ComboBox2.Text
        Selezioni(3, NSelezione) = ComboBox3.Text
        Selezioni(4, NSelezione) = ListView1.SelectedItems(0).SubItems(1).Text
        MaxSelezione = NSelezione

        SelezionaConto()
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Saves the typed amount as ImportoBudget for the selected month row, refreshes the account
    ''' total, and moves the selection to the next month.
    ''' </summary>
    Private Sub Button9_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim A As Integer
        Dim TotaleVoci As Double

        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        ' The row index is 0-based, so the first row becomes month 1.
        UltimoMese = ListView3.SelectedItems(0).Index + 1

        UltimoIdMovCreato = ListView2.SelectedItems(0).SubItems(1).Text

        ' The comma becomes a dot before Val, so "1234,5" becomes "1234.5" and Val returns 1234.5.
        ' Str then renders it with a leading space. The row is matched on IdMov and on the
        ' MeseComp in ListView3 column 2.
        Db.Execute("Update BCO_MovBudgetRDVociTempi set ImportoBudget = " & Str(Val(Replace(TextBoxImportoTempi.Text, ",", "."))) & " where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text) & " and MeseComp = " & CInt(ListView3.SelectedItems(0).SubItems(2).Text))

        ' Column 5 receives the typed text, not the parsed number.
        ListView3.SelectedItems(0).SubItems(5).Text = TextBoxImportoTempi.Text

        SelezionaConto()
        TotaleVoci = 0
        ' Column 7 of every entry is summed. A single-space cell is set to 0 first, so the
        ' implicit string-to-Double conversion does not fail. The total is written to ListView1
        ' column 4, so 1234.5 shows as "1,234.50" with the current culture's separators.
        For A = 0 To ListView2.Items.Count - 1

            If ListView2.Items(A).SubItems(7).Text = " " Then
                ListView2.Items(A).SubItems(7).Text = 0
            End If

            TotaleVoci = TotaleVoci + ListView2.Items(A).SubItems(7).Text
        Next

        ListView1.SelectedItems(0).SubItems(4).Text = Format(TotaleVoci, "#,##0.00")

        SelezionaVoce()

        'Selezione elemento successivo
        If UltimoMese < 12 Then
            UltimoMese += 1
            ListView3.Items(UltimoMese - 1).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Sets MeseFin for the selected month row; CInt throws on non-numeric combo text before
    ''' anything is written.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        UltimoIdMovCreato = ListView2.SelectedItems(0).SubItems(1).Text

        Db.Execute("Update BCO_MovBudgetRDVociTempi set MeseFin = " & CInt(ComboBoxModificaMF.Text) & " where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text) & " and MeseComp = " & CInt(ListView3.SelectedItems(0).SubItems(2).Text))

        ' Column 4 mirrors MeseFin.
        ListView3.SelectedItems(0).SubItems(4).Text = ComboBoxModificaMF.Text

        SelezionaVoce()

    End Sub

    ''' <summary>
    ''' Same pattern as Button11, but for AnnoFin, which is mirrored in column 3.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        UltimoIdMovCreato = ListView2.SelectedItems(0).SubItems(1).Text

        Db.Execute("Update BCO_MovBudgetRDVociTempi set AnnoFin = " & CInt(ComboBoxModificaAF.Text) & " where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text) & " and MeseComp = " & CInt(ListView3.SelectedItems(0).SubItems(2).Text))

        ListView3.SelectedItems(0).SubItems(3).Text = ComboBoxModificaAF.Text

        SelezionaVoce()

    End Sub

    ''' <summary>
    ''' Same pattern, but for AnnoComp, which is mirrored in column 1.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        If ListView3.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga da modificare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        UltimoIdMovCreato = ListView2.SelectedItems(0).SubItems(1).Text

        Db.Execute("Update BCO_MovBudgetRDVociTempi set AnnoComp = " & CInt(ComboBoxModificaAC.Text) & " where IdMov = " & CLng(ListView2.SelectedItems(0).SubItems(1).Text) & " and MeseComp = " & CInt(ListView3.SelectedItems(0).SubItems(2).Text))

        ListView3.SelectedItems(0).SubItems(1).Text = ComboBoxModificaAC.Text

        SelezionaVoce()

    End Sub

    Private Sub Frm_BCo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        rsx.ResizeAllControls(Me)
    End Sub

    Private Sub ListView1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.LostFocus



    End Sub

    ''' <summary>
    ''' In one transaction, deletes the account's BCO_MovBudgetRD row and then each of its entries
    ''' together with their monthly rows, all matched on company, account, job and year. Any
    ''' exception closes the recordset, rolls back, and shows the error text.
    ''' </summary>
    Private Sub CmdPdCCancella_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPdCCancella.Click
        Dim RsVoci As Recordset
        Dim nLetti As Integer

        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare il conto da Cancellare", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        RsVoci = New Recordset

        If MsgBox("Si è sicuri di voler cancellare il conto selezionato?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Elimina un conto........") = MsgBoxResult.Yes Then
            Db.BeginTrans()
            Try
                Db.Execute("DELETE FROM BCO_MovBudgetRD WHERE Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' and PdC = '" & Replace(ListView1.SelectedItems(0).SubItems(1).Text, "'", "''") & "' and Commessa = '" & Replace(ComboBox2.Text, "'", "''") & "' and Anno = " & CInt(ComboBox3.Text), nLetti)

                RsVoci.Open("Select * from BCO_MovBudgetRDVoci where Azienda = '" & Replace(ComboBox1.Text.Substring(0, 2), "'", "''") & "' and PdC = '" & Replace(ListView1.SelectedItems(0).SubItems(1).Text, "'", "''") & "' and Commessa = '" & Replace(ComboBox2.Text, "'", "''") & "' and Anno = " & CInt(ComboBox3.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
                Do While RsVoci.EOF = False

                    ' The monthly rows are removed before the entry that owns them.
                    Db.Execute("Delete from BCO_MovBudgetRDVociTempi where IdMov = " & RsVoci.Fields("IdMov").Value, nLetti)
                    ' The entry is deleted through the optimistic recordset, and MoveNext then
                    ' steps past the deleted row.
                    RsVoci.Delete()

                    RsVoci.MoveNext()
                Loop
                RsVoci.Close()

                Db.CommitTrans()
            Catch ex As Exception
                ' A failed delete leaves nothing half done: the recordset is closed and the
                ' transaction rolled back.
                ChiudiRecordset(RsVoci)
                Db.RollbackTrans()
                MsgBox(ErrorToString())
            End Try


        End If




        ' The list is reloaded from TextBox2 whether or not the delete was confirmed.
        CaricaLista(TextBox2.Text)

    End Sub

    Private Sub ComboBoxModificaMF_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxModificaMF.SelectedIndexChanged

    End Sub

End Class
