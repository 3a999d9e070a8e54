Public Class Frm_Logo

    ' The logo FrmMDI_Load shows in the lower right corner of the main window.

End Class
