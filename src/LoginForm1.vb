Public Class LoginForm1

    Private Sub LoginForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A restart after an update passes "user,password" on the command line (FrmMDI_Load,
        ' Frm_ListaVoci): the two fields are filled from it and the user only confirms.
        Dim Credenziali() As String = Split(Command(), ",")
        If UBound(Credenziali) = 1 Then
            UsernameTextBox.Text = Credenziali(0).Trim
            PasswordTextBox.Text = Credenziali(1).Trim
        End If
    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        Dim cmd As New ADODB.Command
        Dim Rs As ADODB.Recordset

        cmd.ActiveConnection = Db
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = "Select Codice, TipoUtente from AA_Utenti where Codice = ? and Password = ?"
        ' The size is at least 1 because ADO rejects a variable-length parameter of size 0.
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, UsernameTextBox.Text.Length), UsernameTextBox.Text))
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, PasswordTextBox.Text.Length), PasswordTextBox.Text))
        Rs = cmd.Execute()

        If Rs.EOF Then
            ' The dialog stays open for another try.
            Rs.Close()
            MsgBox("Codice utente o password errati.", vbExclamation, "Accesso")
            PasswordTextBox.Text = ""
            UsernameTextBox.Focus()
            Exit Sub
        End If

        NomeUtente = Rs.Fields("Codice").Value
        TipoUtente = Rs.Fields("TipoUtente").Value
        Rs.Close()
        UserPGM = NomeUtente
        PasswordPGM = PasswordTextBox.Text

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Without a user the program cannot go on.
        End
    End Sub

End Class
