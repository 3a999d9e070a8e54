''' <summary>The start: FrmMDI's Load, the login and the user's menu.</summary>
Public Class StartTests

    Private Shared Sub Utenti()
        Sql("Delete from AA_Utenti where Codice in ('TUTENTE', 'SZ', 'TLIMITATO')",
            "Insert into AA_Utenti (Codice, Nome, Password, TipoUtente) Values ('TUTENTE', 'Utente di prova', 'pw1', 1)",
            "Insert into AA_Utenti (Codice, Nome, Password, TipoUtente) Values ('SZ', 'Utente SZ', 'pw2', 1)",
            "Insert into AA_Utenti (Codice, Nome, Password, TipoUtente) Values ('TLIMITATO', 'Utente limitato', 'pw3', 2)")
    End Sub

    ''' <summary>Starts FrmMDI and logs in as the user, answering the login and the messages.</summary>
    Private Shared Function Avvia(ByVal codice As String, ByVal password As String, Optional ByVal primaPassword As String = Nothing) As FrmMDI
        If primaPassword IsNot Nothing Then
            ' A wrong password first: the dialog says so and stays open for the right one.
            Rispondi("LoginForm1", Sub(f) Accedi(f, codice, primaPassword, False))
            Rispondi("MessageBoxForm", Sub(m)
                                           m.Close()
                                           Rispondi("LoginForm1", Sub(f) Accedi(f, codice, password))
                                       End Sub)
        Else
            Rispondi("LoginForm1", Sub(f) Accedi(f, codice, password))
        End If
        Dim Mdi As New FrmMDI
        Mdi.Show()
        Attendi()
        Return Mdi
    End Function

    Private Shared Sub Accedi(ByVal f As Form, ByVal codice As String, ByVal password As String, Optional ByVal giusta As Boolean = True)
        Dim L = DirectCast(f, LoginForm1)
        L.UsernameTextBox.Text = codice
        L.PasswordTextBox.Text = password
        ' The font check that follows the login tells that the font could not be downloaded.
        If giusta Then Rispondi("MessageBoxForm", Sub(m) m.Close())
        L.OK.PerformClick()
    End Sub

    <Fact>
    Public Sub OrdinaryUserGetsTheMenuWithoutRestrictedItems()
        Esegui(Sub()
                   Utenti()
                   Dim Mdi = Avvia("TUTENTE", "pw1")
                   Try
                       Assert.Equal("TUTENTE", NomeUtente)
                       Assert.Equal(1, TipoUtente)
                       Assert.True(Mdi.Enabled)
                       Assert.Same(Mdi, Finestre.Frm_Menu.MdiParent)
                       Assert.True(Finestre.Frm_Menu.Visible)
                       Assert.False(Mdi.MenuItem13.Available)
                       Assert.False(Mdi.MenuItem19.Available)
                       Assert.Equal(Versione, Mdi.StatusBar1.Panels.Item(1).Text)
                       ' The main window keeps at least its designer's client area (it shrank to its content under Mono),
                       ' and the splash is gone after the start.
                       Assert.True(Mdi.ClientSize.Width >= 1329 And Mdi.ClientSize.Height >= 610, Mdi.ClientSize.ToString())
                       Assert.DoesNotContain(Mdi.MdiChildren, Function(f) TypeOf f Is FrmSplash)
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub UserSZGetsTheSZMenu()
        Esegui(Sub()
                   Utenti()
                   Dim Mdi = Avvia("SZ", "pw2")
                   Try
                       Assert.Same(Mdi, Finestre.Frm_Menu_SZ.MdiParent)
                       Assert.True(Finestre.Frm_Menu_SZ.Visible)
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RestrictedUserLosesTheToolbarButtonAfterAWrongPassword()
        Esegui(Sub()
                   Utenti()
                   Dim Mdi = Avvia("TLIMITATO", "pw3", "sbagliata")
                   Try
                       Assert.Equal(2, TipoUtente)
                       Assert.False(Mdi.ToolBar1.Buttons.Item(1).Visible)
                       Assert.False(Mdi.MenuItem50.Available)
                       Assert.True(Finestre.Frm_Menu.Visible)
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

End Class
