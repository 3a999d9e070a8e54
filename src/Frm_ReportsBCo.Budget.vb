Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' The buttons that print StampaBudget(Tipo). It reads, in Liv0 order, Liv0, DescriLivo (the
    ' group heading, "RICAVI", "COSTI VARIABILI" …), DescriLiv, then a code and Descri (five
    ' columns), for Tipo 6 Conto and DescrConto, then the amounts by position. Here one row per
    ' account of the company: groups from BCO_ZAggregaCosti, DescriLiv = RiclAgg ('ZZ' left out),
    ' Riclassifica as the code, the account's Descri of BCO_ZRiclassifica_PDC_DB, as the other
    ' reports of this window. Situation k is the archive dated Situazioni(k) (Archivio: 01/01 budget),
    ' summed in column Ik; the values go in as session variables.
    Private Sub StampaBudgetSu(ByVal Tipo As Integer, ByVal Importi As String, ByVal ParamArray Situazioni() As String)
        If ControllaAzienda() = False Then Exit Sub

        Dim Sit As String = ""
        Dim Imposta As String = "Set @Azienda = ?, @Mese = ?, @Commessa = ?"
        For k As Integer = 1 To Situazioni.Length
            Imposta &= ", @Data" & k & " = CONVERT(VARCHAR, ?, 103)"
            Sit &= If(k > 1, " Union All ", "") & "Select Azienda, Commessa, Pdc"
            For j As Integer = 1 To Situazioni.Length
                Sit &= If(j = k, ", ImportoBudget", ", 0") & " as I" & j
            Next
            ' The comparisons of situations (Tipo 5 and 6) are up to the end month the heading shows.
            Sit &= " from " & Archivio(Situazioni(k - 1)) & " where CONVERT(VARCHAR, DataArchiviazione, 103) = @Data" & k & If(Tipo = 5 Or Tipo = 6, " and MeseComp <= @Mese", "")
        Next
        Dim Valori As New List(Of Object) From {ComboBox1.Text.Substring(0, 2), ComboBoxMeseFine.Text, ComboBox2.Text}
        Valori.AddRange(Situazioni)
        Comando(Imposta, Valori.ToArray()).Execute()

        ' Tipo 6 (detail) is of the job chosen in ComboBox2 (all when empty) and adds the account
        ' with its description in the company's ERP.
        QryElenco = "SELECT ISNULL(D.Liv0, '') AS Liv0, ISNULL(D.DescriLivo, '') AS DescriLivo, B.RiclAgg AS DescriLiv, B.Riclassifica, MAX(B.Descri) AS Descri" &
            If(Tipo = 6, ", A.Pdc AS Conto, MAX(C.Description) AS DescrConto", "") & ", " & Importi & " FROM (" & Sit & ") AS A" &
            " JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto LEFT JOIN BCO_ZAggregaCosti AS D ON B.Riclassifica = D.Liv2" &
            If(Tipo = 6, " LEFT JOIN " & NDataBase & ".dbo.MA_ChartOfAccounts AS C ON A.Pdc = C.Account", "") &
            " WHERE A.Azienda = @Azienda AND B.RiclAgg <> 'ZZ'" & If(Tipo = 6, " AND (@Commessa = '' OR A.Commessa = @Commessa)", "") &
            " GROUP BY D.Liv0, D.DescriLivo, B.RiclAgg, B.Riclassifica, A.Pdc ORDER BY D.Liv0, B.Riclassifica, A.Pdc"
        StampaBudget(Tipo)
    End Sub

    ' The delta of "A VS B" is A - B: the report gives it as a share of B.
    Private Const ImportiConfronto As String = "SUM(I1) AS Imp1, SUM(I2) AS Imp2, SUM(I1) - SUM(I2) AS Delta"

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' "BUDGET <year>": the budget of the year in ComboAnnoBudget.
        StampaBudgetSu(1, "SUM(I1) AS Budget", "01/01/" & ComboAnnoBudget.Text)
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ' "BUDGET <year> VS <date>": that budget against the situation of "Data riferimento".
        StampaBudgetSu(3, ImportiConfronto, "01/01/" & ComboAnnoBudget.Text, ComboDataTrim.Text)
    End Sub

    Private Sub CmdStampaConfronto_Click(sender As Object, e As EventArgs) Handles CmdStampaConfronto.Click
        StampaBudgetSu(5, ImportiConfronto, ComboData1.Text, ComboData2.Text)
    End Sub

    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click
        StampaBudgetSu(6, ImportiConfronto, ComboData1.Text, ComboData2.Text)
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' The 1st, 2nd and 3rd dates, the budget of the 1st date's year and the previous year
        ' (its 31/12 actual), each followed by its delta on the 1st date and that delta in % (the
        ' report prints the % of totals as 100 when the 1st date is 0).
        Dim Anno As Integer = Val(Mid(ComboData1.Text, 7, 4))
        Dim Importi As String = "SUM(I1) AS Imp1"
        For Each j As Integer In {2, 3, 4, 5}
            Importi &= ", SUM(I" & j & ") AS Imp" & j & ", SUM(I" & j & ") - SUM(I1) AS Delta" & j &
                ", CASE WHEN SUM(I1) = 0 THEN 100 ELSE (SUM(I" & j & ") - SUM(I1)) / SUM(I1) * 100 END AS Perc" & j
        Next
        StampaBudgetSu(13, Importi, ComboData1.Text, ComboData2.Text, ComboData3.Text, "01/01/" & Anno, "31/12/" & (Anno - 1))
    End Sub

End Class
