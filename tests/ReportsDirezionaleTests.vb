''' <summary>The management comparisons of Frm_ReportsBCo: the queries their buttons build and the PDFs.</summary>
Public Class ReportsDirezionaleTests

    ''' <summary>
    ''' Companies V1 (SequenzaReport 9, page 1) and V2 (13, page 2); budget 01/01/2016 and forecast
    ''' 31/08/2016 of revenue V9RIC (group RICAVI, general) and costs V9COS (COSTI VARIABILI, job V9JOB1).
    ''' </summary>
    Private Shared Sub Dati()
        ' The deletes clear companies V1 and V2 and the V9 codes so that each run starts from the
        ' same rows. V2's budget row carries job GENER001 and its forecast row none, and both
        ' still reach the aggregate: 5000 + 800 = 5800 and 4200 + 1100 = 5300. V1's October
        ' forecast of 999 lies past end month 8. BCO_ZAggregaCosti_Commesse lists the template
        ' lines whose Liv1 matches RiclAgg and Riclassifica_GS_C (V9RICAVI, V9COSTI), with Ordine
        ' 9101 and 9102.
        Sql("Delete from AA_Aziende where Codice in ('V1', 'V2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, RagSociale, SequenzaReport) Values ('V1', 'Vnove uno', 'DorbeVan_Net', 'V1 Direzionale Spa', 9), ('V2', 'Vnove due', 'DorbeVan_Net', 'V2 Direzionale Srl', 13)",
            "Delete from BCO_ArchivioBudget where Azienda in ('V1', 'V2')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('V1', 'V2')",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az in ('V1', 'V2')",
            "Delete from BCO_ZAggregaCosti where Liv2 like 'V9%'",
            "Delete from BCO_ZAggregaCosti_Commesse where Liv1 like 'V9%'",
            "Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values " &
            "('V1', '', 'V9RIC0000001', '2016-01-01', 3, 5000), ('V1', 'V9JOB1', 'V9COS0000001', '2016-01-01', 4, -2000), ('V2', 'GENER001', 'V9RIC0000001', '2016-01-01', 2, 800)",
            "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
            "('V1', '', 'V9RIC0000001', '', '2016-08-31', 2016, 3, 4200), ('V1', '', 'V9RIC0000001', '', '2016-08-31', 2016, 10, 999), " &
            "('V1', 'V9JOB1', 'V9COS0000001', '', '2016-08-31', 2016, 4, -2500), ('V2', '', 'V9RIC0000001', '', '2016-08-31', 2016, 2, 1100)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values " &
            "('V1', 'V9RIC0000001', 'Ricavi V9 vendite', 'V9R', 'V9RICAVI', 'V9RICAVI'), ('V1', 'V9COS0000001', 'Costi V9 cantiere', 'V9C', 'V9COSTI', 'V9COSTI'), " &
            "('V2', 'V9RIC0000001', 'Ricavi V9 vendite', 'V9R', 'V9RICAVI', 'V9RICAVI')",
            "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('V9A', 'V9R', 'RICAVI'), ('V9B', 'V9C', 'COSTI VARIABILI')",
            "Insert into BCO_ZAggregaCosti_Commesse (Ordine, Liv0, Liv1, Liv2, Descri, Scratch) Values (9101, 'A01', 'V9RICAVI', '', 'Ricavi V9 generali', 1), (9102, 'A2', 'V9COSTI', 'C', 'Costi V9 di commessa', 1)")
        ' CreateDirectory does nothing when the folder already exists, so repeated runs are
        ' unaffected.
        IO.Directory.CreateDirectory("C:/windows/temp")
    End Sub

    ''' <summary>The window as Frm_BCo opens it, the two situations chosen, months 1 to 8.</summary>
    Private Shared Function Apri(Optional ByVal azienda As String = "V1 - Vnove uno") As Frm_ReportsBCo
        ' The default company is V1. The parameter lets a test open the window on another company,
        ' although every test here uses the default.
        Dim F = ApriReportsBCo(azienda)
        F.ComboData1.Text = "01/01/2016"
        F.ComboData2.Text = "31/08/2016"
        F.ComboBoxMeseFine.Text = "8"
        Return F
    End Function

    <Fact>
    Public Sub DirezionaleComparesTheTwoSituationsOfEachCompanyAndTheAggregate()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       Titoli("Intestazione colonne", "Bdg V9", "Fcs V9")
                       ' Percentages are the delta over the budget column. Revenue gives -500 /
                       ' 5800 = -8,6%. Net income, 5800 - 2000 = 3800 against 5300 - 2500 = 2800,
                       ' gives -1000 / 3800 = -26,3%.
                       F.CmdConfrontoDirezionale.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("REPORT DIREZIONALE CASALBA HOLDING YTD", T)
                       ' Agosto is the month named by end month 8, which Apri sets.
                       Assert.Contains("Agosto", T)
                       Assert.Contains("V2 Direzionale Srl", T)
                       Assert.Contains("Bdg V9", T)
                       Assert.Contains("Ricavi V9 vendite", T)
                       ' V1: revenue 5000 / 4200 (month 10 left out), costs (2000) / (2500), net income 3000 / 1700.
                       Assert.Contains("4.200", T)
                       ' 5.199 would be V1's forecast revenue with October's 999 added to 4200.
                       Assert.DoesNotContain("5.199", T)
                       Assert.Contains("(2.500)", T)
                       Assert.Contains("1.700", T)
                       ' Aggregate of V1 and V2: revenue 5800 / 5300.
                       Assert.Contains("5.800", T)
                       Assert.Contains("5.300", T)
                       ' Aggregate revenue and net income (3800 / 2800) below budget by 8,6% and 26,3%, one minus sign each.
                       Assert.Contains(RighePdf(T, "RICAVI"), Function(r) r.EndsWith("5.800 5.300 (500) -8,6%"))
                       Assert.Contains(RighePdf(T, "NET INCOME"), Function(r) r.EndsWith("2.800 (1.000) -26,3%"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DirezionaleDrawsTheAggregateMarginOnlyInTheAggregatePass()
        Esegui(Sub()
                   Dati()
                   ' Fixed costs of V1, (100) / (300), close COSTI VARIABILI before the end, so a GROSS OPERATING PROFIT block follows it.
                   Sql("Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Values ('V1', '', 'V9FIX0000001', '2016-01-01', 5, -100)",
                       "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values ('V1', '', 'V9FIX0000001', '', '2016-08-31', 2016, 5, -300)",
                       "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, Riclassifica, RiclAgg, Riclassifica_GS_C) Values ('V1', 'V9FIX0000001', 'Costi V9 fissi', 'V9F', 'V9FISSI', 'V9FISSI')",
                       "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('V9C', 'V9F', 'COSTI FISSI')")
                   Dim F = Apri()
                   Try
                       Titoli("Intestazione colonne", "Bdg V9", "Fcs V9")
                       ' The margin is revenue less variable costs only: 5800 - 2000 = 3800 and
                       ' 5300 - 2500 = 2800. The fixed costs of -100 and -300 fall after it, so
                       ' they do not change the figures.
                       F.CmdConfrontoDirezionale.PerformClick()
                       Dim T = TestoPdf()
                       ' The aggregate margin (3800 / 2800, (1000), -26,3%) is drawn once, with no zeros of the company passes over it.
                       Assert.Contains(RighePdf(T, "GROSS OPERATING PROFIT"), Function(r) r.EndsWith("3.800 2.800 (1.000) -26,3%"))
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DirezionaleInfragruppoPrintsTheBudgetOfTheYearAgainstTheReferenceDate()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       F.ComboDataTrim.Text = "31/08/2016"
                       ' Compares the budget in ComboData1 with the ComboDataTrim date,
                       ' 31/08/2016. Actual minus budget for V1's net income is 1700 - 3000 =
                       ' -1300.
                       F.CmdStampa.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("BUDGET vs CONSUNTIVO", T)
                       Assert.Contains("Costi V9 cantiere", T)
                       ' Budget 01/01/2016 against 31/08/2016 of V1 (page 1): net income 3000 / 1700, actual minus budget (1300).
                       ' The page-2 columns and the aggregate sit where ten companies on page 1 put them, which other tests' companies move.
                       Assert.Contains("4.200", T)
                       Assert.Contains("(2.500)", T)
                       Assert.Contains("1.700", T)
                       Assert.Contains("(1.300)", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ConfrontoPerCommessaPrintsTemplateLinesAndWithDetailTheAccounts()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Try
                       Titoli("Intestazione stampa", "Confronto V9")
                       Titoli("Intestazione colonne", "Bdg V9", "Fcs V9")
                       ' Button33 prints the template lines of BCO_ZAggregaCosti_Commesse, so
                       ' "Ricavi V9 generali" appears and the account description "Ricavi V9
                       ' vendite" does not. Deltas are budget minus forecast: 5000 - 4200 = 800,
                       ' which over the forecast column gives 800 / 4200 = 19,0%. Costs give -2000
                       ' + 2500 = 500, and net income gives 3000 - 1700 = 1300.
                       F.Button33.PerformClick()
                       Dim T = TestoPdf()
                       Assert.Contains("V1 Direzionale Spa", T)
                       Assert.Contains("Confronto V9", T)
                       Assert.Contains("Ricavi V9 generali", T)
                       Assert.Contains("TOTALE COSTI VARIABILI", T)
                       ' Revenue 5000 / 4200, delta 800 (19,0% of 4200); costs (2000) / (2500), delta 500; net income 3000 / 1700 / 1300.
                       Assert.Contains("4.200", T)
                       Assert.Contains("19,0", T)
                       Assert.Contains("(2.500)", T)
                       Assert.Contains("1.300", T)
                       Assert.DoesNotContain("Ricavi V9 vendite", T)

                       Titoli("Intestazione stampa", "Dettaglio V9")
                       Titoli("Intestazione colonne", "Bdg V9", "Fcs V9")
                       ' The detail print adds the accounts under the template lines, so the
                       ' account descriptions now appear. The net delta stays 1300.
                       F.Button37.PerformClick()
                       T = TestoPdf()
                       Assert.Contains("Dettaglio V9", T)
                       Assert.Contains("Ricavi V9 vendite", T)
                       Assert.Contains("Costi V9 cantiere", T)
                       Assert.Contains("1.300", T)
                   Finally
                       F.Close()
                   End Try
               End Sub)
    End Sub

End Class
