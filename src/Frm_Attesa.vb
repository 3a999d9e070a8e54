Public Class Frm_Attesa

    ' Shown while a long job runs; the job writes its progress in Label1.

End Class
