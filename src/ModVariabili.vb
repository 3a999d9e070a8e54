''' <summary>
''' Variabili globali del programma (connessione, elenco corrente, parametri dell'INI, utente,
''' stampe) e le routine di servizio di avvio.
''' </summary>
Module ModVariabili

    ' Database
    Public Db As ADODB.Connection
    Public RSElenco As New ADODB.Recordset
    Public QryElenco As String = ""
    Public NDataBase As String = ""
    Public NomeDataBase As String = ""
    Public NDataBase2 As String = ""
    Public conDataTable As String = ""

    ' Elenchi
    Public VoceElenco(99) As String
    Public TipoElenco As Integer
    Public tipoColonnaListView() As Integer = {}

    ' Stampe
    Public TipoStampa As Integer
    Public TitoloStampa As String = ""
    Public Titolo1 As String = ""
    Public Titolo2 As String = ""
    Public SuffissoTabelle As String = ""
    Public Gruppo As String = ""
    Public GruppoX As String = ""
    Public TipoCC As Integer
    Public CME As Boolean
    Public UltimoPDF As String = ""
    Public UltimoMeseAct As Integer
    Public ColonneCF As Integer
    Public CartaAzienda As String = ""
    Public PageToStamp As Integer
    Public DocDateSAL As Date
    Public Selezione As String = ""
    Public Saldo_Banche_1_1 As String = ""
    Public Abil_GH_Budget As Boolean

    ' Modi delle finestre
    Public ModoArchiviazione As Integer
    Public TipoTrasferimentoFattureAcq As Integer
    Public SoloTabelleBCO As Boolean
    Public frm_CheckScritture_attivo As Boolean
    Public frm_Acconti_attivo As Boolean
    Public frm_RegFineMese_attivo As Boolean
    Public frm_CashFlow_attivo As Boolean
    Public frm_AssociaConti_attivo As Boolean

    ' Parametri dell'INI
    Public fileini As String = Application.StartupPath & "\SyvoNor.ini"
    Public TipoDataBase As String = ""
    Public cerca_NRecords As Integer = 1000
    Public DataBaseXXX As String = ""
    Public ServerXXX As String = ""
    Public UserXXX As String = ""
    Public PasswordXXX As String = ""
    Public ServerBCO As String = ""
    Public DataBaseBCO As String = ""
    Public DriverXXX As String = ""
    Public AnnoDefault As Integer
    Public SalvaExcel As Integer
    Public StampanteEtichette As String = ""
    Public StampanteDW As String = ""
    Public coloreCampiObbligatori As Color
    Public colore As Color

    ' Utente e programma
    Public TipoUtente As Integer
    Public NomeUtente As String = ""
    Public UserPGM As String = ""
    Public PasswordPGM As String = ""
    Public Versione As String = "Rel. " & My.Application.Info.Version.ToString
    Public Sede As String = ""

    ''' <summary>
    ''' Valore di Chiave nella Sezione del file INI (sezioni e chiavi senza distinzione di
    ''' maiuscole); "nn trovato" se il file, la sezione o la chiave mancano.
    ''' </summary>
    Public Function LeggiINI(File As String, Sezione As String, Chiave As String) As String
        If Not IO.File.Exists(File) Then Return "nn trovato"
        Dim SezioneCorrente As String = ""
        For Each Riga As String In IO.File.ReadAllLines(File)
            Riga = Riga.Trim
            If Riga.StartsWith("[") And Riga.EndsWith("]") Then
                SezioneCorrente = Riga.Substring(1, Riga.Length - 2).Trim
            ElseIf String.Equals(SezioneCorrente, Sezione, StringComparison.OrdinalIgnoreCase) And Riga.Contains("=") Then
                Dim Uguale As Integer = Riga.IndexOf("=")
                If String.Equals(Riga.Substring(0, Uguale).Trim, Chiave, StringComparison.OrdinalIgnoreCase) Then
                    Return Riga.Substring(Uguale + 1).Trim.Trim(""""c)
                End If
            End If
        Next
        Return "nn trovato"
    End Function

    ''' <summary>La data di oggi (senza ora).</summary>
    Public Function Oggi() As Date
        Return Today
    End Function

    ''' <summary>
    ''' Chiede una data (gg/mm/aaaa) finché è valida; restituisce il testo dd/MM/yyyy, "" se
    ''' l'utente annulla.
    ''' </summary>
    Public Function ChiediData(Messaggio As String) As String
        Dim Risposta As String = Format(Oggi, "dd/MM/yyyy")
        Do
            Risposta = InputBox(Messaggio, "Data", Risposta)
            If Risposta = "" Then Return ""
            Dim Data As Date
            If Date.TryParseExact(Risposta.Trim, "d/M/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Data) Then
                Return Format(Data, "dd/MM/yyyy")
            End If
            MsgBox("Data non valida: scrivere gg/mm/aaaa", vbExclamation, "Data")
        Loop
    End Function

    ''' <summary>
    ''' Un'altra copia del programma è già aperta: se la sua finestra (stesso titolo) si trova,
    ''' la porta in primo piano e chiude questa copia.
    ''' </summary>
    Public Sub ActivatePrevInstance(Titolo As String)
        Dim Questo As Process = Process.GetCurrentProcess
        For Each Altro As Process In Process.GetProcessesByName(Questo.ProcessName)
            Dim Trovato As Boolean = False
            Try
                Trovato = Altro.Id <> Questo.Id AndAlso Altro.MainWindowTitle = Titolo
                If Trovato Then AppActivate(Altro.Id)
            Catch ex As Exception
            End Try
            If Trovato Then End
        Next
    End Sub

    ''' <summary>
    ''' Controllo aggiornamento del programma: legge dal server degli aggiornamenti la versione
    ''' pubblicata; se è più recente scarica il nuovo SyvoNor.exe, lo sostituisce (il vecchio
    ''' diventa FC.xxx, cancellato al prossimo avvio) e riavvia. Se il server non risponde o non
    ''' c'è una versione nuova, non fa niente.
    ''' </summary>
    Public Sub ControllaAggSyvoNor()
        Dim FileVersione As String = IO.Path.Combine(IO.Path.GetTempPath, "SyvoNor.ver")
        Dim FTP As New Utilities.FTP.FTPclient("ftp.update-server.example", LeggiINI(fileini, "ftp.update-server.example", "User"), LeggiINI(fileini, "ftp.update-server.example", "PassWord"))
        Dim Pubblicata As Version = Nothing
        Try
            If IO.File.Exists(FileVersione) Then IO.File.Delete(FileVersione)
            FTP.Download("www.update-server.example/download/update/SyvoNor.ver", FileVersione, True)
            If Not Version.TryParse(IO.File.ReadAllText(FileVersione).Trim, Pubblicata) Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        If Pubblicata <= My.Application.Info.Version Then Exit Sub
        Try
            FTP.Download("www.update-server.example/download/update/SyvoNor.exe", Application.StartupPath & "\Temp.exe", True)
            Rename(Application.StartupPath & "\SyvoNor.exe", Application.StartupPath & "\FC.xxx")
            Rename(Application.StartupPath & "\Temp.exe", Application.StartupPath & "\SyvoNor.exe")
        Catch ex As Exception
            MsgBox("Non è stato possibile aggiornare il programma.")
            Exit Sub
        End Try
        MsgBox("Programma aggiornato. Il programma viene chiuso e riavviato automaticamente. ")
        Shell(Application.StartupPath & "\SyvoNor.exe " & UserPGM & "," & PasswordPGM, AppWinStyle.MinimizedFocus)
        End
    End Sub

    ''' <summary>Rilascia un oggetto COM (Excel) e libera la memoria.</summary>
    Public Sub ReleaseObject(ByVal Oggetto As Object)
        Try
            If Oggetto IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(Oggetto) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(Oggetto)
            End If
        Catch ex As Exception
        End Try
        Oggetto = Nothing
        GC.Collect()
    End Sub

End Module
