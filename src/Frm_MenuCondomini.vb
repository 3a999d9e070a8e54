' Routes this menu's buttons to other screens: one closes the menu, one shows FrmCondomini without
' waiting, three open forms modally and close each once it returns, and one calls
' StampaVenditeImmobili.
Imports System.Windows.Forms
Public Class Frm_MenuCondomini

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        FrmCondomini.Show()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' ShowDialog blocks until that form is dismissed, so Close runs only afterwards.
        Frm_Preventivi.ShowDialog()
        Frm_Preventivi.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Frm_Versamenti.ShowDialog()
        Frm_Versamenti.Close()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Frm_ImportaExcel.ShowDialog()
        Frm_ImportaExcel.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        StampaVenditeImmobili()
    End Sub

End Class
