' Lets the user pick an Excel workbook, lists its sheets in ComboBox1, then copies rows of the
' chosen sheet into the CC_Immobili table through the ADODB connection Db. Button2_Click must run
' first, because it sets NomeFile and fills the sheet list that Button1_Click reads. The import
' runs inside one Db transaction, so the optional delete and every added row commit together or
' are rolled back together on error. Each handler starts its own Excel instance and closes, quits
' and releases it on the exit paths it takes.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports ADODB

Public Class Frm_ImportaExcel
    ''' <summary>
    ''' Path of the chosen workbook, set by Button2_Click and opened by Button1_Click; it stays
    ''' empty until a file is picked.
    ''' </summary>
    Private NomeFile As String

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Rs As New Recordset

        Dim Connessione As String = NomeFile
        Dim App_Excel As Object
        Dim Work_Book As Excel.Workbook
        Dim Work_Sheet As Excel.Worksheet
        Dim Prg1 As Integer

        Dim SS As Recordset

        ' Late-bound Excel instance; each exit path below closes its workbooks, quits it and
        ' passes it to ReleaseObject.
        App_Excel = CreateObject("Excel.Application")
        Try
        ' ============ Identifica Workbook
        App_Excel.Workbooks.Open(Connessione)

        ' ============ Identifica l' ActiveWorkbook
        Work_Book = App_Excel.ActiveWorkbook

        Prg1 = 1
        SS = New Recordset

        ' The sheet is looked up by the name selected in ComboBox1; an unknown name raises, and
        ' the Catch shuts Excel down before rethrowing.
        Work_Sheet = App_Excel.Worksheets(ComboBox1.Text)
        Catch
            App_Excel.Workbooks.Close()
            App_Excel.Quit()
            ReleaseObject(App_Excel)
            Throw
        End Try
        Dim c As Integer = 0

        Dim aws As Object
        aws = (Work_Sheet.Name)


        Dim rng As Excel.Range
        Dim Ragsoc As Object

        ' UsedRange begins at the first used cell, so rng.Cells(1, 1) is the top-left of the data,
        ' not necessarily A1.
        rng = Work_Sheet.UsedRange
        Ragsoc = rng.Cells(10000, 64).Value

        ' The delete warning comes before the general confirmation; answering No here cancels
        ' before the database is touched.
        If Check1.Checked Then
            If MsgBox("Attenzione! Tutti i dati presenti in archivio saranno cancellati. Procedo?", vbYesNo + vbQuestion + vbDefaultButton2, "Importazione immobili") = vbNo Then
                MsgBox("Importazione annullata......")
                App_Excel.Workbooks.Close()
                App_Excel.Quit()
                ReleaseObject(App_Excel)
                Exit Sub
            End If
        End If

        If MsgBox("Procedo con l'importazione del file " & NomeFile & "?", MsgBoxStyle.YesNo + vbQuestion + vbDefaultButton2, "Importazione immobili") = vbYes Then
            Cursor.Current = Cursors.WaitCursor
            ' The transaction is opened before the delete and the inserts, so both are undone
            ' together by RollbackTrans.
            Db.BeginTrans()
            Try
            ' The empty-Commessa filter serves only to open an updatable recordset for AddNew, not
            ' to read existing rows.
            Rs.Open("Select * from CC_Immobili where Commessa = ''", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            If (Check1.Checked = True) Then
                Db.Execute("Delete from CC_Immobili")
            End If

            Prg1 = 1
            Do

                ' Rows with an empty first column are skipped, as is any row whose first cell
                ' reads COMMESSA, so header rows anywhere in the range are ignored.
                If rng.Cells(Prg1, 1).Value <> Nothing Then
                    If CStr(rng.Cells(Prg1, 1).Value) <> "COMMESSA" Then
                        Rs.AddNew()

                        Rs.Fields("Commessa").Value = rng.Cells(Prg1, 1).Value
                        Rs.Fields("Edificio").Value = rng.Cells(Prg1, 4).Value
                        Rs.Fields("Piano").Value = rng.Cells(Prg1, 5).Value
                        Rs.Fields("Numero").Value = rng.Cells(Prg1, 6).Value
                        Rs.Fields("Destinazione").Value = rng.Cells(Prg1, 2).Value
                        Rs.Fields("Tipologia").Value = rng.Cells(Prg1, 3).Value
                        Rs.Fields("SuperficeCommerciale").Value = rng.Cells(Prg1, 7).Value
                        Rs.Fields("Budget").Value = rng.Cells(Prg1, 8).Value
                        Rs.Fields("PrezzoVendita").Value = rng.Cells(Prg1, 9).Value
                        ' Two sheet columns are summed; for example 1000 in column 10 and 500 in
                        ' column 11 store 1500.
                        Rs.Fields("IncassoPreliminare").Value = rng.Cells(Prg1, 10).Value + rng.Cells(Prg1, 11).Value
                        Rs.Fields("PrezzoMq").Value = rng.Cells(Prg1, 12).Value
                        Rs.Fields("Nominativo").Value = rng.Cells(Prg1, 13).Value
                        ' A date is stored as dd/MM/yyyy text only when the cell is filled and
                        ' IsDate accepts it; otherwise the field is left unset.
                        If rng.Cells(Prg1, 14).Value <> Nothing Then
                            If IsDate(rng.Cells(Prg1, 14).Value) Then
                                Rs.Fields("DataPreliminare").Value = Format(rng.Cells(Prg1, 14).Value, "dd/MM/yyyy")
                            End If
                        End If
                        If rng.Cells(Prg1, 15).Value <> Nothing Then
                            If IsDate(rng.Cells(Prg1, 15).Value) Then
                                Rs.Fields("DataRogito").Value = Format(rng.Cells(Prg1, 15).Value, "dd/MM/yyyy")
                            End If
                        End If
                        Rs.Update()
                    End If
                End If

                c = c + 1
                ' The loop ends after the last row of the used range; with 50 rows, Prg1 reaches
                ' 51 and exits.
                Prg1 = Prg1 + 1
                Application.DoEvents()
                ' c counts rows scanned, not rows imported; every row of the used range
                ' is read.
                If Prg1 > rng.Rows.Count Then Exit Do

            Loop
            Catch
                ' Any pending AddNew is cancelled and the recordset closed before the rollback, so
                ' no edit stays open on Db.
                If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then
                    If Rs.EditMode <> ADODB.EditModeEnum.adEditNone Then Rs.CancelUpdate()
                    Rs.Close()
                End If
                Db.RollbackTrans()
                App_Excel.Workbooks.Close()
                App_Excel.Quit()
                ReleaseObject(App_Excel)
                Throw
            End Try

            Rs.Close()
            Db.CommitTrans()
            Cursor.Current = Cursors.Default
        End If

        App_Excel.Workbooks.Close()
        App_Excel.Quit()
        ReleaseObject(App_Excel)
        Application.DoEvents()

        ' Because c counts scanned rows and the loop runs at least once, c is 0 only when the
        ' import was declined at the confirmation.
        If c = 0 Then
            MsgBox("Nessun dato da importare.......")
        Else
            MsgBox("Importazione completata")
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        With OpenFileDialog1
            ' FileName is cleared first so that a cancelled dialog leaves NomeFile empty, which
            ' the check below treats as cancellation.
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione/Registrazione anagrafica titoli"
            .CheckFileExists = False       ' verifica anche l' esistenza del file
            .ShowDialog()
            NomeFile = .FileName
        End With

        If NomeFile = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione dati da NAVIS")
            Exit Sub
        End If

        TextBox1.Text = NomeFile

        Dim Con As Object
        Dim ws As Excel.Worksheet

        Con = New ADODB.Connection
        With Con
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Provider = "Excel 8.0"
            .Mode = ADODB.ConnectModeEnum.adModeShareDenyNone
            ' Excel 8.0 is chosen for .xls and Excel 12.0 otherwise; the connection is opened and
            ' closed at once, so a file the ACE provider cannot read raises here.
            .Open("Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties='" & If(NomeFile.ToLower().EndsWith(".xls"), "Excel 8.0", "Excel 12.0") & ";HDR=Yes;IMEX=1';Data Source=" & NomeFile & ";Persist Security Info=False")
            .Close()
        End With

        Dim ExcelObj As Excel.Application

        ExcelObj = New Excel.Application
        ' The third argument opens the workbook read-only, since it is used only to list sheet
        ' names.
        ExcelObj.Workbooks.Open(NomeFile, 0, True)
        ws = ExcelObj.Sheets(1)

        ComboBox1.Items.Clear()
        For Each ws In ExcelObj.Sheets
            ComboBox1.Items.Add(ws.Name)
        Next

        ExcelObj.Workbooks.Close()
        ExcelObj.Quit()
        ReleaseObject(ExcelObj)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub
End Class
