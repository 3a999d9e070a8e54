''' <summary>
''' A window whose only code closes it when CmdFine is clicked.
''' </summary>
Public Class Frm_Preventivi

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
