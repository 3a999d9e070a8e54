Public Class Frm_CreditiPFN
    Inherits Frm_Tabella

    Public Sub New()
        Text = "Dettaglio crediti finanziari PFN"
    End Sub

    ' Frm_ReportsBCo (Button21) puts the query in QryElenco before opening this window.
    Protected Overrides Function Query() As String
        Return QryElenco
    End Function

End Class
