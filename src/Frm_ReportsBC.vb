Imports ADODB

Public Class Frm_ReportsBC

    Private Sub Frm_ReportsBC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' StampaBilancioBC (Mod_Stampa.BilancioBC.vb) takes the first two characters of ComboBox1 as the
        ' company code. BC = 1 marks the companies kept in industrial accounting (Frm_BCo.Verifiche.vb).
        rs.Open("Select Codice, Descrizione from AA_Aziende where BC = 1 and Attiva = 1 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim cmd As New Command
        Dim rs As Recordset

        ' The cost centres of the chosen company. The blank entry means all of them: the report
        ' adds "Centro di costo ..." to its title only when ComboBox2 is not empty.
        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("")
        cmd.ActiveConnection = Db
        cmd.CommandText = "Select Codice, Descrizione from BC_CentriDiCosto where Azienda = ? order By Codice"
        cmd.Parameters.Append(cmd.CreateParameter(, DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 2, ComboBox1.Text.Substring(0, 2)))
        rs = cmd.Execute()
        Do While Not rs.EOF
            ComboBox2.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Class
