Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing

''' <summary>
''' State is shared, so only one print or preview job is tracked at a time, and each new call
''' overwrites it.
''' </summary>
Public Class GraficiHelper

    ' Variabili statiche per la stampa
    Private Shared printDoc As PrintDocument
    Private Shared chartsToPrint As List(Of Chart)
    Private Shared printAllOnOnePage As Boolean
    Private Shared currentChartIndex As Integer

    ''' <summary>
    ''' Avvia la stampa di un singolo grafico
    ''' </summary>
    Public Shared Sub StampaGrafico(chart As Chart)
        Dim grafici As New List(Of Chart)
        grafici.Add(chart)
        StampaGrafici(grafici, False)
    End Sub

    ''' <summary>
    ''' Avvia la stampa di più grafici
    ''' </summary>
    ''' <param name="charts">Lista dei grafici da stampare</param>
    ''' <param name="allOnOnePage">Se True stampa tutti i grafici in una pagina, altrimenti un grafico per pagina</param>
    Public Shared Sub StampaGrafici(charts As List(Of Chart), allOnOnePage As Boolean)
        If charts Is Nothing OrElse charts.Count = 0 Then
            MessageBox.Show("Nessun grafico da stampare", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        chartsToPrint = charts
        printAllOnOnePage = allOnOnePage
        ' Resets the index so one-per-page printing starts at the first chart.
        currentChartIndex = 0

        printDoc = New PrintDocument()
        AddHandler printDoc.PrintPage, AddressOf PrintDoc_PrintPage

        ' Configura la finestra di dialogo di stampa
        Dim printDlg As New PrintDialog()
        printDlg.Document = printDoc
        printDlg.AllowSomePages = True

        ' Mostra la finestra di dialogo e avvia la stampa
        If printDlg.ShowDialog() = DialogResult.OK Then
            If printDoc.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso Not allOnOnePage Then
                Dim primo = Math.Min(Math.Max(printDoc.PrinterSettings.FromPage, 1) - 1, charts.Count)
                Dim ultimo = Math.Min(printDoc.PrinterSettings.ToPage, charts.Count)
                chartsToPrint = charts.GetRange(primo, Math.Max(ultimo - primo, 0))
            End If
            printDoc.Print()
        End If
    End Sub

    ''' <summary>
    ''' Mostra un'anteprima di stampa per i grafici
    ''' </summary>
    ''' <param name="charts">Lista dei grafici da visualizzare</param>
    ''' <param name="allOnOnePage">Se True stampa tutti i grafici in una pagina, altrimenti un grafico per pagina</param>
    ''' <param name="owner">Form padre per la finestra di anteprima</param>
    Public Shared Sub AnteprimaStampaGrafici(charts As List(Of Chart), allOnOnePage As Boolean, owner As Form, Stampante As System.Drawing.Printing.PrinterSettings)
        If charts Is Nothing OrElse charts.Count = 0 Then
            MessageBox.Show("Nessun grafico da visualizzare in anteprima", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        chartsToPrint = charts
        printAllOnOnePage = allOnOnePage
        currentChartIndex = 0

        printDoc = New PrintDocument()
        ' Landscape is set after assigning the printer settings, so the assignment does not
        ' replace it.
        printDoc.PrinterSettings = Stampante
        ' Imposta la stampa in orizzontale
        printDoc.DefaultPageSettings.Landscape = True
        AddHandler printDoc.PrintPage, AddressOf PrintDoc_PrintPage

        ' Mostra l'anteprima di stampa
        Dim printPreview As New PrintPreviewDialog()
        printPreview.Document = printDoc
        printPreview.StartPosition = FormStartPosition.CenterScreen
        printPreview.Width = 800
        printPreview.Height = 600
        printPreview.ShowDialog(owner)
        printPreview.Dispose()
        printDoc.Dispose()
    End Sub

    ''' <summary>
    ''' Gestisce l'evento di stampa della pagina
    ''' </summary>
    Private Shared Sub PrintDoc_PrintPage(sender As Object, e As PrintPageEventArgs)
        ' Calcola le dimensioni di stampa disponibili
        Dim marginsLeft = e.MarginBounds.Left
        Dim marginsTop = e.MarginBounds.Top
        Dim availableWidth = e.MarginBounds.Width
        Dim availableHeight = e.MarginBounds.Height

        ' Grid layout uses at most two columns. For example, 5 charts give 2 columns and 3 rows,
        ' and chart index 4 goes to row 2, column 0.
        If printAllOnOnePage Then
            ' Stampa tutti i grafici su una pagina
            Dim numCols = Math.Min(2, chartsToPrint.Count)
            Dim numRows = CInt(Math.Ceiling(chartsToPrint.Count / numCols))
            ' Integer division drops leftover units at the right and bottom edges.
            Dim chartWidth = availableWidth \ numCols
            Dim chartHeight = availableHeight \ numRows

            For i = 0 To chartsToPrint.Count - 1
                Dim row = i \ numCols
                Dim col = i Mod numCols
                Dim chartRect As New Rectangle(marginsLeft + (col * chartWidth), marginsTop + (row * chartHeight), chartWidth, chartHeight)
                StampaSingoloGrafico(chartsToPrint(i), e.Graphics, chartRect)
            Next

            ' Everything fits on one page, so no further pages are requested.
            e.HasMorePages = False
        Else
            ' Stampa un grafico per pagina
            If currentChartIndex < chartsToPrint.Count Then
                ' HasMorePages stays True while charts remain, which raises this event again for
                ' the next page.
                StampaSingoloGrafico(chartsToPrint(currentChartIndex), e.Graphics, New Rectangle(marginsLeft, marginsTop, availableWidth, availableHeight))
                currentChartIndex += 1
                e.HasMorePages = (currentChartIndex < chartsToPrint.Count)
                If Not e.HasMorePages Then currentChartIndex = 0
            Else
                e.HasMorePages = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stampa un singolo grafico su un rettangolo specifico
    ''' </summary>
    Private Shared Sub StampaSingoloGrafico(chart As Chart, g As Graphics, rect As Rectangle)
        ' Salva le dimensioni originali
        Dim originalWidth = chart.Width
        Dim originalHeight = chart.Height

        ' The chart is resized to the print area for rendering and restored in Finally even if
        ' printing throws.
        Try
            ' Imposta le dimensioni per la stampa
            chart.Width = rect.Width
            chart.Height = rect.Height

            ' Aggiungi titolo al grafico se necessario
            If chart.Titles.Count > 0 Then
                ' Usa il titolo esistente
            End If

            ' Stampa il grafico
            Dim targetRect As New Rectangle(rect.X, rect.Y + 30, rect.Width, rect.Height - 30) ' Lasciamo spazio per il titolo
            ' The drawing starts 30 units lower and is 30 shorter, leaving the top band empty. For
            ' example, a 400-high area draws 370 starting at Y + 30.
            chart.Printing.PrintPaint(g, targetRect)
        Finally
            ' Ripristina le dimensioni originali
            chart.Width = originalWidth
            chart.Height = originalHeight
        End Try
    End Sub

    ''' <summary>
    ''' Raccoglie tutti i grafici presenti in un form
    ''' </summary>
    Public Shared Function RaccogliGraficiDaForm(form As Form) As List(Of Chart)
        ' Only direct children of the form are found; charts inside panels or tabs are not
        ' returned.
        Return form.Controls.OfType(Of Chart)().ToList()
    End Function

    ''' <summary>
    ''' Esporta il grafico come immagine
    ''' </summary>
    Public Shared Sub SalvaGraficoImmagine(chart As Chart, filePath As String)
        Try
            ' Determina il formato immagine dall'estensione del file
            Dim imageFormat As Imaging.ImageFormat = Imaging.ImageFormat.Png
            ' Only the listed extensions change the format; any other extension, including ".tif"
            ' or none, saves as PNG.
            Dim ext As String = System.IO.Path.GetExtension(filePath).ToLower()

            Select Case ext
                Case ".jpg", ".jpeg"
                    imageFormat = Imaging.ImageFormat.Jpeg
                Case ".bmp"
                    imageFormat = Imaging.ImageFormat.Bmp
                Case ".gif"
                    imageFormat = Imaging.ImageFormat.Gif
                Case ".tiff"
                    imageFormat = Imaging.ImageFormat.Tiff
            End Select

            ' Errors are reported in a message box, not thrown to the caller.
            chart.SaveImage(filePath, imageFormat)
            MessageBox.Show("Immagine salvata con successo!", "Salvataggio completato", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Errore durante il salvataggio dell'immagine: " & ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
