' Sets up a reporting form whose lists are filled from the shared ADODB connection Db. On load it
' fills the company list from AA_Aziende, year and month pickers, and archive-date lists from the
' budget archive tables, and it reads a rate from AA_Parametri. Choosing a company, either copied
' from Frm_BCo at load or picked in ComboBox1, looks up that company's database name into the
' shared NDataBase. That name is then used to list the active jobs and the "impropri" accounts
' from that database. CaricaCommesse must run before CaricaContiImpropri, because the second reads
' the NDataBase value that the first sets.
Imports ADODB

Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button

    Private Sub Frm_ReportsBCo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim RsAux As Recordset

        ' ToUpper makes the ADMIN check case-insensitive; this code only ever shows Button45, so
        ' for any other user its initial visibility decides.
        If NomeUtente.ToUpper = "ADMIN" Then
            Button45.Visible = True
        End If
        RsAux = New Recordset
        ' Only companies with SequenzaReport of zero or more are listed, each as "Codice -
        ' Descrizione"; CaricaCommesse later reads the first two characters back as the code, so
        ' "01 - Sede" yields "01".
        RsAux.Open("Select Codice, Descrizione from AA_Aziende where SequenzaReport >= 0", Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Do While Not RsAux.EOF
            ComboBox1.Items.Add(RsAux.Fields("Codice").Value & " - " & RsAux.Fields("Descrizione").Value)
            RsAux.MoveNext()
        Loop
        RsAux.Close()

        ' Reuses the company already chosen on Frm_BCo, so jobs and accounts are loaded before the
        ' user touches this form.
        If Not Frm_BCo.ComboBox1.Text = "" Then
            ComboBox1.Text = Frm_BCo.ComboBox1.Text
            CaricaCommesse()
            CaricaContiImpropri()
        End If
        ' Lets pending window messages run between the company loading and the remaining list
        ' setup.
        Application.DoEvents()
        '------------ CARICA DATI INIZIALI TAB BUDGET -------------------------------------------
        For i As Integer = 2010 To 2040
            ComboAnnoBudget.Items.Add(i)
            ComboBox4.Items.Add(i)
        Next

        ' The list starts at 2010, so the index is the year minus 2010; 2025 gives index 15. If
        ' the current year falls outside 2010–2040, the index is out of range and setting it
        ' throws.
        ComboAnnoBudget.SelectedIndex = Year(Now()) - 2010
        ComboBox4.SelectedIndex = Year(Now()) - 2010

        With ComboBoxMeseInizio
            .Items.Add("1")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .Items.Add("6")
            .Items.Add("7")
            .Items.Add("8")
            .Items.Add("9")
            .Items.Add("10")
            .Items.Add("11")
            .Items.Add("12")
        End With
        ' The default month range is the whole year: index 0 selects "1" here, and index 11 below
        ' selects "12".
        ComboBoxMeseInizio.SelectedIndex = 0

        With ComboBoxMeseFine
            .Items.Add("1")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .Items.Add("6")
            .Items.Add("7")
            .Items.Add("8")
            .Items.Add("9")
            .Items.Add("10")
            .Items.Add("11")
            .Items.Add("12")
        End With
        ComboBoxMeseFine.SelectedIndex = 11

        With ComboBox5
            ' Lists five years, from last year to three years ahead; in 2025 that is 2024–2028,
            ' and index 0 preselects 2024.
            For i As Integer = Year(Now()) - 1 To Year(Now()) + 3
                .Items.Add(i)
            Next
        End With
        ComboBox5.SelectedIndex = 0

        With ComboBox6
            ' These months are zero-padded two-digit strings, unlike the plain numbers in
            ' ComboBoxMeseInizio and ComboBoxMeseFine.
            .Items.Add("01")
            .Items.Add("02")
            .Items.Add("03")
            .Items.Add("04")
            .Items.Add("05")
            .Items.Add("06")
            .Items.Add("07")
            .Items.Add("08")
            .Items.Add("09")
            .Items.Add("10")
            .Items.Add("11")
            .Items.Add("12")
        End With
        ComboBox6.SelectedIndex = 0

        '------------ Combo DataBudget
        Dim StringaSql As String = "Select DataArchiviazione from BCO_ArchivioBudget Group By DataArchiviazione"
        ' The same Recordset object is reopened after Close. Group By returns each archive
        ' timestamp once, with no explicit ordering.
        RsAux.Open(StringaSql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Do While Not RsAux.EOF
            ComboDataBudget.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
            RsAux.MoveNext()
        Loop
        RsAux.Close()
        If ComboDataBudget.Items.Count > 0 Then
            ComboDataBudget.SelectedIndex = 0
        End If

        '------------ Combo DataTrimestre
        StringaSql = "Select DataArchiviazione from BCO_ArchivioBudgetDinamico Group By DataArchiviazione" & vbCrLf & _
                     "Union " & vbCrLf & _
                     "Select DataArchiviazione from BCO_ArchivioBudget Group By DataArchiviazione" & vbCrLf & _
                     "order by DataArchiviazione Desc"
        ' The Union already removes exact duplicates, but formatting drops the time part, so two
        ' archives on the same day, such as 10:00 and 15:00, both become the same dd/MM/yyyy
        ' string. Descending order keeps such rows adjacent, so comparing with the previous string
        ' is enough to add each day only once.
        Dim VecchiaData As String = ""
        RsAux.Open(StringaSql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Do While Not RsAux.EOF
            If VecchiaData <> Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy") Then
                ComboDataTrim.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                ComboData1.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                ComboData2.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                ComboData3.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                ComboDataConfr1.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                ComboDataConfr2.Items.Add(Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy"))
                VecchiaData = Format(RsAux.Fields("DataArchiviazione").Value, "dd/MM/yyyy")
            End If
            RsAux.MoveNext()
        Loop
        RsAux.Close()
        If ComboDataTrim.Items.Count > 0 Then
            ComboDataTrim.SelectedIndex = 0
        End If
        TextBox1.Tag = "2,0,0,S,DtaDa,true"
        TextBox2.Tag = "0,5,3,S,Tasso,true"

        ' Expects a row with Id 16 to exist; if the recordset is empty, reading Fields fails. The
        ' value is shown with three decimals, so 2.5 displays as "2.500".
        RsAux.Open("Select * from AA_Parametri where Id = 16", Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Dim Tasso As Double
        Tasso = RsAux.Fields("Valore").Value
        TextBox2.Text = Tasso.ToString("0.000")
        RsAux.Close()

    End Sub

    ''' <summary>
    ''' Returns True unless no company is chosen, in which case it warns the user and returns False.
    ''' </summary>
    Private Function ControllaAzienda() As Boolean
        ControllaAzienda = True
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            ControllaAzienda = False
        End If

    End Function
    ''' <summary>
    ''' Each new company selection reloads both the job list and the account list for that company's
    ''' database.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "" Then
            MsgBox("Selezionare una società!")
            Exit Sub
        End If
        Call CaricaCommesse()
        Call CaricaContiImpropri()

    End Sub

    Private Sub CaricaContiImpropri()
        Dim Rs As Recordset
        Dim StringaSql As String

        ' Stops when no company database has been resolved yet, since the query needs a database
        ' name.
        If NDataBase = "" Then Exit Sub
        Rs = New Recordset
        ' Clears the list first so that switching company does not mix accounts from two
        ' databases.
        ComboBox3.Items.Clear()
        ' The database name is built into a three-part table name. The query keeps 12-character
        ' accounts whose description contains "impropri", and the first one found is preselected.
        StringaSql = "Select Account, Description from " & NDataBase & ".dbo.MA_ChartOfAccounts where Description like '%impropri%' and Len(Account) = 12"
        Rs.Open(StringaSql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            ComboBox3.Items.Add(Rs.Fields("Account").Value & " - " & Rs.Fields("Description").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
        If ComboBox3.Items.Count > 0 Then
            ComboBox3.SelectedIndex = 0
        End If

    End Sub

    Private Sub CaricaCommesse()
        Dim StringaSql As String
        Dim Codice As String

        If ComboBox1.Text = "" Then Exit Sub
        ' Substring(0, 2) throws if the text is shorter than two characters, for example when the
        ' user types a single character.
        Codice = ComboBox1.Text.Substring(0, 2)
        Dim RsAus As New Recordset
        ' Single quotes are doubled so the code is embedded as an SQL string literal.
        RsAus.Open("Select * from AA_Aziende where Codice = '" & Replace(Codice, "'", "''") & "'", Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        ' Sets the shared NDataBase used by CaricaContiImpropri; this expects the code to match a
        ' row, since reading Fields on an empty recordset fails.
        NDataBase = RsAus.Fields("DatabaseName").Value
        RsAus.Close()
        StringaSql = "Select Job FROM " & NDataBase & ".dbo.MA_Jobs as TblA where Disabled = 0"
        ' Uses the shared RSElenco recordset and closes it at the end so it can be reopened on the
        ' next company change. Disabled = 0 keeps only active jobs.
        RSElenco.Open(StringaSql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        ' Clears the old jobs so that only the current company's jobs remain in the list.
        ComboBox2.Items.Clear()
        Do While RSElenco.EOF = False
            ComboBox2.Items.Add(RSElenco.Fields("Job").Value)
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()
    End Sub

End Class
