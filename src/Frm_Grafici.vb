Imports System.Windows.Forms.DataVisualization.Charting

Public Class Frm_Grafici

    Private Sub Frm_Grafici_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim pSQL As String = ""
        Dim Commessa As String = ""

        'Leggo le commesse
        pSQL = "SELECT ContactPerson " & vbCrLf & _
                                         "FROM BCO_ArchivioBudgetDinamico as A" & vbCrLf & _
                                         "Left Join DorbeVan_Net.dbo.MA_Jobs as B on A.Commessa = B.Job" & vbCrLf & _
                                         "WHERE AnnoComp = 2024 and ContactPerson <> ''" & vbCrLf & _
                                         "Group By ContactPerson Order By ContactPerson"
        ' The database name is substituted so the joins reach the MA_ tables of the database
        ' held in NDataBase.
        pSQL = pSQL.Replace("DorbeVan_Net", NDataBase)
        ' Substring(6, 4) takes the year from a dd/MM/yyyy text, e.g. "30/09/2024" gives
        ' "2024". A text shorter than 10 characters throws here.
        pSQL = pSQL.Replace("2024", Frm_ReportsBCo.ComboDataTrim.Text.Substring(6, 4))


        ' The managers list only those with a non-empty ContactPerson in the selected year, in
        ' alphabetical order, which is also the left-to-right chart order.
        Dim DataTable_Commesse As DataTable = CreaDataTable(pSQL)

        Dim Indice As Integer
        ' The loop is 1-based, so rows are read at Indice - 1. With no managers returned, no
        ' charts are drawn.
        For Indice = 1 To DataTable_Commesse.Rows.Count

            Commessa = DataTable_Commesse.Rows(Indice - 1).Item(0).ToString

            ' Valore is the absolute yearly total per cost group, and only the sign decides
            ' the colour. A positive total is Blue, while zero or negative is Red. Rows with
            ' RiclAgg 'ZZ', or with no reclassification match, are left out.
            pSQL = "Select " & vbCrLf & _
                    "                        " & vbCrLf & _
                    "                        ISNULL(DescriLivo, '') AS Etichetta," & vbCrLf & _
                    "                        Abs(ISNULL(SUM(ISNULL(Importo, 0)), 0)) AS Valore," & vbCrLf & _
                    "												Case when SUM(ISNULL(Importo, 0)) > 0 then 'Blue' else 'Red' End as Colore" & vbCrLf & _
                    "                    FROM" & vbCrLf & _
                    "                        (" & vbCrLf & _
                    "                            Select " & vbCrLf & _
                    "                                D.ContactPerson as Commessa," & vbCrLf & _
                    "                                PdC," & vbCrLf & _
                    "                                C.Description," & vbCrLf & _
                    "                                Descri," & vbCrLf & _
                    "                                MeseComp," & vbCrLf & _
                    "                                ISNULL(SUM(ImportoBudget), 0) AS Importo" & vbCrLf & _
                    "                            From" & vbCrLf & _
                    "                                BCO_ArchivioBudgetDinamico As A" & vbCrLf & _
                    "                                Left Join DorbeVan_Net.dbo.MA_ChartOfAccounts AS C ON A.Pdc = C.Account" & vbCrLf & _
                    "                                Left Join DorbeVan_Net.dbo.MA_Jobs AS D ON A.Commessa = D.Job" & vbCrLf & _
                    "                            WHERE" & vbCrLf & _
                    "                    Convert(VARCHAR, DataArchiviazione, 103) = '30/09/2024'" & vbCrLf & _
                    "                                And AnnoComp = '2024'" & vbCrLf & _
                    "                                And Azienda = 'IE'" & vbCrLf & _
                    "                                And MeseComp >= 1" & vbCrLf & _
                    "                                And MeseComp <= 12" & vbCrLf & _
                    "                            GROUP BY" & vbCrLf & _
                    "                                D.ContactPerson," & vbCrLf & _
                    "                                PdC," & vbCrLf & _
                    "                                C.Description," & vbCrLf & _
                    "                                Descri," & vbCrLf & _
                    "                                MeseComp" & vbCrLf & _
                    "                        ) AS Tbl" & vbCrLf & _
                    "                        Left Join BCO_ZRiclassifica_PDC_DB AS B ON Tbl.Pdc = B.Conto" & vbCrLf & _
                    "                        And ID_Az = 'IE'" & vbCrLf & _
                    "                        Left Join BCO_ZAggregaCosti AS D ON B.Riclassifica = D.Liv2" & vbCrLf & _
                    "                    WHERE" & vbCrLf & _
                    "                    B.RiclAgg <> 'ZZ' and Commessa = 'SP. GENERALI'" & vbCrLf & _
                    "                    GROUP BY" & vbCrLf & _
                    "                        Commessa," & vbCrLf & _
                    "                        DescriLivo," & vbCrLf & _
                    "												Liv0" & vbCrLf & _
                    "												Order By Liv0"

            ' The date text must be dd/MM/yyyy to match Convert style 103. It is compared as
            ' text, so a different format matches no rows.
            pSQL = pSQL.Replace("30/09/2024", Frm_ReportsBCo.ComboDataTrim.Text.Replace("'", "''"))
            pSQL = pSQL.Replace("DorbeVan_Net", NDataBase)
            ' The quotes are part of the search text, so both 'IE' literals (Azienda and
            ' ID_Az) get the first two characters of the company combo. A combo text shorter
            ' than 2 characters throws.
            pSQL = pSQL.Replace("'IE'", "'" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'")
            ' The Commessa filter compares against D.ContactPerson, aliased as Commessa in the
            ' inner query, so the manager name goes here with quotes doubled.
            pSQL = pSQL.Replace("SP. GENERALI", Commessa.Replace("'", "''"))
            ' This must run after the date replacement. Otherwise the "2024" inside the
            ' '30/09/2024' literal would change first, and that literal would only still match
            ' when the chosen year is 2024.
            pSQL = pSQL.Replace("2024", Frm_ReportsBCo.ComboDataTrim.Text.Substring(6, 4))


            ' Recupera i dati del grafico
            Dim dati As DataTable = CreaDataTable(pSQL)

            'Cerco margine
            pSQL = "Select Sum(Case when Colore = 'Blue' then Valore else -Valore End) As Margine from ( " & pSQL & ") as Tbl"
            ' ORDER BY is removed because SQL Server rejects it inside a derived table without
            ' TOP, and the chart query is now nested in the margin query. The Replace runs on
            ' the wrapped text, so the outer SELECT is untouched.
            pSQL = pSQL.Replace("Order By Liv0", "")

            Dim Dati_Margine As DataTable = CreaDataTable(pSQL)

            ' The margin is the Blue values minus the Red values, e.g. Blue 100 and Red 30 and
            ' 20 give 50, shown as "50.00" with the current culture's separators. A manager with
            ' no rows for this company and date gets no margin; AggiungiGraficoDinamico says so.
            Dim Margine As String = If(dati.Rows.Count = 0, "", Double.Parse(Dati_Margine.Rows(0).Item(0).ToString).ToString("#,##0.00"))


            ' Aggiungi il grafico dinamico
            AggiungiGraficoDinamico(dati, Commessa, Margine)

        Next
    End Sub

    Public Sub AggiungiGraficoDinamico_Old(dati As DataTable, titolo As String)
        ' Verifica i dati del DataTable
        If dati Is Nothing OrElse dati.Rows.Count = 0 Then
            MessageBox.Show("Il DataTable non contiene dati da visualizzare", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Verifica che il DataTable abbia le colonne corrette
        If Not dati.Columns.Contains("Etichetta") OrElse Not dati.Columns.Contains("Valore") Then
            MessageBox.Show("Il DataTable deve contenere le colonne 'Etichetta' e 'Valore'", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Crea un nuovo controllo Chart
        Dim chart As New Chart()
        Dim chartArea As New ChartArea("MainArea")
        chart.ChartAreas.Add(chartArea)

        ' Imposta una serie vuota come predefinita
        chart.Series.Add("Serie1")
        chart.Series("Serie1").ChartType = SeriesChartType.Column
        chart.Series("Serie1").ChartArea = "MainArea"

        ' Aggiungi il titolo del grafico
        Dim title As New Title(titolo)
        title.Font = New Font("Arial", 12, FontStyle.Bold)
        chart.Titles.Add(title)

        ' Aggiungi punti alla serie solo dopo aver verificato che il DataTable non sia vuoto
        For Each row As DataRow In dati.Rows
            Dim etichetta As String = row("Etichetta").ToString()
            Dim valore As Double

            If Double.TryParse(row("Valore").ToString(), valore) Then
                ' Aggiungi i punti con i valori
                chart.Series("Serie1").Points.AddXY(etichetta, valore)

                ' Verifica il valore della colonna "Tipo" e cambia il colore in base al valore
                Dim tipo As String = row("Tipo").ToString()

                Select Case tipo
                    Case "Black"
                        chart.Series("Serie1").Color = Color.Black
                End Select
            End If
        Next

        ' Imposta la dimensione e la posizione del grafico
        chart.Width = 300
        chart.Height = 200
        chart.Location = New Point((Me.Controls.OfType(Of Chart).Count * 320) + 10, 10)

        ' Imposta la formattazione visiva del grafico
        chart.BorderlineDashStyle = ChartDashStyle.Solid
        chart.BorderlineWidth = 1
        chart.BorderlineColor = Color.LightGray

        ' Imposta le linee della griglia per una visualizzazione migliore
        chart.ChartAreas("MainArea").AxisX.LabelStyle.Angle = -45
        chart.ChartAreas("MainArea").AxisX.MajorGrid.LineColor = Color.LightGray
        chart.ChartAreas("MainArea").AxisY.MajorGrid.LineColor = Color.LightGray

        ' Aggiungi il grafico al Form
        Me.Controls.Add(chart)
    End Sub

    ''' <summary>
    ''' The method shows an error box and adds no chart when the table is empty or lacks
    ''' Etichetta or Valore. The load loop therefore continues with the next manager after the
    ''' box is closed.
    ''' </summary>
    Public Sub AggiungiGraficoDinamico(dati As DataTable, titolo As String, UtilePerdita As String)

        ' Verifica i dati del DataTable
        If dati Is Nothing OrElse dati.Rows.Count = 0 Then
            MessageBox.Show("Il DataTable non contiene dati da visualizzare", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Verifica che il DataTable abbia le colonne corrette
        If Not dati.Columns.Contains("Etichetta") OrElse Not dati.Columns.Contains("Valore") Then
            MessageBox.Show("Il DataTable deve contenere le colonne 'Etichetta' e 'Valore'", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Crea un nuovo controllo Chart
        Dim chart As New Chart()
        Dim chartArea As New ChartArea("MainArea")
        chart.ChartAreas.Add(chartArea)

        ' Imposta una serie vuota come predefinita
        chart.Series.Add("Serie1")
        chart.Series("Serie1").ChartType = SeriesChartType.Column
        chart.Series("Serie1").ChartArea = "MainArea"

        ' Aggiungi il titolo del grafico
        Dim title As New Title(titolo)
        title.Font = New Font("Arial", 12, FontStyle.Bold)
        chart.Titles.Add(title)

        ' Aggiungi punti alla serie solo dopo aver verificato che il DataTable non sia vuoto
        For Each row As DataRow In dati.Rows
            Dim etichetta As String = row("Etichetta").ToString()
            Dim valore As Double

            ' A row whose Valore does not parse as Double is skipped with no message and gets
            ' no bar.
            If Double.TryParse(row("Valore").ToString(), valore) Then
                ' Aggiungi il punto alla serie e ottieni l'indice del punto appena aggiunto
                Dim idx As Integer = chart.Series("Serie1").Points.AddXY(etichetta, valore)

                ' Imposta il colore del punto (appena aggiunto) in base al valore della colonna "Colore"
                If dati.Columns.Contains("Colore") Then
                    ' Color.FromName returns a colour with ARGB 0 for an unknown name, and
                    ' those points keep the series default colour. Any exception also leaves
                    ' the default colour.
                    Try
                        ' Verificare che il valore della colonna "Colore" non sia DBNull e sia una stringa non vuota
                        If Not IsDBNull(row("Colore")) Then
                            Dim coloreStr As String = row("Colore").ToString()
                            If Not String.IsNullOrEmpty(coloreStr) Then
                                ' Provare a convertire la stringa in un oggetto Color
                                Dim colore As Color = Color.FromName(coloreStr)

                                ' Se il colore è trasparente (ovvero, non è valido) e non è "Black", il colore non viene applicato
                                If colore.ToArgb = 0 AndAlso String.Compare(coloreStr, "Black", True) <> 0 Then

                                Else
                                    ' Applichiamo il colore al punto specifico
                                    chart.Series("Serie1").Points(idx).Color = colore
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' Se si verifica qualsiasi errore, non facciamo nulla, e il colore resta invariato
                    End Try
                End If
            End If
        Next

        ' Imposta la dimensione e la posizione del grafico
        chart.Width = 300
        chart.Height = 400
        ' The position is computed before Controls.Add, so the count excludes this chart.
        ' Charts sit in one row 320 px apart (300 wide plus a 20 px gap), e.g. the third chart
        ' at x = 2*320+10 = 650.
        chart.Location = New Point((Me.Controls.OfType(Of Chart).Count * 320) + 10, 10)

        ' Imposta la formattazione visiva del grafico
        chart.BorderlineDashStyle = ChartDashStyle.Solid
        chart.BorderlineWidth = 1
        chart.BorderlineColor = Color.LightGray

        ' Imposta le linee della griglia per una visualizzazione migliore
        chart.ChartAreas("MainArea").AxisX.LabelStyle.Angle = -45
        chart.ChartAreas("MainArea").AxisX.MajorGrid.LineColor = Color.LightGray
        chart.ChartAreas("MainArea").AxisY.MajorGrid.LineColor = Color.LightGray

        ' Restringe i numeri dell'asse Y
        chart.ChartAreas("MainArea").AxisY.LabelStyle.Format = "#,##0"


        Dim annotation As New TextAnnotation()
        annotation.Text = "Utile/Perdita: " & UtilePerdita
        ' X and Y are percentages of the chart size, so Y = 95 places the text near the bottom
        ' edge whatever the height.
        annotation.X = 5
        annotation.Y = 95 ' Aggiusta la posizione sull'asse Y
        annotation.ForeColor = Color.Blue
        annotation.Font = New Font("Arial", 10)
        annotation.LineColor = Color.Black
        annotation.LineWidth = 1

        ' Aggiungi l'annotazione al grafico
        chart.Annotations.Add(annotation)

        ' Aggiungi il grafico al Form
        Me.Controls.Add(chart)
    End Sub


    ''' <summary>
    ''' Three fixed sample tables are built, each with an empty profit text, so the annotation
    ''' reads only "Utile/Perdita: ".
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Creazione dei dati per il grafico 1
        Dim dati1 As New DataTable()
        dati1.Columns.Add("Etichetta", GetType(String))
        dati1.Columns.Add("Valore", GetType(Integer))
        dati1.Columns.Add("Colore", GetType(String)) ' Colonna colore
        dati1.Rows.Add("A", 10, "Blue")   ' Colore blu
        dati1.Rows.Add("B", 20, "Red")   ' Colore rosso
        dati1.Rows.Add("C", 15, "Red") ' Colore rosso

        ' Creazione dei dati per il grafico 2
        Dim dati2 As New DataTable()
        dati2.Columns.Add("Etichetta", GetType(String))
        dati2.Columns.Add("Valore", GetType(Integer))
        dati2.Columns.Add("Colore", GetType(String)) ' Colonna colore
        dati2.Rows.Add("X", 5, "Blue") ' Colore blu
        dati2.Rows.Add("Y", 25, "Red") ' Colore rosso
        dati2.Rows.Add("Z", 12, "Red") ' Colore rosso

        ' Creazione dei dati per il grafico 3
        Dim dati3 As New DataTable()
        dati3.Columns.Add("Etichetta", GetType(String))
        dati3.Columns.Add("Valore", GetType(Integer))
        dati3.Columns.Add("Colore", GetType(String)) ' Colonna colore
        dati3.Rows.Add("X", 50, "Blue") ' Colore blu
        dati3.Rows.Add("Y", 25, "Red") ' Colore rosso
        dati3.Rows.Add("Z", 3, "Red") ' Colore rosso

        ' Aggiungi i grafici dinamici
        AggiungiGraficoDinamico(dati1, "Grafico 1", "")
        AggiungiGraficoDinamico(dati2, "Grafico 2", "")
        AggiungiGraficoDinamico(dati3, "Grafico 3", "")
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        'stampante
        Dim dlgSettings As New PrintDialog
        Dim PrinterSetting As System.Drawing.Printing.PrinterSettings = dlgSettings.PrinterSettings

        ' If the dialog is cancelled, the settings already read from the dialog are still
        ' passed on, so the preview goes ahead with those settings.
        If dlgSettings.ShowDialog() = Windows.Forms.DialogResult.OK Then

            PrinterSetting = dlgSettings.PrinterSettings

        End If

        ' Ottieni tutti i grafici presenti nel form
        Dim grafici As List(Of Chart) = GraficiHelper.RaccogliGraficiDaForm(Me)

        ' Chiama la funzione per generare l'anteprima di stampa
        GraficiHelper.AnteprimaStampaGrafici(grafici, True, Me, PrinterSetting)   ' anteprima e stampa

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Frm_Grafici_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Dispose()
    End Sub

End Class
