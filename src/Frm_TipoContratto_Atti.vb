''' <summary>
''' Window whose only coded behaviour is closing itself through CmdFine.
''' </summary>
Public Class Frm_TipoContratto_Atti

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
