Imports ADODB

Public Class frm_Pagamenti

    Private Sub frm_Pagamenti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The letter is printed on the paper of the company in ComboBox1 (AA_Aziende_Lettere), so
        ' only companies with a letterhead are offered.
        rs.Open("Select A.Codice, A.Descrizione from AA_Aziende as A inner join AA_Aziende_Lettere as L on A.Codice = L.Codice order By A.Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Class
