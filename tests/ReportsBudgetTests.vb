''' <summary>
''' Frm_ReportsBCo's budget and situation comparisons: the query each button builds
''' in QryElenco and StampaBudget(Tipo) that prints it.
''' </summary>
Public Class ReportsBudgetTests

    ''' <summary>
    ''' Company U1 on DorbeVan_Net: revenue U9RIC (group RICAVI, no job), costs U9COS (COSTI
    ''' VARIABILI, jobs U9JOB1 and U9JOB2) and an account reclassified 'ZZ' (left out) in the budget
    ''' 01/01/2019, the forecasts 30/06/2019 and 30/09/2019 and the actual 31/12/2018; company U2's
    ''' budget is left out.
    ''' </summary>
    Private Shared Sub Dati()
        ' The deletes, keyed on companies U1 and U2 and on the U9 prefix, come before the inserts
        ' so that every run starts from the same rows and no earlier run's amounts add into the
        ' totals. BCO_ZAggregaCosti ties the Riclassifica codes U9R and U9C to the group names
        ' RICAVI and COSTI VARIABILI that the TOTALE lines print. U9Z is given no group, and its
        ' RiclAgg is 'ZZ'. Only U9COS0000001 gets a MA_ChartOfAccounts description, which the
        ' detail test expects next to the account code.
        Sql("Delete from AA_Aziende where Codice in ('U1', 'U2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('U1', 'Unove uno', 'DorbeVan_Net', 'U1 Budget Spa', 0), ('U2', 'Unove due', 'DorbeVan_Net', 'U2 Budget Srl', 0)",
            "Delete from BCO_ArchivioBudget where Azienda in ('U1', 'U2')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('U1', 'U2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('U1', 'U2')",
            "Delete from BCO_ZAggregaCosti where Liv2 like 'U9%'",
            "Delete from DorbeVan_Net.MA_ChartOfAccounts where Account like 'U9%'",
            "Delete from DorbeVan_Net.MA_Jobs where Job like 'U9%'",
            "Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values " &
            "('U1', '', 'U9RIC0000001', '2019-01-01', 3, 10000), ('U1', '', 'U9RIC0000001', '2019-01-01', 11, 2000), ('U1', 'U9JOB1', 'U9COS0000001', '2019-01-01', 4, -4000), " &
            "('U1', '', 'U9ZZZ0000001', '2019-01-01', 1, 555), ('U2', '', 'U9RIC0000001', '2019-01-01', 3, 777)",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('U1', '', 'U9RIC0000001', 'x', '2019-06-30', 2019, 3, 9000), ('U1', '', 'U9RIC0000001', 'x', '2019-06-30', 2019, 11, 1000), " &
            "('U1', 'U9JOB1', 'U9COS0000001', 'x', '2019-06-30', 2019, 4, -5000), ('U1', 'U9JOB2', 'U9COS0000001', 'x', '2019-06-30', 2019, 5, -1000), " &
            "('U1', '', 'U9RIC0000001', 'x', '2019-09-30', 2019, 2, 11000), ('U1', 'U9JOB1', 'U9COS0000001', 'x', '2019-09-30', 2019, 4, -6000), " &
            "('U1', '', 'U9RIC0000001', 'x', '2018-12-31', 2018, 6, 7500), ('U1', 'U9JOB1', 'U9COS0000001', 'x', '2018-12-31', 2018, 6, -3000)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values " &
            "('U1', 'U9RIC0000001', 'Ricavi U9 vendite', 'U9R', 'U9 MARGINE', ''), ('U1', 'U9COS0000001', 'Costi U9 cantiere', 'U9C', 'U9 RISULTATO', ''), ('U1', 'U9ZZZ0000001', 'Escluso U9', 'U9Z', 'ZZ', ''), " &
            "('U2', 'U9RIC0000001', 'Ricavi U9 vendite', 'U9R', 'U9 MARGINE', '')",
            "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('U9A', 'U9R', 'RICAVI'), ('U9B', 'U9C', 'COSTI VARIABILI')",
            "Insert into DorbeVan_Net.MA_ChartOfAccounts (Account, Description) Values ('U9COS0000001', 'Conto costi U9 ERP')",
            "Insert into DorbeVan_Net.MA_Jobs (Job, Description, Disabled) Values ('U9JOB1', 'Cantiere U9 uno', 0)")
    End Sub

    ''' <summary>
    ''' Opens the form on company U1 by its "code - description" text. It sets the first situation
    ''' to the 30/06/2019 forecast, the second to the 01/01/2019 budget and the end month to 6.
    ''' Tests that need other dates overwrite these combos after the call.
    ''' </summary>
    Private Shared Function Apri() As Frm_ReportsBCo
        Dim F = ApriReportsBCo("U1 - Unove uno")
        F.ComboData1.Text = "30/06/2019"
        F.ComboData2.Text = "01/01/2019"
        F.ComboBoxMeseFine.Text = "6"
        Return F
    End Function

    <Fact>
    Public Sub StampaBudgetPrintsTheBudgetOfTheYearAndConfrontoBudgetTheReferenceDate()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       F.ComboAnnoBudget.Text = "2019"
                       F.Button10.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("U1 Budget Spa", T)
                       Assert.Contains("BUDGET 2019", T)
                       ' Revenue 12000 (both months), costs (4000), net 8000; 'ZZ' and company U2 left out.
                       Assert.Equal({"Ricavi U9 vendite 12.000"}, RighePdf(T, "Ricavi U9"))
                       Assert.Equal({"TOTALE RICAVI 12.000"}, RighePdf(T, "TOTALE RICAVI"))
                       Assert.Equal({"TOTALE COSTI VARIABILI (4.000)"}, RighePdf(T, "TOTALE COSTI"))
                       Assert.Contains("8.000", T)
                       ' 555 is the U9ZZZ budget amount whose account is reclassified 'ZZ'. 12.777
                       ' would appear only if U2's 777 of March were added to U1's 12000 of
                       ' revenue.
                       Assert.DoesNotContain("555", T)
                       Assert.DoesNotContain("12.777", T)

                       ' "Stampa confronto budget" (hidden on the form, shown here to click it): that
                       ' budget against "Data riferimento".
                       F.ComboDataTrim.Text = "30/06/2019"
                       F.Button11.Visible = True
                       ' Each delta is the budget minus the reference date: revenue 12000 - (9000
                       ' + 1000) = 2000, costs -4000 - (-5000 - 1000) = 2000. Both months of the
                       ' forecast count, so this print does not apply the end month 6.
                       F.Button11.PerformClick()
                       ' T is read again after the second click, so the assertions that follow
                       ' check the comparison PDF and not the budget printed before it.
                       T = TestoPdf()
                       Assert.Contains("BUDGET 2019 VS 30/06/2019", T)
                       ' Revenue 12000 / 10000, delta 2000; costs (4000) / (6000), delta 2000.
                       Assert.Equal({"Ricavi U9 vendite 12.000 10.000 2.000"}, RighePdf(T, "Ricavi U9"))
                       Assert.Equal({"Costi U9 cantiere (4.000) (6.000) 2.000"}, RighePdf(T, "Costi U9"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ConfrontoSituazioniComparesTwoDatesUpToTheEndMonth()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' The heading and column titles are set before the click, and the
                       ' assertions then find them in the PDF.
                       Titoli("Intestazione stampa", "Confronto U9")
                       Titoli("Intestazione colonne", "Fcs U9", "Bdg U9")
                       ' The end month 6 keeps out November's 2000 of budget and 1000 of forecast.
                       ' Each percentage is the delta over the size of the budget column: -1000 /
                       ' 10000 = -10,0% and -2000 / 4000 = -50,0%. The sign follows the delta.
                       F.CmdStampaConfronto.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("Confronto U9", T)
                       Assert.Contains("Fcs U9", T)
                       ' Months 1-6: revenue 9000 / 10000, delta (1000), -10,0%; costs (6000) / (4000), delta (2000), -50,0%.
                       Assert.Equal({"Ricavi U9 vendite 9.000 10.000 (1.000) -10,0"}, RighePdf(T, "Ricavi U9"))
                       Assert.Equal({"Costi U9 cantiere (6.000) (4.000) (2.000) -50,0"}, RighePdf(T, "Costi U9"))
                       ' Net 3000 / 6000, delta (3000).
                       Assert.Contains("(3.000)", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ConfrontoSituazioniDettaglioPrintsTheAccountsOfTheChosenJob()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' With U9JOB1 chosen in ComboBox2, U9JOB2's May cost of -1000 and the
                       ' revenue, which carries no job, both drop out. The title gains " -
                       ' Commessa U9JOB1", and the account line prints the code and its
                       ' chart-of-accounts description.
                       F.ComboBox2.Text = "U9JOB1"
                       Titoli("Intestazione stampa", "Dettaglio U9")
                       Titoli("Intestazione colonne", "Fcs U9", "Bdg U9")
                       F.Button25.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("Dettaglio U9 - Commessa U9JOB1", T)
                       ' Only job U9JOB1: costs (5000) / (4000), delta (1000), -25,0%; no revenue.
                       Assert.Equal({"Costi U9 cantiere U9COS0000001 Conto costi U9 ERP (5.000) (4.000) (1.000) -25,0"}, RighePdf(T, "Costi U9"))
                       Assert.Empty(RighePdf(T, "Ricavi U9"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub Confronto5SituazioniAddsBudgetAndPreviousYear()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       ' The columns come from ComboData1 (30/06), ComboData2 (30/09) and
                       ' ComboData3 (the budget). 30/06 shows 10000, that is 9000 + 1000 with
                       ' November included, so the end month 6 set by Apri does not cut this
                       ' print.
                       F.ComboData2.Text = "30/09/2019"
                       F.ComboData3.Text = "01/01/2019"
                       F.Button15.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("Confronto situazioni", T)
                       Assert.Contains("Budget 2019", T)
                       ' 30/06 10000; 30/09 11000 (+10%); 3rd date = budget 12000 (+20%); 31/12/2018 7500 (25%).
                       Assert.Equal({"Ricavi U9 vendite 10.000 11.000 1.000 10,00 12.000 2.000 20,00 12.000 2.000 20,00 7.500 (2.500) 25,00"}, RighePdf(T, "Ricavi U9"))
                       ' Net 4000; 5000 (+25%); 8000 (+100%); previous year 4500 (12,50%).
                       Assert.Contains("4.500", T)
                       ' The previous-year net is 7500 - 3000 = 4500, against 10000 - 6000 = 4000
                       ' at 30/06: 500 / 4000 = 12,50, printed without a sign, like revenue's
                       ' 25,00 beside its (2.500).
                       Assert.Contains("12,50", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
