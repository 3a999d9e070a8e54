Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' Buttons of the management ("direzionale") comparisons. Each builds the QryElenco its report
    ' reads, on the archives and reclassifications StampaConfrontoDirezionale_Commesse and
    ' Frm_Grafici read, with the chosen values in session variables. Button27 "Consolidato (Test)"
    ' stays without handler: StampaConsolidato reads one column pair per BCO_TipiRettifica type,
    ' and nothing in the program records amounts by adjustment type.

    ' The two situations @Data1 and @Data2 for the months @Mese1 to @Mese2, one row each: Azienda,
    ' Pdc, Job as the commesse template reads it ('' general, 'C' job), Imp1, Imp2. The dates are
    ' set through CONVERT(VARCHAR, ?, 103), so they stay dd/MM/yyyy text, the form the archive
    ' dates are compared in (the ADODB stand-in hands a dd/MM/yyyy value on as a date).
    Private Function SituazioniDirezionale(ByVal Data1 As String, ByVal Data2 As String) As String
        Dim Sel As String = "Select Azienda, Pdc, CASE WHEN Commessa = 'GENER001' OR Commessa = '' THEN '' ELSE 'C' END AS Job, "
        Dim Filtro As String = " where CONVERT(VARCHAR, DataArchiviazione, 103) = @DataX and MeseComp >= @Mese1 and MeseComp <= @Mese2"
        Return "(" & Sel & "ImportoBudget AS Imp1, 0 AS Imp2 from " & Archivio(Data1) & Filtro.Replace("@DataX", "@Data1") &
            " Union All " & Sel & "0, ImportoBudget from " & Archivio(Data2) & Filtro.Replace("@DataX", "@Data2") & ") AS A"
    End Function

    ' StampaConfrontoDirezionale and StampaBudgetVSforecast read Liv0, DescriLivo, Pdc, Descri and
    ' then by position one pair per company, SequenzaReport 1 to 20, grouped by DescriLivo: the
    ' groups of BCO_ZAggregaCosti as Frm_Grafici reads them, one line per account.
    Private Function QryDirezionale(ByVal Data1 As String, ByVal Data2 As String) As String
        Comando("Set @Data1 = CONVERT(VARCHAR, ?, 103), @Data2 = CONVERT(VARCHAR, ?, 103), @Mese1 = ?, @Mese2 = ?", Data1, Data2, ComboBoxMeseInizio.Text, ComboBoxMeseFine.Text).Execute()
        Dim Colonne As String = ""
        For n As Integer = 1 To 20
            Colonne &= ", SUM(CASE WHEN Z.SequenzaReport = " & n & " THEN Imp1 ELSE 0 END) AS S" & n & "_1, SUM(CASE WHEN Z.SequenzaReport = " & n & " THEN Imp2 ELSE 0 END) AS S" & n & "_2"
        Next
        Return "SELECT D.Liv0, D.DescriLivo, A.Pdc, MAX(B.Descri) AS Descri" & Colonne & " FROM " & SituazioniDirezionale(Data1, Data2) &
            " JOIN AA_Aziende AS Z ON A.Azienda = Z.Codice JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto" &
            " JOIN BCO_ZAggregaCosti AS D ON B.Riclassifica = D.Liv2 WHERE Z.SequenzaReport >= 1 AND B.RiclAgg <> 'ZZ'" &
            " GROUP BY D.Liv0, D.DescriLivo, A.Pdc ORDER BY D.Liv0, A.Pdc"
    End Function

    Private Sub CmdConfrontoDirezionale_Click(sender As Object, e As EventArgs) Handles CmdConfrontoDirezionale.Click
        QryElenco = QryDirezionale(ComboData1.Text, ComboData2.Text)
        StampaConfrontoDirezionale()
    End Sub

    ' "Direzionale" of the group Infragruppo: the budget of the reference date's year (its 01/01
    ' archive, the year Forecast YTD takes from ComboDataTrim) against the situation at that date.
    Private Sub CmdStampa_Click(sender As Object, e As EventArgs) Handles CmdStampa.Click
        QryElenco = QryDirezionale("01/01/" & ComboDataTrim.Text.Substring(6, 4), ComboDataTrim.Text)
        StampaBudgetVSforecast()
    End Sub

    ' StampaReport_DPZ reads Ordine, Liv0, Descri, DescriLivo, DescriLiv, then by position the two
    ' situations and their delta (fields 5, 6, 7), one company, lines of the commesse template
    ' BCO_ZAggregaCosti_Commesse (Liv0 A01, A2, B2 …) in Ordine order; Tipo 1002 adds the accounts
    ' (Pdc, DescConto). The line's text is that of the template row with Scratch = 1; the template
    ' has no group descriptions: the report names the groups from Liv0.
    Private Sub StampaConfrontoPerCommessa(ByVal Tipo As Integer)
        If ControllaAzienda() = False Then Exit Sub

        Comando("Set @Azienda = ?, @Data1 = CONVERT(VARCHAR, ?, 103), @Data2 = CONVERT(VARCHAR, ?, 103), @Mese1 = ?, @Mese2 = ?", ComboBox1.Text.Substring(0, 2), ComboData1.Text, ComboData2.Text, ComboBoxMeseInizio.Text, ComboBoxMeseFine.Text).Execute()
        Dim Conti As String = ""
        If Tipo = 1002 Then Conti = ", A.Pdc"
        ' RadioButton2 picks the reclassification column as in StampaConfrontoDirezionale_Commesse.
        Dim Ricl As String = "B.RiclAgg"
        If RadioButton2.Checked Then Ricl = "B.Riclassifica_GS_C"
        QryElenco = "SELECT C.Ordine, C.Liv0, T.Descri, '' AS DescriLivo, '' AS DescriLiv, SUM(Imp1) AS Imp1, SUM(Imp2) AS Imp2, SUM(Imp1) - SUM(Imp2) AS Delta" &
            If(Tipo = 1002, ", A.Pdc, MAX(B.Descri) AS DescConto", "") & " FROM " & SituazioniDirezionale(ComboData1.Text, ComboData2.Text) &
            " JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto" &
            " JOIN BCO_ZAggregaCosti_Commesse AS C ON " & Ricl & " = C.Liv1 AND A.Job = C.Liv2" &
            " JOIN BCO_ZAggregaCosti_Commesse AS T ON C.Ordine = T.Ordine AND C.Liv2 = T.Liv2 AND T.Scratch = 1" &
            " WHERE A.Azienda = @Azienda GROUP BY C.Ordine, C.Liv0, T.Descri" & Conti & " ORDER BY C.Ordine" & Conti
        StampaReport_DPZ(Tipo)
    End Sub

    Private Sub Button33_Click(sender As Object, e As EventArgs) Handles Button33.Click
        StampaConfrontoPerCommessa(1001)
    End Sub

    Private Sub Button37_Click(sender As Object, e As EventArgs) Handles Button37.Click
        StampaConfrontoPerCommessa(1002)
    End Sub

End Class
