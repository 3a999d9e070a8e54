' Imports rows from the first worksheet of an Excel workbook the user picks into BC tables for the
' company chosen in ComboBox1, all inside one transaction on the shared Db connection. Both menu
' handlers follow the same path: check the company and the BC flag, ask for a file, open it
' through a late-bound Excel instance, confirm with the user, then read rows from 2 until column A
' is empty or row 50000 is passed. On the first data row each handler deletes that year's rows for
' the company, so a re-import replaces them. The first handler appends to BC_MovimentiGL through a
' recordset, and the second inserts into BC_MovimentiCoGe with positional parameters built by
' AggiungiParametro. On any error the transaction is rolled back and Excel is closed through
' ChiudiExcel.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.StreamReader
Imports ADODB
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Maps each sheet row into BC_MovimentiGL: column 45 gives Id, 49 Account, 50 ValueDate and 57
    ''' the signed amount.
    ''' </summary>
    Private Sub ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.Click
        Dim Row As Integer
        Dim NomeFile As String = ""
        Dim FileXls As String
        Dim oExcel As Object
        Dim Excel_Book As Excel.Workbook
        Dim Excel_Sheets As Excel.Worksheet
        Dim rangecheck As Excel.Range
        Dim NewRec As ADODB.Recordset
        Dim NewRec1 As ADODB.Recordset
        Dim strRS As ADODB.Recordset
        Dim Scrittura As Object
        Dim continua As Boolean
        Dim NR As Long
        Dim OmA As String
        Dim Creditori As Boolean
        Dim Inserimento As Boolean
        Dim Azienda As String


        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If

        ' The company code is the first two characters of the combo text, and a one-character text
        ' makes Substring throw.
        Azienda = ComboBox1.Text.Substring(0, 2)

        'Database BC

        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If


        ' CheckFileExists is off, so a typed name for a missing file gets past the dialog and
        ' fails at Workbooks.Open. Cancel leaves FileName empty, because it is cleared first.
        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione budget"
            .CheckFileExists = False
            .ShowDialog()
        End With

        NomeFile = OpenFileDialog1.FileName

        If NomeFile = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")

            Exit Sub
        End If


        FileXls = NomeFile
        ' If Open fails, the new Excel instance is quit before the error is rethrown, so no hidden
        ' Excel process stays behind.
        oExcel = CreateObject("Excel.Application")
        Try
            oExcel.Workbooks.Open(FileXls)
        Catch
            oExcel.Quit()
            Throw
        End Try
        Excel_Book = oExcel.ActiveWorkbook
        Row = 1
        NewRec = New ADODB.Recordset
        NewRec1 = New ADODB.Recordset
        strRS = New ADODB.Recordset
        Excel_Sheets = Excel_Book.Worksheets(1)

        rangecheck = Excel_Sheets.UsedRange
        OmA = UserPGM.ToUpper

        Scrittura = rangecheck.Cells(50000, 20).Value

        ' vbDefaultButton2 makes No the default answer, so pressing Enter does not start the
        ' import.
        If MsgBox("Procedo con l'elaborazione del file " & NomeFile & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2, "Importazione scritture contabili da BC") = vbYes Then
            Frm_Attesa.Show()
            System.Windows.Forms.Application.DoEvents()
            Try

                ' The transaction starts before the delete, so the delete and every insert commit
                ' or roll back together.
                Db.BeginTrans()

                Cursor.Current = Cursors.WaitCursor

                Frm_Attesa.Label1.Text = ""

                Frm_Attesa.Label1.Visible = True
                Frm_Attesa.PictureBox2.Visible = True
                System.Windows.Forms.Application.DoEvents()

                ' The Id = 0 query only supplies an updatable recordset with the table's fields
                ' for AddNew, and rows are appended rather than read.
                NewRec1.Open("Select * from BC_MovimentiGL where Id = 0", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

                Row = 1
                ' Row is incremented before use, so header row 1 is skipped and at most rows 2 to
                ' 50000 are read. An empty column-A cell ends the import early.
                While Not (Row > 50000)

                    Row = Row + 1

                    Scrittura = rangecheck.Cells(Row, 1).Value

                    If Scrittura = Nothing Then Exit While

                    ' The delete runs once, using the year of row 2's column 50 date. If that date
                    ' falls in 2023, every non-AC04 row of 2023 for this company is removed, and
                    ' later rows from other years trigger no further delete.
                    If Row = 2 Then
                        Db.Execute("Delete from BC_MovimentiGL where left(Account,4) <> 'AC04' and year(ValueDate) = " & Year(rangecheck.Cells(Row, 50).Value) & " and Azienda = '" & Azienda.Replace("'", "''") & "'")
                    End If

                    NewRec1.AddNew()

                    NewRec1.Fields("Id").Value = rangecheck.Cells(Row, 45).Value
                    NewRec1.Fields("Azienda").Value = Azienda
                    NewRec1.Fields("Account").Value = rangecheck.Cells(Row, 49).Value
                    NewRec1.Fields("ValueDate").Value = rangecheck.Cells(Row, 50).Value
                    NewRec1.Fields("Amount").Value = rangecheck.Cells(Row, 57).Value

                    ' A value of 150 gives Amount 150, Debit 150 and Credit 0. A value of -80
                    ' gives Amount 80, Debit 0 and Credit -80. Zero takes the Else branch with
                    ' everything 0.
                    If rangecheck.Cells(Row, 57).Value > 0 Then
                        NewRec1.Fields("DebitCreditSign").Value = 4980736
                        NewRec1.Fields("Amount").Value = rangecheck.Cells(Row, 57).Value
                        NewRec1.Fields("Debit").Value = rangecheck.Cells(Row, 57).Value
                        NewRec1.Fields("Credit").Value = 0
                    Else
                        NewRec1.Fields("DebitCreditSign").Value = 4980737
                        NewRec1.Fields("Amount").Value = rangecheck.Cells(Row, 57).Value * -1
                        NewRec1.Fields("Debit").Value = 0
                        NewRec1.Fields("Credit").Value = rangecheck.Cells(Row, 57).Value
                    End If

                    NewRec1.Update()

                    ' DoEvents lets the wait form repaint during the loop, but it also lets other
                    ' UI events run mid-transaction.
                    Frm_Attesa.Label1.Text = "In elaborazione record numero " & Row
                    System.Windows.Forms.Application.DoEvents()

                End While

                NewRec1.Close()

                rangecheck = Nothing
                Scrittura = Nothing
                Excel_Sheets = Nothing
                Excel_Book = Nothing

                ' DisplayAlerts is switched off so closing the workbook raises no save prompt.
                oExcel.DisplayAlerts = False
                oExcel.Workbooks.Close()
                oExcel.Quit()
                oExcel = Nothing
                Frm_Attesa.Close()

                Cursor.Current = Cursors.Default

                ' The commit comes only after Excel has closed, so a failure while closing Excel
                ' still rolls everything back.
                Db.CommitTrans()

            Catch ex As Exception
                ' Excel may still be open here, so ChiudiExcel closes it after the rollback.
                ' ErrorToString shows the message of the error just caught.
                Cursor.Current = Cursors.Default
                Db.RollbackTrans()
                ChiudiExcel(oExcel)
                Frm_Attesa.Close()
                MsgBox(ErrorToString())
                Exit Sub
            End Try
            MsgBox("Fine elaborazione")
        Else
            ' Answering No closes Excel without touching the database.
            ChiudiExcel(oExcel)
        End If

    End Sub

    ''' <summary>
    ''' Inserts each sheet row into BC_MovimentiCoGe: column 1 is the date, 4 the description, 9 the
    ''' signed amount, and columns 5, 6, 17 and 19 go straight into parameters.
    ''' </summary>
    Private Sub ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.Click
        Dim Row As Integer
        Dim NomeFile As String = ""
        Dim FileXls As String
        Dim oExcel As Object
        Dim Excel_Book As Excel.Workbook
        Dim Excel_Sheets As Excel.Worksheet
        Dim rangecheck As Excel.Range
        Dim NewRec As ADODB.Recordset
        Dim NewRec1 As ADODB.Recordset
        Dim strRS As ADODB.Recordset
        Dim Scrittura As Object
        Dim NR As Long
        Dim OmA As String
        Dim Inserimento As Boolean
        Dim Azienda As String
        Dim Sql As String
        Dim TipoRecord As String
        Dim WrkStr As String


        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If

        Azienda = ComboBox1.Text.Substring(0, 2)

        'Database BC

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
            .CheckFileExists = False
            .ShowDialog()
        End With

        NomeFile = OpenFileDialog1.FileName

        If NomeFile = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")

            Exit Sub
        End If


        FileXls = NomeFile
        oExcel = CreateObject("Excel.Application")
        Try
            oExcel.Workbooks.Open(FileXls)
        Catch
            oExcel.Quit()
            Throw
        End Try
        Excel_Book = oExcel.ActiveWorkbook
        Row = 1
        NewRec = New ADODB.Recordset
        NewRec1 = New ADODB.Recordset
        strRS = New ADODB.Recordset
        Excel_Sheets = Excel_Book.Worksheets(1)

        rangecheck = Excel_Sheets.UsedRange
        WrkStr = ""
        OmA = UserPGM.ToUpper

        Scrittura = rangecheck.Cells(50000, 20).Value

        If MsgBox("Procedo con l'elaborazione del file " & NomeFile & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2, "Importazione scritture contabili da BC") = vbYes Then
            Frm_Attesa.Show()
            System.Windows.Forms.Application.DoEvents()

            ' BeginTrans runs here, before the Try, so any failure inside the loop reaches the
            ' rollback in the Catch.
            Db.BeginTrans()
            Try

            Cursor.Current = Cursors.WaitCursor

            Frm_Attesa.Label1.Text = ""

            Frm_Attesa.Label1.Visible = True
            Frm_Attesa.PictureBox2.Visible = True
            System.Windows.Forms.Application.DoEvents()

            NewRec1.Open("Select * from BC_MovimentiCoGe where Id = 0", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Row = 1
            While Not (Row > 50000)

                Row = Row + 1

                Scrittura = rangecheck.Cells(Row, 1).Value

                If Scrittura = Nothing Then Exit While

                If Row = 2 Then
                    ' Unlike the GL import, this delete has no account filter and takes the year
                    ' from row 2's column 1 date.
                    Db.Execute("Delete from BC_MovimentiCoGe where year(ValueDate) = " & Year(rangecheck.Cells(Row, 1).Value) & " and Azienda = '" & Azienda.Replace("'", "''") & "'")
                End If

                Dim lAmount As Long
                Dim vDebit As Double
                Dim vCredit As Double
                Dim DoubleFromBC As Double

                Sql = "Insert into BC_MovimentiCoGe values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                ' The cell is negated first. A cell of 200 gives -200, so the first code applies
                ' with Debit 200 and Credit 0. A cell of -50 gives 50, so the second code applies
                ' with Credit 50. Zero goes to Else.
                DoubleFromBC = rangecheck.Cells(Row, 9).Value * (-1)
                If DoubleFromBC < 0 Then
                    lAmount = 4980736
                    vDebit = DoubleFromBC * -1
                    vCredit = 0
                Else
                    lAmount = 4980737
                    vDebit = 0
                    vCredit = DoubleFromBC
                End If
                Dim TipoAccount As String = ""

                ' Padding with ten spaces keeps Substring(0, 9) from throwing on short or empty
                ' text. Only a description starting with RIP.SALDO gets TipoAccount "A"; all
                ' others stay empty.
                WrkStr = rangecheck.Cells(Row, 4).Value & Space(10)
                If WrkStr.Substring(0, 9) = "RIP.SALDO" Then
                    TipoAccount = "A"
                End If

                ' A new command is built for every row. The INSERT has no column list, so the 13
                ' parameters must follow the table's column order exactly.
                Dim cmdInsert As New ADODB.Command
                cmdInsert.ActiveConnection = Db
                cmdInsert.CommandType = ADODB.CommandTypeEnum.adCmdText
                cmdInsert.CommandText = Sql
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, Azienda)
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adDouble, CDbl(rangecheck.Cells(Row, 19).Value))
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, CStr(rangecheck.Cells(Row, 5).Value))
                ' The date is passed as dd/MM/yyyy text rather than as a date value, so the
                ' database's conversion decides how it is read.
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, Convert.ToDateTime(rangecheck.Cells(Row, 1).Value).ToString("dd/MM/yyyy"))
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adInteger, CInt(lAmount))
                ' The Amount parameter stores column 9 as it is in the sheet, without the negation
                ' used for Debit and Credit.
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adDouble, CDbl(rangecheck.Cells(Row, 9).Value))
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adDouble, vDebit)
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adDouble, vCredit)
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, TipoAccount)
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adInteger, 1)
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, CStr(rangecheck.Cells(Row, 6).Value))
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, CStr(rangecheck.Cells(Row, 17).Value))
                AggiungiParametro(cmdInsert, ADODB.DataTypeEnum.adVarChar, CStr(rangecheck.Cells(Row, 4).Value))

                cmdInsert.Execute()


                ' The wait form shows the sheet row number as progress.
                Frm_Attesa.Label1.Text = Row
                System.Windows.Forms.Application.DoEvents()

            End While

            NewRec1.Close()

            rangecheck = Nothing
            Scrittura = Nothing
            Excel_Sheets = Nothing
            Excel_Book = Nothing

            oExcel.DisplayAlerts = False
            oExcel.Workbooks.Close()
            oExcel.Quit()
            oExcel = Nothing
            Frm_Attesa.Close()

            Cursor.Current = Cursors.Default

            Db.CommitTrans()

            Catch ex As Exception
                ' The Catch drops the workbook references before ChiudiExcel closes the instance,
                ' then rolls back the transaction.
                rangecheck = Nothing
                Scrittura = Nothing
                Excel_Sheets = Nothing
                Excel_Book = Nothing

                ChiudiExcel(oExcel)
                Frm_Attesa.Close()
                Cursor.Current = Cursors.Default
                Db.RollbackTrans()
                MsgBox(ErrorToString())
                Exit Sub
            End Try
            MsgBox("Fine elaborazione")
        Else
            ChiudiExcel(oExcel)
        End If

    End Sub

    ''' <summary>
    ''' Appends an unnamed input parameter to cmd, so parameter order follows call order. For
    ''' adVarChar the size is the text length with a minimum of 1, so "AB" gets 2 and "" or Nothing
    ''' gets 1. Other types get size 0.
    ''' </summary>
    Private Sub AggiungiParametro(cmd As ADODB.Command, tipo As ADODB.DataTypeEnum, valore As Object)
        Dim dimensione As Integer = 0
        If tipo = ADODB.DataTypeEnum.adVarChar Then
            dimensione = Math.Max(1, Len(CStr(valore)))
        End If
        cmd.Parameters.Append(cmd.CreateParameter("", tipo, ADODB.ParameterDirectionEnum.adParamInput, dimensione, valore))
    End Sub

End Class
