Imports ADODB

Public Class Frm_SituazionePartite

    Private Sub Frm_SituazionePartite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The reports take the first two characters of ComboBox1 as the company code (AA_Aziende.Codice).
        rs.Open("Select Codice, Descrizione from AA_Aziende where Attiva = 1 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub CmdStampa_Click(sender As Object, e As EventArgs) Handles CmdStampa.Click
        ' The list reads the company (ComboBox1) and the period (DateTimePicker1/2) of this window and
        ' its rows from QryElenco.
        ListaPartiteFornitori()
    End Sub

End Class
