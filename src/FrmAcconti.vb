Public Class FrmAcconti
    Inherits Frm_Tabella

    Public Sub New()
        Text = "Gestione Acconti"
    End Sub

    ' The advance payments of the cash flow.
    Protected Overrides Function Query() As String
        Return "Select * from XX_PartiteAcconti"
    End Function

    Private Sub FrmAcconti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' FrmMDI sets the flag before Show and allows one open window; closing clears it.
        frm_Acconti_attivo = False
    End Sub

End Class
