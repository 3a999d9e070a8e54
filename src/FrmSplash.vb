Public Class FrmSplash

    ' FrmMDI_Load shows it for about two seconds while the program starts.

End Class
