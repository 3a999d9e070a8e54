''' <summary>
''' Clicking Button14 shows the default Frm_Progetti_SZ instance modelessly, leaving this menu open.
''' </summary>
Public Class Frm_Menu_SZ
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Frm_Progetti_SZ.Show()
    End Sub
End Class
