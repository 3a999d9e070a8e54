Public Class AssociaConti

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub AssociaConti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' FrmMDI sets the flag before Show and allows one open window; closing clears it.
        frm_AssociaConti_attivo = False
    End Sub

End Class
