' Exports the rows of an SQL query to a new Excel sheet driven through late-bound COM, laying them
' out as a grouped report whose totals are spreadsheet formulas. Row 5 holds the column names, and
' a running row counter, Riga, decides where each record, blank line, subtotal and total lands. A
' change in the first field closes a group with a subtotal row. A change in the third field also
' closes a category with a TOTALE row that adds that category's subtotals, and after certain
' categories a labelled running result adds every category total so far. After the last record the
' same closing steps run once more, ending with NET INCOME, then the sheet is formatted and either
' left open or saved and closed depending on SalvaExcel.
Imports ADODB

Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The query must return the grouping key in field 0, the category name in field 2 and the
    ''' amounts from the eighth field on, because only columns 8 to Fields.Count receive subtotal
    ''' and total formulas.
    ''' </summary>
    Private Sub EsportaAXls(Sql As String)
        Dim Riga As Integer
        Dim K As Integer

    Dim Db As New ADODB.Recordset
            Dim oExcel
            ' Excel is started and shown before the query runs, so an empty result leaves this
            ' blank workbook open when the method exits.
            oExcel = CreateObject("Excel.Application")
            oExcel.DisplayAlerts = False
            Dim oBooka
            Dim oSheeta
            Dim missing As Object = System.Reflection.Missing.Value
            oBooka = oExcel.Workbooks.Add(missing)
            oSheeta = oBooka.Sheets(1)
            oSheeta.Name = "Foglio 1"
            oExcel.Visible = True
            ' A static cursor allows MoveFirst.
            Db.Open(Sql, ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If Db.EOF Then
                Db.Close()
                Exit Sub
            Else
                Db.MoveFirst()
            End If


            ' Field names go in row 5, one column per field; the first data row lands below it
            ' after the group-opening blank rows.
            Riga = 5
            For i = 0 To Db.Fields.Count - 1
                oExcel.cells(Riga, i + 1).Formula = Db.Fields(i).Name
            Next


            ' RigaAnno starts at 0 and AnnoSupp at True, so the first record opens a group without
            ' writing a subtotal above it.
            Dim RigaAnno As Integer = 0
            Dim AnnoSupp As Boolean = True
            Dim Commessa As String = ""
            ' A subtotal sums from the row after rigainizio down to the row above the subtotal
            ' itself.
            Dim rigainizio As Integer = 6
            ' Indices from 1 hold group subtotal rows and category total rows; both arrays grow
            ' as needed.
            Dim RigheTotali(100) As Integer
            Dim RigheSubTotali(10) As Integer
            Dim RigheTotaliIndice As Integer = 0
            Dim RigheSubTotaliIndice As Integer = 0
            ' TotaloneMin is the RigheTotali index of the current category's first subtotal; 0
            ' means none has been recorded since the last category total.
            Dim RigheSubTotaliMin As Integer = 0
            Dim Totalone As String = ""
            Dim TotaloneMin As Integer = 0
            Dim TotaloneMax As Integer = 0
            Dim TotalSup As Boolean = False
            Dim Cambia As Integer = 5
            Dim OkMezzo As Integer = 6
            Dim OkBordo As Integer = 9
            Dim OkBordoTotale As Integer = 7
            Dim OkBordoSubTot As Integer = 10
            Dim OkBordoSopra As Integer = 8
            Dim OkBordoSol As Integer = 12
            Dim OkLinea As Integer = 11
            Dim OkNulla As Integer = 1
            Dim okaltraAzione As Integer = -4115
            Dim okcentro As Integer = 4
            Dim okbottomp As Integer = 5
            Dim okFornitura As Integer = -4142
            Dim okBordoDoppio As Integer = -4119
            Dim OkBordoEsterno As Integer = -4118
            Dim okcolore As Integer = 13
            Dim okImposta As Integer = -4108
            Dim okSfondo As Integer = 7
            Dim okOrientamenAlto As Integer = -4117
            Dim okArretrato As Integer = 5
            Dim okarretrafmt As Integer = 1
            Dim okcommentoaut As Integer = -4130
            Dim okcommentomanuale As Integer = -4131
            Dim okdivisione As Integer = -4152
            Dim col_Commessa As Integer = 4
            Dim col_Codice_cliente As Integer = 7
            Dim col_len_commessa As Integer = 10
            Dim col_Ragione_sociale As Integer = 1
            Dim col_data As Integer = 3
            Dim col_Impianto As Integer = 6
            Dim col_Trasportatore As Integer = 9
            Dim col_Autorizzazione As Integer = 2
            Dim col_Sito As Integer = 8
            Dim col_costibdg As Integer = 5


            Do While Not Db.EOF
                ' A new value in field 0 starts a new group; every group except the first is first
                ' closed with a subtotal.
                If Db.Fields(0).Value <> RigaAnno Then
                    Riga = Riga + 1
                    If Not AnnoSupp Then
                        For K = 8 To Db.Fields.Count
                            ' Example: with rigainizio 6 and the subtotal on row 11, the offset is
                            ' -4, so the formula sums rows 7 to 10.
                            oExcel.Cells(Riga, K).FormulaLocal = "=Somma(R[" & rigainizio - Riga + 1 & "]C:R[-1]C)"
                            oExcel.Range(oExcel.cells(Riga, K), oExcel.cells(Riga, K)).Borders(OkBordoSopra).LineStyle = 1

                        Next K

                        Riga = Riga + 1
                        rigainizio = Riga + 1

                        RigheTotaliIndice = RigheTotaliIndice + 1
                        If TotaloneMin = 0 Then TotaloneMin = RigheTotaliIndice
                        If RigheTotaliIndice > UBound(RigheTotali) Then ReDim Preserve RigheTotali(RigheTotaliIndice)
                        ' The stored row is the one just below the subtotal, which is why category
                        ' totals use an offset one row higher.
                        RigheTotali(RigheTotaliIndice) = Riga
                        'scrive sotto totale

                        If Db.Fields(2).Value <> Commessa Then
                            Riga = Riga + 1
                            oExcel.cells(Riga, 5).Formula = "'TOTALE " & Commessa
                            oExcel.Range(oExcel.cells(Riga, 5), oExcel.cells(Riga, 7)).Borders(OkBordoSopra).LineStyle = okBordoDoppio
                            For K = 8 To Db.Fields.Count
                                Totalone = "="
                                For F = TotaloneMin To RigheTotaliIndice
                                    ' Example: a subtotal recorded as row 12 and a total on row 13
                                    ' gives R[-2]C, which points at the subtotal on row 11.
                                    Totalone = Totalone & "+R[" & RigheTotali(F) - Riga - 1 & "]C"
                                Next
                                oExcel.Cells(Riga, K).FormulaLocal = Totalone
                                oExcel.Range(oExcel.cells(Riga, K), oExcel.cells(Riga, K)).Borders(OkBordoSopra).LineStyle = okBordoDoppio
                            Next
                            RigheSubTotaliIndice = RigheSubTotaliIndice + 1
                            If RigheSubTotaliIndice > UBound(RigheSubTotali) Then ReDim Preserve RigheSubTotali(RigheSubTotaliIndice)
                            RigheSubTotali(RigheSubTotaliIndice) = Riga
                            TotaloneMin = 0
                            Riga = Riga + 1

                        End If

                        ' Leaving one of these four named categories adds a labelled row whose
                        ' formula sums every category total written so far, giving a running
                        ' result.
                        If Commessa = "COSTI VARIABILI" And Commessa <> Db.Fields(2).Value Then

                            TotalSup = True
                            ' The label goes one row down, on the same row the formula is written
                            ' to after Riga is incremented below.
                            oExcel.Cells(Riga + 1, 5).FormulaLocal = "'GROSS OPERATING PROFIT"
                        End If
                        If Commessa = "COSTI FISSI" And Commessa <> Db.Fields(2).Value Then

                            TotalSup = True
                            oExcel.Cells(Riga + 1, 5).FormulaLocal = "'EBITDA"
                        End If
                        If Commessa = "AMMORTAMENTI" And Commessa <> Db.Fields(2).Value Then

                            TotalSup = True
                            oExcel.Cells(Riga + 1, 5).FormulaLocal = "'EBIT"
                        End If
                        If Commessa = "GESTIONE FINANZIARIA" And Commessa <> Db.Fields(2).Value Then

                            TotalSup = True
                            oExcel.Cells(Riga + 1, 5).FormulaLocal = "'EBT"
                        End If
                        If TotalSup Then
                            Riga = Riga + 1
                            Totalone = "="
                            For F = 1 To RigheSubTotaliIndice
                                ' RigheSubTotali holds the exact total rows, so no extra -1 is
                                ' needed here.
                                Totalone = Totalone & "+R[" & RigheSubTotali(F) - Riga & "]C"
                            Next

                            For K = 8 To Db.Fields.Count
                                oExcel.Cells(Riga, K).FormulaLocal = Totalone
                            Next
                            ' After the For loop K equals Fields.Count + 1, so K - 1 is the last
                            ' field's column.
                            oExcel.Range(oExcel.cells(Riga, 5), oExcel.cells(Riga, K - 1)).BorderAround(1)
                            Riga = Riga + 2
                            TotalSup = False
                            ' The next group's subtotal then starts summing one row below this
                            ' point.
                            rigainizio = Riga


                        End If
                    End If

                    Riga = Riga + 1

                End If

                ' The first record reaches row 8: Riga goes from 5 to 6, then 7, then 8.
                Riga = Riga + 1

                For K = 0 To Db.Fields.Count - 1
                    Select Case Db.Fields(K).Type
                        ' Null dates and the fixed date in the code are left blank; other dates
                        ' are written as MM/dd/yyyy text for Excel to interpret.
                        Case 7, 135 ' date

                            If Not IsDBNull(Db.Fields(K).Value) Then
                                If Db.Fields(K).Value <> #12/31/1799# Then

                                    oExcel.cells(Riga, K + 1).Value = Format(Db.Fields(K).Value, "MM/dd/yyyy")
                                End If
                            End If

                        Case 129, 200, 201, 202 ' Text

                            ' The leading apostrophe keeps the value as text; concatenating ""
                            ' turns a null into an empty string, and line breaks become spaces.
                            oExcel.cells(Riga, K + 1).Formula = "'" & Replace(Trim(Db.Fields(K).Value & ""), vbCrLf, " ")


                        ' These ADO type codes cover integer, floating, currency, decimal, boolean
                        ' and binary fields, written as the cell's formula.
                        Case 2, 3, 5, 6, 11, 14, 16, 20, 128, 131 ' numerici

                            oExcel.cells(Riga, K + 1).Formula = Db.Fields(K).Value

                        Case Else

                            ' Any other field type shows a message naming the 1-based column and
                            ' leaves that cell empty.
                            MsgBox("errore ! dato non riconosciuto" & K + 1)


                    End Select


                Next


                ' The keys are saved after the row is written, so the next record is compared with
                ' this one.
                RigaAnno = Db.Fields(0).Value
                Commessa = Db.Fields(2).Value
                AnnoSupp = False

                Db.MoveNext()
                ' DoEvents keeps the form responsive during long exports, so its events can run in
                ' the middle of this loop.
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' The last group and category never meet a key change inside the loop, so their
            ' subtotal and TOTALE rows are written here with the same offsets.
            Riga = Riga + 1
            For K = 8 To Db.Fields.Count
                oExcel.Cells(Riga, K).FormulaLocal = "=Somma(R[" & rigainizio - Riga + 1 & "]C:R[-1]C)"
                oExcel.Range(oExcel.cells(Riga, K), oExcel.cells(Riga, K)).Borders(OkBordoSopra).LineStyle = 1

            Next K

            Riga = Riga + 1
            'scrive sotto totale
            rigainizio = Riga + 1
            RigheTotaliIndice = RigheTotaliIndice + 1
            If TotaloneMin = 0 Then TotaloneMin = RigheTotaliIndice
            If RigheTotaliIndice > UBound(RigheTotali) Then ReDim Preserve RigheTotali(RigheTotaliIndice)
            RigheTotali(RigheTotaliIndice) = Riga
            Riga = Riga + 1
            oExcel.cells(Riga, 5).Formula = "'TOTALE " & Commessa
            oExcel.Range(oExcel.cells(Riga, 5), oExcel.cells(Riga, 7)).Borders(OkBordoSopra).LineStyle = okBordoDoppio
            For K = 8 To Db.Fields.Count
                Totalone = "="
                For F = TotaloneMin To RigheTotaliIndice
                    Totalone = Totalone & "+R[" & RigheTotali(F) - Riga - 1 & "]C"
                Next
                oExcel.Cells(Riga, K).FormulaLocal = Totalone
                oExcel.Range(oExcel.cells(Riga, K), oExcel.cells(Riga, K)).Borders(OkBordoSopra).LineStyle = okBordoDoppio
            Next

            RigheSubTotaliIndice = RigheSubTotaliIndice + 1
            If RigheSubTotaliIndice > UBound(RigheSubTotali) Then ReDim Preserve RigheSubTotali(RigheSubTotaliIndice)
            RigheSubTotali(RigheSubTotaliIndice) = Riga
            Riga = Riga + 1
            ' NET INCOME closes the report with the sum of all category totals, built as in the
            ' running results above.
            oExcel.Cells(Riga + 1, 5).FormulaLocal = "'NET INCOME"

            Riga = Riga + 1

            Totalone = "="
            For F = 1 To RigheSubTotaliIndice
                Totalone = Totalone & "+R[" & RigheSubTotali(F) - Riga & "]C"
            Next

            For K = 8 To Db.Fields.Count
                oExcel.Cells(Riga, K).FormulaLocal = Totalone
            Next
            oExcel.Range(oExcel.cells(Riga, 5), oExcel.cells(Riga, K - 1)).BorderAround(1)
            Riga = Riga + 2
            TotalSup = False


            ' The title and archive label are taken from the form's combo boxes.
            oSheeta.Cells(1, 1) = ComboBox1.Text
            oSheeta.Cells(3, 1) = "Archiviazione del: " & ComboDataTrim.Text
            oSheeta.Range(oSheeta.Cells(5, 1), oSheeta.Cells(5, Db.Fields.Count)).BorderAround(1)
            oSheeta.Range("C1:C1").ColumnWidth = 21
            oSheeta.Range("D1:D1").ColumnWidth = 24
            oSheeta.Range("E1:E1").ColumnWidth = 34
            oSheeta.Range("F1:F1").ColumnWidth = 13
            oSheeta.Range("G1:G1").ColumnWidth = 70
            oSheeta.Range("H1:Z1").ColumnWidth = 14
            ' Rows 1 to 1000 of columns H to Z get a two-decimal number format, so amounts outside
            ' that range keep Excel's default format.
            oSheeta.Range("H1:Z1000").NumberFormat = "#,##0.00"
            oSheeta.Range("A5:Z5").Font.Bold = True
            Db.Close()

        ' With SalvaExcel at 0 the workbook stays open for the user and only the COM references
        ' are released.
        If SalvaExcel = 0 Then
            oExcel.Visible = True
            ReleaseObject(oExcel)
            ReleaseObject(oBooka)
            ReleaseObject(oSheeta)
        Else

            Try
                ' Finally closes the workbook and quits Excel even if SaveAs throws; the exception
                ' still propagates and the message below is then not shown.
                oSheeta.SaveAs("C:\vbexcel.xlsx")
            Finally
                oBooka.Close()
                oExcel.Quit()
                ReleaseObject(oExcel)
                ReleaseObject(oBooka)
                ReleaseObject(oSheeta)
            End Try

            MsgBox("Excel file created , you can find the file c:\vbexcel.xlsx")
        End If
            oExcel = Nothing

        End Sub


End Class
