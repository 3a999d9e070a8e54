Public Class Frm_CreditiPFN

    Private Sub Frm_CreditiPFN_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Filled each time the window appears: a dialog that is only hidden is shown again.
        ' Frm_ReportsBCo (Button21) puts the query in QryElenco before opening this window.
        If Visible Then DataGridView1.DataSource = CreaDataTable(QryElenco)
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
