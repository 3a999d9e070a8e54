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
    ''' while the job that opened it waits in its modal loop.
    ''' </summary>
    Sub Rispondi(ByVal nome As String, ByVal risposta As Action(Of Form))
        Dim T As New Windows.Forms.Timer With {.Interval = 150}
        Risposte.Add(T)
        AddHandler T.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso (f.Text = nome OrElse f.GetType().Name = nome) Then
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

End Module
