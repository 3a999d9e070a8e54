' Lets the user pick an active company, lists that company's cost-accounting entry lines for its
' budget year, and then shows the budget voice rows that match the selected lines. ComboBox1
' drives RiempiLista, which reads the company's database name and year, fills ListView1 and
' rebuilds the account and job filter combos. Button15 checks that the selected lines share one
' account and one job, fills ListView2 and swaps GroupBox1 for GroupBox2; CmdRinuncia swaps them
' back. Anno and NDataBase are set by RiempiLista, so Button15 depends on a company having been
' loaded first.
Imports ADODB
Public Class Frm_AssociaScritture
    ''' <summary>
    ''' Budget year, read from AA_Aziende.AnnoBco in RiempiLista; used by both the list query and
    ''' the budget lookup in Button15.
    ''' </summary>
    Dim Anno As Integer
    ''' <summary>
    ''' While False, the ComboBox2 and ComboBox3 change handlers skip RiempiLista, so the code's own
    ''' edits to those combos do not set off extra reloads.
    ''' </summary>
    Dim XElenco As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Button4 is wired here instead of with a Handles clause; adding Handles Button4.Click as
        ' well would make its handler run twice.
        AddHandler Button4.Click, AddressOf Button4_Click
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The blank first item means no company is chosen, so nothing is reloaded.
        If ComboBox1.Text = "" Then
            Exit Sub
        End If
        ' Clearing the filter combos may raise their change events; with the flag off, only the
        ' single RiempiLista call below runs, with both filters empty.
        XElenco = False
        ComboBox2.Text = ""
        ComboBox3.Text = ""
        RiempiLista()
        XElenco = True
    End Sub

    Private Sub Frm_AssociaScritture_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The empty leading item lets the user return to "no company".
        ComboBox1.Items.Add("")
        rs.Open("Select Codice, Descrizione from AA_Aziende where Attiva = 1", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ' Items read "Codice - Descrizione", and later code takes the first two characters as
            ' the code, e.g. "01 - Alfa" gives "01".
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()

        ' Both panels sit at the same position, and only their Visible flags decide which one
        ' shows.
        GroupBox1.Top = 8
        GroupBox1.Left = 12

        GroupBox2.Top = 8
        GroupBox2.Left = 12

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer

        ' This sets the check boxes only, while Button15 reads the selection, not the checks.
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = True
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Integer

        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = False
        Next
    End Sub

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Close()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim primo As Boolean = True
        Dim IN_Scritture As String = "("
        Dim rs As New Recordset
        Dim Query As String
        Dim XConto As String = ""
        Dim XCommessa As String = ""


        ' Association works on the highlighted rows, not the checked ones.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare le righe da associare.....")
            Exit Sub
        End If

        ' SubItems 14, 11 and 13 are read as entry id, account and job. The ids build an IN list,
        ' e.g. ids 12 and 15 give "(12, 15)". XConto and XCommessa keep the last selected row's
        ' values, which is enough once the next check proves there is only one pair.
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Selected Then
                If primo = False Then
                    IN_Scritture = IN_Scritture & ", "
                End If
                IN_Scritture = IN_Scritture & ListView1.Items(i).SubItems(14).Text
                primo = False
                XConto = ListView1.Items(i).SubItems(11).Text
                XCommessa = ListView1.Items(i).SubItems(13).Text
            End If
        Next
        IN_Scritture = IN_Scritture & ")"
        ' The inner query groups every detail line of the chosen entries by Account and Job, and
        ' the outer query counts those groups. Two entries on account A with jobs J1 and J2 give N
        ' = 2 and are rejected.
        Query = "Select Count(*) as N from (Select Count(*) as N from " & NDataBase & ".dbo.MA_CostAccEntriesDetail where EntryId in " & IN_Scritture & " Group By Account, Job) as Tbl"
        rs.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If rs!N <> 1 Then
            rs.Close()
            MsgBox("Scelta registrazioni errata...... sono presenti più conti o più commesse!")
            ListView1.Focus()
            Exit Sub

        End If
        rs.Close()
        ' Budget voices are looked up for the same company code, year, account (Pdc) and job
        ' (Commessa). QryElenco and RSElenco are set before riempio_elenco_Fisso fills ListView2,
        ' and the recordset is closed right after.
        Query = "Select * from BCO_MovBudgetRDVoci where Azienda = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' and Anno = " & Anno & " and Pdc = '" & XConto.Replace("'", "''") & "' and Commessa = '" & XCommessa.Replace("'", "''") & "'"
        QryElenco = Query
        RSElenco.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", Me.ListView2, "", 0L, 0L, False, Nothing, 0, False)
        RSElenco.Close()

        GroupBox1.Visible = False
        GroupBox2.Visible = True
    End Sub


    Private Sub RiempiLista()

        Dim Azienda As String = ComboBox1.Text.Substring(0, 2).Replace("'", "''")
        Dim rs As New Recordset
        Dim Query As String

        ' NDataBase prefixes every MA_ table in the list query, so it must be set before that
        ' query is built.
        rs.Open("Select * from AA_Aziende where Codice = '" & Azienda & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        NDataBase = rs!DatabaseName
        rs.Close()

        Cursor.Current = Cursors.WaitCursor


        Query = "Select * from AA_Aziende where Codice = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'"
        rs.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Anno = rs!AnnoBco
        rs.Close()

        Query = "Select * from AA_Aziende where BC = 0 order By Codice"
        rs.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' The outer query groups on every column, so rows that the joins to B and C repeat
        ' collapse into one.
        Query = "Select CliForX as CliFor, AziendaX as Azienda, TP, Centro, DtaComp, NrRif, Perc, Dare, Avere, NoteSTD, Account, Description, Job, EntryId, Line From (" & vbCrLf & vbCrLf

        Query = Query & "SELECT" & vbCrLf
        Query = Query & "CASE" & vbCrLf
        Query = Query & "		" & vbCrLf
        Query = Query & "	WHEN" & vbCrLf
        ' The client from BCO_MovBudgetRDVociSingole wins when it is present; otherwise the
        ' computed CliFor is used.
        Query = Query & "		C.Clifor IS NOT NULL THEN" & vbCrLf
        Query = Query & "			C.CliFor ELSE TblGenA.CliFor " & vbCrLf
        Query = Query & "			END AS CliForX, AziendaX, TP, Centro, DtaComp, NrRif, Perc, Dare, Avere, NoteSTD, Account, Description, Job, EntryId, Line " & vbCrLf


        Query = Query & "	FROM" & vbCrLf
        Query = Query & "		(" & vbCrLf
        Query = Query & "		SELECT" & vbCrLf
        ' The company code is added as a literal column so the outer joins can match B and C on
        ' Azienda.
        Query = Query & "			'" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' AS AziendaX," & vbCrLf

        Query = Query & "		CASE" & vbCrLf
        Query = Query & "				" & vbCrLf
        ' TP is 'P' when CodeType equals 7995394 and 'C' for any other value.
        Query = Query & "				WHEN TblA.CodeType = 7995394 THEN" & vbCrLf
        Query = Query & "				'P' ELSE 'C' " & vbCrLf
        Query = Query & "			END AS TP," & vbCrLf
        Query = Query & "			CostCenter AS Centro," & vbCrLf
        Query = Query & "			TblA.AccrualDate AS DtaComp," & vbCrLf
        Query = Query & "			RefNo AS NrRif," & vbCrLf
        Query = Query & "			Perc," & vbCrLf


        Query = Query & "		CASE" & vbCrLf
        Query = Query & "				" & vbCrLf
        ' Amount is split into Dare and Avere by DebitCreditSign, with Avere taken as an absolute
        ' value. Any other sign value gives 0 in both columns.
        Query = Query & "				WHEN TblA.DebitCreditSign = 4980736 THEN" & vbCrLf
        Query = Query & "				TblA.Amount ELSE 0 " & vbCrLf
        Query = Query & "			END AS Dare," & vbCrLf


        Query = Query & "		CASE" & vbCrLf
        Query = Query & "				" & vbCrLf
        Query = Query & "				WHEN TblA.DebitCreditSign = 4980737 THEN" & vbCrLf
        Query = Query & "				Abs( TblA.Amount ) ELSE 0 " & vbCrLf
        Query = Query & "			END AS Avere," & vbCrLf



        Query = Query & "		CASE" & vbCrLf
        Query = Query & "				" & vbCrLf
        ' The line's own note is preferred, and the header note is used when the line note is
        ' empty or NULL.
        Query = Query & "				WHEN TblA.Notes <> '' THEN" & vbCrLf
        Query = Query & "				TblA.Notes ELSE TblB.Notes " & vbCrLf
        Query = Query & "			END AS NoteSTD," & vbCrLf


        Query = Query & "			TblA.Account," & vbCrLf
        Query = Query & "			TblE.Description," & vbCrLf
        Query = Query & "			TblA.Job," & vbCrLf
        Query = Query & "			TblA.EntryId," & vbCrLf
        Query = Query & "			TblA.Line," & vbCrLf


        Query = Query & "		CASE" & vbCrLf
        Query = Query & "				" & vbCrLf
        ' CliFor is forced to '0' for account CB0710010040 or any account starting with CB14.
        ' Otherwise the header's CustSupp is used, or the general-ledger line's CustSupp when the
        ' header's is empty.
        Query = Query & "				WHEN TblA.Account = 'CB0710010040' " & vbCrLf
        Query = Query & "				OR TblA.Account LIKE 'CB14%' THEN" & vbCrLf
        Query = Query & "					'0' ELSE ( CASE WHEN TblB.CustSupp = '' THEN TblD.CustSupp ELSE TblB.CustSupp END ) " & vbCrLf
        Query = Query & "						END AS CliFor," & vbCrLf
        Query = Query & "					TblD.CustSupp AS CliPN," & vbCrLf
        Query = Query & "					TblB.CustSupp AS CliAnalitica " & vbCrLf
        Query = Query & "				FROM" & vbCrLf
        Query = Query & "					" & NDataBase & ".dbo.MA_CostAccEntriesDetail AS TblA" & vbCrLf
        Query = Query & "					LEFT JOIN " & NDataBase & ".dbo.MA_CostAccEntries AS TblB ON TblA.EntryId = TblB.EntryId" & vbCrLf
        Query = Query & "					LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.EntryId = TblC.IdMovAna " & vbCrLf
        Query = Query & "					AND TblA.Line = TblC.Riga " & vbCrLf
        Query = Query & "					AND TblC.Azienda = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' " & vbCrLf
        Query = Query & "					AND Anno = " & Anno & vbCrLf
        Query = Query & "					LEFT JOIN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail AS TblD ON TblB.CrRefId = TblD.JournalEntryId " & vbCrLf
        Query = Query & "					AND TblB.CrRefSubId = TblD.SubId" & vbCrLf
        Query = Query & "					LEFT JOIN " & NDataBase & ".dbo.MA_ChartOfAccounts AS TblE ON TblA.Account = TblE.Account " & vbCrLf
        Query = Query & "				WHERE" & vbCrLf
        Query = Query & "					YEAR ( TblA.AccrualDate ) = " & Anno & " " & vbCrLf
        ' Keeps only lines with no row in BCO_MovBudgetRDVociMovAnaR for this company and year,
        ' whose accrual date falls in Anno and whose CodeType is not 7995392.
        Query = Query & "					AND IdMovAna IS NULL " & vbCrLf
        Query = Query & "					AND TblA.CodeType <> 7995392 " & vbCrLf
        Query = Query & "				) AS TblGenA" & vbCrLf
        ' Budget voices (B) and single voices (C) are matched by company, account, job and year.
        Query = Query & "				LEFT JOIN BCO_MovBudgetRDVoci AS B ON TblGenA.AziendaX = B.Azienda " & vbCrLf
        Query = Query & "				AND TblGenA.Account = B.Pdc " & vbCrLf
        Query = Query & "				AND TblGenA.Job = B.Commessa " & vbCrLf
        Query = Query & "				AND B.Anno = " & Anno & " " & vbCrLf
        Query = Query & "				LEFT JOIN BCO_MovBudgetRDVociSingole AS C ON TblGenA.AziendaX = C.Azienda " & vbCrLf
        Query = Query & "				AND TblGenA.Account = C.Pdc " & vbCrLf
        Query = Query & "				AND TblGenA.Job = C.Commessa " & vbCrLf
        Query = Query & "				AND C.Anno = " & Anno & " " & vbCrLf
        Query = Query & "			WHERE" & vbCrLf
        ' AND binds before OR, so a row passes when it has no C match but does have a B match, or
        ' when it has a C match and Dare + Avere is at least 5000. A C-matched line of 4000 is
        ' dropped.
        Query = Query & "				( C.CliFor = '' OR Account <> 'CB0710010040' OR Account NOT LIKE 'CB14%' ) " & vbCrLf
        Query = Query & "			AND ( C.Azienda IS NULL AND B.Azienda IS NOT NULL) " & vbCrLf
        Query = Query & "	OR ( C.Azienda IS NOT NULL AND Dare + Avere >= 5000 )" & vbCrLf

        Query = Query & "	) as TB Group By CliForX, AziendaX, TP, Centro, DtaComp, NrRif, Perc, Dare, Avere, NoteSTD, Account, Description, Job, EntryId, Line "

        ' Filters go into HAVING on grouped columns. ComboBox2 items begin with the 12-character
        ' account code, so Substring(0, 12) extracts it, and the job text is used whole.
        If ComboBox2.Text <> "" Then
            Query = Query & " having Account = '" & ComboBox2.Text.Substring(0, 12).Replace("'", "''") & "' "
            If ComboBox3.Text <> "" Then
                Query = Query & " and Job = '" & ComboBox3.Text.Replace("'", "''") & "' "
            End If
        Else
            If ComboBox3.Text <> "" Then
                Query = Query & " having Job = '" & ComboBox3.Text.Replace("'", "''") & "' "
            End If
        End If



        Query = Query & "ORDER BY Azienda, Account, DtaComp"

        ' Line breaks and tabs become spaces, which keeps the ORDER BY text exact for the removal
        ' below.
        Query = Query.Replace(vbCrLf, " ")
        Query = Query.Replace(vbTab, " ")
        QryElenco = Query
        rs.Close()

        ' ListView1 is filled by riempio_elenco_Tbl from the query just stored in QryElenco.
        riempio_elenco_Tbl(Me, "", Me.ListView1, "", 0L, 0L, False, Nothing, 0, False, Nothing)
        ' The combos are rebuilt below, and their Clear and Add calls must not trigger reloads.
        XElenco = False
        ' ORDER BY is stripped because SQL Server rejects it in a derived table without TOP.
        Query = Query.Replace("ORDER BY Azienda, Account, DtaComp", "")

        Dim QConto As String = Query

        ' A combo is refilled only when it has no value, so a choice keeps its list. The account
        ' list comes from the current filtered query, so picking a job first narrows the accounts
        ' to those on that job.
        If ComboBox2.Text = "" Then
            Query = "Select Account, Description from (" & Query & ") as X Group By Account, Description Order By Account"
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("")
            rs.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not rs.EOF
                ComboBox2.Items.Add(rs(0).Value & " " & rs(1).Value)
                rs.MoveNext()
            Loop
            rs.Close()
        End If


        If ComboBox3.Text = "" Then
            ' Jobs come from the same filtered query saved in QConto.
            Query = "Select Job from (" & QConto & ") as X Group By Job Order By Job"
            ComboBox3.Items.Clear()
            ComboBox3.Items.Add("")
            rs.Open(Query, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not rs.EOF
                ComboBox3.Items.Add(rs(0).Value)
                rs.MoveNext()
            Loop
            rs.Close()
        End If

        ' Shows the number of loaded lines.
        Label5.Text = ListView1.Items.Count
        XElenco = True

    End Sub


    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        ListView1.Focus()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim i As Integer
        ' Clears the sort arrow on every other column header.
        For i = 0 To ListView1.Columns.Count - 1
            If i <> e.Column Then
                ListView1.Columns.Item(i).ImageIndex = -1
            End If
        Next
        ' Perform the sort with these new sort options.

        ListView1.Visible = False

        ' The sorter is chosen by the column's type code from tipoColonnaListView; an unlisted
        ' code keeps the current sorter.
        Select Case tipoColonnaListView(e.Column)
            Case 2, 3, 4, 5, 6, 16, 17, 20, 131
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Numeric, ListView1.Sorting)
            Case 0, 11, 200, 202, 203
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Alfanumeric, ListView1.Sorting)
            Case 7, 133, 135
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
        End Select
        ' Image 14 marks descending order and image 15 ascending.
        If ListView1.Sorting = Windows.Forms.SortOrder.Descending Then
            ListView1.Columns.Item(e.Column).ImageIndex = 14
        Else
            ListView1.Columns.Item(e.Column).ImageIndex = 15
        End If
        ListView1.Visible = True

        ' Colors are reapplied because sorting reorders the rows.
        Colora_ListView(ListView1)

    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' A new account clears the job filter before reloading.
        ComboBox3.Text = ""
        If XElenco = True Then
            RiempiLista()
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Skipped while XElenco is False, i.e. during the code's own rebuild of the list.
        If XElenco = True Then
            RiempiLista()
        End If

    End Sub
End Class
