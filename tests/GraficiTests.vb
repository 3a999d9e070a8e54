Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>The managers' charts Frm_Grafici, opened by Frm_ReportsBCo's Button39 and FrmMDI's "Test grafico".</summary>
Public Class GraficiTests

    ''' <summary>
    ''' Company G1 (ERP DorbeVan_Net) archived on 30/09/2047: manager "G19 Rossi" (jobs G19J1, G19J2) has
    ''' revenue 1000 + 500 and cost -600 plus an account reclassified ZZ; "G19 Bianchi" (G19J3) has cost
    ''' -300 and company G2's revenue, which is not counted.
    ''' </summary>
    Private Shared Sub Dati()
        Sql("Delete from AA_Aziende where Codice in ('G1', 'G2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('G1', 'Gdiciannove uno', 'DorbeVan_Net', 'G1 Costruzioni Spa', 1), ('G2', 'Gdiciannove due', 'DorbeVan_Net', 'G2 Srl', 2)",
            "Delete from DorbeVan_Net.MA_Jobs where Job like 'G19%'",
            "Insert into DorbeVan_Net.MA_Jobs (Job, Description, ContactPerson) Values ('G19J1', 'Cantiere G19 uno', 'G19 Rossi'), ('G19J2', 'Cantiere G19 due', 'G19 Rossi'), ('G19J3', 'Cantiere G19 tre', 'G19 Bianchi')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('G1', 'G2')",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('G1', 'G19J1', 'G19RICAVI', 'Ricavi', '2047-09-30', 2047, 3, 1000), ('G1', 'G19J2', 'G19RICAVI', 'Ricavi', '2047-09-30', 2047, 7, 500), " &
            "('G1', 'G19J1', 'G19COSTI', 'Costi', '2047-09-30', 2047, 4, -600), ('G1', 'G19J1', 'G19ZZ', 'Escluso', '2047-09-30', 2047, 4, 999), " &
            "('G1', 'G19J3', 'G19COSTI', 'Costi', '2047-09-30', 2047, 5, -300), ('G2', 'G19J3', 'G19RICAVI', 'Ricavi', '2047-09-30', 2047, 5, 5000)",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('G1', 'G2')",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg) Values " &
            "('G1', 'G19RICAVI', 'Ricavi', 'G19R', 'RICAVI'), ('G1', 'G19COSTI', 'Costi', 'G19C', 'COSTI'), ('G1', 'G19ZZ', 'Escluso', 'G19R', 'ZZ'), ('G2', 'G19RICAVI', 'Ricavi', 'G19R', 'RICAVI')",
            "Delete from BCO_ZAggregaCosti where Liv2 like 'G19%'",
            "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('G191', 'G19R', 'Ricavi G19'), ('G192', 'G19C', 'Costi G19')")
    End Sub

    ''' <summary>Frm_ReportsBCo as the user leaves it: company G1 chosen (which sets NDataBase), archive 30/09/2047.</summary>
    Private Shared Function Report() As Frm_ReportsBCo
        Dim F = Finestre.Frm_ReportsBCo
        F.Show()
        Attendi(100)
        F.ComboBox1.SelectedIndex = F.ComboBox1.Items.IndexOf("G1 - Gdiciannove uno")
        F.ComboDataTrim.Text = "30/09/2047"
        Return F
    End Function

    ''' <summary>The points of a chart as "label=value:colour".</summary>
    Private Shared Function Punti(ByVal c As Chart) As String
        Return String.Join(" ", c.Series("Serie1").Points.Select(Function(p) p.AxisLabel & "=" & p.YValues(0) & ":" & p.Color.Name))
    End Function

    ''' <summary>The charts of the window when Rispondi finds it (after the action prima), then "Fine" or the action chiudi.</summary>
    Private Shared Function Grafici(Optional ByVal prima As Action(Of Frm_Grafici) = Nothing, Optional ByVal chiudi As Action(Of Frm_Grafici) = Nothing) As List(Of Chart)
        Dim Letti As New List(Of Chart)
        Rispondi("Frm_Grafici", Sub(f)
                                    Dim G = DirectCast(f, Frm_Grafici)
                                    If prima IsNot Nothing Then prima(G)
                                    Letti.AddRange(G.Controls.OfType(Of Chart)())
                                    If chiudi Is Nothing Then G.Button3.PerformClick() Else chiudi(G)
                                End Sub)
        Return Letti
    End Function

    ' Opened by Frm_ReportsBCo's "Test Riepilogo commesse (grafico)".
    <Fact>
    Public Sub OpeningDrawsOneChartPerManager()
        Esegui(Sub()
                   Dati()
                   Dim R = Report()
                   Dim Letti = Grafici()
                   R.Button39.PerformClick()
                   R.Close()
                   Assert.Equal({"G19 Bianchi", "G19 Rossi"}, Letti.Select(Function(c) c.Titles(0).Text))
                   Assert.Equal("Costi G19=300:Red", Punti(Letti(0)))
                   Assert.Equal("Ricavi G19=1500:Blue Costi G19=600:Red", Punti(Letti(1)))
                   Assert.Equal("Utile/Perdita: -300,00", Letti(0).Annotations(0).Text)
                   Assert.Equal("Utile/Perdita: 900,00", Letti(1).Annotations(0).Text)
                   Assert.Equal({10, 330}, Letti.Select(Function(c) c.Left))
               End Sub)
    End Sub

    ' A manager listed for the year (the list is not filtered by company) whose jobs have no rows in
    ' the chosen company: the window says so and draws the others (it stopped on Double.Parse of no margin).
    <Fact>
    Public Sub ManagerWithoutRowsForTheCompanyIsReportedAndSkipped()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into DorbeVan_Net.MA_Jobs (Job, Description, ContactPerson) Values ('G19J4', 'Cantiere G19 quattro', 'G19 Verdi')",
                       "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values ('G2', 'G19J4', 'G19RICAVI', 'Ricavi', '2047-09-30', 2047, 6, 700)")
                   Dim R = Report()
                   Dim Messaggio As String = Nothing, Letti As List(Of Chart) = Nothing
                   Rispondi("MessageBoxForm", Sub(m)
                                                  Messaggio = m.Text & ": " & CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m))
                                                  Letti = Grafici()
                                                  m.Close()
                                              End Sub)
                   R.Button39.PerformClick()
                   R.Close()
                   Assert.Equal("Errore: Il DataTable non contiene dati da visualizzare", Messaggio)
                   Assert.Equal({"G19 Bianchi", "G19 Rossi"}, Letti.Select(Function(c) c.Titles(0).Text))
               End Sub)
    End Sub

    ' Opened by FrmMDI's Cantieri › Test grafico: "Fine" closes and disposes the window, and the next
    ' opening (closed by its title bar) reads the rows afresh.
    <Fact>
    Public Sub FineClosesAndTheMenuOpensItAfresh()
        Esegui(Sub()
                   Dati()
                   Dim R = Report()
                   Dim Prima = Grafici()
                   Dim Mdi As New FrmMDI
                   Mdi.TestGraficoToolStripMenuItem.PerformClick()
                   Sql("Delete from BCO_ArchivioBudgetDinamico where Commessa = 'G19J3'")
                   Dim Dopo = Grafici(, Sub(g) g.Close())
                   Mdi.TestGraficoToolStripMenuItem.PerformClick()
                   R.Close()
                   Mdi.Dispose()
                   Assert.Equal(2, Prima.Count)
                   Assert.True(Prima(0).IsDisposed)
                   Assert.Equal({"G19 Rossi"}, Dopo.Select(Function(c) c.Titles(0).Text))
               End Sub)
    End Sub

    ' "Crea grafici" (hidden in the designer) adds the three sample charts after the managers'.
    <Fact>
    Public Sub CreaGraficiAddsThreeSampleCharts()
        Esegui(Sub()
                   Dati()
                   Dim R = Report()
                   Dim Letti = Grafici(Sub(g)
                                           g.Button1.Visible = True
                                           g.Button1.PerformClick()
                                       End Sub)
                   R.Button39.PerformClick()
                   R.Close()
                   Assert.Equal({"G19 Bianchi", "G19 Rossi", "Grafico 1", "Grafico 2", "Grafico 3"}, Letti.Select(Function(c) c.Titles(0).Text))
                   Assert.Equal("A=10:Blue B=20:Red C=15:Red", Punti(Letti(2)))
                   Assert.Equal("X=50:Blue Y=25:Red Z=3:Red", Punti(Letti(4)))
                   Assert.Equal("Utile/Perdita: ", Letti(4).Annotations(0).Text)
                   Assert.Equal(1290, Letti(4).Left)
               End Sub)
    End Sub

    ' "Anteprima stampa" asks for the printer, then previews all the charts on one landscape page, two columns.
    <Fact>
    Public Sub AnteprimaStampaShowsAllChartsOnOneLandscapePage()
        Esegui(Sub()
                   ' Mono previews only with an installed printer (print/cups.sh, CUPS_SERVER); without one it stops in a message.
                   Assert.True(Printing.PrinterSettings.InstalledPrinters.Count > 0, "No printer: start print/cups.sh and export CUPS_SERVER")
                   Dati()
                   Dim R = Report()
                   Dim Pagine As Printing.PreviewPageInfo() = Nothing, Orizzontale As Boolean
                   Rispondi("DialogForm", Sub(d) d.AcceptButton.PerformClick())
                   Rispondi("PrintPreviewDialog", Sub(f)
                                                      Dim Doc = DirectCast(f, PrintPreviewDialog).Document
                                                      Orizzontale = Doc.DefaultPageSettings.Landscape
                                                      Dim Anteprima As New Printing.PreviewPrintController
                                                      Doc.PrintController = Anteprima
                                                      Doc.Print()
                                                      Pagine = Anteprima.GetPreviewPageInfo()
                                                      f.Close()
                                                  End Sub)
                   Grafici(Sub(g) g.Button2.PerformClick())
                   R.Button39.PerformClick()
                   R.Close()
                   Assert.True(Orizzontale)
                   Assert.Single(Pagine)
                   ' Rossi's blue column is in the right half of the page only; both halves have red ones.
                   Using Pagina As New Bitmap(Pagine(0).Image)
                       Dim Colori = Function(x0 As Integer, x1 As Integer) As HashSet(Of Integer)
                                        Dim Trovati As New HashSet(Of Integer)
                                        For x = x0 To x1 - 1 Step 3
                                            For y = 0 To Pagina.Height - 1 Step 3
                                                Trovati.Add(Pagina.GetPixel(x, y).ToArgb())
                                            Next
                                        Next
                                        Return Trovati
                                    End Function
                       Dim Sinistra = Colori(0, Pagina.Width \ 2), Destra = Colori(Pagina.Width \ 2, Pagina.Width)
                       Assert.Contains(Color.Red.ToArgb(), Sinistra)
                       Assert.DoesNotContain(Color.Blue.ToArgb(), Sinistra)
                       Assert.Contains(Color.Red.ToArgb(), Destra)
                       Assert.Contains(Color.Blue.ToArgb(), Destra)
                   End Using
               End Sub)
    End Sub

End Class
