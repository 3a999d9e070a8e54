Imports ADODB

Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole startup in a fixed order: INI settings, then the database connection
    ''' (Connettidb reads the globals set here), splash, login, menu setup, budget-row completion,
    ''' data checks for type 3 users, and finally the font check, which can end the process.
    ''' </summary>
    Private Sub FrmMDI_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim I As FrmSplash
        Dim r As Byte, rr As Byte

        ' The MDI window takes no input until startup finishes; it is re-enabled only after the
        ' login and the budget-row passes.
        Me.Enabled = False
        ' Each leftover file in the startup folder is deleted in its own Try, so a missing or
        ' locked file is ignored and does not stop the other deletions.
        Try
            Kill(Application.StartupPath & "\FC.xxx")
        Catch ex As Exception
        End Try
        Try
            Kill(Application.StartupPath & "\Temp.exe")
        Catch ex As Exception
        End Try
        Try
            Kill(Application.StartupPath & "\FC2.xxx")
        Catch ex As Exception
        End Try
        Try
            Kill(Application.StartupPath & "\Temp2.exe")
        Catch ex As Exception
        End Try


        Me.TransparencyKey = Color.DarkRed ' rendere trasparente lo sfondo nella MDI

        ' GetProcessesByName includes this process, so an upper bound above 0 means at least one
        ' other instance with the same process name is running; loading carries on after the call
        ' either way.
        If UBound(System.Diagnostics.Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Call ActivatePrevInstance(Me.Text)
        End If

        TipoDataBase = LeggiINI(fileini, "DataBase", "TipoDataBase")

        Dim primoAvvio As Boolean = LeggiINI(fileini, "opzioni", "primoAvvio")

        ' Defaults to 1000 and is overridden only when the INI value is numeric, so an empty or
        ' textual maxrecord keeps 1000.
        cerca_NRecords = 1000
        Dim maxrecord As String = LeggiINI(fileini, "DATABASE", "maxrecord")
        If IsNumeric(maxrecord) Then cerca_NRecords = maxrecord


        ' These connection globals must be filled before Connettidb runs further down, because it
        ' builds its connection string from them; the order-approval handlers build their
        ' SqlConnection from the same values.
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

        ' The INI Driver value replaces this default only when it is neither empty nor the text
        ' "nn trovato", which is treated as a missing key.
        DriverXXX = "{SQL Server Native Client 11.0}"
        Dim DriverXXX2 As String = LeggiINI(fileini, "DATABASE", "Driver")
        If DriverXXX2 <> "nn trovato" And DriverXXX2 <> "" Then DriverXXX = DriverXXX2

        ' Val gives 0 for empty or non-numeric text, so the INI year is used only when it is
        ' numeric and non-zero: "2023" gives 2023, "abc" keeps the current year.
        AnnoDefault = Year(Oggi)
        If Val(LeggiINI(fileini, "PARAMETRI", "annodefault")) <> 0 Then AnnoDefault = Val(LeggiINI(fileini, "PARAMETRI", "annodefault"))

        ' Same rule as the year: a zero, empty or non-numeric Excel setting leaves SalvaExcel at
        ' 0.
        SalvaExcel = 0
        If Val(LeggiINI(fileini, "PARAMETRI", "Excel")) <> 0 Then SalvaExcel = Val(LeggiINI(fileini, "PARAMETRI", "Excel"))

        StampanteEtichette = LeggiINI(fileini, "PARAMETRI", "StampanteEtichette")


        StampanteDW = LeggiINI(fileini, "PARAMETRI", "StampanteDocuWare")
        ' A missing StampanteDocuWare key falls back to a fixed printer name.
        If StampanteDW = "nn trovato" Then StampanteDW = "Docuware Printer"

        ' The setting must hold at least three comma-separated numbers, such as "255,255,192";
        ' fewer parts make the indexing fail. Alpha is fixed at 255, so the colour is always
        ' opaque.
        Dim ColoreRGB = Split(LeggiINI(fileini, "OPZIONI", "coloreCampiObbligatori"), ",")
        coloreCampiObbligatori = Color.FromArgb(255, ColoreRGB(0), ColoreRGB(1), ColoreRGB(2))
        colore = coloreCampiObbligatori

        ' The logo child is placed near the bottom-right corner of the MDI window, and DoEvents
        ' paints it before the blocking connection and splash steps.
        Frm_Logo.MdiParent = Me
        Frm_Logo.Show()
        Frm_Logo.Height = 108
        Frm_Logo.Top = Me.Height - Frm_Logo.Height - 150
        Frm_Logo.Left = Me.Width - Frm_Logo.Width - 40
        Application.DoEvents()

        Sede = "MILANO"
        ' Connettidb does nothing if Db is already set; every query below runs on this Db.
        Call Connettidb()

        Call ControllaAggSyvoNor()

        ' The splash is painted once by DoEvents; the wait loop below handles no messages, so the
        ' splash is not repainted while it waits.
        I = New FrmSplash
        I.MdiParent = Me
        I.Show()
        Application.DoEvents()
        ' r and rr hold the seconds field (0-59) as Byte; adding 60 on minute wrap stays within
        ' 119. The loop ends once the difference exceeds 1: starting at 59 and reading 1 gives 61
        ' - 59 = 2, so it exits. The wait is therefore between about one and two seconds.
        r = Val(Format(Now, "ss"))
        Do
            rr = Val(Format(Now, "ss"))
            If rr < r Then
                rr = rr + 60
            End If
            If rr - r > 1 Then Exit Do
        Loop
        I.Close()
        I.Dispose() ' Mono leaves an MDI child open when it is closed during its parent's Load
        Application.DoEvents()

        Me.StatusBar1.Panels.Item(1).Text = Versione

        ' TipoUtente and NomeUtente are read only after this modal dialog returns.
        LoginForm1.ShowDialog()

        ' Only user types 0 and 3 keep these menu entries; every other type has them hidden.
        If TipoUtente <> 0 And TipoUtente <> 3 Then
            Me.MenuItem13.Visible = False
            Me.MenuItem54.Visible = False
            MenuGesTab.Visible = False
            MenuItem2.Visible = False
            Me.MenuItem19.Visible = False
            Me.MenuItem50.Visible = False
            MenuGesTab.Visible = False
            ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Visible = False
            MenuItem70.Visible = False
            ToolStripMenuItem3.Visible = False
        End If

        Me.ToolBar1.Visible = True
        ' Type 2 users also lose the toolbar's second button (index 1).
        If TipoUtente = 2 Then Me.ToolBar1.Buttons.Item(1).Visible = False


        Dim strSQL As String = ""
        ' An error in either pass below is caught and ignored and startup goes on; if the first
        ' pass fails, the second is skipped.
        Try

            ' The left join with "Commessa Is Null" keeps only the Job/CostCenter pairs, among
            ' analytic rows with the fixed CodeType, that have no row yet in CC_BudgetStorico_CC.
            ' Running it again finds nothing new, because every pair was inserted the first time.
            strSQL = "Select Job, CostCenter, ISNULL(Sum(Amount),0) as Budget, Commessa, CentroDiCosto FROM Briririo_Net.dbo.MA_CostAccEntriesDetail as TblA Left Join "
            strSQL = strSQL & "(Select * from CC_BudgetStorico_CC) as TblB on TblA.Job = TblB.Commessa and TblA.CostCenter = TblB.CentroDiCosto where CodeType = 7995392 "
            strSQL = strSQL & "and Commessa Is Null Group By CostCenter, Job, Commessa, CentroDiCosto Order By Job, CostCenter"
            ' RSElenco is the shared list recordset also used by the menu handlers, so each pass
            ' closes it before it is opened again.
            RSElenco.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RSElenco.EOF
                ' The insert has no column list, so the values are matched to the table's columns
                ' by position: job, cost centre, then 0. Appending "" turns a Null field into an
                ' empty string, and doubling single quotes keeps each value a single literal.
                Dim sql As String = "Insert into CC_BudgetStorico_CC Values('" & Replace(RSElenco.Fields("Job").Value & "", "'", "''") & "', '" & Replace(RSElenco.Fields("CostCenter").Value & "", "'", "''") & "', 0)"
                Db.Execute(sql)
                RSElenco.MoveNext()
            Loop
            RSElenco.Close()

            ' Same completion pass on the second ERP database, filling CC_BudgetStorico_IE.
            strSQL = "Select Job, CostCenter, ISNULL(Sum(Amount),0) as Budget, Commessa, CentroDiCosto FROM DorbeVan_Net.dbo.MA_CostAccEntriesDetail as TblA Left Join "
            strSQL = strSQL & "(Select * from CC_BudgetStorico_IE) as TblB on TblA.Job = TblB.Commessa and TblA.CostCenter = TblB.CentroDiCosto where CodeType = 7995392 "
            strSQL = strSQL & "and Commessa Is Null Group By CostCenter, Job, Commessa, CentroDiCosto Order By Job, CostCenter"
            RSElenco.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RSElenco.EOF
                Dim sql As String = "Insert into CC_BudgetStorico_IE Values('" & Replace(RSElenco.Fields("Job").Value & "", "'", "''") & "', '" & Replace(RSElenco.Fields("CostCenter").Value & "", "'", "''") & "', 0)"
                Db.Execute(sql)
                RSElenco.MoveNext()
            Loop
            RSElenco.Close()


        Catch ex As Exception

        End Try

        Me.Enabled = True


        ' The name is compared in upper case, so one specific user gets Frm_Menu_SZ whatever case
        ' the name is typed in; all other users get Frm_Menu.
        If NomeUtente.ToUpper <> "SZ" Then
            Frm_Menu.MdiParent = Me
            Frm_Menu.Show()
            Frm_Menu.Top = 5
            Frm_Menu.Left = 5
        Else
            Frm_Menu_SZ.MdiParent = Me
            Frm_Menu_SZ.Show()
            Frm_Menu_SZ.Top = 5
            Frm_Menu_SZ.Left = 5
        End If

        ' Type 3 users get a series of consistency checks on purchase orders and purchase
        ' documents. Each check shows one modal message per matching row, so many matches mean
        ' many prompts before startup continues. One RS object is reused, so every Open must be
        ' followed by its Close before the next query.
        If TipoUtente = 3 Then

            Dim RS As New Recordset
            ' Checks on header (B.) fields report only the order number, while checks on detail
            ' (A.) fields add the Item. CostCenter is compared as text, so '650' and '1000' pass
            ' "< '700'" but '8' does not. The OffSet condition keeps only lines whose offset
            ' starts with 'CB' or is in the fixed list. Only dates from 2021 onward are checked.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseOrdDetails as A Left Join Briririo_Net.dbo.MA_PurchaseOrd as B on A.PurchaseOrdId = B.PurchaseOrdId where B.CostCenter < '700' and B.CostCenter <> '' and B.Job = '' and Year(A.OrderDate) > 2020 " & _
                     " and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Ordine Cantieri numero " & RS.Fields("InternalOrdNo").Value & " privo di commessa")
                RS.MoveNext()
            Loop
            RS.Close()
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseOrdDetails as A Left Join Briririo_Net.dbo.MA_PurchaseOrd as B on A.PurchaseOrdId = B.PurchaseOrdId where A.CostCenter < '700' and A.CostCenter <> '' and A.Job = '' and Year(A.OrderDate) > 2020 " & _
                    "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Ordine Cantieri numero " & RS.Fields("InternalOrdNo").Value & "/" & RS.Fields("Item").Value & " privo di commessa")
                RS.MoveNext()
            Loop
            RS.Close()
            ' Job 'GENER001' is exempt from the missing-cost-centre checks, both here and in the
            ' detail version below.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseOrdDetails as A Left Join Briririo_Net.dbo.MA_PurchaseOrd as B on A.PurchaseOrdId = B.PurchaseOrdId where B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter = '' and Year(A.OrderDate) > 2020 " & _
                    "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Ordine Cantieri numero " & RS.Fields("InternalOrdNo").Value & " privo di centro di costo")
                RS.MoveNext()
            Loop
            RS.Close()
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseOrdDetails as A Left Join Briririo_Net.dbo.MA_PurchaseOrd as B on A.PurchaseOrdId = B.PurchaseOrdId where A.Job <> 'GENER001' and A.Job <> '' and A.CostCenter = '' and Year(A.OrderDate) > 2020 " & _
                    "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Ordine Cantieri numero " & RS.Fields("InternalOrdNo").Value & "/" & RS.Fields("Item").Value & " privo di centro di costo")
                RS.MoveNext()
            Loop
            RS.Close()

            ' Lines with SuppQuotaId 0 on a job order with a cost centre below '700' are reported
            ' as having no reference to an offer.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseOrdDetails as A Left Join Briririo_Net.dbo.MA_PurchaseOrd as B on A.PurchaseOrdId = B.PurchaseOrdId where A.SuppQuotaId = 0 and B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter < '700' and Year(A.OrderDate) > 2020 " & _
             "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Ordine Cantieri numero " & RS.Fields("InternalOrdNo").Value & "/" & RS.Fields("Item").Value & " privo di riferimento all'offerta")
                RS.MoveNext()
            Loop
            RS.Close()

            ' The same four job and cost-centre checks are repeated on purchase documents, using
            ' DocumentDate and DocNo instead of OrderDate and the order number.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where B.CostCenter < '700' and B.CostCenter <> '' and B.Job = '' and Year(A.DocumentDate) > 2020 " & _
                    " and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & " privo di commessa")
                RS.MoveNext()
            Loop
            RS.Close()
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where A.CostCenter < '700' and A.CostCenter <> '' and A.Job = '' and Year(A.DocumentDate) > 2020 " & _
                     "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & "/" & RS.Fields("Item").Value & " privo di commessa")
                RS.MoveNext()
            Loop
            RS.Close()
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter = '' and Year(A.DocumentDate) > 2020 " & _
                     "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & " privo di centro di costo")
                RS.MoveNext()
            Loop
            RS.Close()
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where A.Job <> 'GENER001' and A.Job <> '' and A.CostCenter = '' and Year(A.DocumentDate) > 2020 " & _
                    "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & "/" & RS.Fields("Item").Value & " privo di centro di costo")
                RS.MoveNext()
            Loop
            RS.Close()

            ' Documents with PurchaseOrdId 0 are reported only when their notes are not empty and
            ' their document type and BillOfLadingId differ from the fixed values; the message
            ' adds the document year.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where A.PurchaseOrdId = 0 and B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter < '700' and Year(A.DocumentDate) > 2020 " & _
                     "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')" & _
                     " and A.DocumentType <> 9830400 and BillOfLadingId <> 99999 and A.Notes <> ''"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & "/" & Year(RS.Fields("DocumentDate").Value) & "/" & RS.Fields("Item").Value & " privo di riferimento all'ordine")
                RS.MoveNext()
            Loop
            RS.Close()

            ' Job groups that jobs refer to but that are missing from MA_JobGroups: the left join
            ' leaves B.GroupCode Null exactly for those groups.
            strSQL = "Select A.GroupCode from DorbeVan_Net.dbo.MA_Jobs as A left Join DorbeVan_Net.dbo.MA_JobGroups as B on A.GroupCode = B.GroupCode where A.GroupCode <> '' and B.GroupCode is Null"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Gruppo commesse " & RS.Fields("GroupCode").Value & " non trovato in DorbeVan")
                RS.MoveNext()
            Loop
            RS.Close()

            strSQL = "Select A.GroupCode from Briririo_Net.dbo.MA_Jobs as A left Join Briririo_Net.dbo.MA_JobGroups as B on A.GroupCode = B.GroupCode where A.GroupCode <> '' and B.GroupCode is Null"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Gruppo commesse " & RS.Fields("GroupCode").Value & " non trovato in Cantieri")
                RS.MoveNext()
            Loop
            RS.Close()




            ' Documents whose header JournalEntryId is 0 are reported as not linked to a journal
            ' entry, with the same filters as the missing-order check; the next query runs the
            ' same check on the second database.
            strSQL = "Select * from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where B.JournalEntryId = 0 and B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter < '700' and Year(A.DocumentDate) > 2020 " & _
                    "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')" & _
                    " and A.DocumentType <> 9830400 and BillOfLadingId <> 99999 and A.Notes <> ''"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto Cantieri numero " & RS.Fields("DocNo").Value & "/" & Year(RS.Fields("DocumentDate").Value) & "/" & RS.Fields("Item").Value & " privo di riferimento alla primanota")
                RS.MoveNext()
            Loop
            RS.Close()

            strSQL = "Select * from DorbeVan_Net.dbo.MA_PurchaseDocDetail as A Left Join DorbeVan_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId where B.JournalEntryId = 0 and B.Job <> 'GENER001' and B.Job <> '' and B.CostCenter < '700' and Year(A.DocumentDate) > 2020 " & _
                     "and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010')" & _
                    " and A.DocumentType <> 9830400 and BillOfLadingId <> 99999 and A.Notes <> ''"
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do Until RS.EOF
                MsgBox("Documento acquisto DorbeVan numero " & RS.Fields("DocNo").Value & "/" & Year(RS.Fields("DocumentDate").Value) & "/" & RS.Fields("Item").Value & " privo di riferimento alla primanota")
                RS.MoveNext()
            Loop
            RS.Close()

        End If


        ' Controllo installazione font

        Dim Trovato As Boolean = False

        ' The Length guard keeps Substring from failing on names shorter than nine characters. A
        ' family such as "Recursive Mono" matches, while "Arial" is skipped.
        For Each s As System.Drawing.FontFamily In New System.Drawing.Text.InstalledFontCollection().Families()
            If s.Name.Length >= 9 Then
                If s.Name.Substring(0, 9).ToUpper = "RECURSIVE" Then
                    Trovato = True
                    Exit For
                End If
            End If
        Next

        If Trovato = False Then
            Try
                ' The file path is relative, so it resolves against the current directory, not
                ' StartupPath; a missing file is ignored.
                Kill("Recursive_VF_1.078.ttf")
            Catch ex As Exception

            End Try
            ' The FTP credentials come from the INI section named after the host.
            Dim FTP As New Utilities.FTP.FTPclient("ftp.update-server.example", LeggiINI(fileini, "ftp.update-server.example", "User"), LeggiINI(fileini, "ftp.update-server.example", "PassWord"))
            Try
                FTP.Download("www.update-server.example/download/update/Recursive_VF_1.078.ttf", "Recursive_VF_1.078.ttf", False)
            Catch ex As Exception
                ' If the download fails, Load ends here and the process stays open without the
                ' font.
                MsgBox("Errore nel download del font")
                Exit Sub
            End Try
            MsgBox("Verrà ora attivata una finetra per l'installazione di un font necessario al programma. In quella finestra premere "" Installa"" e successivamente chiudere il programma di installazione del font")
            ' Process.Start does not wait for the font installer; the modal message that follows
            ' holds the code until the user confirms.
            Process.Start("Recursive_VF_1.078.ttf")
            MsgBox("Programma aggiornato. Il programma viene chiuso e riavviato automaticamente. ")
            ' A new instance is started with the program user and password, and End then
            ' terminates this process at once, skipping the rest of Load.
            Shell(Application.StartupPath & "\SyvoNor.exe " & UserPGM & "," & PasswordPGM, AppWinStyle.MinimizedFocus)
            End
        End If


        strSQL = "Select JournalEntryId, Line, PostingDate, Notes, Amount, Dare, Avere, B.[Descrizioni Aggiuntive], [Data Contabile] from Briririo_Net.dbo.MA_JournalEntriesGLDetail as A" & vbCrLf &
        "Left Join HomeBanking as B on Convert(Int, Day(A.PostingDate))  = Convert(Int, Left(B.[Data Contabile], 2)) and (Round(A.Amount,2) = Round(B.Dare,2) or Round(A.Amount,2) = Round(B.Avere,2))" & vbCrLf &
        "" & vbCrLf &
        "where Year(PostingDate) = 2024 and Month(PostingDate) = 12 and Account = 'AC0423020001' and [Descrizioni Aggiuntive] is Null" & vbCrLf &
        "" & vbCrLf &
        "Union All" & vbCrLf &
        "" & vbCrLf &
        "Select 0, 0, '', '', 0, Sum(Dare) as Dare, Sum(Avere) as Avere, '' as Descri, Data from (" & vbCrLf &
        "Select ISNULL(JournalEntryId, 0) as JournalEntryId, IsNull(Line, 0) as Line, ISNUll(PostingDate, '') as PostingDate, isNull(Notes, '') as Notes, IsNull(Amount, 0) as Amount, IsNull(Dare, 0) as Dare, IsNull(Avere, 0) as Avere, B.[Descrizioni Aggiuntive], [Data Contabile] as Data from HomeBanking as B " & vbCrLf &
        "Left Join Briririo_Net.dbo.MA_JournalEntriesGLDetail as A on Convert(Int, Left(B.[Data Contabile], 2)) = Convert(Int, Day(A.PostingDate)) and (Round(B.Dare,2) = Round(A.Amount,2) or Round(B.Avere,2) = Round(A.Amount,2))" & vbCrLf &
        "" & vbCrLf &
        "where Right([Data Contabile],7) = '12.2024'  and JournalEntryId is Null) as Tbl Group By Data" & vbCrLf &
        "" & vbCrLf &
        "Order By [Data Contabile]"

        strSQL = "DECLARE @sql nvarchar(max) = ''" & vbCrLf &
        "        DECLARE @results TABLE (" & vbCrLf &
        "            Azienda nvarchar(2)," & vbCrLf &
        "            -- Aggiungi qui le colonne che vuoi selezionare dalla tabella" & vbCrLf &
        "            IBAN nvarchar(27)," & vbCrLf &
        "            Account Varchar(12)" & vbCrLf &
        "            -- ... altri campi" & vbCrLf &
        "        )" & vbCrLf &
        "" & vbCrLf &
        "        -- Supponiamo che la tabella con i nomi dei database sia DatabaseList nel database Master" & vbCrLf &
        "        SELECT @sql = @sql + " & vbCrLf &
        "            'UNION ALL" & vbCrLf &
        "            SELECT " & vbCrLf &
        "                ''' + Codice + ''' as Azienda," & vbCrLf &
        "                IBAN," & vbCrLf &
        "                Account" & vbCrLf &
        "            FROM ' + QUOTENAME(DatabaseName) + '.dbo.MA_BanksAccounts where IBAN <> '''' and Len(IBAN) = 27" & vbCrLf &
        "            '" & vbCrLf &
        "        FROM AA_Aziende" & vbCrLf &
        "        WHERE DatabaseName IS NOT NULL and Attiva = 1" & vbCrLf &
        "" & vbCrLf &
        "        -- Rimuovi il primo UNION ALL" & vbCrLf &
        "        SET @sql = STUFF(@sql, 1, 10, '')" & vbCrLf &
        "" & vbCrLf &
        "                EXEC(@sql)"

    End Sub

End Class
