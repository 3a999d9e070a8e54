''' <summary>
''' Lets the user pick a company, a year and an account, then browse the budget items recorded
''' against that account, grouped by job, and copy an item's identifier to the clipboard. Load
''' copies INI settings into shared globals, connects to the database and fills the company combo.
''' Choosing a company sets nomeDatabase, which the account lookup and the job queries need before
''' they can run. The account comes from the F4 list or from typing and leaving the box. It drives a
''' job query into ListView1. When exactly one job comes back, its items load into ListView2, and
''' when exactly one item comes back, its second column goes to the clipboard. A menu entry
''' downloads a new executable and swaps it in for the running one.
''' </summary>
Public Class Frm_ListaVoci

    ''' <summary>
    ''' Database name of the selected company, set in ComboBox1_SelectedIndexChanged. It stays empty
    ''' until a company is chosen, and Button11_Click and TextBox1_LostFocus do nothing while it is
    ''' empty.
    ''' </summary>
    Dim nomeDatabase As String = ""

    Private Sub Frm_ListaVoci_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StatusBar1.Panels(1).Text = Versione
        If Application.ProductName = "Diesis" Then
            MenuStrip1.Visible = False
        End If
        ' The form stays disabled while settings load and the connection opens, so no handler runs
        ' on half-filled globals. It is enabled again at the end of Load.
        Me.Enabled = False
        Try
            ' Removes files left over from an earlier self-update (see ToolStripMenuItem1_Click).
            ' Any error, such as a missing file, is ignored.
            Kill(Application.StartupPath & "\FC.xxx")
        Catch ex As Exception

        End Try

        Try
            Kill(Application.StartupPath & "\Temp.exe")
        Catch ex As Exception

        End Try

        TipoDataBase = LeggiINI(fileini, "DataBase", "TipoDataBase")

        Dim primoavvio As Boolean = CBool(LeggiINI(fileini, "opzioni", "primoAvvio"))

        ' The row limit defaults to 1000 and is replaced only when the INI value is numeric.
        cerca_NRecords = 1000
        Dim maxrecord As String = LeggiINI(fileini, "DATABASE", "maxrecord")
        If IsNumeric(maxrecord) Then
            cerca_NRecords = CInt(maxrecord)
        End If


        DataBaseXXX = ""
        DataBaseXXX = LeggiINI(fileini, "DATABASE", "DataBase")

        ServerXXX = ""
        ServerXXX = LeggiINI(fileini, "DATABASE", "host")

        UserXXX = ""
        UserXXX = LeggiINI(fileini, "DATABASE", "User")

        PasswordXXX = ""
        PasswordXXX = LeggiINI(fileini, "DATABASE", "PassWord")

        ServerBCO = ""
        ServerBCO = LeggiINI(fileini, "DATABASE", "hostBCO")

        DataBaseBCO = ""
        DataBaseBCO = LeggiINI(fileini, "DATABASE", "DataBaseBCO")


        ' A built-in driver is the default, overridden unless the INI returns empty or the "nn
        ' trovato" not-found marker.
        DriverXXX = "{SQL Server Native Client 11.0}"
        Dim driver As String = LeggiINI(fileini, "DATABASE", "Driver")
        If driver <> "nn trovato" And driver <> "" Then
            DriverXXX = driver
        End If

        ' The default year is the current one. A zero or non-numeric INI value gives Val = 0 and
        ' keeps that default.
        AnnoDefault = Year(CDate(Oggi()))
        If Val(LeggiINI(fileini, "PARAMETRI", "annodefault")) <> 0 Then
            AnnoDefault = CInt(Val(LeggiINI(fileini, "PARAMETRI", "annodefault")))
        End If
        SalvaExcel = 0
        If Val(LeggiINI(fileini, "PARAMETRI", "Excel")) <> 0 Then
            SalvaExcel = CInt(Val(LeggiINI(fileini, "PARAMETRI", "Excel")))
        End If
        StampanteEtichette = LeggiINI(fileini, "PARAMETRI", "StampanteEtichette")

        StampanteDW = LeggiINI(fileini, "PARAMETRI", "StampanteDocuWare")

        If StampanteDW = "nn trovato" Then
            StampanteDW = "Docuware Printer"
        End If

        ' The INI value must hold three comma-separated components: "255,200,200" gives an opaque
        ' color with red 255, green 200 and blue 200. With fewer parts, indexing elementi raises
        ' an error here.
        Dim elementi As Object = Split(LeggiINI(fileini, "OPZIONI", "coloreCampiObbligatori"), ",")
        coloreCampiObbligatori = Color.FromArgb(255, elementi(0), elementi(1), elementi(2))
        colore = coloreCampiObbligatori

        Connettidb()

        ' The comma-separated tags are read by AllineaCampi and LostF. TextBox_Leave passes the
        ' tag's leading number and its third element to LostF.
        TextBox1.Tag = "3,12,0,S,Conto,true"
        TextBox2.Tag = "0,4,0,D,Anno,true"

        AllineaCampi(TextBox1)
        AllineaCampi(TextBox2)

        TextBox1.Text = ""
        Label8.Text = ""
        TextBox2.Text = Year(CDate(Oggi()))
        TextBox2.Focus()

        Dim rTable As DataTable
        ' Lists only active companies with BC = 0, each shown as "code - description". Later
        ' handlers take the first two characters of the combo text as the company code.
        rTable = CreaDataTable("Select Codice, Descrizione from AA_Aziende where Attiva = 1 and BC = 0")
        Dim res As Integer
        For res = 0 To rTable.Rows.Count - 1
            ComboBox1.Items.Add(rTable.Rows(res).Item(0).ToString & " - " & rTable.Rows(res).Item(1).ToString)
        Next
        rTable.Dispose()

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside an SQL string literal, so O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function Apici(ByVal testo As String) As String
        Return Replace(testo, "'", "''")
    End Function

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ' Without a company database, the chart-of-accounts query has no database to name.
        If nomeDatabase = "" Then Exit Sub

        ' QryElenco is the shared query that riempio_elenco_Tbl runs. It matches the typed text in
        ' the description or the account, among enabled 12-character accounts starting with CA or
        ' CB.
        QryElenco = "Select Account as Conto, Description as Descrizione " & vbCrLf &
                   "from " & nomeDatabase & ".dbo.MA_ChartOfAccounts" & vbCrLf &
                   "where (Description like '%" & Apici(TextBox1.Text) & "%' or Account like '%" & Apici(TextBox1.Text) & "%') and Disabled = 0 and (Account like 'CA%' or Account like 'CB%') and Len(Account) = 12 order By Description"

        riempio_elenco_Tbl(Frmelenco, "", Frmelenco.ListView1, "Elenco conti contabili", 0, 0, False, Nothing, 0, False, Nothing)
        Frmelenco.ShowDialog()

        ' VoceElenco holds the row picked in Frmelenco, and an empty first element means nothing
        ' was picked.
        If VoceElenco(0) <> "" Then
            TextBox1.Text = VoceElenco(0)
            Label8.Text = VoceElenco(1)

            ListView2.Items.Clear()

            ' Lists distinct jobs for the company, year and account. The left join keeps jobs that
            ' have no MA_Jobs row, with an empty description. Val turns a non-numeric year into 0.
            QryElenco = "Select Commessa, Description from BCO_MovBudgetRDVoci as A Left Join " & nomeDatabase & ".dbo.MA_Jobs as B on A.Commessa = B.Job where Azienda = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "' and Anno = " & Val(TextBox2.Text) & " and Pdc = '" & Apici(TextBox1.Text) & "' Group By Commessa, Description"

            riempio_elenco_Tbl(Me, "", Me.ListView1, "", 0, 0, False, Nothing, 0, False, Nothing)

            ListView1.Focus()

            ' With exactly one job, its items load at once, taking the job code from SubItems(1)
            ' of the single row.
            If ListView1.Items.Count = 1 Then
                QryElenco = "Select IDMov, Descri from BCO_MovBudgetRDVoci where Azienda = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "' and Anno = " & Val(TextBox2.Text) & " and Pdc = '" & Apici(TextBox1.Text) & "' and Commessa = '" & Apici(ListView1.Items(0).SubItems(1).Text) & "'"
                riempio_elenco_Tbl(Me, "", Me.ListView2, "", 0, 0, False, Nothing, 0, False, Nothing)

                ListView2.Focus()

                ' With exactly one item, its second column is copied to the clipboard straight
                ' away.
                If ListView2.Items.Count = 1 Then
                    Clipboard.SetText(ListView2.Items(0).SubItems(1).Text)
                End If

            End If

        End If

    End Sub

    Private Sub TextBox_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        GotF(sender, Nothing)
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        KeyP(sender, e)

    End Sub

    Private Sub TextBox_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp, TextBox2.KeyUp
        KeyU(sender, e, Nothing)
    End Sub

    ''' <summary>
    ''' Only TextBox1 gets the key hint, since F4 lookup exists only for the account.
    ''' </summary>
    Private Sub TextBox_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter, TextBox2.Enter
        GotF(sender, Nothing)
        Dim ricNome As Object = sender.Name

        Select Case ricNome
            Case "TextBox1"
                Label2.Text = "F4 = Interroga tabella - F6 = Copia - F7 = Incolla"
                Label2.Visible = True
        End Select

    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown, TextBox2.KeyDown
        ' F4 on the account box runs the same lookup as Button11.
        If e.KeyValue = Keys.F4 Then
            Dim Campo As TextBox = sender
            Dim ricNome As String = Campo.Name
            Select Case ricNome
                Case "TextBox1"
                    Button11.PerformClick()
                Case Else

            End Select

        End If

        If e.KeyCode = Keys.F6 And TextBox1.Text <> "" Then
            Clipboard.SetText(TextBox1.Text)
            e.Handled = True

        End If

        If e.KeyCode = Keys.F7 Then
            If Clipboard.ContainsText Then
                ' Pastes at most 12 characters. Padding with 12 spaces keeps Substring(0, 12) in
                ' range for short text: "CA01" pads to 16 characters, is cut to 12 and trims back
                ' to "CA01". A 15-character text keeps its first 12.
                TextBox1.Text = (Clipboard.GetText & Space(12)).Substring(0, 12).Trim
            Else
                MessageBox.Show("Gli appunti non contengono testo.", "Informazione")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns column NCampo of the first row whose Chiave equals Dato, or an empty string when
    ''' nothing matches. Chiave2 is appended unchanged after the condition, so it must begin with a
    ''' connector such as "and".
    ''' </summary>
    Private Function DecodificaCampo(Tabella As String, Chiave As String, Dato As String, NCampo As Integer, Optional Chiave2 As String = "")
        Dim Q As String = "Select * from " & Tabella & " where " & Chiave & " = '" & Apici(Dato) & "' " & Chiave2
        Dim rtable As DataTable = CreaDataTable(Q)
        DecodificaCampo = ""
        If rtable.Rows.Count > 0 Then
            DecodificaCampo = rtable.Rows(0).Item(NCampo).ToString
        End If
        rtable.Dispose()
    End Function


    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim rTable As DataTable
        ' The first two characters of the combo text are the company code, and Rows(0) requires
        ' that code to exist in AA_Aziende.
        rTable = CreaDataTable("Select DatabaseName from AA_Aziende where Codice = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "'")
        nomeDatabase = rTable.Rows(0).Item(0).ToString
        rTable.Dispose()
    End Sub

    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs) Handles ComboBox1.Leave
        ' An empty company sends focus back to the combo, since every query here filters on it.
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere un'azienda......")
            ComboBox1.Focus()
        End If
    End Sub

    Private Sub TextBox_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave, TextBox2.Leave
        ' Val reads only the tag's leading number, because it stops at the comma: 3 for TextBox1
        ' and 0 for TextBox2. Elementi(2) is 0 for both.
        Dim Elementi() As String = Split(sender.Tag, ",")
        LostF(sender, Val(sender.Tag), Nothing, Val(Elementi(2)))
        Label2.Visible = False
    End Sub

    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs) Handles TextBox1.LostFocus
        ' The queries below take Substring(0, 2) of the combo text, which needs at least two
        ' characters.
        If ComboBox1.Text.Length < 2 OrElse nomeDatabase = "" Then
            Exit Sub
        End If
        ' Column 1 of the matching account row fills the description label, which is left empty if
        ' the account is not found.
        Label8.Text = DecodificaCampo(nomeDatabase & ".dbo.MA_ChartOfAccounts", "Account", TextBox1.Text, 1, "")

        ListView2.Items.Clear()

        QryElenco = "Select Commessa, Description from BCO_MovBudgetRDVoci as A Left Join " & nomeDatabase & ".dbo.MA_Jobs as B on A.Commessa = B.Job where Azienda = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "' and Anno = " & Val(TextBox2.Text) & " and Pdc = '" & Apici(TextBox1.Text) & "' Group By Commessa, Description"

        ' Repeats the Button11_Click drill-down, so a typed account behaves like one picked from
        ' the list.
        riempio_elenco_Tbl(Me, "", Me.ListView1, "", 0, 0, False, Nothing, 0, False, Nothing)

        If ListView1.Items.Count = 1 Then
            QryElenco = "Select IDMov, Descri from BCO_MovBudgetRDVoci where Azienda = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "' and Anno = " & Val(TextBox2.Text) & " and Pdc = '" & Apici(TextBox1.Text) & "' and Commessa = '" & Apici(ListView1.Items(0).SubItems(1).Text) & "'"
            riempio_elenco_Tbl(Me, "", Me.ListView2, "", 0, 0, False, Nothing, 0, False, Nothing)

            ListView2.Focus()

            If ListView2.Items.Count = 1 Then
                Clipboard.SetText(ListView2.Items(0).SubItems(1).Text)
            End If

        End If

    End Sub

    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        ' Clicking a job reloads ListView2 with that job's items, with no automatic copy.
        ' SelectedItems(0) requires a selected row.
        QryElenco = "Select IDMov, Descri from BCO_MovBudgetRDVoci where Azienda = '" & Apici(ComboBox1.Text.Substring(0, 2)) & "' and Anno = " & Val(TextBox2.Text) & " and Pdc = '" & Apici(TextBox1.Text) & "' and Commessa = '" & Apici(ListView1.SelectedItems(0).SubItems(1).Text) & "'"
        riempio_elenco_Tbl(Me, "", Me.ListView2, "", 0, 0, False, Nothing, 0, False, Nothing)
    End Sub

    Private Sub ListView2_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView2.KeyDown

        ' F6 copies the selected item's second column only when a row is selected and that column
        ' is not empty.
        If e.KeyCode = Keys.F6 AndAlso ListView2.SelectedItems.Count > 0 AndAlso ListView2.SelectedItems(0).SubItems(1).Text <> "" Then
            Clipboard.SetText(ListView2.SelectedItems(0).SubItems(1).Text)
            e.Handled = True

        End If

    End Sub

    Private Sub ListView2_Enter(sender As Object, e As EventArgs) Handles ListView2.Enter
        Label2.Text = "F6 = Copia - F7 = Incolla"
        Label2.Visible = True
    End Sub

    ''' <summary>
    ''' Handles both lists, so the hint hides when either one loses focus.
    ''' </summary>
    Private Sub ListView2_LostFocus(sender As Object, e As EventArgs) Handles ListView1.LostFocus, ListView2.LostFocus
        Label2.Visible = False
    End Sub

    Private Sub FineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FineToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' The login to the update server is read from the INI, in the section named after the host.
        Dim ftpXXX As New Utilities.FTP.FTPclient("ftp.vendor.example",
       LeggiINI(fileini, "ftp.vendor.example", "User"),
       LeggiINI(fileini, "ftp.vendor.example", "PassWord")
         )
        Cursor.Current = Cursors.WaitCursor

        Try
            Kill(Application.StartupPath & "\FC.xxx")
        Catch ex As Exception

        End Try

        Try
            Kill(Application.StartupPath & "\Temp.exe")
        Catch ex As Exception

        End Try

        Try
            ' Downloads the new executable as Temp.exe. A failure only shows a message, and the
            ' renames below then decide the outcome.
            ftpXXX.Download("www.vendor.example/download/update/IO.exe", "Temp.exe", False)
        Catch ex As Exception
            MsgBox("Errore nella ricezione")
        End Try


        Try
            ' Keeps the running executable as FC.xxx, so it can be restored if the swap fails. An
            ' error here is ignored.
            Rename(Application.StartupPath & "\" & "IO.exe", Application.StartupPath & "\FC.xxx")
        Catch ex As Exception

        End Try
        Try
            ' Puts the download in place as IO.exe and relaunches it with the program user and
            ' password as its argument. End then stops this instance.
            Rename(Application.StartupPath & "\" & "Temp.exe", Application.StartupPath & "\IO.exe")
            Cursor.Current = Cursors.Default
            MsgBox("Programma aggiornato. Il programma viene chiuso e riavviato automaticamente. ")
            Call Shell(Application.StartupPath & "\IO.exe" & " " & UserPGM & "," & PasswordPGM, AppWinStyle.MinimizedFocus)

            End
        Catch ex As Exception
            ' On failure, the backup is renamed back to IO.exe so the program still starts next
            ' time.
            Rename(Application.StartupPath & "\FC.xxx", Application.StartupPath & "\IO.exe")
            Cursor.Current = Cursors.Default
            MsgBox("Non è stato possibile aggiornare il programma..... riprovare l'operazione. ")
        End Try
        Me.Show()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

    End Sub
End Class
