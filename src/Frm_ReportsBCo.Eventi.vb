Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' Buttons whose report is joined here. The other buttons stay without handler: their
    ' reports (StampaBudget, StampaConfrontoDirezionale, StampaReport_DPZ, StampaConfrontoBilanciCEE,
    ' StampaMensilizzatoBilanciCEE, StampaActualForecastMensilizzato, StampaActualTrimestrale,
    ' StampaBudgetVSforecast, StampaConsolidato, StampaRiepilogoCommesse) print the query left in
    ' QryElenco, and nothing in the program gives that query.

    Private Sub Button34_Click(sender As Object, e As EventArgs) Handles Button34.Click
        ' Builds its own queries from ComboData1/2, the months and RadioButton2.
        StampaConfrontoDirezionale_Commesse()
    End Sub

    Private Sub Button39_Click(sender As Object, e As EventArgs) Handles Button39.Click
        ' The charts read the company and the reference date of this window.
        Frm_Grafici.ShowDialog()
    End Sub

    Private Sub Button45_Click(sender As Object, e As EventArgs) Handles Button45.Click
        Clipboard.SetText(QryElenco)
    End Sub

End Class
