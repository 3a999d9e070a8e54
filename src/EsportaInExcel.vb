Imports System.Data.SqlClient
''' <summary>
''' Exports query results to Excel through Interop. Each method starts its own Excel instance, so
''' Excel must be installed on the machine.
''' </summary>
Public Class EsportaInExcel
    ''' <summary>
    ''' Each dictionary entry gets its own worksheet named after its key, and all queries run on one
    ''' shared connection. Any failure is rethrown as a new exception carrying only the original
    ''' message.
    ''' </summary>
    Public Sub ExportQueriesToExcelFast(ByVal queries As Dictionary(Of String, String), ByVal connectionString As String, ByVal outputPath As String)
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Try
            excelApp = New Microsoft.Office.Interop.Excel.Application()
            ' With alerts off, SaveAs can overwrite an existing file without a prompt blocking the
            ' hidden instance.
            excelApp.DisplayAlerts = False
            excelApp.ScreenUpdating = False ' Disattiva l'aggiornamento dello schermo per motivi di prestazione

            ' Crea un nuovo workbook per evitare problemi di apertura da template corrotti
            workbook = excelApp.Workbooks.Add()
            Using conn As New SqlConnection(connectionString)
                conn.Open()

                ' Utilizza per Each per iterare sulle coppie chiave-valore della collezione di query
                For Each kvp As KeyValuePair(Of String, String) In queries
                    ' Crea un nuovo foglio di lavoro per ogni query e assegna il nome della chiave
                    Dim newSheet As Microsoft.Office.Interop.Excel.Worksheet = workbook.Sheets.Add()
                    ' Sheets.Add inserts the new sheet before the active one and activates it. So
                    ' sheets appear in reverse query order, and the workbook's initial sheet stays
                    ' last, which is the one deleted after the loop. The key must be a valid sheet
                    ' name not already in use, or this assignment throws.
                    newSheet.Name = kvp.Key
                    ' Esegui la query e aggiungi i dati al foglio
                    Dim command As New SqlCommand(kvp.Value, conn)
                    Dim adapter As New SqlDataAdapter(command)
                    Dim dt As DataTable = New DataTable()
                    ' The connection is already open, so Fill leaves it open for the next query.
                    adapter.Fill(dt)
                    ' Utilizza un array 2D di object (object(,)) per trasferire i dati in blocco
                    ' Il metodo Value2 è più veloce di Value
                    Dim dataArray(dt.Rows.Count, dt.Columns.Count - 1) As Object

                    ' Aggiungi le intestazioni nella prima riga dell'array
                    For i As Integer = 0 To dt.Columns.Count - 1
                        ' The array has Rows.Count + 1 rows, so row 0 can hold the headers.
                        ' Assigning it to a one-row range writes only that top row.
                        dataArray(0, i) = dt.Columns(i).ColumnName
                    Next

                    ' Scrivi le intestazioni nella prima riga del foglio
                    newSheet.Cells(1, 1).Resize(1, dt.Columns.Count).Value2 = dataArray

                    ' Aggiungi i dati a partire dalla seconda riga del foglio
                    If dt.Rows.Count > 0 Then
                        ' Reached only with at least one row, so an empty result leaves just the
                        ' header row. Data overwrites the array from index 0. With 3 rows the
                        ' array has rows 0..3, and sheet rows 2..4 receive array rows 0..2.
                        For j As Integer = 0 To dt.Rows.Count - 1
                            For i As Integer = 0 To dt.Columns.Count - 1
                                dataArray(j, i) = dt.Rows(j)(i)
                            Next
                        Next

                        ' Scrivi l'array nel foglio di lavoro in una sola operazione
                        newSheet.Cells(2, 1).Resize(dt.Rows.Count, dt.Columns.Count).Value2 = dataArray
                    End If
                Next

                ' Rimuove il foglio di lavoro iniziale se è rimasto uno prima di salvare
                CType(workbook.Sheets(workbook.Sheets.Count), Microsoft.Office.Interop.Excel.Worksheet).Delete()
                conn.Close()
            End Using

            ' Salva il workbook
            workbook.SaveAs(outputPath)
            ' The workbook is closed and Excel quit before the COM references are released.
            workbook.Close()
            excelApp.Quit()

            ' Libera le risorse COM per evitare memory leak
            ReleaseObject(workbook)
            ReleaseObject(excelApp)

        Catch ex As Exception
            ' With alerts off, Quit closes the unsaved workbook without prompting.
            If excelApp IsNot Nothing Then
                excelApp.Quit()
                ReleaseObject(workbook)
                ReleaseObject(excelApp)
            End If
            ' Gestione della gestione degli errori e rilancio per mostrare il messaggio all'utente
            Throw New Exception("Errore durante l'esportazione in Excel: " & ex.Message)
        Finally
            ' La raccolta dei rifiuti dovrebbe aiutare a liberare la memoria del processo COM
            GC.Collect()
            ' Waiting for finalizers lets released runtime wrappers finish, so the Excel process
            ' can exit.
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' An empty path leaves the workbook open and visible instead of saving it. Errors are shown in
    ''' a message box, not thrown.
    ''' </summary>
    Public Sub ExportDataTableToExcel(ByVal connectionString As String, ByVal Query As String, Optional excelFilePath As String = "")
        Dim conn As New SqlClient.SqlConnection(connectionString)
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            Dim command As New SqlCommand(Query, conn)
            conn.Open()

            ' Fill DataTable with command results
            Dim adapter As New SqlDataAdapter(command)
            Dim dt As DataTable = New DataTable()
            adapter.Fill(dt)

            ' Create new instance of Microsoft.Office.Interop.Excel.Application
            excelApp = New Microsoft.Office.Interop.Excel.Application()
            Dim excelWorkbook As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Add()
            ' This adds one more sheet to the new workbook's default sheets.
            Dim excelWorksheet As Microsoft.Office.Interop.Excel.Worksheet = excelWorkbook.Sheets.Add()

            ' Write the table headers
            For i As Integer = 0 To dt.Columns.Count - 1
                excelWorksheet.Cells(1, i + 1).Value2 = dt.Columns(i).ColumnName
            Next

            ' Write the data from DataTable to Excel Worksheet
            Dim dataArray(dt.Rows.Count, dt.Columns.Count - 1) As Object

            ' Array row 0 holds the first data row and lands on sheet row 2, below the headers.
            For i As Integer = 0 To dt.Rows.Count - 1
                For j As Integer = 0 To dt.Columns.Count - 1
                    dataArray(i, j) = dt.Rows(i)(j)
                Next
            Next

            If dt.Rows.Count > 0 Then
                excelWorksheet.Cells(2, 1).Resize(dt.Rows.Count, dt.Columns.Count).Value2 = dataArray
            End If

            ' Adjust column widths based on content
            excelWorksheet.Columns.AutoFit()

            ' Save the Excel file
            If excelFilePath <> "" Then
                excelWorkbook.SaveAs(excelFilePath)
                ' The file was just saved, so closing without saving discards nothing.
                excelWorkbook.Close(False)
                excelApp.Quit()

                ' Notify the user
                MessageBox.Show("Esportazione completata con successo!")
            Else
                ' Excel stays open for the user. Releasing the references afterwards does not
                ' close it.
                excelApp.Visible = True
            End If

            ' Release COM objects
            ReleaseObject(excelWorkbook)
            ReleaseObject(excelWorksheet)
            ReleaseObject(excelApp)

        Catch ex As Exception
            If excelApp IsNot Nothing Then
                excelApp.DisplayAlerts = False
                excelApp.Quit()
                ReleaseObject(excelApp)
            End If
            ' Handle any errors and display a message to the user
            MessageBox.Show("Si è verificato un errore durante l'esportazione: " & ex.Message)
        Finally
            ' Runs on success and on error, so the connection is always closed here.
            conn.Close()
        End Try
    End Sub

    ' Helper method to release COM objects
    Private Sub ReleaseObject(ByVal obj As Object)
        ' Setting obj to Nothing clears only this ByVal copy; the caller's variable still holds
        ' the reference. Release failures are swallowed.
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ' Method to create a 3D chart in Excel using Interop.Excel

    Public Sub Create3DChart()
        ' Create a new instance of Excel
        Dim excelApp As New Microsoft.Office.Interop.Excel.Application()
        ' The instance is shown immediately and left running for the user, and nothing here
        ' releases it.
        excelApp.Visible = True

        ' Create a new workbook
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Add()

        ' Create a new worksheet within the workbook
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = CType(workbook.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)

        ' Add some sample data to the worksheet for demonstration purposes
        worksheet.Cells(1, 1).Value = "Categoria"
        worksheet.Cells(1, 2).Value = "Valore"
        worksheet.Cells(2, 1).Value = "A"
        worksheet.Cells(2, 2).Value = 10
        worksheet.Cells(3, 1).Value = "B"
        worksheet.Cells(3, 2).Value = 20
        worksheet.Cells(4, 1).Value = "C"
        worksheet.Cells(4, 2).Value = 30

        ' Add a new chart object to the worksheet
        ' The position and size of the chart are determined by the constructor parameters
        Dim chartObjects As Microsoft.Office.Interop.Excel.ChartObjects = CType(worksheet.ChartObjects(), Microsoft.Office.Interop.Excel.ChartObjects)
        ' Arguments are left, top, width and height in points.
        Dim chartObject As Microsoft.Office.Interop.Excel.ChartObject = chartObjects.Add(100, 50, 300, 200)

        ' Set the chart object's SourceData property to the data on the worksheet
        Dim chart As Microsoft.Office.Interop.Excel.Chart = chartObject.Chart
        chart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPieExploded
        ' A1:B4 covers the header and the three rows written above; the pie chart uses the single
        ' Valore series.
        chart.SetSourceData(worksheet.Range("A1:B4"))

        ' Set the chart object's ChartTitle property to a title for the chart
        chart.ChartTitle.Text = "Grafico 3D di esempio"
    End Sub
    ''' <summary>
    ''' Writes cell by cell, one COM call per cell. On success Excel is left visible and unreleased;
    ''' references are released only after an error.
    ''' </summary>
    Public Sub EsportaQueryInExcel(Sql As String)
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim dataTable As System.Data.DataTable = Nothing
        Try
            ' Functions retrieving the query result and load the data in a DataTable
            dataTable = DBase.CreaDataTable(Sql)

            ' Create a Excel's Instance 
            excelApp = New Microsoft.Office.Interop.Excel.Application()
            ' Add a new WorkBook
            workbook = excelApp.Workbooks.Add()
            ' In a freshly added workbook the active sheet is its first sheet.
            worksheet = workbook.ActiveSheet
            worksheet.Name = "Dati Esportati"
            ' Populate the workbook with the data from the DataTable (Columns names)
            For i As Integer = 0 To dataTable.Columns.Count - 1
                worksheet.Cells(1, i + 1).Value2 = dataTable.Columns(i).ColumnName
            Next

            ' Fill the table with the real data
            For i As Integer = 0 To dataTable.Rows.Count - 1
                For j As Integer = 0 To dataTable.Columns.Count - 1
                    ' Row offset 2 skips the header row, and column offset 1 converts to Excel's
                    ' 1-based indices.
                    worksheet.Cells(i + 2, j + 1).Value2 = dataTable.Rows(i)(j)
                Next
            Next
            ' Optional - adjust columns width
            worksheet.Columns.AutoFit()
            'Visulalize excel
            excelApp.Visible = True
        Catch ex As Exception
            MessageBox.Show("Si è verificato un errore: " & ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If excelApp IsNot Nothing Then
                excelApp.DisplayAlerts = False
                excelApp.Quit()
            End If
            ' Release the resorces
            ReleaseObject(workbook)
            ReleaseObject(worksheet)
            ReleaseObject(excelApp)
        Finally
        End Try
    End Sub

End Class
