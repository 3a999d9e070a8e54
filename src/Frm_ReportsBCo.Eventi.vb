Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' Buttons whose report is joined here; the reports that print QryElenco get it from
    ' Frm_ReportsBCo.Budget.vb, .Direzionale.vb and .Mensile.vb.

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
