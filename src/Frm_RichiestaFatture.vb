Imports ADODB

Public Class Frm_RichiestaFatture

    Private Sub Frm_RichiestaFatture_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The request is printed on the paper of the company in ComboBox1 (AA_Aziende_Lettere), so
        ' only companies with a letterhead are offered.
        rs.Open("Select A.Codice, A.Descrizione from AA_Aziende as A inner join AA_Aziende_Lettere as L on A.Codice = L.Codice order By A.Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub CmdStampa_Click(sender As Object, e As EventArgs) Handles CmdStampa.Click
        ' The letter is printed on the paper of the company in ComboBox1; the invoice data come from
        ' QryElenco.
        StampaRichiestaEmissioneFattura()
    End Sub

End Class
