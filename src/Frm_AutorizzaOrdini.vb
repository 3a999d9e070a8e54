Imports ADODB

Public Class Frm_AutorizzaOrdini

    Private Sub Frm_AutorizzaOrdini_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The reports take the first two characters of ComboBox1 as the company code (AA_Aziende.Codice).
        rs.Open("Select Codice, Descrizione from AA_Aziende where Attiva = 1 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Class
