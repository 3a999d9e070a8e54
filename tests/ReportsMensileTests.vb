''' <summary>
''' Frm_ReportsBCo's monthly, quarterly and CEE reports: the query each button builds
''' in QryElenco and the Mod_Stampa procedure that prints it.
''' </summary>
Public Class ReportsMensileTests

    ''' <summary>
    ''' Company W1 on DorbeVan_Net: budget 01/01/2017 and forecast 30/06/2017 of a revenue account
    ''' (no job), a cost account (jobs W9JOB1, W9JOB2) and an account reclassified 'ZZ' (left out).
    ''' </summary>
    Private Shared Sub Dati()
        ' Only W1 is inserted, although W2's rows are deleted as well. BCO_ZAggregaCosti is
        ' cleared here by Liv0, because this fixture's Liv0 codes W91 and W92 carry the W9 prefix.
        ' Budget revenue is 1000 + 2000 and forecast revenue 1300 + 2100. Costs are -700 / -900 on
        ' W9JOB1, plus -400 in August on W9JOB2 in the forecast only.
        Sql("Delete from AA_Aziende where Codice in ('W1', 'W2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('W1', 'Wnove uno', 'DorbeVan_Net', 'W1 Costruzioni Spa', 1)",
            "Delete from BCO_ArchivioBudget where Azienda in ('W1', 'W2')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('W1', 'W2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('W1', 'W2')",
            "Delete from BCO_ZAggregaCosti where Liv0 like 'W9%'",
            "Delete from DorbeVan_Net.MA_ChartOfAccounts where Account like 'W9%'",
            "Delete from DorbeVan_Net.MA_Jobs where Job like 'W9%'",
            "Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values " &
            "('W1', '', 'W9RICAVI0001', '2017-01-01', 2, 1000), ('W1', '', 'W9RICAVI0001', '2017-01-01', 5, 2000), ('W1', 'W9JOB1', 'W9COSTI00001', '2017-01-01', 4, -700), ('W1', '', 'W9ESCLUSO001', '2017-01-01', 1, 555)",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('W1', '', 'W9RICAVI0001', 'x', '2017-06-30', 2017, 2, 1300), ('W1', '', 'W9RICAVI0001', 'x', '2017-06-30', 2017, 5, 2100), ('W1', 'W9JOB1', 'W9COSTI00001', 'x', '2017-06-30', 2017, 4, -900), " &
            "('W1', 'W9JOB2', 'W9COSTI00001', 'x', '2017-06-30', 2017, 8, -400), ('W1', '', 'W9ESCLUSO001', 'x', '2017-06-30', 2017, 1, 777)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values " &
            "('W1', 'W9RICAVI0001', 'Ricavi vendite W9', 'W9A1', 'VALORE PRODUZIONE W9', ''), ('W1', 'W9COSTI00001', 'Costi servizi W9', 'W9B7', 'RISULTATO W9', ''), ('W1', 'W9ESCLUSO001', 'Escluso W9', 'W9ZZ', 'ZZ', '')",
            "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('W91', 'W9A1', 'RICAVI W9'), ('W92', 'W9B7', 'COSTI W9')",
            "Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('W9RICAVI0001', 'Conto ricavi W9'), ('W9COSTI00001', 'Conto costi W9')",
            "Insert into DorbeVan_Net.MA_Jobs (Job, Description, Disabled) Values ('W9JOB1', 'Cantiere W9 uno', 0), ('W9JOB2', 'Cantiere W9 due', 0)")
    End Sub

    ''' <summary>
    ''' Opens company W1 with the 30/06/2017 forecast as reference date and second situation, and
    ''' the 01/01/2017 budget as first situation. No end month is set.
    ''' </summary>
    Private Shared Function Apri() As Frm_ReportsBCo
        Dim F = ApriReportsBCo("W1 - Wnove uno")
        F.ComboDataTrim.Text = "30/06/2017"
        F.ComboData1.Text = "01/01/2017"
        F.ComboData2.Text = "30/06/2017"
        Return F
    End Function

    <Fact>
    Public Sub ConfrontoCeeComparesTheTwoSituationsByReclassification()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       Titoli("Intestazione stampa", "CONFRONTO CEE W9")
                       Titoli("Intestazione colonne", "Bdg W9", "Fcs W9")
                       ' The budget comes first, and each delta is budget minus forecast: 3000 -
                       ' 3400 = -400. Costs are -700 against -900 - 400 = -1300, so August's
                       ' W9JOB2 cost counts. RISULTATO carries 3000 - 700 = 2300 and 3400 - 1300 =
                       ' 2100.
                       F.Button12.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("CONFRONTO CEE W9", T)
                       Assert.Contains("W1 Costruzioni Spa", T)
                       Assert.Contains("Fcs W9", T)
                       Assert.Equal({"Ricavi vendite W9 3.000 3.400 (400)"}, RighePdf(T, "Ricavi vendite W9"))
                       Assert.Equal({"Costi servizi W9 (700) (1.300) 600"}, RighePdf(T, "Costi servizi W9"))
                       ' The group lines carry the running total: revenue, then revenue plus costs.
                       Assert.Equal({"VALORE PRODUZIONE W9 3.000 3.400 (400)"}, RighePdf(T, "VALORE PRODUZIONE W9"))
                       Assert.Equal({"RISULTATO W9 2.300 2.100 200"}, RighePdf(T, "RISULTATO W9"))
                       Assert.DoesNotContain("W9ESCLUSO001", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MensilizzatoCeeSpreadsTheFirstSituationOverTheMonths()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' ComboData1 is moved to the forecast because Button22 spreads the first
                       ' situation over twelve month columns: February 1300, April -900, May 2100
                       ' and August -400. The account lines are found by their code, and EndsWith
                       ' skips whatever is printed before the description.
                       F.ComboData1.Text = "30/06/2017"
                       Titoli("Intestazione stampa", "MENSILE CEE W9")
                       F.Button22.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("MENSILE CEE W9", T)
                       Assert.EndsWith("Ricavi vendite W9 0 1.300 0 0 2.100 0 0 0 0 0 0 0", RighePdf(T, "W9RICAVI0001").Single())
                       Assert.EndsWith("Costi servizi W9 0 0 0 (900) 0 0 0 (400) 0 0 0 0", RighePdf(T, "W9COSTI00001").Single())
                       Assert.Equal({"RISULTATO W9 0 1.300 0 (900) 2.100 0 0 (400) 0 0 0 0"}, RighePdf(T, "RISULTATO W9"))
                       Assert.DoesNotContain("W9ESCLUSO001", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MensilizzatoPerCommessaPrintsEachJobWithItsAccounts()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' Each account line ends with its year total, 1300 + 2100 = 3400. Contains
                       ' is used for TOTALE COSTI W9 because each job prints its own total, and
                       ' W9JOB1's is -900. TOTALI AZIENDA is 3400 - 900 - 400 = 2100.
                       F.Button9.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("DETTAGLIO CONTI - COMMESSA", T)
                       Assert.Contains("W9JOB2", T)
                       Assert.Equal({"W9RICAVI0001 Conto ricavi W9 0 1.300 0 0 2.100 0 0 0 0 0 0 0 3.400"}, RighePdf(T, "W9RICAVI0001"))
                       Assert.Contains("TOTALE COSTI W9 0 0 0 (900) 0 0 0 0 0 0 0 0 (900)", RighePdf(T, "TOTALE COSTI W9"))
                       Assert.Equal({"TOTALI AZIENDA 0 1.300 0 (900) 2.100 0 0 (400) 0 0 0 0 2.100"}, RighePdf(T, "TOTALI AZIENDA"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MensilizzatoDirezionaleSumsByLineForTheChosenJob()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       F.ComboBox2.Text = "W9JOB1"
                       ' Only W9JOB1 is chosen, so August's -400 of W9JOB2 is absent. The lines
                       ' are summed by description, with no account codes printed.
                       F.Button20.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("ACTUAL ECONOMICO X CONTO", T)
                       Assert.DoesNotContain("W9COSTI00001", T)
                       Assert.DoesNotContain("W9JOB2", T)
                       Assert.Equal({"Costi servizi W9 0 0 0 (900) 0 0 0 0 0 0 0 0 (900)"}, RighePdf(T, "Costi servizi W9"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TrimestraleComparesForecastAndBudgetToEachQuarterEnd()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' Each quarter is cumulative, budget then forecast, with delta forecast
                       ' minus budget over the budget. In the first quarter, 300 / 1000 = 30,00%.
                       ' By June, 400 / 3000 = 13,33%. The company total by June is 2300 against
                       ' 2500, so 200 / 2300 = 8,70%. From September it is 2300 against 2100,
                       ' giving -8,70%.
                       F.Button4.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("FORECAST YEAR TO DATE", T)
                       Assert.Equal({"W9RICAVI0001 Conto ricavi W9 1.000 1.300 300 30,00% 3.000 3.400 400 13,33% 3.000 3.400 400 13,33% 3.000 3.400 400 13,33%"}, RighePdf(T, "W9RICAVI0001"))
                       ' The company total takes in the last job (W9JOB2, -400 in August) in every quarter.
                       Assert.Equal({"TOTALE AZIENDA 1.000 1.300 300 30,00% 2.300 2.500 200 8,70% 2.300 2.100 (200) -8,70% 2.300 2.100 (200) -8,70%"}, RighePdf(T, "TOTALE AZIENDA"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RiepilogoCommesseHasOneColumnPerJobManager()
        Esegui(Sub()
                   Dati()
                   Sql("Update DorbeVan_Net.MA_Jobs set ContactPerson = 'Rossi W9' where Job = 'W9JOB1'",
                       "Update DorbeVan_Net.MA_Jobs set ContactPerson = 'Bianchi W9' where Job = 'W9JOB2'",
                       "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values ('W1', 'W9JOB1', 'W9RICAVI0001', 'x', '2017-06-30', 2017, 6, 5000)")
                   Dim F = Apri()
                   Try
                       ' The expected header shows Bianchi's column before Rossi's. The job-less
                       ' revenue of 3400 appears in no column and not in the total: 0 + 5000 =
                       ' 5000. Costs give -400 and -900, summing to -1300. RISULTATO is -400, then
                       ' 5000 - 900 = 4100, and 3700 in all.
                       F.Button38.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("W1 Costruzioni Spa", T)
                       Assert.Equal({"Descrizione Bianchi W9 Rossi W9 Totale"}, RighePdf(T, "Rossi W9"))
                       Assert.Equal({"Ricavi vendite W9 0 5.000 5.000"}, RighePdf(T, "Ricavi vendite W9"))
                       Assert.Equal({"Costi servizi W9 (400) (900) (1.300)"}, RighePdf(T, "Costi servizi W9"))
                       Assert.Equal({"RISULTATO W9 (400) 4.100 3.700"}, RighePdf(T, "RISULTATO W9"))
                       ' The first page is landscape like the others, wide enough for the figure columns.
                       Dim Pagina = PdfSharp.Pdf.IO.PdfReader.Open(IO.Path.Combine(Environment.CurrentDirectory, UltimoPDF.Replace("\", "/")), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).Pages(0)
                       Assert.True(Pagina.Width.Point > Pagina.Height.Point)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
