''' <summary>
''' Runs a daily check of contract expiries and mails each responsible office one list of the
''' notices due. Load compares the stored last run date with today. When that date is earlier, it
''' shows a progress dialog on a second thread and raises a lock flag. It then fills the SC_Mail
''' work table from four queries on SC_Scadenze, marking each contract as notified, and walks
''' SC_Mail grouped by office to build and send one mail body per office. All database work shares
''' one transaction, which also stores today as the last run before committing.
''' </summary>
Public Class Frm_ControlloScadenze_US

    Dim LoadingThread As Threading.Thread

    Private Sub Frm_ControlloScadenze_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lets pending window messages run before the long, blocking work below starts on the UI
        ' thread.
        Application.DoEvents()

        ' Reused for every query on SC_Scadenze and the lock table. Rs_mail is opened once per
        ' office to look up its addresses.
        Dim Rs_ControlloScadenze As New ADODB.Recordset
        Dim Rs_mail As New ADODB.Recordset


        ' Set only when the last stored run is earlier than today. It decides whether any notices
        ' are computed or mailed.
        Dim Lock As Boolean = False
        Dim StrOggetto As String = ""
        Dim objMsg1 As New Net.Mail.MailMessage
        ' The mail server of this machine (WA1_SMTP_HOST, WA1_SMTP_PORT; default 127.0.0.1:25), reached
        ' without TLS, as the Chilkat stand-in reaches it.
        Dim objSmtp As New System.Net.Mail.SmtpClient(If(Environment.GetEnvironmentVariable("WA1_SMTP_HOST"), "127.0.0.1"), CInt(If(Environment.GetEnvironmentVariable("WA1_SMTP_PORT"), "25")))
        ' The SC_Mail rows, notice flags, lock flag and last run date all commit together at
        ' CommitTrans. Mails are sent before that commit.
        Db.BeginTrans()

        Dim RsAppo As New ADODB.Recordset
        RsAppo.Open("Select UltimaEsecuzione, convert(varchar, getdate(), 103) as DataSistema from SC_UltimoControlloScadenze where Id = 1", Db)
        ' DataSistema is today's date as dd/mm/yyyy (style 103), read with that pattern whatever the
        ' culture. The job runs only when the last stored run is earlier.
        If RsAppo.Fields("UltimaEsecuzione").Value < Date.ParseExact(RsAppo.Fields("DataSistema").Value, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) Then
            Lock = True
        End If
        RsAppo.Close()

        If Lock = True Then
            ' The form is shown before the work starts. The loading dialog gets its own thread
            ' because ShowDialog blocks the thread that calls it.
            Me.Show()
            LoadingThread = New Threading.Thread(AddressOf ShowLoading)
            LoadingThread.Start()
            Application.DoEvents()

            ' SC_Mail holds only this run's pending notices, so it is emptied before the four
            ' queries below refill it.
            Db.Execute("Truncate Table SC_Mail")
            ' Field 1 of the lock row is set to 1 for the duration of the job and set back to 0
            ' after the mails are sent.
            Rs_ControlloScadenze.Open("Select * from SC_LockControlloScadenze where Id = 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Rs_ControlloScadenze.Fields(1).Value = 1
            Rs_ControlloScadenze.Update()
            Rs_ControlloScadenze.Close()

            Application.DoEvents()

            'Primo Avviso
            StrOggetto = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso1 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 60 and Year(Scadenza) > 1900 and Scadenza > GETDATE()"
            Rs_ControlloScadenze.Open(StrOggetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs_ControlloScadenze.EOF
                ' Queues the contract code, the office (single quotes doubled for SQL), and the
                ' notice kind 1. The flag set next means the contract is queued for this notice
                ' only once.
                Db.Execute("Insert INTO SC_Mail Values(" & Rs_ControlloScadenze.Fields("Codice").Value & ", '" & Replace("" & Rs_ControlloScadenze.Fields("UfficioCompetente").Value, "'", "''") & "', 1)")
                Rs_ControlloScadenze.Fields("Avviso1").Value = 1
                Rs_ControlloScadenze.Update()
                Rs_ControlloScadenze.MoveNext()
            Loop
            Rs_ControlloScadenze.Close()

            'Secondo avviso
            StrOggetto = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso2 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 30 and Year(Scadenza) > 1900 and Scadenza > GETDATE() "
            Rs_ControlloScadenze.Open(StrOggetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs_ControlloScadenze.EOF
                Db.Execute("Insert INTO SC_Mail Values(" & Rs_ControlloScadenze.Fields("Codice").Value & ", '" & Replace("" & Rs_ControlloScadenze.Fields("UfficioCompetente").Value, "'", "''") & "', 2)")
                Rs_ControlloScadenze.Fields("Avviso2").Value = 1
                Rs_ControlloScadenze.Update()
                Rs_ControlloScadenze.MoveNext()
            Loop
            Rs_ControlloScadenze.Close()

            'Terzo avviso
            StrOggetto = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso3 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 10 and Year(Scadenza) > 1900 and Scadenza > GETDATE() "
            Rs_ControlloScadenze.Open(StrOggetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs_ControlloScadenze.EOF
                Db.Execute("Insert INTO SC_Mail Values(" & Rs_ControlloScadenze.Fields("Codice").Value & ", '" & Replace("" & Rs_ControlloScadenze.Fields("UfficioCompetente").Value, "'", "''") & "', 3)")
                Rs_ControlloScadenze.Fields("Avviso3").Value = 1
                Rs_ControlloScadenze.Update()
                Rs_ControlloScadenze.MoveNext()
            Loop
            Rs_ControlloScadenze.Close()

            'Contratto scaduto
            StrOggetto = "Select * from SC_Scadenze where Rinnovato = 0 and ContrattoChiuso = 0 and DateDiff(day, Scadenza - GG_Preavviso, GETDATE()) > 10 and (DateDiff(day,DtaUltimoInvioMail, GETDATE()) >= 10 or DtaUltimoInvioMail is Null) and Year(Scadenza) > 1900 and Rinnovato = 0"
            Rs_ControlloScadenze.Open(StrOggetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs_ControlloScadenze.EOF
                Db.Execute("Insert INTO SC_Mail Values(" & Rs_ControlloScadenze.Fields("Codice").Value & ", '" & Replace("" & Rs_ControlloScadenze.Fields("UfficioCompetente").Value, "'", "''") & "', 99)")
                ' Stamping the send time is what holds back the next expiry notice for at least 10
                ' days.
                Rs_ControlloScadenze.Fields("DtaUltimoInvioMail").Value = Now()
                Rs_ControlloScadenze.Update()
                Rs_ControlloScadenze.MoveNext()
            Loop
            Rs_ControlloScadenze.Close()


            Dim Primo As Boolean = True
            Dim Ufficio As String = ""
            ' Collects the body for the office currently being read. It is cleared after each
            ' send.
            Dim StrMailOrdine As String = ""

            ' Ordering by office, then by notice kind, keeps each office's rows together. A change
            ' of office therefore marks the end of one mail.
            StrOggetto = "Select SC_Scadenze.*, SC_Mail.Avviso from SC_Mail Left Join SC_Scadenze on SC_Mail.Codice = SC_Scadenze.Codice " _
            & "Order By SC_Mail.UfficioCompetente, SC_Mail.Avviso"

            Rs_ControlloScadenze.Open(StrOggetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not Rs_ControlloScadenze.EOF

                ' When the office changes after the first row, the accumulated body belongs to the
                ' previous office, held in Ufficio, and is sent before this row is added.
                If Rs_ControlloScadenze.Fields("UfficioCompetente").Value <> Ufficio And Primo = False Then
                    Rs_mail.Open("Select Mail FROM AA_Uffici WHERE Ufficio = '" & Replace(Ufficio, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    objSmtp.Credentials = New System.Net.NetworkCredential("noreplay@avvisi-scadenze.example", "<SMTP_PASSWORD>")
                    objSmtp.EnableSsl = False
                    objSmtp.UseDefaultCredentials = False
                    ' A new message per office, so recipients added for the previous office are
                    ' not carried over.
                    Dim ObjNetMail As New System.Net.Mail.MailMessage
                    ObjNetMail.From = New System.Net.Mail.MailAddress("noreplay@avvisi-scadenze.example")
                    objMsg1 = ObjNetMail

                    ' These ServicePointManager settings are process-wide and are applied again
                    ' before each send.
                    System.Net.ServicePointManager.Expect100Continue = True

                    ' You can use SecurityProtocolType.Tls or Tls11 for older versions.
                    System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                    System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                    objMsg1.From = New System.Net.Mail.MailAddress("noreply@notifiche-contratti.example")

                    ' An office with no row in AA_Uffici has no address, so no mail is sent for it.
                    Dim Elenco As String = If(Rs_mail.EOF, "", Rs_mail.Fields("Mail").Value)
                    ' Each entry between semicolons must be a valid address. Empty entries, such
                    ' as one from a trailing semicolon, are skipped.
                    Dim ElencoMail() As String = Split(Elenco, ";")
                    For LoopMail = 0 To UBound(ElencoMail)
                        If Trim(ElencoMail(LoopMail)) <> "" Then objMsg1.To.Add(ElencoMail(LoopMail))
                    Next

                    objMsg1.Subject = "Avviso contratti scaduti o in scadenza"
                    objMsg1.Body = StrMailOrdine
                    'Configurazione server di invio
                    objSmtp.Credentials = New System.Net.NetworkCredential("noreply@notifiche-contratti.example", "<SMTP_PASSWORD>")
                    ' Nothing is sent when the office has no addresses. The body is still cleared,
                    ' and the flags set above mean these notices are not queued again.
                    If objMsg1.To.Count > 0 Then objSmtp.Send(objMsg1)
                    Rs_mail.Close()
                    StrMailOrdine = ""


                End If

                Primo = False
                ' The heading follows the kind stored in SC_Mail: 1, 2 and 3 for the notices, 99
                ' for an expired contract.
                Select Case Rs_ControlloScadenze.Fields("Avviso").Value
                    Case 1
                        StrMailOrdine = StrMailOrdine & "PRIMO AVVISO PER:" & vbNewLine
                    Case 2
                        StrMailOrdine = StrMailOrdine & "SECONDO AVVISO PER:" & vbNewLine
                    Case 3
                        StrMailOrdine = StrMailOrdine & "TERZO AVVISO PER:" & vbNewLine
                    Case 99
                        StrMailOrdine = StrMailOrdine & "CONTRATTO SCADUTO PER:" & vbNewLine
                End Select
                StrMailOrdine = StrMailOrdine + "Azienda: " & Rs_ControlloScadenze.Fields("Azienda").Value & "  -  Data scadenza: " & Rs_ControlloScadenze.Fields("Scadenza").Value & "  -  Oggetto: " & Rs_ControlloScadenze.Fields("Oggetto").Value & vbNewLine
                StrMailOrdine = StrMailOrdine + "Soggetto: " & Rs_ControlloScadenze.Fields("RagSocSoggetto").Value & vbNewLine
                StrMailOrdine = StrMailOrdine + "Ufficio: " & Rs_ControlloScadenze.Fields("UfficioCompetente").Value & vbNewLine
                StrMailOrdine = StrMailOrdine & vbNewLine & vbNewLine

                ' Remembered so the next row can tell whether the office changed.
                Ufficio = Rs_ControlloScadenze.Fields("UfficioCompetente").Value
                Rs_ControlloScadenze.MoveNext()
            Loop
            Rs_ControlloScadenze.Close()

            ' The loop sends only when the office changes, so the last office's body is still
            ' pending here. Ufficio stays empty when SC_Mail had no rows, and then nothing is
            ' sent.
            If Ufficio <> "" Then
                Rs_mail.Open("Select Mail FROM AA_Uffici WHERE Ufficio = '" & Replace(Ufficio, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                System.Net.ServicePointManager.Expect100Continue = True

                ' You can use SecurityProtocolType.Tls or Tls11 for older versions.
                System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                objMsg1 = New System.Net.Mail.MailMessage
                objMsg1.From = New System.Net.Mail.MailAddress("noreply@notifiche-contratti.example")

                Dim Elenco As String = If(Rs_mail.EOF, "", Rs_mail.Fields("Mail").Value)
                Dim ElencoMail() As String = Split(Elenco, ";")
                For LoopMail = 0 To UBound(ElencoMail)
                    If Trim(ElencoMail(LoopMail)) <> "" Then objMsg1.To.Add(ElencoMail(LoopMail))
                Next

                objMsg1.Subject = "Avviso contratti scaduti o in scadenza"
                objMsg1.Body = StrMailOrdine
                'Configurazione server di invio
                objSmtp.Credentials = New System.Net.NetworkCredential("noreply@notifiche-contratti.example", "<SMTP_PASSWORD>")
                If objMsg1.To.Count > 0 Then objSmtp.Send(objMsg1)
                Rs_mail.Close()
            End If

            ' Clears the lock flag raised at the start of the job.
            Rs_ControlloScadenze.Open("Select * from SC_LockControlloScadenze where Id = 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Rs_ControlloScadenze.Fields(1).Value = 0
            Rs_ControlloScadenze.Update()
            Rs_ControlloScadenze.Close()

            ' Ends the thread that is showing the loading dialog.
            LoadingThread.Abort()

        End If
        ' Runs whether or not the job ran. The stored value is today at midnight, while the check
        ' above compares it with today's date, also at midnight. It is therefore not earlier for
        ' the rest of today and becomes earlier from tomorrow.
        Db.Execute("Update SC_UltimoControlloScadenze Set UltimaEsecuzione = CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd 00:00:00") & "', 102) where Id = 1")
        Db.CommitTrans()


        Me.Close()
        ' Closes the loading dialog form after the work finishes.
        Frm_ElaborazioneInCorso.Close()
    End Sub
    ' Mono ignores the Close that Load calls while Show is still making the window visible (and
    ' any later Close), so the window, whose work is done, is disposed when it is first shown.
    Private Sub Frm_ControlloScadenze_US_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on LoadingThread. ShowDialog keeps this thread in the dialog's message loop while the
    ''' UI thread carries on with the job.
    ''' </summary>
    Private Sub ShowLoading()
        Dim frmLoading As New Frm_ElaborazioneInCorso
        frmLoading.ShowDialog()
        If frmLoading IsNot Nothing Then frmLoading.Dispose()

        LoadingThread.Abort(Nothing)
    End Sub

End Class
