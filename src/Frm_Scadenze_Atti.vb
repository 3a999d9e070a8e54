Public Class Frm_Scadenze_Atti

    Private Sub Frm_Scadenze_Atti_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Filled each time the window appears: a dialog that is only hidden is shown again.
        ' The deadlines that Frm_ControlloScadenze_US checks and mails to the offices.
        If Visible Then DataGridView1.DataSource = CreaDataTable("Select * from SC_Scadenze order by Scadenza")
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
