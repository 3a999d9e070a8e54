''' <summary>
''' A form class that declares no fields, handlers or methods.
''' </summary>
Public Class Frm_Esempi

End Class
