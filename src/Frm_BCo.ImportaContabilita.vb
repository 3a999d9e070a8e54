' Three menu handlers import accounting movements for the company whose code is the first two
' characters of ComboBox1, and each stops early when no company is chosen or BC is False. The
' first drives Excel through COM and reads the first worksheet cell by cell. It appends rows to
' BC_MovimentiCoGe through an ADODB recordset inside a transaction on Db. The second reads the
' "Movimenti di Costi" sheet through the ACE OLEDB provider and bulk-copies it into a staging
' table, then moves converted rows into BC_MovimentiIndustriale, all in one SqlTransaction. The
' third begins and commits a transaction on Db with only screen updates between, then opens
' Frmelenco as a dialog.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADODB

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    Private Sub ImportazioneToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImportazioneToolStripMenuItem.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        Dim Path As String
        Dim Scorpo As String
        ' Needs at least two characters of text, because Substring throws on a one-character text
        ' and the check above rules out only the empty string.
        Scorpo = ComboBox1.Text.Substring(0, 2)
        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione budget"
            ' With CheckFileExists off, a typed name that does not exist is still returned, and
            ' the Workbooks.Open below is then what fails.
            .CheckFileExists = False
            .ShowDialog()
            Path = .FileName
        End With
        ' FileName was reset to empty before ShowDialog, so an empty path means the dialog was
        ' cancelled.
        If Path = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")
            Exit Sub
        End If
        Dim FileExcel As String
        FileExcel = Path
        Dim xlApp As Object
        'Apertura file Excel e scelta foglio di lavoro
        xlApp = CreateObject("Excel.Application")
        ' If opening fails, the Excel process is quit before rethrowing so no hidden instance is
        ' left running.
        Try
            xlApp.Workbooks.Open(FileExcel) '(Sorgente)
        Catch
            xlApp.Quit()
            xlApp = Nothing
            Throw
        End Try
        Dim ExcelSheet As Microsoft.Office.Interop.Excel.Workbook = xlApp.ActiveWorkbook
        Dim xRiga As Integer = 1
        Dim Sql As String
        Dim rsapp As New ADODB.Recordset
        Dim XO As New ADODB.Recordset
        Dim YO As New ADODB.Recordset
        Dim Valore As String
        Dim ExcelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim xlRange As Microsoft.Office.Interop.Excel.Range
        ' Only the first worksheet is read, and cell indexes below are relative to the top-left
        ' corner of its used range.
        ExcelWorkSheet = ExcelSheet.Worksheets(1)
        xlRange = ExcelWorkSheet.UsedRange
        Dim Messaggio As String = ""
        Dim Utente As String
        Utente = UserPGM.ToUpper
        Dim XValore As Object
        Dim ValoreTesto As String
        XValore = xlRange.Cells(50000, 20).Value
        ValoreTesto = ""
        Dim TipoCosto As Integer = 0
        ' DefaultButton2 makes No the default answer, and on No the workbook is closed with alerts
        ' off so Excel shows no save prompt.
        If MsgBox("Procedo con l'elaborazione del file " & Path & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Importazione scritture contabili da BC") = MsgBoxResult.No Then
            xlApp.DisplayAlerts = False
            xlApp.Workbooks.Close()
            xlApp.Quit()
            xlApp = Nothing
            Exit Sub
        End If
        Frm_Attesa.Show()
        Application.DoEvents()
        Try
            ' Every inserted row belongs to one transaction, which is committed only after the
            ' loop ends and Excel is shut down.
            Db.BeginTrans()
            Cursor.Current = Cursors.WaitCursor
            Frm_Attesa.Label1.Text = ""
            Frm_Attesa.Label1.Visible = True
            Frm_Attesa.PictureBox2.Visible = True
            Application.DoEvents()
            ' Opened only as a target for AddNew and Update, with lock type 3 (optimistic) so the
            ' recordset accepts writes.
            XO.Open("Select * from BC_MovimentiCoGe where Id = 0", Db, CursorTypeEnum.adOpenForwardOnly, 3)
            xRiga = 0
            ' The loop ends on an empty column 1, after row 50000, or after 101 consecutive rows
            ' with an empty column 11, because TipoCosto resets to 0 only on a row where column 11
            ' has a value.
            Do While xRiga <= 50000
                xRiga = xRiga + 1
                XValore = xlRange.Cells(xRiga, 1).Value
                If XValore = Nothing Then
                    Exit Do
                End If
                If xlRange.Cells(xRiga, 11).Value <> Nothing Then
                    TipoCosto = 0
                    ' Blank account cells and the heading row that reads "Contropartita" are
                    ' skipped without a record.
                    If xlRange.Cells(xRiga, 11).Value <> "" And xlRange.Cells(xRiga, 11).Value <> "Contropartita" Then
                        ' ValoreTesto keeps the last non-empty column 4 value, so a row whose
                        ' column 4 is blank reuses the previous row's date text.
                        If xlRange.Cells(xRiga, 4).Value <> Nothing Then
                            ValoreTesto = xlRange.Cells(xRiga, 4).Value
                        End If
                        XO.AddNew()
                        ' Id and Riga both take the sheet row number.
                        XO.Fields("Id").Value = xRiga
                        XO.Fields("Riga").Value = xRiga
                        XO.Fields("Azienda").Value = Scorpo
                        XO.Fields("Account").Value = xlRange.Cells(xRiga, 11).Value
                        XO.Fields("ValueDate").Value = ValoreTesto
                        XO.Fields("Amount").Value = xlRange.Cells(xRiga, 12).Value
                        ' Column 13 decides the side. For example, column 13 = 5 and column 12 =
                        ' 100 give Debit 100, Credit 0 and Amount 100. Column 13 = 0, or a
                        ' negative or empty value, gives Credit 100, Debit 0 and Amount -100.
                        If xlRange.Cells(xRiga, 13).Value > 0 Then
                            XO.Fields("DebitCreditSign").Value = 4980736
                            XO.Fields("Amount").Value = xlRange.Cells(xRiga, 12).Value
                            XO.Fields("Debit").Value = xlRange.Cells(xRiga, 12).Value
                            XO.Fields("Credit").Value = 0
                        Else
                            XO.Fields("DebitCreditSign").Value = 4980737
                            XO.Fields("Amount").Value = xlRange.Cells(xRiga, 12).Value * -1
                            XO.Fields("Debit").Value = 0
                            XO.Fields("Credit").Value = xlRange.Cells(xRiga, 12).Value
                        End If
                        XO.Update()
                    End If
                Else
                    TipoCosto = TipoCosto + 1
                    If TipoCosto > 100 Then
                        Exit Do
                    End If
                End If
                Frm_Attesa.Label1.Text = "In elaborazione record numero " & xRiga
                Application.DoEvents()
            Loop
            ' References are cleared and alerts turned off before Quit so closing the workbook
            ' raises no prompt.
            XO.Close()
            xlRange = Nothing
            XValore = Nothing
            ExcelWorkSheet = Nothing
            ExcelSheet = Nothing
            xlApp.DisplayAlerts = False
            xlApp.Workbooks.Close()
            xlApp.Quit()
            xlApp = Nothing
            Frm_Attesa.Close()
            Cursor.Current = Cursors.Default
            Db.CommitTrans()
        Catch ex As Exception 'Si è verificato un errore , che sarà gestito qui
            Cursor.Current = Cursors.Default
            ' Error path: the recordset is closed before rollback, so none of the rows added by
            ' this run remain.
            ChiudiRecordset(XO)
            Db.RollbackTrans()
            ' ErrorToString without arguments returns the message of the error the Catch just
            ' recorded in the Err object.
            MsgBox(ErrorToString())
            xlRange = Nothing
            XValore = Nothing
            ExcelWorkSheet = Nothing
            ExcelSheet = Nothing
            xlApp.DisplayAlerts = False
            xlApp.Workbooks.Close()
            xlApp.Quit()
            xlApp = Nothing
            Frm_Attesa.Close()
            Exit Sub
        End Try

        MsgBox("Fine elaborazione")

    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem5.Click
        'Importazione dati da file EXCEL
        'Gestione degli errori sulle query
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        Dim Scorpo As String
        Scorpo = ComboBox1.Text.Substring(0, 2)
        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        Dim Path As String
        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione budget"
            .CheckFileExists = False
            .ShowDialog()
            Path = .FileName
        End With
        If Path = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")
            Exit Sub
        End If
        Dim FileExcel As String
        FileExcel = Path
        Dim xRiga As Integer = 1
        If MsgBox("Procedo con l'elaborazione del file " & Path & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Importazione scritture contabili da BC") = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The SQL Server connection string is built from the XXX settings, with the password
        ' passed through DECRIPTA.
        conDataTable = "server=" & ServerXXX & ";uid=" & UserXXX & ";pwd=" & DECRIPTA(PasswordXXX) & ";DATABASE=" & DataBaseXXX
        Dim ConnectionExcel As System.Data.SqlClient.SqlConnection
        ConnectionExcel = New SqlConnection(conDataTable)
        ConnectionExcel.Open()
        Dim TRA As System.Data.SqlClient.SqlTransaction = Nothing
        ' The staging delete, bulk copy, year delete and final insert all share this transaction,
        ' so a failure in any of them rolls back every one.
        TRA = ConnectionExcel.BeginTransaction()
        Dim ConnectionDati As OleDb.OleDbConnection = Nothing
        Try
            Frm_Attesa.Show()
            Frm_Attesa.Label1.Text = "Apro file Excel"
            Application.DoEvents()
            ' The staging table is emptied first so it holds only the rows of this file.
            Dim Comando = New SqlClient.SqlCommand("Delete from Scr_BC_MovimentiIndustriale_Excel", ConnectionExcel, TRA)
            Comando.ExecuteNonQuery()
            ConnectionDati = New OleDb.OleDbConnection
            ' The .xlsx extension selects the "Excel 12.0 Xml" format and any other extension
            ' selects "Excel 8.0". HDR=YES turns the first sheet row into column names, which the
            ' insert below refers to by name.
            ConnectionDati.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path & ";Extended Properties='" & If(Path.ToLower().EndsWith(".xlsx"), "Excel 12.0 Xml", "Excel 8.0") & ";HDR=YES;'"
            ConnectionDati.Open()
            ' The $ suffix addresses the whole worksheet named "Movimenti di Costi".
            Dim sSql As String = "Select * from [Movimenti di Costi$]"
            sSql = sSql.Replace(vbNewLine, " ")
            sSql = sSql.Replace(vbTab, " ")
            Dim ds = New DataSet()
            Dim oleAdapter = New OleDb.OleDbCommand()
            oleAdapter.Connection = ConnectionDati
            oleAdapter.CommandText = sSql
            Dim dataTable1 = New DataTable()
            dataTable1.TableName = "Movimenti Industriale"
            Dim da = New OleDbDataAdapter()
            da.SelectCommand = oleAdapter
            ' The bulk copy must receive TRA because its connection already has an open
            ' transaction. With no column mappings, sheet columns are matched to staging columns
            ' by position.
            Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(ConnectionExcel, Data.SqlClient.SqlBulkCopyOptions.Default, TRA)
                da.Fill(dataTable1)
                ds.Tables.Add(dataTable1)
                Frm_Attesa.Label1.Text = "Importo dati da Excel"
                Application.DoEvents()
                Threading.Thread.Sleep(1000)
                bulkCopy.DestinationTableName = "Scr_BC_MovimentiIndustriale_Excel"
                bulkCopy.WriteToServer(dataTable1)
            End Using

            Frm_Attesa.Label1.Text = "Trasferisco i dati nella tabella"
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            Dim SqlDelete As String
            ' The year comes from the fourth column of the row at index 1 (the second data row).
            ' Only that year's rows for the company are deleted, and a file with fewer than two
            ' data rows makes this line throw and roll everything back.
            SqlDelete = "Delete from BC_MovimentiIndustriale where year(ValueDate) = " & Year(ds.Tables(0).Rows(xRiga)(3).ToString) & " and Azienda = @Azienda"
            Comando = New SqlClient.SqlCommand(SqlDelete, ConnectionExcel, TRA)
            Comando.Parameters.AddWithValue("@Azienda", Scorpo)
            Comando.ExecuteNonQuery()
            Dim SqlCmd As String
            ' Rows are inserted by position, and only those whose cost type code is 12 characters
            ' long. Decimal commas become dots, so an Importo of "-1234,50" becomes "-1234.50",
            ' which is not above 0 and takes the second sign code. The date keeps its first 10
            ' characters, with slashes turned to dashes, and is parsed with style 103 (day, month,
            ' year). A document number starting with "RIP.SALDO" sets AC to "A".
            SqlCmd = "Insert INTO BC_MovimentiIndustriale select @Azienda as A, Cast([Nr. movimento] as BigInt) as B, [Nr. tipo di costo] as C,
                Convert(DateTime, Replace(Left([Data di registrazione], 10),'/','-'), 103) as D, 
                Case when Cast(Replace(Importo,',','.') as Decimal(15,2)) > 0 then '4980736' else '4980737' End as DebitCreditSign,
                Replace(Importo,',','.'),
                Replace(Dare,',','.') as Debit,
                Replace(Avere,',','.') as Credit,
                Case when Left([Nr. documento], 9) = 'RIP.SALDO' then 'A' else '' End as AC, [Codice Centro di Costo], [Nr. documento], [Nr. movimento C/G]
                From Scr_BC_MovimentiIndustriale_Excel  where Len([Nr. tipo di costo]) = 12"
            SqlCmd = SqlCmd.Replace(vbNewLine, " ")
            Comando = New SqlClient.SqlCommand(SqlCmd, ConnectionExcel, TRA)
            Comando.Parameters.AddWithValue("@Azienda", Scorpo)
            Comando.ExecuteNonQuery()
            ' The commit comes only after all four statements succeed.
            TRA.Commit()
            Frm_Attesa.Close()
            ConnectionExcel.Close()
            MsgBox("Fine elaborazione")
            Exit Sub
        Catch ex As Exception
            Frm_Attesa.Close()
            MsgBox("Riscontrati errori..... " & ex.ToString)
            ' A rollback undoes the staging rows as well, so the table keeps whatever it held
            ' before the run.
            TRA.Rollback()
            ConnectionExcel.Close()
            Exit Sub
        Finally
            ' Finally runs on both paths, including after the Exit Sub statements in Try and
            ' Catch, so the OLEDB connection to the workbook is always disposed.
            If ConnectionDati IsNot Nothing Then ConnectionDati.Dispose()
        End Try
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem6.Click
        'Gestione degli errori sulle query
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        Dim Scorpo As String
        Scorpo = ComboBox1.Text.Substring(0, 2)
        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        ' Company SL switches to the alternative table name and type 2, and every other company
        ' keeps these defaults.
        Dim TabellaCofi As String = "ABIDO002"
        Dim TipoCofi As Integer = 1
        If Scorpo = "SL" Then
            TabellaCofi = "LOTM4001"
            TipoCofi = 2
        End If
        Dim xRiga As Integer = 1
        If MsgBox("Procedo con l'elaborazione dei dati?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Importazione scritture contabili da BC") = MsgBoxResult.No Then
            Exit Sub
        End If
        Frm_Attesa.Show()
        Application.DoEvents()
        Try
            ' Only label and cursor changes run between BeginTrans and CommitTrans, and a failure
            ' rolls the transaction back and skips the list form.
            Db.BeginTrans()
            Cursor.Current = Cursors.WaitCursor
            Frm_Attesa.Label1.Text = ""
            Frm_Attesa.Label1.Visible = True
            Frm_Attesa.PictureBox2.Visible = True
            Application.DoEvents()
            Frm_Attesa.Close()
            Cursor.Current = Cursors.Default
            Db.CommitTrans()
        Catch ex As Exception 'Si è verificato un errore , che sarà gestito qui
            Cursor.Current = Cursors.Default
            Db.RollbackTrans()
            Frm_Attesa.Close()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        'Caricamento griglia di elenco
        Cursor.Current = Cursors.Default
        ' ShowDialog blocks, so "Fine elaborazione" appears only after Frmelenco is closed.
        Frmelenco.ShowDialog()
        MsgBox("Fine elaborazione")
    End Sub

End Class
