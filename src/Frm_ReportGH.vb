Imports ADODB

Public Class Frm_ReportGH

    Private Sub Frm_ReportGH_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The reports take the first two characters of ComboBox1 as the company code (AA_Aziende.Codice).
        rs.Open("Select Codice, Descrizione from AA_Aziende where Attiva = 1 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()

        ' Years as in Frm_ReportsBCo: 2010-2040, the current one selected.
        For i As Integer = 2010 To 2040
            ComboBox2.Items.Add(i)
        Next
        ComboBox2.SelectedIndex = Year(Now) - 2010
    End Sub

    Private Sub CmdStampa_Click(sender As Object, e As EventArgs) Handles CmdStampa.Click
        ' The list reads the company (ComboBox1) and the year (ComboBox2) of this window and its rows
        ' from QryElenco.
        StampaOrdiniGHAD()
    End Sub

End Class
