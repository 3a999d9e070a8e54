Public Class FrmAcconti

    Private Sub FrmAcconti_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Filled each time the window appears: a dialog that is only hidden is shown again.
        ' The advance payments of the cash flow.
        If Visible Then DataGridView1.DataSource = CreaDataTable("Select * from XX_PartiteAcconti")
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub FrmAcconti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' FrmMDI sets the flag before Show and allows one open window; closing clears it.
        frm_Acconti_attivo = False
    End Sub

End Class
