''' <summary>
''' An empty class body that declares no fields, methods or event handlers.
''' </summary>
Public Class Frm_Progetti_SZ_New

End Class
