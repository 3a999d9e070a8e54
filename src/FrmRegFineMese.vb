Public Class FrmRegFineMese
    Inherits Frm_Tabella

    Public Sub New()
        Text = "Gestione registrazioni previsionali di fine mese"
    End Sub

    ' The month-end forecast entries of the cash flow.
    Protected Overrides Function Query() As String
        Return "Select * from XX_RegFineMese"
    End Function

    Private Sub FrmRegFineMese_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' FrmMDI sets the flag before Show and allows one open window; closing clears it.
        frm_RegFineMese_attivo = False
    End Sub

End Class
