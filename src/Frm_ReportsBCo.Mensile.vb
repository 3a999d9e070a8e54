Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' The reports below print the query left in QryElenco. It is built here on the archives
    ' (BCO_ArchivioBudget for a 01/01 date, BCO_ArchivioBudgetDinamico otherwise, as
    ' StampaConfrontoDirezionale_Commesse does) and on the reclassification BCO_ZRiclassifica_PDC_DB
    ' (RiclAgg 'ZZ' left out), with the columns each procedure reads. The values go in as session
    ' variables: @Azienda, @Data1, @Data2, @Commessa.

    Private Function Archivio(ByVal Data As String) As String
        If Data.StartsWith("01/01") Then Return "BCO_ArchivioBudget"
        Return "BCO_ArchivioBudgetDinamico"
    End Function

    Private Sub Variabili(ByVal Data1 As String, ByVal Data2 As String)
        Comando("Set @Azienda = ?, @Data1 = CONVERT(VARCHAR, ?, 103), @Data2 = CONVERT(VARCHAR, ?, 103), @Commessa = ?", ComboBox1.Text.Substring(0, 2), Data1, Data2, ComboBox2.Text).Execute()
    End Sub

    ' GEN … DIC: the amounts of each month of competence.
    Private Function Mesi() As String
        Dim Nomi() As String = Split("GEN FEB MAR APR MAG GIU LUG AGO SET OTT NOV DIC")
        For i As Integer = 1 To 12
            Mesi &= ", Sum(Case when A.MeseComp = " & i & " then A.ImportoBudget else 0 End) as [" & Nomi(i - 1) & "]"
        Next
    End Function

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' IV direttiva CEE: the two situations of "Confronto situazioni" side by side (CEE1, CEE2).
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboData1.Text, ComboData2.Text)
        QryElenco = "Select B.Riclassifica, B.RiclAgg as DescriLiv, A.Pdc as Cod, B.Descri as Descri_1, Sum(A.CEE1) as CEE1, Sum(A.CEE2) as CEE2 " &
            "from (Select Azienda, Pdc, ImportoBudget as CEE1, 0 as CEE2 from " & Archivio(ComboData1.Text) & " where CONVERT(VARCHAR, DataArchiviazione, 103) = @Data1 " &
            "Union All Select Azienda, Pdc, 0, ImportoBudget from " & Archivio(ComboData2.Text) & " where CONVERT(VARCHAR, DataArchiviazione, 103) = @Data2) as A " &
            "Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto where A.Azienda = @Azienda and B.RiclAgg <> 'ZZ' " &
            "Group By B.Riclassifica, B.RiclAgg, A.Pdc, B.Descri Order By B.Riclassifica, A.Pdc"
        StampaConfrontoBilanciCEE()
    End Sub

    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        ' The reference date is the first date of "Confronto situazioni" (Label13).
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboData1.Text, "")
        QryElenco = "Select B.Riclassifica, B.RiclAgg as DescriLiv, A.Pdc as Cod, B.Descri as Descri_1" & Mesi() & " from " & Archivio(ComboData1.Text) & " as A " &
            "Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto " &
            "where A.Azienda = @Azienda and CONVERT(VARCHAR, A.DataArchiviazione, 103) = @Data1 and B.RiclAgg <> 'ZZ' " &
            "Group By B.Riclassifica, B.RiclAgg, A.Pdc, B.Descri Order By B.Riclassifica, A.Pdc"
        StampaMensilizzatoBilanciCEE()
    End Sub

    ''' <summary>
    ''' StampaActualForecastMensilizzato on the archive of "Data riferimento", job of "Commessa"
    ''' (all when empty): Commessa, Liv0, DescriLivo, DescriLiv, Pdc, the twelve months (fields
    ''' 5-16), Description, Descri. Groups (Liv0, DescriLivo) come from BCO_ZAggregaCosti.
    ''' </summary>
    Private Sub Mensilizzato(ByVal Tipo As Integer, ByVal PerCommessa As Boolean)
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboDataTrim.Text, "")
        Dim Commessa As String = If(PerCommessa, "ISNULL(A.Commessa, '')", "''")
        QryElenco = "Select " & Commessa & " as Commessa, ISNULL(D.Liv0, '') as Liv0, ISNULL(D.DescriLivo, '') as DescriLivo, B.RiclAgg as DescriLiv, A.Pdc" & Mesi() &
            ", ISNULL(C.Description, '') as Description, B.Descri from " & Archivio(ComboDataTrim.Text) & " as A " &
            "Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto Left Join BCO_ZAggregaCosti as D on B.Riclassifica = D.Liv2 " &
            "Left Join " & NDataBase & ".dbo.MA_ChartOfAccounts as C on A.Pdc = C.Account " &
            "where A.Azienda = @Azienda and CONVERT(VARCHAR, A.DataArchiviazione, 103) = @Data1 and B.RiclAgg <> 'ZZ' and (@Commessa = '' or A.Commessa = @Commessa) " &
            "Group By " & If(PerCommessa, "A.Commessa, ", "") & "D.Liv0, D.DescriLivo, B.RiclAgg, A.Pdc, C.Description, B.Descri Order By 1, 2, B.Descri, A.Pdc"
        StampaActualForecastMensilizzato(Tipo)
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mensilizzato(1, True)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mensilizzato(2, False)
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Mensilizzato(21, True)
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Mensilizzato(22, True)
    End Sub

    ''' <summary>
    ''' StampaActualTrimestrale: Commessa, Liv0, DescriLivo, DescriLiv, Pdc, then the forecast of
    ''' "Data riferimento" (fields 5-8) and the budget of its year (9-12), each summed to 31/03,
    ''' 30/06, 30/09 and 31/12, and Description.
    ''' </summary>
    Private Sub Trimestrale(ByVal Tipo As Integer, ByVal PerCommessa As Boolean)
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboDataTrim.Text, "01/01/" & ComboDataTrim.Text.Substring(6, 4))
        Dim Commessa As String = If(PerCommessa, "ISNULL(A.Commessa, '')", "''")
        Dim Trimestri As String = ""
        For Each Colonna As String In {"Act", "Bdg"}
            For i As Integer = 1 To 4
                Trimestri &= ", Sum(Case when A.MeseComp <= " & i * 3 & " then A." & Colonna & " else 0 End) as " & Colonna & i
            Next
        Next
        QryElenco = "Select " & Commessa & " as Commessa, ISNULL(D.Liv0, '') as Liv0, ISNULL(D.DescriLivo, '') as DescriLivo, B.RiclAgg as DescriLiv, A.Pdc" & Trimestri &
            ", ISNULL(C.Description, '') as Description " &
            "from (Select Azienda, Commessa, Pdc, MeseComp, ImportoBudget as Act, 0 as Bdg from " & Archivio(ComboDataTrim.Text) & " where CONVERT(VARCHAR, DataArchiviazione, 103) = @Data1 " &
            "Union All Select Azienda, Commessa, Pdc, MeseComp, 0, ImportoBudget from BCO_ArchivioBudget where CONVERT(VARCHAR, DataArchiviazione, 103) = @Data2) as A " &
            "Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto Left Join BCO_ZAggregaCosti as D on B.Riclassifica = D.Liv2 " &
            "Left Join " & NDataBase & ".dbo.MA_ChartOfAccounts as C on A.Pdc = C.Account " &
            "where A.Azienda = @Azienda and B.RiclAgg <> 'ZZ' and (@Commessa = '' or A.Commessa = @Commessa) " &
            "Group By " & If(PerCommessa, "A.Commessa, ", "") & "D.Liv0, D.DescriLivo, B.RiclAgg, A.Pdc, C.Description Order By 1, 2, A.Pdc"
        StampaActualTrimestrale(Tipo)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Trimestrale(1, True)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Trimestrale(2, False)
    End Sub

    ''' <summary>
    ''' The table of "Test Riepilogo commesse (grafico)" (Frm_Grafici): the archive of "Data
    ''' riferimento" for its year, one column per job manager (MA_Jobs.ContactPerson), rows Liv0,
    ''' DescriLiv, DescriLivo, Descri.
    ''' </summary>
    Private Sub Button38_Click(sender As Object, e As EventArgs) Handles Button38.Click
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboDataTrim.Text, "")
        Dim Da As String = " from BCO_ArchivioBudgetDinamico as A Left Join " & NDataBase & ".dbo.MA_Jobs as J on A.Commessa = J.Job " &
            "Left Join BCO_ZRiclassifica_PDC_DB as B on A.Azienda = B.ID_Az and A.Pdc = B.Conto Left Join BCO_ZAggregaCosti as D on B.Riclassifica = D.Liv2 " &
            "where A.Azienda = @Azienda and CONVERT(VARCHAR, A.DataArchiviazione, 103) = @Data1 and A.AnnoComp = RIGHT(@Data1, 4) and B.RiclAgg <> 'ZZ' and J.ContactPerson <> '' "
        Dim Responsabili As DataTable = CreaDataTable("Select J.ContactPerson" & Da & "Group By J.ContactPerson Order By J.ContactPerson")
        Dim Colonne As String = ""
        Dim Imposta As String = ""
        Dim Nomi As New List(Of Object)
        For i As Integer = 1 To Responsabili.Rows.Count
            Colonne &= ", Sum(Case when J.ContactPerson = @C" & i & " then A.ImportoBudget else 0 End) as C" & i
            Imposta &= If(i = 1, "Set ", ", ") & "@C" & i & " = ?"
            Nomi.Add(Responsabili.Rows(i - 1)(0))
        Next
        If Imposta <> "" Then Comando(Imposta, Nomi.ToArray()).Execute()
        Dim Dt As DataTable = CreaDataTable("Select ISNULL(D.Liv0, '') as Liv0, B.RiclAgg as DescriLiv, ISNULL(D.DescriLivo, '') as DescriLivo, B.Descri" & Colonne & Da &
            "Group By D.Liv0, B.RiclAgg, D.DescriLivo, B.Descri Order By 1, 4")
        For i As Integer = 1 To Responsabili.Rows.Count
            Dt.Columns(3 + i).ColumnName = Responsabili.Rows(i - 1)(0).ToString
        Next
        StampaRiepilogoCommesse(Dt)
    End Sub

End Class
