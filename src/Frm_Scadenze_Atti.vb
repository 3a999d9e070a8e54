Public Class Frm_Scadenze_Atti
    Inherits Frm_Tabella

    Public Sub New()
        Text = "Gestione scadenze"
    End Sub

    ' The deadlines that Frm_ControlloScadenze_US checks and mails to the offices.
    Protected Overrides Function Query() As String
        Return "Select * from SC_Scadenze order by Scadenza"
    End Function

End Class
