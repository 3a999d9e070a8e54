' Imports a budget from the first sheet of an Excel workbook into the budget tables and offers
' related maintenance commands on the budget control form. The import walks the sheet row by row
' inside one database transaction, adding to each yearly total in BCO_MovBudgetRD and writing
' month rows to BCO_MovBudgetRDVociTempi that all share the current IdMov until a month-12 row
' writes the matching BCO_MovBudgetRDVoci row. Two helpers tidy open recordsets and the hidden
' Excel instance on failure. The other handlers delete a company's budget for a year and list the
' highest account number per company for a given root.
Imports Microsoft.Office.Interop

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    Private Sub ImportaBudgetDaExcelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportaBudgetDaExcelToolStripMenuItem.Click
        Dim PathFile As String
        Dim Finestra As String
        Dim Xls_App As Object
        Dim Xls_Wb As Excel.Workbook
        Dim XlsWs As Excel.Worksheet
        Dim i As Integer
        Dim RS1 As ADODB.Recordset
        Dim RS As ADODB.Recordset
        Dim RS2 As ADODB.Recordset
        Dim xrg As Excel.Range
        Dim Valore As Object
        Dim Temp As String
        Dim Tipo As String

        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione budget"
            .CheckFileExists = False
            .ShowDialog()
            PathFile = .FileName
        End With
        If PathFile = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione dati budget")
            Exit Sub
        End If
        ' Excel is started here, before the user confirms, so the No branch must still quit it
        ' through ChiudiExcel.
        Xls_App = CreateObject("Excel.Application")
        Try
            Xls_App.Workbooks.Open(PathFile)
        Catch
            Xls_App.Quit()
            Throw
        End Try
        Xls_Wb = Xls_App.ActiveWorkbook
        i = 1
        RS1 = New ADODB.Recordset
        RS = New ADODB.Recordset
        RS2 = New ADODB.Recordset
        XlsWs = Xls_Wb.Worksheets(1)
        xrg = XlsWs.UsedRange
        Temp = ""
        Tipo = UserPGM.ToUpper
        Valore = xrg.Cells(50000, 20).VALUE
        If MsgBox("Procedo con l'elaborazione del file " & PathFile & "?", vbYesNo + vbQuestion + vbDefaultButton2, "Importazione dati Budget") = MsgBoxResult.Yes Then

            Frm_Attesa.Show()
            Application.DoEvents()
            Try
                Db.BeginTrans()
                Cursor.Current = Cursors.WaitCursor
                Frm_Attesa.Label1.Text = ""
                Frm_Attesa.Label1.Visible = True
                Frm_Attesa.PictureBox2.Visible = True
                Application.DoEvents()

                ' IdMov and IdMovTempi come from the table maxima rather than from the database.
                ' For example, if the largest IdMov is 40, the first header row is written as 41.
                ' IdNextT keeps the raw maximum because it is incremented before each use.
                RS1.Open("Select Max(IdMov) as IdMov from BCO_MovBudgetRDVoci", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim IdNext As Long = If(IsDBNull(RS1.Fields("IdMov").Value), 0L, CLng(RS1.Fields("IdMov").Value))
                RS1.Close()
                RS1.Open("Select Max(IdMovTempi) as IdMovTempi from BCO_MovBudgetRDVociTempi", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim IdNextT As Long = If(IsDBNull(RS1.Fields("IdMovTempi").Value), 0L, CLng(RS1.Fields("IdMovTempi").Value))
                RS1.Close()
                IdNext = IdNext + 1
                ' Both recordsets are opened with a filter on id 0 only so that new rows can be
                ' appended through AddNew.
                RS1.Open("Select * from BCO_MovBudgetRDVoci where IdMov = 0", Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                RS2.Open("Select * from BCO_MovBudgetRDVociTempi where IdMovTempi = 0", Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)



                ' Row 1 is taken as the header: i is incremented before the first read, so data
                ' starts at row 2. Processing stops at the first row whose first column is empty.
                i = 1
                Do While i <= 50000


                    i = i + 1

                    Valore = xrg.Cells(i, 1).VALUE
                    If Valore = Nothing Then
                        Exit Do

                    End If
                    ' Rows with an empty second column carry month detail. Every such row links to
                    ' the current IdNext, so the rows of one item must come before its month-12
                    ' row, which closes the group.
                    If xrg.Cells(i, 2).VALUE = Nothing Then
                        'Bch_ImpMovBudgetRDVociTempi
                        IdNextT = IdNextT + 1
                        RS2.AddNew()
                        RS2.Fields("IdMovTempi").Value = IdNextT
                        RS2.Fields("IdMov").Value = IdNext
                        RS2.Fields("AnnoComp").Value = xrg.Cells(i, 9).VALUE
                        RS2.Fields("MeseComp").Value = xrg.Cells(i, 10).VALUE
                        RS2.Fields("AnnoFin").Value = xrg.Cells(i, 11).VALUE
                        RS2.Fields("MeseFin").Value = xrg.Cells(i, 12).VALUE
                        RS2.Fields("ImportoBudget").Value = xrg.Cells(i, 13).VALUE
                        RS2.Fields("ImportoCons").Value = 0
                        RS2.Fields("ImportoBudgetStorico").Value = xrg.Cells(i, 13).VALUE
                        RS2.Update()

                    End If

                    'Bch_MovBudgetRD
                    RS.Open("Select * from BCO_MovBudgetRD where Azienda = '" & Replace(CStr(xrg.Cells(i, 1).VALUE), "'", "''") & "' and Commessa = '" & Replace(CStr(xrg.Cells(i, 4).VALUE), "'", "''") & "' and PdC = '" & Replace(CStr(xrg.Cells(i, 5).VALUE), "'", "''") & "' and Anno = " & CLng(xrg.Cells(i, 9).VALUE), Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    ' The yearly total is keyed on company (column 1), job (column 4), PdC (column
                    ' 5) and year (column 9). A missing key starts at zero, and every row adds its
                    ' column-13 amount. For example, two rows of 100 and 250 for the same key give
                    ' ImportoBGTInizio 350. ImportoBGT is reset to 0 each time.
                    If RS.EOF Then
                        RS.AddNew()
                        RS.Fields("Azienda").Value = xrg.Cells(i, 1).VALUE
                        RS.Fields("Commessa").Value = xrg.Cells(i, 4).VALUE
                        RS.Fields("PdC").Value = xrg.Cells(i, 5).VALUE
                        RS.Fields("Anno").Value = xrg.Cells(i, 9).VALUE
                        RS.Fields("ImportoBGTInizio").Value = 0
                    End If
                    RS.Fields("ImportoBGTInizio").Value += xrg.Cells(i, 13).VALUE
                    RS.Fields("ImportoBGT").Value = 0
                    RS.Update()
                    RS.Close()

                    ' Only the month-12 row of an item writes the item's header row. IdNext then
                    ' advances, so the following month rows start a new group.
                    If xrg.Cells(i, 10).VALUE = 12 Then
                        If xrg.Cells(i, 2).VALUE = Nothing Then
                            RS1.AddNew()
                            RS1.Fields("IdMov").Value = IdNext
                            RS1.Fields("Azienda").Value = xrg.Cells(i, 1).VALUE
                            RS1.Fields("Commessa").Value = xrg.Cells(i, 4).VALUE
                            RS1.Fields("PdC").Value = xrg.Cells(i, 5).VALUE
                            RS1.Fields("Anno").Value = xrg.Cells(i, 9).VALUE
                            RS1.Fields("TipoCliFor").Value = 0
                            RS1.Fields("CliFor").Value = xrg.Cells(i, 6).VALUE
                            RS1.Fields("Descri").Value = xrg.Cells(i, 7).VALUE
                            RS1.Fields("TipoManFin").Value = ""
                            RS1.Fields("SpostaMesi").Value = 0
                            RS1.Fields("Importo").Value = 0
                            RS1.Fields("PercIVA").Value = xrg.Cells(i, 8).VALUE

                            ' The update date comes from column 16 and the user from column 15,
                            ' both taken as they appear in the sheet.
                            RS1.Fields("DataAgg").Value = xrg.Cells(i, 16).VALUE
                            RS1.Fields("Utente").Value = xrg.Cells(i, 15).VALUE


                            RS1.Update()
                            IdNext = IdNext + 1
                        End If

                        ' Progress is refreshed only on month-12 rows, which keeps the repaints to
                        ' one per item.
                        Frm_Attesa.Label1.Text = "In elaborazione record numero " & i
                        Application.DoEvents()
                    End If
                Loop


                RS1.Close()
                RS2.Close()


                ' The COM references are cleared and alerts are turned off before closing, so
                ' Excel does not stop on a save prompt and the process can exit.
                xrg = Nothing
                Valore = Nothing
                XlsWs = Nothing
                Xls_Wb = Nothing
                'Chiudiamo il file excel:
                Xls_App.DisplayAlerts = False
                Xls_App.Workbooks.Close()
                'ed usciamo dall'applicazione:
                Xls_App.Quit()
                Xls_App = Nothing

                Frm_Attesa.Close()
                Cursor.Current = Cursors.Default
                ' The commit comes only after Excel has been closed. All rows from the run are
                ' therefore kept together, or they are all rolled back by the handler below.
                Db.CommitTrans()

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                ' The recordsets are closed before the rollback, and any pending AddNew is
                ' cancelled by ChiudiRecordset.
                ChiudiRecordset(RS)
                ChiudiRecordset(RS1)
                ChiudiRecordset(RS2)

                Db.RollbackTrans()
                ChiudiExcel(Xls_App)
                Frm_Attesa.Close()
                MsgBox(ErrorToString())
                Exit Sub
            End Try

            MsgBox("Fine elaborazione")

        Else
            ChiudiExcel(Xls_App)

            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Closes a recordset whatever state the failed import left it in. A recordset that is already
    ''' closed is skipped. A pending edit is cancelled first because ADO raises an error when Close
    ''' is called during an edit in immediate update mode.
    ''' </summary>
    Private Sub ChiudiRecordset(R As ADODB.Recordset)
        If R.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        If R.EditMode <> ADODB.EditModeEnum.adEditNone Then R.CancelUpdate()
        R.Close()
    End Sub

    ' Closes the workbooks without a save prompt and quits the hidden Excel, as the imports do at
    ' their end.
    Private Sub ChiudiExcel(ByRef App As Object)
        ' The check matters when the failure comes after the normal close, for example at
        ' CommitTrans, where Xls_App is already Nothing.
        If App Is Nothing Then Exit Sub
        App.DisplayAlerts = False
        App.Workbooks.Close()
        App.Quit()
        ' App is passed ByRef, so this line also clears the caller's variable.
        App = Nothing
    End Sub
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Changing the selection reloads the job list so that it matches the new choice.
        CaricaCommesse()

    End Sub


    Private Sub GestioneDirettaDelleTabelleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneDirettaDelleTabelleToolStripMenuItem.Click
        ' The flag is set only while the table editor is shown modally and is cleared again as
        ' soon as the dialog returns.
        SoloTabelleBCO = True
        Frm_GesTab.ShowDialog()
        Frm_GesTab.Close()
        SoloTabelleBCO = False
    End Sub
    Private Sub ToolStripMenuItem3_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        Dim Azienda As String
        Dim Anno As Integer

        ' The company is uppercased before use. Cancelling the year prompt gives an empty string,
        ' which fails TryParse and ends the command without deleting anything.
        Azienda = InputBox("Azienda", "Cancellazione budget").ToUpper
        If Not Integer.TryParse(InputBox("Anno", "Cancellazione budget"), Anno) Then Exit Sub

        Try
            Db.BeginTrans()
            ' The yearly totals and the item headers for the company and year are deleted in one
            ' transaction with the cleanup that follows.
            Db.Execute("Delete from BCO_MovBudgetRD where Azienda = '" & Replace(Azienda, "'", "''") & "' and Anno = " & Anno)
            Db.Execute("Delete from BCO_MovBudgetRDVoci where Azienda = '" & Replace(Azienda, "'", "''") & "' and Anno = " & Anno)
            ' This selects every IdMov in the month table that no longer has a header row. That
            ' covers the rows whose headers were just deleted and any older orphans, whatever
            ' their company.
            Dim Qry As String = "Select A.IdMov from BCO_MovBudgetRDVociTempi as A" _
                                & " left Join BCO_MovBudgetRDVoci as B on A.IdMov = B.IdMov where B.IdMov is Null" _
                                & " Group By A.IdMov "
            Dim Rs As New ADODB.Recordset
            Rs.Open(Qry, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not Rs.EOF
                ' The month rows are deleted one IdMov at a time while the read-only static cursor
                ' is still being walked.
                Db.Execute("Delete from BCO_MovBudgetRDVociTempi where IdMov = " & Rs.Fields("IdMov").Value)
                Rs.MoveNext()
            Loop
            Rs.Close()
            Db.CommitTrans()
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try


        MsgBox("Elaborazione terminata")


    End Sub

    Private Sub VerificaNumerazioniContiContabiliToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerificaNumerazioniContiContabiliToolStripMenuItem.Click


        Dim Cmd As New ADODB.Command

        ' The stored procedure runs once, before the loop, ahead of the query below that reads
        ' Scr_MA_ChartOfAccounts_AD.
        Cmd.ActiveConnection = Db
        Cmd.CommandText = "MA_ChartOfAccounts_AD"
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        Cmd.Execute()
        Do
            ' The prompt repeats after each list is closed. An empty answer, including Cancel,
            ' ends the command.
            Dim Radice As String = InputBox("Indicare radice del conto del quale si vuole conoscere la numerazione più alta di ogni società", "Verifica numerazione conti contabili")
            If Radice = "" Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            Dim Qry As String

            ' For each company, the query returns the highest account starting with the root from
            ' each of the two charts of accounts. Sorting on Conto descending puts the highest
            ' numbers first.
            Qry = "Select Azienda, Max(Conto) as Conto from BC_PianoDeiConti where Conto like '" & Replace(Radice, "'", "''") & "%' Group By Azienda" _
                            & vbCrLf & "Union all" _
                            & vbCrLf & "Select Azienda, Max(Account) as Conto from Scr_MA_ChartOfAccounts_AD where Account like '" & Replace(Radice, "'", "''") & "%' Group By Azienda" _
                            & vbCrLf & "Order By Conto Desc, Azienda"


            ' QryElenco and RSElenco are shared with the list form. RSElenco must stay open while
            ' the dialog is shown and is closed afterwards so that it can be opened again on the
            ' next pass.
            QryElenco = Qry
            RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Conti per società", 1000, 1000, False, Nothing, 0, False)

            Frmelenco.ShowDialog()
            RSElenco.Close()
        Loop

    End Sub

End Class
