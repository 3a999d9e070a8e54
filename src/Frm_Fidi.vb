Public Class Frm_Fidi
    Inherits Frm_Tabella

    Public Sub New()
        Text = "Gestione fidi"
    End Sub

    ' The credit lines of the cash flow.
    Protected Overrides Function Query() As String
        Return "Select * from XX_Fidi"
    End Function

End Class
