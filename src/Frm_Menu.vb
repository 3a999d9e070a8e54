Public Class Frm_Menu

    ' Each button opens a window that no menu of FrmMDI opens, as a child of the main window like
    ' this menu.
    Private Sub Apri(Finestra As Form)
        Finestra.MdiParent = Me.MdiParent
        Finestra.Show()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Apri(Frm_BCo)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Apri(Frm_Operativo)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Apri(Frm_CommesseIntercompany)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Apri(Frm_ControlloScadenze_US)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Apri(Frm_GHInput)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Apri(Frm_MenuCondomini)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Apri(Form1)
    End Sub

End Class
