Partial Class FrmMDI
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
