Imports System.Threading

''' <summary>
''' Runs the tests as the program runs: on one thread with a message loop, since the default form
''' instances (My.Forms) belong to the thread that made them, against the program's own database.
''' A modal window that a job opens is answered by Rispondi from a Windows Forms timer.
''' </summary>
Module Ui

    Private Lavori As Concurrent.BlockingCollection(Of Action)

    ''' <summary>
    ''' Runs the action on the UI thread and waits for it; its exception fails the test. A test that
    ''' hangs leaves its thread behind, and the next test gets a new one.
    ''' </summary>
    Sub Esegui(ByVal azione As Action)
        Dim Coda As Concurrent.BlockingCollection(Of Action)
        SyncLock GetType(Ui)
            If Lavori Is Nothing Then
                Lavori = New Concurrent.BlockingCollection(Of Action)
                Dim Mia = Lavori
                Dim Filo As New Thread(Sub()
                                           For Each a In Mia.GetConsumingEnumerable()
                                               a()
                                           Next
                                       End Sub)
                Filo.IsBackground = True
                Filo.SetApartmentState(ApartmentState.STA)
                Filo.Start()
            End If
            Coda = Lavori
        End SyncLock
        Dim Errore As Exception = Nothing
        Dim Fatto As New ManualResetEventSlim
        Coda.Add(Sub()
                     Try
                         Preparati()
                         azione()
                     Catch ex As Exception
                         Errore = ex
                     Finally
                         ' Answers the test did not use must not answer the next test's windows.
                         For Each T In Risposte
                             T.Dispose()
                         Next
                         Risposte.Clear()
                         Riordina()
                         Fatto.Set()
                     End Try
                 End Sub)
        If Not Fatto.Wait(TimeSpan.FromMinutes(3)) Then
            Lavori = Nothing
            Throw New TimeoutException("UI thread did not finish")
        End If
        If Errore IsNot Nothing Then Throw New Exception(Errore.Message, Errore)
    End Sub

    ''' <summary>
    ''' Disposes the windows a test left behind, the default instances among them (a closed dialog
    ''' stays undisposed): Mono's finalizer cannot dispose a form, and the next test gets new ones.
    ''' </summary>
    Private Sub Riordina()
        Dim Rimaste As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        For Each Campo In GetType(WindowsApplication1.My.MyProject.MyForms).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            Dim F = TryCast(Campo.GetValue(Finestre), Form)
            If F IsNot Nothing Then Rimaste.Add(F)
        Next
        For Each F In Rimaste
            Try
                If Not F.IsDisposed Then F.Dispose()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>The program's default form instances (My.Forms) of the UI thread.</summary>
    ReadOnly Property Finestre As WindowsApplication1.My.MyProject.MyForms
        Get
            Return WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    Private Pronto As Boolean

    ''' <summary>The INI beside the tests, and the program's connection, as FrmMDI's start sets them.</summary>
    Private Sub Preparati()
        If Pronto Then Return
        ' Where the program's C:\windows\temp lands under MONO_IOMAP: below the working folder.
        IO.Directory.CreateDirectory(IO.Path.Combine(Environment.CurrentDirectory, "C:/windows/temp"))
        fileini = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Ui).Assembly.Location), "SyvoNor.ini")
        DataBaseXXX = LeggiINI(fileini, "DATABASE", "DataBase")
        ServerXXX = LeggiINI(fileini, "DATABASE", "host")
        UserXXX = LeggiINI(fileini, "DATABASE", "User")
        PasswordXXX = LeggiINI(fileini, "DATABASE", "PassWord")
        DriverXXX = LeggiINI(fileini, "DATABASE", "Driver")
        Connettidb()
        ' The user the login sets; the windows read it (StartTests log in for themselves).
        NomeUtente = "TEST"
        ' Frm_ReportsBCo's Load selects the first budget archive: an installation has one, a fresh
        ' database not (company Z0, 01/01/2000).
        Sql("Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Select 'Z0', '', '', '2000-01-01', 1, 0 from DUAL where not exists (Select * from BCO_ArchivioBudget)")
        Pronto = True
    End Sub

    ''' <summary>Runs SQL on the program's connection (rows a test writes for itself).</summary>
    Sub Sql(ByVal ParamArray testi() As String)
        For Each t In testi
            Db.Execute(t)
        Next
    End Sub

    Private ReadOnly Risposte As New List(Of Windows.Forms.Timer)

    ''' <summary>
    ''' From now on, the first open form whose caption or type name fits gets the answer (once),
    ''' while the job that opened it waits in its modal loop. Mono shows a form before its Load has
    ''' run (is_loaded), and a Load that lets events run (DoEvents) must not be answered halfway.
    ''' </summary>
    Sub Rispondi(ByVal nome As String, ByVal risposta As Action(Of Form))
        Dim T As New Windows.Forms.Timer With {.Interval = 150}
        Risposte.Add(T)
        AddHandler T.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso (f.Text = nome OrElse f.GetType().Name = nome) AndAlso CBool(GetType(Form).GetField("is_loaded", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)) Then
                                       T.Stop()
                                       Risposte.Remove(T)
                                       T.Dispose()
                                       risposta(f)
                                       Return
                                   End If
                               Next
                           End Sub
        T.Start()
    End Sub

    ''' <summary>The text of the PDF the program wrote last (UltimoPDF, below the working folder).</summary>
    Function TestoPdf(Optional ByVal percorso As String = Nothing) As String
        Dim File As String = IO.Path.Combine(Environment.CurrentDirectory, If(percorso, UltimoPDF).Replace("\", "/"))
        Dim P = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & File & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Testo As String = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return Testo
    End Function

    ''' <summary>Lets queued window messages run (what a user's waiting does).</summary>
    Sub Attendi(Optional ByVal ms As Integer = 300)
        Dim Fine = Now.AddMilliseconds(ms)
        Do While Now < Fine
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>A control and everything inside it.</summary>
    Function Controlli(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controlli(x)))
    End Function

    ''' <summary>Answers the next MsgBox Yes or No, keeping its text in testi; poi runs first.</summary>
    Sub Msg(Optional ByVal si As Boolean = True, Optional ByVal testi As List(Of String) = Nothing, Optional ByVal poi As Action = Nothing)
        Rispondi("MessageBoxForm", Sub(m)
                                       If testi IsNot Nothing Then testi.Add(CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m)))
                                       If poi IsNot Nothing Then poi()
                                       m.DialogResult = If(si, DialogResult.Yes, DialogResult.No)
                                   End Sub)
    End Sub

    ''' <summary>
    ''' Reads the rows of the next list window (columns from 1, joined by |), then picks the row that
    ''' starts with scelta (a double click) or closes the window; poi runs before that.
    ''' </summary>
    Sub Elenco(ByVal righe As List(Of String), Optional ByVal scelta As String = Nothing, Optional ByVal poi As Action = Nothing)
        Rispondi("Frmelenco", Sub(f)
                                  Dim L = DirectCast(f, Frmelenco).ListView1
                                  For Each i As ListViewItem In L.Items
                                      righe.Add(String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(x) x.Text)))
                                      If scelta IsNot Nothing AndAlso righe.Last().StartsWith(scelta) Then i.Selected = True
                                  Next
                                  If poi IsNot Nothing Then poi()
                                  If scelta IsNot Nothing Then GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(L, {EventArgs.Empty}) Else f.Close()
                              End Sub)
    End Sub

    ''' <summary>Opens Frm_BCo from Frm_Menu's button (a child of a main window), then picks the year and the company.</summary>
    Function ApriBCo(ByVal azienda As String, ByVal anno As Integer) As Frm_BCo
        Dim Mdi As New Form With {.IsMdiContainer = True}
        Mdi.Show()
        Finestre.Frm_Menu.MdiParent = Mdi
        Finestre.Frm_Menu.Show()
        Finestre.Frm_Menu.Button1.PerformClick()
        Dim F = Finestre.Frm_BCo
        F.ComboBox3.SelectedItem = anno.ToString
        For Each a As String In F.ComboBox1.Items
            If azienda <> "" AndAlso a.StartsWith(azienda) Then F.ComboBox1.SelectedItem = a
        Next
        Return F
    End Function

    ''' <summary>Closes a window that ApriBCo's way opened, the menu and the main window.</summary>
    Sub Chiudi(ByVal f As Form)
        Dim Mdi = f.MdiParent
        f.Close()
        Finestre.Frm_Menu.Close()
        If Mdi IsNot Nothing Then Mdi.Close()
    End Sub

    ''' <summary>Starts My.Forms' FrmMDI (as the program does), logged in as a TipoUtente 0 user of this code.</summary>
    Function AvviaMdi(ByVal codice As String) As FrmMDI
        Sql("Delete from AA_Utenti where Codice = '" & codice & "'",
            "Insert into AA_Utenti (Codice, Nome, Password, TipoUtente) Values ('" & codice & "', 'Amministratore', 'pw', 0)")
        Rispondi("LoginForm1", Sub(f)
                                   Dim L = DirectCast(f, LoginForm1)
                                   L.UsernameTextBox.Text = codice
                                   L.PasswordTextBox.Text = "pw"
                                   L.OK.PerformClick()
                                   ' The font check that follows the login says the font could not be downloaded.
                                   Rispondi("MessageBoxForm", Sub(m) m.Close())
                               End Sub)
        Dim Mdi = Finestre.FrmMDI
        Mdi.Show()
        Attendi()
        Return Mdi
    End Function

    ''' <summary>Frm_ReportsBCo as Frm_BCo's Reports › BCo opens it: the default instance, the company chosen.</summary>
    Function ApriReportsBCo(ByVal azienda As String) As Frm_ReportsBCo
        Dim F = Finestre.Frm_ReportsBCo
        F.Show()
        Attendi(100)
        If azienda <> "" Then F.ComboBox1.Text = azienda
        Return F
    End Function

    ''' <summary>Answers the InputBoxes captioned titolo (under Mono a form with that caption), one text each.</summary>
    Sub Titoli(ByVal titolo As String, ByVal ParamArray testi() As String)
        If testi.Length = 0 Then Return
        Rispondi(titolo, Sub(f)
                             Controlli(f).OfType(Of TextBox)().First().Text = testi(0)
                             Titoli(titolo, testi.Skip(1).ToArray())
                             Controlli(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                         End Sub)
    End Sub

    ''' <summary>The lines of a PDF's text that hold the word, blanks squeezed.</summary>
    Function RighePdf(ByVal testo As String, ByVal parola As String) As List(Of String)
        Return testo.Split({vbLf}, StringSplitOptions.None).Where(Function(r) r.Contains(parola)).Select(Function(r) System.Text.RegularExpressions.Regex.Replace(r.Trim(), "\s+", " ")).ToList()
    End Function

    ''' <summary>The rows of a query on the program's connection: fields joined by |, rows by ;.</summary>
    Function Righe(ByVal testo As String) As String
        Dim Rs As New ADODB.Recordset, L As New List(Of String)
        Rs.Open(testo, Db, 3, 1)
        Do While Not Rs.EOF
            L.Add(String.Join("|", Enumerable.Range(0, Rs.Fields.Count).Select(Function(k) CStr(If(IsDBNull(Rs.Fields(k).Value), "", Rs.Fields(k).Value)))))
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return String.Join(";", L)
    End Function

    ''' <summary>A user's click on a control that has no PerformClick (a list).</summary>
    Sub Clic(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

End Module
