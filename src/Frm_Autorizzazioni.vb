''' <summary>
''' Declares the class with an empty body: it adds no members or handlers.
''' </summary>
Public Class Frm_Autorizzazioni

End Class
