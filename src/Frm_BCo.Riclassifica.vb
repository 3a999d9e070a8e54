' Imports an Excel reclassification schema into the [BC_Riclassifiche_P&L] table and shows two
' lookups. The import handler starts Excel through COM and reads the first worksheet row by row
' from row 2. Inside one transaction it empties the table and inserts one row for each account
' item paired with each operating-code entry, then commits, or rolls back on any error. Every
' value taken from a cell goes through TestoSql before it is concatenated into SQL. A second
' handler runs a stored procedure, builds a per-company pivot of 12-character accounts into the
' shared QryElenco/RSElenco, and fills and shows Frmelenco.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Math

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each usable data row becomes one or more inserted rows of six values: account from, account
    ''' to, code from, code to, column B, column C. The INSERT has no column list, so it depends on
    ''' the table's column order.
    ''' </summary>
    Private Sub AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.Click
        Dim nome_file As String
        Dim Risposta As MsgBoxResult
        Dim Riga As Integer
        Dim Foglio As Integer
        Dim RiclassMese As Object
        Dim Situaz As ADODB.Recordset
        Dim QryStr As String
        Dim applic As Object
        Dim i_applic As Object
        Dim WkBk As Excel.Workbook
        Dim RCollegato As Excel.Range

        Dim XlsFile As String
        Dim ElencoFoglieXls As String
        Dim PaginaElenco As Excel.Worksheet
        Dim Anagra As ADODB.Recordset
        Dim NumCO As Integer
        Dim mat_CO(100, 5) As String
        Dim strDati As String
        Dim RigaDati As String
        Dim j As Integer
        Dim w As Integer
        Dim UltimoIndice As Integer

        Dim codpuntoope As String
        Dim codcomm As String
        Dim TipoAtti_Voci As Excel.Sheets

        Dim Colonna As Integer
        Dim Foglio_BkUp As Excel.Worksheet

        Dim NomeColl As String
        Dim PathColl As String


        ' CheckFileExists is False, so a typed name that does not exist is returned too; it then
        ' fails at Workbooks.Open below.
        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione schema riclassificazione"
            .CheckFileExists = False
            .ShowDialog()
        End With
        nome_file = OpenFileDialog1.FileName

        ' FileName is cleared before the dialog opens, so closing it without choosing a file
        ' arrives here and nothing is opened.
        If nome_file = "" Then
            MsgBox("Importazione annullata.....", vbInformation, "Importazione dati da NAVIS")
            Exit Sub
        End If


        XlsFile = nome_file

        ''''apro file excel collegato
        applic = CreateObject("Excel.Application")
        ' If Open throws, the hidden Excel instance is quit before the exception is rethrown, so
        ' no orphan process is left behind.
        Try
            applic.Workbooks.Open(XlsFile)
        Catch
            applic.Quit()
            Throw
        End Try

        ''''imposto file excel attivo
        WkBk = applic.ActiveWorkbook

        Foglio = 1
        Situaz = New ADODB.Recordset
        PaginaElenco = applic.Worksheets(1)
        ' Cells on a Range are addressed relative to its top-left cell, so every Cells(row,
        ' column) call below assumes the used range starts at A1.
        RCollegato = PaginaElenco.UsedRange

        Riga = 0
        Colonna = 0
        RiclassMese = RCollegato.Cells(10000, 64).Value

        ' Excel is already running at this point, so both answers must lead to Quit.
        Risposta = MsgBox("Procedo con l'elaborazione del file " & nome_file & "?", vbQuestion + vbYesNo + vbDefaultButton2, "Importazione dati da casse")
        If Risposta = vbYes Then
            ' The delete and all inserts share this transaction, so a failure on any row restores
            ' the previous table content.
            Db.BeginTrans()
            Try
            ' The table is rebuilt from scratch on each import, and nothing is merged. A row that
            ' is missing from the file disappears from the table.
            Db.Execute("Delete from [BC_Riclassifiche_P&L]")

            Cursor.Current = Cursors.WaitCursor

            ' The increment runs before the first read, so row 1 is never processed and the scan
            ' starts at row 2.
            Foglio = 1
            Do
                Foglio = Foglio + 1

                RiclassMese = RCollegato.Cells(Foglio, 1).Value
                ' The first row with an empty column A ends the import. Rows below a blank row are
                ' ignored even if they hold data.
                If RiclassMese = Nothing Then Exit Do

                ' Rows marked "Formula" in column D are skipped whole, whatever columns E and P
                ' hold.
                If RCollegato.Cells(Foglio, 4).Value = "Formula" Then
                    GoTo prossimo
                End If

                ' Column E is a "|"-separated list. Each item is either a single account or a
                ' "from..to" range. Only items whose first account is exactly 12 characters are
                ' inserted. Other items are dropped without a message.
                Dim Array_Conti As String = RCollegato.Cells(Foglio, 5).Value

                If Array_Conti <> "" Then
                    Dim RModPar_Bco As String = RCollegato.Cells(Foglio, 16).Value
                    Dim GruppoBco As String = RCollegato.Cells(Foglio, 3).Value

                    ' With column P empty, every account item gets the full code range 0000..9999.
                    ' For example, "111111111111..111111111199|222222222222" gives (…111, …199,
                    ' 0000, 9999) and (…222, …222, 0000, 9999).
                    If RModPar_Bco = "" Then
                        Dim mat_Array_Conti() As String = Split(Array_Conti, "|")
                        UltimoIndice = UBound(mat_Array_Conti)
                        For i As Integer = 0 To UltimoIndice
                            ' Only the left end of a range is length-checked. Parts after a second
                            ' ".." are ignored. A trailing ".." leaves the right end empty.
                            If mat_Array_Conti(i).IndexOf("..") <> -1 Then
                                Dim mat_Conti() As String = Split(mat_Array_Conti(i), "..")

                                If mat_Conti(0).Length = 12 Then
                                    Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Conti(0)) & "', '" & TestoSql(mat_Conti(1)) & "', '0000', '9999', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                End If
                            Else
                                If mat_Array_Conti(i).Length = 12 Then
                                    Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_Array_Conti(i)) & "', '0000', '9999', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                End If
                            End If
                        Next
                    Else
                        ' Column P uses the same "|" list format as column E, but its items are
                        ' operating codes or code ranges.
                        Dim mat_ParModBco() As String = Split(RModPar_Bco, "|")
                        UltimoIndice = UBound(mat_ParModBco)
                        ' UltimoIndice = 0 means column P holds a single item.
                        If UltimoIndice = 0 Then
                            ' A 4-character code is stored as a range with both ends equal. Any
                            ' other value is split on "..", and a value without ".." is also
                            ' stored with both ends equal.
                            If RModPar_Bco.Length = 4 Then
                                Dim mat_Array_Conti() As String = Split(Array_Conti, "|")
                                UltimoIndice = UBound(mat_Array_Conti)
                                For i As Integer = 0 To UltimoIndice
                                    If mat_Array_Conti(i).IndexOf("..") <> -1 Then
                                        Dim mat_Conti() As String = Split(mat_Array_Conti(i), "..")

                                        If mat_Conti(0).Length = 12 Then
                                            Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Conti(0)) & "', '" & TestoSql(mat_Conti(1)) & "', '" & TestoSql(RModPar_Bco) & "', '" & TestoSql(RModPar_Bco) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                        End If
                                    Else
                                        If mat_Array_Conti(i).Length = 12 Then
                                            Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(RModPar_Bco) & "', '" & TestoSql(RModPar_Bco) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                        End If
                                    End If
                                Next
                            Else
                                Dim mat_Array_Conti() As String = Split(Array_Conti, "|")
                                UltimoIndice = UBound(mat_Array_Conti)
                                Dim Mat_ContiBco() As String = Split(mat_ParModBco(0), "..")
                                ' An item without ".." is duplicated so index 1 exists.
                                ' "AB12..CD34" keeps its two ends, while "ABCDE" becomes
                                ' ABCDE..ABCDE.
                                If UBound(Mat_ContiBco) = 0 Then Mat_ContiBco = {Mat_ContiBco(0), Mat_ContiBco(0)}
                                For i As Integer = 0 To UltimoIndice
                                    If mat_Array_Conti(i).IndexOf("..") <> -1 Then
                                        Dim mat_Conti() As String = Split(mat_Array_Conti(i), "..")

                                        If mat_Conti(0).Length = 12 Then
                                            Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Conti(0)) & "', '" & TestoSql(mat_Conti(1)) & "', '" & TestoSql(Mat_ContiBco(0)) & "', '" & TestoSql(Mat_ContiBco(1)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                        End If
                                    Else
                                        If mat_Array_Conti(i).Length = 12 Then
                                            Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(Mat_ContiBco(0)) & "', '" & TestoSql(Mat_ContiBco(1)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' The For bound is read once on entry, so reassigning UltimoIndice to the
                            ' account count inside the loop does not change how many codes are
                            ' walked. Each code gets its own copy of every account row: two codes
                            ' and three accounts give six rows.
                            For j = 0 To UltimoIndice
                                ' Each P entry is treated as in the single-item case: four
                                ' characters means an exact code, anything else is split on "..".
                                If mat_ParModBco(j).Length = 4 Then
                                    Dim mat_Array_Conti() As String = Split(Array_Conti, "|")
                                    UltimoIndice = UBound(mat_Array_Conti)
                                    For i As Integer = 0 To UltimoIndice
                                        If mat_Array_Conti(i).IndexOf("..") <> -1 Then
                                            Dim mat_Conti() As String = Split(mat_Array_Conti(i), "..")

                                            If mat_Conti(0).Length = 12 Then
                                                Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Conti(0)) & "', '" & TestoSql(mat_Conti(1)) & "', '" & TestoSql(mat_ParModBco(j)) & "', '" & TestoSql(mat_ParModBco(j)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                            End If
                                        Else
                                            If mat_Array_Conti(i).Length = 12 Then
                                                Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_ParModBco(j)) & "', '" & TestoSql(mat_ParModBco(j)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                            End If
                                        End If
                                    Next
                                Else
                                    Dim mat_Array_Conti() As String = Split(Array_Conti, "|")
                                    UltimoIndice = UBound(mat_Array_Conti)
                                    ' This is recomputed for each j, so each P range applies only
                                    ' to its own block of account rows.
                                    Dim Mat_ContiBco() As String = Split(mat_ParModBco(j), "..")
                                    If UBound(Mat_ContiBco) = 0 Then Mat_ContiBco = {Mat_ContiBco(0), Mat_ContiBco(0)}
                                    For i As Integer = 0 To UltimoIndice
                                        If mat_Array_Conti(i).IndexOf("..") <> -1 Then
                                            Dim mat_Conti() As String = Split(mat_Array_Conti(i), "..")

                                            If mat_Conti(0).Length = 12 Then
                                                Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Conti(0)) & "', '" & TestoSql(mat_Conti(1)) & "', '" & TestoSql(Mat_ContiBco(0)) & "', '" & TestoSql(Mat_ContiBco(1)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                            End If
                                        Else
                                            If mat_Array_Conti(i).Length = 12 Then
                                                Db.Execute("Insert into [BC_Riclassifiche_P&L] values('" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(mat_Array_Conti(i)) & "', '" & TestoSql(Mat_ContiBco(0)) & "', '" & TestoSql(Mat_ContiBco(1)) & "', '" & TestoSql(RCollegato.Cells(Foglio, 2).Value) & "', '" & TestoSql(GruppoBco) & "')")
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
prossimo:
            Loop

            ' The commit comes before Excel is closed. A failure while closing Excel jumps to the
            ' Catch, which then calls RollbackTrans on a transaction that is already committed.
            Db.CommitTrans()
            applic.Workbooks.Close()
            applic.Quit()

            Cursor.Current = Cursors.Default

            MsgBox("Fine importazione")
            Catch ex As Exception
            ' The rollback brings back the rows deleted above, and ErrorToString reports the error
            ' text through a message box. The Exit Sub skips the cursor reset after the If.
            Db.RollbackTrans()
            applic.Workbooks.Close()
            applic.Quit()

            Cursor.Current = Cursors.Default
            MsgBox(ErrorToString())

            Exit Sub
            End Try
        Else
            ' If the user answers No, Excel is closed and the database is never touched.
            applic.Workbooks.Close()
            applic.Quit()
            Exit Sub
        End If


        Cursor.Current = Cursors.Default

    End Sub

    Private Sub BCoStoricoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BCoStoricoToolStripMenuItem.Click
        Frm_BCoStorico.ShowDialog()
    End Sub



    ''' <summary>
    ''' The stored procedure runs before the query is built. The query later reads
    ''' Scr_MA_ChartOfAccounts_AD and BC_PianoDeiConti.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        Dim comando As New ADODB.Command
        Dim rs As ADODB.Recordset

        comando.ActiveConnection = Db
        comando.CommandText = "MA_ChartOfAccounts_AD"
        comando.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        comando.Execute()


        ' inizio is never read in this handler.
        Dim inizio As Boolean = True
        Dim Qry1 As String = "Select Account "
        Dim Qry2 As String = "Select Account "
        rs = New ADODB.Recordset
        ' Column order follows SequenzaControllo.
        rs.Open("Select * from AA_Aziende where (SequenzaControllo <> 0 or Codice = 'IE') and SequenzaReport >= 0 Order By SequenzaControllo", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' Each company adds one column to the inner query, filled only on that company's rows, and
        ' one Max column to the outer query. Grouping by Account then folds the rows. For example,
        ' account X described in IE and in company B becomes one row with IE=desc1 and B=desc2,
        ' and '' where a company lacks it. Company codes are used directly as column aliases.
        Do While Not rs.EOF
            Qry2 &= ", Case when Azienda = '" & rs.Fields("Codice").Value & "' then Description else '' End as " & rs.Fields("Codice").Value

            Qry1 &= ", Max(" & rs.Fields("Codice").Value & ") as " & rs.Fields("Codice").Value


            rs.MoveNext()
        Loop
        rs.Close()
        ' The query is opened around the inner source that follows: Qry1 wraps Qry2, and Qry2
        ' wraps the union.
        QryElenco = Qry1 & " from (" & Qry2 & " from ("

        ' The union takes only 12-character accounts from both sources. A SequenzaReport of 0 is
        ' shifted to 100, and other values are kept (3 stays 3).
        QryElenco &= "Select * from (
        Select A.*, Case when SequenzaReport <> 0 then SequenzaReport else SequenzaReport + 100 End as SequenzaReport from 
        (Select * from Scr_MA_ChartOfAccounts_AD as A 
        where Len(Account) = 12

        Union all

        Select Azienda, Conto, Descrizione from BC_PianoDeiConti as A 
        where Len(Conto) = 12) as A left Join AA_Aziende as B on A.Azienda = B.Codice) as XX"

        QryElenco &= ") as Tbl) as Tbl
        Group By Account


        ORDER BY Account"
        ' The line breaks and tabs in the multi-line literals are turned into spaces, so the SQL
        ' goes out as one line.
        QryElenco = Replace(QryElenco, vbCrLf, " ")
        QryElenco = Replace(QryElenco, vbTab, " ")

        ' RSElenco is opened just before riempio_elenco and closed right after it, so
        ' riempio_elenco must read all rows during the call.
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()


        Cursor.Current = Cursors.Default

        ' The dialog is shown only after the recordset is closed, so the list contents must
        ' already have been copied into ListView1.
        Frmelenco.ShowDialog()
    End Sub

    ''' <summary>
    ''' Doubles each apostrophe so a value can sit inside a quoted SQL literal. For example, l'anno
    ''' becomes l''anno. Valore goes through CStr first, so numbers and other cell values also
    ''' become text.
    ''' </summary>
    Private Function TestoSql(ByVal Valore As Object) As String
        Return Replace(CStr(Valore), "'", "''")
    End Function

End Class
