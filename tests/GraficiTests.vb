Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>The managers' charts Frm_Grafici (GR-01 … GR-04), opened by Frm_ReportsBCo's Button39 and FrmMDI's "Test grafico".</summary>
Public Class GraficiTests

    ''' <summary>
    ''' Company G1 (ERP DorbeVan_Net) archived on 30/09/2047: manager "G19 Rossi" (jobs G19J1, G19J2) has
    ''' revenue 1000 + 500 and cost -600 plus an account reclassified ZZ; "G19 Bianchi" (G19J3) has cost
    ''' -300 and company G2's revenue, which is not counted.
    ''' </summary>
    Private Shared Sub Dati()
        Sql("Delete from AA_Aziende where Codice in ('G1', 'G2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('G1', 'Gdiciannove uno', 'DorbeVan_Net', 'G1 Costruzioni Spa', 1), ('G2', 'Gdiciannove due', 'DorbeVan_Net', 'G2 Srl', 2)",
            "Insert into AA_Parametri (Id, Valore) Select 16, '2.5' from DUAL where not exists (Select * from AA_Parametri where Id = 16)",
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

    Shared Sub Elenca(n As Integer)
        Dim T As New Windows.Forms.Timer With {.Interval = 700}
        AddHandler T.Tick, Sub()
                               T.Stop()
                               Dim L = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                               Console.WriteLine(n & ": " & String.Join(" | ", L.Select(Function(f) f.GetType().FullName & "/" & f.Text)))
                               Process.Start("import", "-window root /tmp/h19/shot" & n & ".png").WaitForExit()
                               If n < 6 Then Elenca(n + 1)
                               If n = 2 Or n = 4 Then L.Last().Close()
                           End Sub
        T.Start()
    End Sub

    <Fact>
    Public Sub Esplora()
        Esegui(Sub()
                   Dati()
                   Dim R = Report()
                   Rispondi("Frm_Grafici", Sub(f)
                                               Elenca(1)
                                               DirectCast(f, Frm_Grafici).Button2.PerformClick()
                                               Console.WriteLine("after button2")
                                               f.Close()
                                           End Sub)
                   Try
                       R.Button39.PerformClick()
                   Catch ex As Exception
                       Console.WriteLine("EXC " & ex.ToString())
                   End Try
                   Console.WriteLine("after; disposed=" & Finestre.Frm_Grafici.IsDisposed)
                   Attendi(3000)
                   R.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OpeningDrawsOneChartPerManager()
        Esegui(Sub()
                   Dati()
                   Dim R = Report()
                   Dim Grafici As List(Of Chart) = Nothing
                   Rispondi("Frm_Grafici", Sub(f)
                                               Grafici = f.Controls.OfType(Of Chart)().ToList()
                                               Console.WriteLine(GetType(Chart).Assembly.Location)
                                               DirectCast(f, Frm_Grafici).Button3.PerformClick()
                                           End Sub)
                   R.Button39.PerformClick()
                   R.Close()
                   Assert.Equal({"G19 Bianchi", "G19 Rossi"}, Grafici.Select(Function(c) c.Titles(0).Text))
                   Assert.Equal("Costi G19=300:Red", Punti(Grafici(0)))
                   Assert.Equal("Ricavi G19=1500:Blue Costi G19=600:Red", Punti(Grafici(1)))
                   Assert.Equal("Utile/Perdita: -300,00", Grafici(0).Annotations(0).Text)
                   Assert.Equal("Utile/Perdita: 900,00", Grafici(1).Annotations(0).Text)
                   Assert.Equal({10, 330}, Grafici.Select(Function(c) c.Left))
               End Sub)
    End Sub

End Class
