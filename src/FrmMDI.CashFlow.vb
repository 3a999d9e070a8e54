' Menu handlers of the main MDI window for the cash-flow part of the program, in three groups. The
' first group exports a fixed set of tables to one Excel workbook through EsportaInExcel, and one
' variant then also calls Archivia. The second group opens child windows, using a shared "attivo"
' flag for each so that only one instance of each window is open. The third group shows check
' lists, each following the same shared sequence: set QryElenco, open RSElenco on Db, fill
' Frmelenco through riempio_elenco, show it modally, then close RSElenco. Two of the lists loop so
' the user can pick a row, type a reference and write it back with an UPDATE.
Imports MstGrid
Imports ADODB

Imports System.IO
Imports Chilkat
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices


Partial Public Class FrmMDI

    ''' <summary>
    ''' The shared ModoArchiviazione value is set before the modal dialog opens, so it is already 1
    ''' while Frm_CancellaImportazione runs.
    ''' </summary>
    Private Sub EliminaUnelaborazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EliminaUnelaborazioneToolStripMenuItem.Click
        ModoArchiviazione = 1
        Frm_CancellaImportazione.ShowDialog()
    End Sub

    ''' <summary>
    ''' Full archiving: exports the parameter table plus the working tables to a workbook, then
    ''' archives them under a name the user types. If the save dialog is cancelled, the method
    ''' returns before anything is prompted, exported or archived.
    ''' </summary>
    Private Sub ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Click
        ' The default file name carries a yyyy-MM-dd_HHmmss timestamp, so repeated exports in the
        ' same folder get distinct names down to the second.
        Dim saveFile As New SaveFileDialog With {
            .Title = "Scegliere dove esportare",
            .Filter = "All files (*.xlsx)|*.xlsx|All files (*.*)|*.*",
            .FilterIndex = 1,
            .FileName = "ForeCash_" + Format(Now, "yyyy-MM-dd_HHmmss") + ".xlsx"}

        'valore di ritorno da saveFile
        Dim DestFileResoconto As String
        ' Any result other than OK, including closing the dialog, ends the handler with no side
        ' effects.
        If (saveFile.ShowDialog() = DialogResult.OK) Then
            DestFileResoconto = saveFile.FileName
        Else
            Exit Sub
        End If

        'Nome archiviazione
        Dim Nome As String = InputBox("Nome archiviazione", "Archiviazione periodo cashflow")

        'Scrittura file
        Cursor.Current = Cursors.WaitCursor
        ' Label3 stays visible only for the duration of the export and is hidden again once
        ' ExportQueriesToExcelFast returns.
        Label3.Visible = True

        Dim RS As Recordset = New Recordset
        ' Each key is a table name paired with the query that reads that whole table; this handler
        ' adds 14 entries. Dictionary.Add throws on a duplicate key, so every name added must be
        ' unique.
        Dim QryList As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim Riga As Integer = 0
        ' AA_Parametri is the one entry this handler has that the Excel-only export below does
        ' not.
        QryList.Add("AA_Parametri", "Select * from AA_Parametri")
        QryList.Add("XX_SaldiBancaMese_Fittizie", "Select * from XX_SaldiBancaMese_Fittizie")
        QryList.Add("XX_SaldiBancaMese", "Select * from XX_SaldiBancaMese")
        QryList.Add("XX_SaldiBanca", "Select * from XX_SaldiBanca")
        QryList.Add("XX_RegFineMese", "Select * from XX_RegFineMese")
        QryList.Add("XX_PrevisionaliExtra", "Select * from XX_PrevisionaliExtra")
        QryList.Add("XX_PartiteAcconti", "Select * from XX_PartiteAcconti")
        QryList.Add("XX_Partite", "Select * from XX_Partite")
        QryList.Add("XX_IVA", "Select * from XX_IVA")
        QryList.Add("XX_Fidi", "Select * from XX_Fidi")
        QryList.Add("XX_BilanciPerCommesse", "Select * from XX_BilanciPerCommesse")
        QryList.Add("XX_BCORettificato_New", "Select * from XX_BCORettificato_New")
        QryList.Add("XX_Actual_Fittizie", "Select * from XX_Actual_Fittizie")
        QryList.Add("XX_Actual", "Select * from XX_Actual")

        ' The exporter is given a connection string built from the shared server, database and
        ' user settings, with the password passed through DECRIPTA, rather than the already open
        ' Db connection.
        Dim ConnectionString As String = "Server=" & ServerXXX & ";Database=" & DataBaseXXX & ";User Id=" & UserXXX & ";Password=" & DECRIPTA(PasswordXXX)
        Dim DestFile = DestFileResoconto
        Dim ExportToExcel As New EsportaInExcel
        ' The workbook is written before Archivia runs, so it holds the tables as they stand
        ' before archiving.
        ExportToExcel.ExportQueriesToExcelFast(QryList, ConnectionString, DestFile)
        Label3.Visible = False
        ' The status panel text is set just before Archivia so it is visible while archiving runs,
        ' and it is cleared straight after.
        StatusBar1.Panels(3).Text = "Archiviazione tabelle"

        ' Nome comes straight from the InputBox; if that prompt was cancelled it is an empty
        ' string, and execution still reaches this call.
        Archivia(Nome)

        StatusBar1.Panels(3).Text = ""

        Cursor.Current = Cursors.Default
        MsgBox("Fine esportazione", vbInformation, "Esporta a Excel")
    End Sub

    ''' <summary>
    ''' Same export as the full archiving handler, but without AA_Parametri and without calling
    ''' Archivia, so only the workbook is produced and the tables are left as they are.
    ''' </summary>
    Private Sub SOLOArchiviazioneSuExcelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SOLOArchiviazioneSuExcelToolStripMenuItem.Click
        Dim saveFile As New SaveFileDialog With {
            .Title = "Scegliere dove esportare",
            .Filter = "All files (*.xlsx)|*.xlsx|All files (*.*)|*.*",
            .FilterIndex = 1,
            .FileName = "ForeCash_" + Format(Now, "yyyy-MM-dd_HHmmss") + ".xlsx"}

        'valore di ritorno da saveFile
        Dim DestFileResoconto As String
        ' A cancelled save dialog exits before the cursor or Label3 are touched.
        If (saveFile.ShowDialog() = DialogResult.OK) Then
            DestFileResoconto = saveFile.FileName
        Else
            Exit Sub
        End If

        'Scrittura file
        Cursor.Current = Cursors.WaitCursor
        Label3.Visible = True

        Dim RS As Recordset = New Recordset
        Dim QryList As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim Riga As Integer = 0
        ' This list holds 13 tables, the same XX_ tables as the full archive, in the same order.
        QryList.Add("XX_SaldiBancaMese_Fittizie", "Select * from XX_SaldiBancaMese_Fittizie")
        QryList.Add("XX_SaldiBancaMese", "Select * from XX_SaldiBancaMese")
        QryList.Add("XX_SaldiBanca", "Select * from XX_SaldiBanca")
        QryList.Add("XX_RegFineMese", "Select * from XX_RegFineMese")
        QryList.Add("XX_PrevisionaliExtra", "Select * from XX_PrevisionaliExtra")
        QryList.Add("XX_PartiteAcconti", "Select * from XX_PartiteAcconti")
        QryList.Add("XX_Partite", "Select * from XX_Partite")
        QryList.Add("XX_IVA", "Select * from XX_IVA")
        QryList.Add("XX_Fidi", "Select * from XX_Fidi")
        QryList.Add("XX_BilanciPerCommesse", "Select * from XX_BilanciPerCommesse")
        QryList.Add("XX_BCORettificato_New", "Select * from XX_BCORettificato_New")
        QryList.Add("XX_Actual_Fittizie", "Select * from XX_Actual_Fittizie")
        QryList.Add("XX_Actual", "Select * from XX_Actual")

        Dim ConnectionString As String = "Server=" & ServerXXX & ";Database=" & DataBaseXXX & ";User Id=" & UserXXX & ";Password=" & DECRIPTA(PasswordXXX)
        Dim DestFile = DestFileResoconto
        Dim ExportToExcel As New EsportaInExcel
        ExportToExcel.ExportQueriesToExcelFast(QryList, ConnectionString, DestFile)
        Label3.Visible = False
        StatusBar1.Panels(3).Text = ""

        Cursor.Current = Cursors.Default
        MsgBox("Fine esportazione", vbInformation, "Esporta a Excel")
    End Sub

    Private Sub ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Click
        ' frm_CheckScritture_attivo is the single-instance guard: it is set to True here, and
        ' while it is True a second menu click only shows a warning.
        If frm_CheckScritture_attivo = False Then
            Application.DoEvents()
            Dim autoResponder As New FrmCheckScritture()
            frm_CheckScritture_attivo = True
            ' FrmCheckScritture here is the default form instance reached through the type name,
            ' and that instance is the one made an MDI child and shown.
            FrmCheckScritture.MdiParent = Me
            FrmCheckScritture.Show()
        Else
            MsgBox("La finestra è già aperta.", vbExclamation, "Attenzione")
        End If
    End Sub

    Private Sub ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem.Click
        ' RSElenco and QryElenco are shared, and ADO refuses to Open a recordset that is already
        ' open, so each list handler closes RSElenco after the modal dialog returns.
        QryElenco = "SELECT * from XX_BilanciPerCommesse where Commessa = '' ORDER BY Azienda, Account"
        ' A static, read-only cursor gives riempio_elenco a fixed snapshot it can walk and count
        ' while it fills the list view.
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Conti senza commessa", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Click
        ' Only rows with Riga = 0 that have a customer/supplier code but lack Gruppo or Commessa
        ' are kept; GROUP BY folds repeated combinations into one line per
        ' Azienda/CliFor/Gruppo/Commessa.
        QryElenco = "SELECT Azienda, CliFor, Gruppo, Commessa from XX_Actual where (Gruppo = '' or Commessa = '') and CliFor <> '' and Riga = 0 Group By Azienda, CliFor, Gruppo, Commessa ORDER BY Azienda, CliFor "
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti/Fornitori incompleti", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaRigheIncompleteDaPartitariToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaRigheIncompleteDaPartitariToolStripMenuItem.Click
        ' A row is listed if it lacks either Gruppo or Riga; rows with Bloccata = 1 are left out,
        ' as in the other partite lists.
        QryElenco = "SELECT * from XX_Partite where (Gruppo = '' or Riga = 0)  and Bloccata = 0 ORDER BY Azienda, IdPartite"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Click
        ' Grouping reduces many partite rows to one line per distinct company, party, name, Gruppo
        ' and Commessa.
        QryElenco = "SELECT Azienda, CliFor, RagSoCliFor, Gruppo, Commessa from XX_Partite where (Gruppo = '' or Commessa = '') and CliFor <> '' and Bloccata = 0 Group By Azienda, CliFor, RagSoCliFor, Gruppo, Commessa ORDER BY Azienda, CliFor "
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti/Fornitori incompleti", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Click
        ' The LEFT JOIN with "AA_Commesse.Commessa Is Null" keeps only XX_Actual rows whose
        ' Azienda/Commessa pair has no match in AA_Commesse. An empty Commessa is therefore listed
        ' too, unless AA_Commesse holds an empty code for that company.
        QryElenco = "Select XX_Actual.* from XX_Actual Left Join AA_Commesse On XX_Actual.Azienda = AA_Commesse.Azienda And XX_Actual.Commessa = AA_Commesse.Commessa where AA_Commesse.Commessa Is Null"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Scritture primanota MAGO senza commessa o non classificate nella riga del cashflow", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteMAGOConCommessaErrataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Click
        ' Same unmatched-pair test as the journal list above, but applied to XX_Partite and
        ' restricted to rows that are not blocked.
        QryElenco = "Select XX_Partite.* from XX_Partite Left Join AA_Commesse On XX_Partite.Azienda = AA_Commesse.Azienda And XX_Partite.Commessa = AA_Commesse.Commessa where AA_Commesse.Commessa Is Null And Bloccata = 0 "
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe partite con commessa errata", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteBloccateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoPartiteBloccateToolStripMenuItem.Click
        ' This is the complement of the Bloccata = 0 filter used by the other partite lists.
        QryElenco = "Select XX_Partite.* from XX_Partite where Bloccata = 1"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Partite bloccate", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteAperteDalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoPartiteAperteDalToolStripMenuItem.Click
        ' ChiediData returns text, which is read positionally as dd/MM/yyyy.
        Dim DataScelta As String = ChiediData("Elenco delle partite aperte dal giorno ......")
        ' Mid takes characters 7-10 as the year, 4-5 as the month and 1-2 as the day, turning a
        ' dd/MM/yyyy value into 'yyyy-MM-dd 00:00' for CONVERT. Input in any other layout gives a
        ' wrong or invalid date.
        QryElenco = "Select XX_Partite.* from XX_Partite where TbModified >= CONVERT(DATETIME, '" & Mid(DataScelta, 7, 4) & "-" & Mid(DataScelta, 4, 2) & "-" & Mid(DataScelta, 1, 2) & " 00:00', 102) and Bloccata = 0"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Partite aperte dal " & DataScelta, 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteSenzaPrimanotaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoPartiteSenzaPrimanotaToolStripMenuItem.Click
        ' NDataBase names the other database that the three-part names below query and update.
        NDataBase = "Briririo_Net"
        ' The loop lists the rows, lets the user pick one, asks for an ID, confirms and updates
        ' it, then lists again so the fixed row disappears. It ends only when no row is picked.
        Do
            ' Year*100+Month makes one yyyymm integer, so the comparison with the fixed threshold
            ' keeps only rows opened in later months. The other numeric filters are taken as they
            ' stand, and the same InstallmentType value is repeated in the UPDATE.
            QryElenco = "Select A.PymtSchedId, A.CustSupp, B.LogNo, A.* from " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A Left Join " & NDataBase & ".dbo.MA_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId where A.JournalEntryId = 0 and A.InstallmentType = 5505024 and Year(A.OpeningDate)*100 + Month(A.OpeningDate) > 201908 and Len(A.CustSupp) = 5 and CRRefType <> 27066425"
            RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Elenco apertura partite senza riferimento a primanota", 1000, 1000, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            RSElenco.Close()

            ' VoceElenco is read after the dialog closes; an empty first element ends the loop,
            ' and the first column here is A.PymtSchedId.
            If VoceElenco(0) = "" Then Exit Do
            ' The prompt defaults to 0. Cancelling returns an empty string, which Val turns into
            ' 0.
            Dim Id As String = InputBox("Inserire il numero identificativo (ID) della primanota a cui si riferisce", "Sistemazione apertura partite senza riferimento a primanota", 0)

            ' Val reads only a leading number: "abc" gives 0 and reopens the list, while "123x"
            ' gives 123.
            If Val(Id) = 0 Then Continue Do
            ' vbDefaultButton2 makes No the default button; any answer other than Yes reopens the
            ' list without writing.
            If MsgBox("Si è sicuri di voler inserire l'ID " & Id & " sulla scrittura selezionata?", vbQuestion + vbYesNo + vbDefaultButton2, "A T T E N Z I O N E !!!") <> vbYes Then Continue Do
            ' CLng(Val(Id)) writes a number and never the raw text. The WHERE repeats the
            ' listing's InstallmentType filter, so only that kind of row for the chosen
            ' PymtSchedId is changed.
            Db.Execute("Update " & NDataBase & ".dbo.MA_PyblsRcvblsDetails Set JournalEntryId = " & CLng(Val(Id)) & " where InstallmentType = 5505024 and PymtSchedId = " & VoceElenco(0))

        Loop
    End Sub

    Private Sub ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Click
        ' Lists only rows with Riga = 0. A NULL Riga does not satisfy this test, unlike the ISNULL
        ' form in the next handler.
        QryElenco = "SELECT * from XX_BCORettificato_New where Riga = 0 ORDER BY Azienda, Pdc"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete BCO", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaRigheIncompleteBCORicalcolatoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Click
        ' Wider than the previous list: it also includes rows with an empty Commessa, and it
        ' treats a NULL Riga as 0.
        QryElenco = "SELECT * from XX_BCORettificato_New where Commessa = '' or ISNULL(Riga,0) = 0 ORDER BY Azienda, Pdc"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete BCO (Rettificato)", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Same single-instance pattern as the check-entries window, guarded by frm_Acconti_attivo and
    ''' opening the default FrmAcconti instance.
    ''' </summary>
    Private Sub GesationeAccontiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GesationeAccontiToolStripMenuItem.Click
        If frm_Acconti_attivo = False Then
            Application.DoEvents()
            Dim autoResponder As New FrmAcconti()
            frm_Acconti_attivo = True
            FrmAcconti.MdiParent = Me
            FrmAcconti.Show()
        Else
            MsgBox("La finestra è già aperta.", vbExclamation, "Attenzione")
        End If
    End Sub

    ''' <summary>
    ''' Single-instance opening of FrmRegFineMese, guarded by frm_RegFineMese_attivo.
    ''' </summary>
    Private Sub GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Click
        If frm_RegFineMese_attivo = False Then
            Application.DoEvents()
            Dim autoResponder As New FrmRegFineMese()
            frm_RegFineMese_attivo = True
            FrmRegFineMese.MdiParent = Me
            FrmRegFineMese.Show()
        Else
            MsgBox("La finestra è già aperta.", vbExclamation, "Attenzione")
        End If
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        ' TipoTrasferimentoFattureAcq is set to 1 before FrmCashFlow is shown, so the value is
        ' already in place when the window loads.
        If frm_CashFlow_attivo = False Then
            Application.DoEvents()
            TipoTrasferimentoFattureAcq = 1
            frm_CashFlow_attivo = True
            FrmCashFlow.MdiParent = Me
            FrmCashFlow.Show()
        Else
            MsgBox("La finestra è già aperta.", vbExclamation, "Attenzione")
        End If
    End Sub
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Dim Azienda As String = InputBox("Codice azienda.....", "BCO Rettificato", "")
        ' Replace doubles every single quote so the typed code stays inside the SQL literal, for
        ' example A'B becomes A''B. An empty code matches only rows whose Azienda is empty.
        QryElenco = "Select * from XX_BCORettificato_New where Azienda = '" & Replace(Azienda, "'", "''") & "' Order by Azienda, PdC, Commessa"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "BCO Rettificato", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub


    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        ' The default is 0, and CLng(Val()) turns non-numeric or cancelled input into 0.
        Dim MeseScelto As String = InputBox("Mese competenza:", "Iterrogazione conteggi IVA", 0)
        ' The IVA column is computed as Importo*PercIVA/100, so an Importo of 1000 at 22 gives
        ' 220. Accounts with a zero rate, or with no AA_PdC match, fail "PercIVA <> 0" and are
        ' left out.
        QryElenco = "Select Azienda, XX_BCO.PdC, DescrizioneConto, Commessa, Importo, PercIVA, Importo * PercIVA/100 as IVA from XX_BCORettificato_New as XX_BCO Left Join AA_PdC on XX_BCO.Pdc = AA_Pdc.Pdc where MeseComp = " & CLng(Val(MeseScelto)) & " and PercIVA <> 0 Order by Azienda, PdC, Commessa"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Interrogazione IVA", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        ' Single-instance opening of AssociaConti, guarded by frm_AssociaConti_attivo; unlike the
        ' other openers it does not call Application.DoEvents first.
        If frm_AssociaConti_attivo = False Then
            Dim autoResponder As New AssociaConti()
            frm_AssociaConti_attivo = True
            AssociaConti.MdiParent = Me
            AssociaConti.Show()
        Else
            MsgBox("La finestra è già aperta.", vbExclamation, "Attenzione")
        End If

    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ' Shown modally, so the menu is blocked until Frm_Fidi closes.
        Frm_Fidi.ShowDialog()
    End Sub


    Private Sub ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Click
        ' ChiediData's text result is converted implicitly to Date here, unlike the string
        ' handling in the open-partite list.
        Dim DataStart As Date = ChiediData("Estrai dalla data protocollo:")
        Dim DataEnd As Date = ChiediData("alla data protocollo:")
        Do
            ' Only document codes FTA, FTE and FNS with an empty RIF_PAGAMENTO are listed, so each
            ' invoice drops off the list once a reference is written.
            Dim Qry As String = "Select Id, Barcode, CliFor, TipoDocumento, Numero, Data, Protocollo, DataProtocollo from DW_Documenti where CodDocumento in ('FTA', 'FTE', 'FNS') and RIF_PAGAMENTO = '' and "
            ' The end bound runs to 23:59:59, so documents protocolled on the final day are
            ' included.
            Qry = Qry & "DataProtocollo >= Convert(DateTime, '" & Format(DataStart, "MM-dd-yyyy") & " 00:00:00', 102) and DataProtocollo <= Convert(DateTime, '" & Format(DataEnd, "MM-dd-yyyy") & " 23:59:59', 102) "
            Qry = Qry & "order by Barcode"
            RSElenco.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Fatture senza riferimenti pagamento", 1000, 1000, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            RSElenco.Close()

            ' As in the primanota loop, nothing picked ends the loop; VoceElenco(0) is the Id
            ' column of the selection.
            If VoceElenco(0) = "" Then Exit Do
            ' Val plus CLng turns cancelled, empty or non-numeric input into 0, which reopens the
            ' list without changes.
            Dim DaQuale As Long = CLng(Val(InputBox("Inserire il numero documento relativo al pagamento", "Pagamenti", 0)))
            If DaQuale = 0 Then Continue Do

            If MsgBox("Si è sicuri di voler inserire il documento " & DaQuale & " sulla scrittura selezionata?", vbQuestion + vbYesNo + vbDefaultButton2, "A T T E N Z I O N E !!!") <> vbYes Then Continue Do
            ' The reference is built as the first two characters of Barcode (VoceElenco(1)), then
            ' "-TES-", then the last two digits of the DataProtocollo year (VoceElenco(7)), then
            ' "/", then the document number padded to five digits. For example, a barcode starting
            ' AB, year 2024 and number 37 give AB-TES-24/00037. A barcode shorter than two
            ' characters makes Substring throw.
            Db.Execute("Update DW_Documenti Set RIF_PAGAMENTO = '" & VoceElenco(1).Substring(0, 2) & "-TES-" & Year(VoceElenco(7)).ToString.Substring(2, 2) & "/" & Format(DaQuale, "00000") & "' where Id = " & VoceElenco(0))

        Loop

    End Sub

End Class
