Imports System.Threading

''' <summary>
''' Runs the tests as the program runs: on one thread with a message loop, since the default form
''' instances (My.Forms) belong to the thread that made them, against the program's own database.
''' A modal window that a job opens is answered by Rispondi from a Windows Forms timer.
''' </summary>
Module Ui

    Private ReadOnly Lavori As New Concurrent.BlockingCollection(Of Action)
    Private Filo As Thread

    ''' <summary>Runs the action on the UI thread and waits for it; its exception fails the test.</summary>
    Sub Esegui(ByVal azione As Action)
        SyncLock Lavori
            If Filo Is Nothing Then
                Filo = New Thread(Sub()
                                      For Each a In Lavori.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
                Filo.IsBackground = True
                Filo.SetApartmentState(ApartmentState.STA)
                Filo.Start()
            End If
        End SyncLock
        Dim Errore As Exception = Nothing
        Using Fatto As New ManualResetEventSlim
            Lavori.Add(Sub()
                           Try
                               Preparati()
                               azione()
                           Catch ex As Exception
                               Errore = ex
                           Finally
                               Fatto.Set()
                           End Try
                       End Sub)
            If Not Fatto.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI thread did not finish")
        End Using
        If Errore IsNot Nothing Then Throw New Exception(Errore.Message, Errore)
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

    ''' <summary>
    ''' From now on, the first open form whose caption or type name fits gets the answer (once),
    ''' while the job that opened it waits in its modal loop.
    ''' </summary>
    Sub Rispondi(ByVal nome As String, ByVal risposta As Action(Of Form))
        Dim T As New Windows.Forms.Timer With {.Interval = 150}
        AddHandler T.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso (f.Text = nome OrElse f.GetType().Name = nome) Then
                                       T.Stop()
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
