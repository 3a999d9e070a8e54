Public Class Frm_Fidi

    Private Sub Frm_Fidi_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Filled each time the window appears: a dialog that is only hidden is shown again.
        ' The credit lines of the cash flow.
        If Visible Then DataGridView1.DataSource = CreaDataTable("Select * from XX_Fidi")
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
