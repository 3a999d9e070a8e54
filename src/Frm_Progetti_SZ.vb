Public Class Frm_Progetti_SZ

End Class
