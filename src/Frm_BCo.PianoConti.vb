' Menu handlers for the Frm_BCo form that import a chart of accounts from Excel, generate deferral
' entries and open SQL-based reports. The Excel import is the only handler that writes to its own
' SqlConnection, and it does all its steps inside one SqlTransaction. The report handlers share a
' pattern: they build the SQL text, store it in QryElenco, open RSElenco on Db, fill
' Frmelenco.ListView1 through riempio_elenco, close the recordset and then show Frmelenco modally.
' Most handlers take the company code from the first two characters of ComboBox1 and the year from
' ComboBox3. TestoSql doubles the quotes in values that are spliced into SQL literals.
Imports System.Windows.Forms
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports ADODB
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft
Imports System.Management
Imports Microsoft.Office.Interop
Imports System.Data
Imports SYVONORLibScrittureContabili
Imports System.Data.Odbc
Imports System.Data.SqlTypes
Imports System.Data.SqlClient


Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces one company's BC_PianoDeiConti rows with the accounts read from the "Piano dei
    ''' conti" sheet of a chosen workbook, going through the Scr_BC_PianoDeiConti_Excel staging
    ''' table.
    ''' </summary>
    Private Sub Mnu_PianoDeiConti_Click(sender As Object, e As EventArgs) Handles Mnu_PianoDeiConti.Click

        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If

        Dim Azienda As String
        Azienda = ComboBox1.Text.Substring(0, 2)

        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If

        ' The file name is reset first, so cancelling the dialog leaves it empty and the check
        ' below treats that as an abort, because the ShowDialog result itself is not inspected.
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.DefaultExt = "*.xls*"
        Me.OpenFileDialog1.AddExtension = True
        Me.OpenFileDialog1.Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
        Me.OpenFileDialog1.Title = "Importazione budget"
        Me.OpenFileDialog1.CheckFileExists = False

        Me.OpenFileDialog1.ShowDialog()
        Dim ImportaIn As String
        ImportaIn = Me.OpenFileDialog1.FileName
        If ImportaIn = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")
            Exit Sub
        End If

        Dim MyFile As [String]
        MyFile = ImportaIn
        Dim cnt As Integer = 1

        Dim Rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        Dim rs3 As New ADODB.Recordset
        Dim PosDash As Integer
        If MsgBox("Procedo con l'elaborazione del file " & ImportaIn & "?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + vbYesNo, "Importazione scritture contabili da BC") = vbNo Then Exit Sub


        Dim strConnection As String

        ' Assembled from the module-level server, user, password and database settings and kept in
        ' conDataTable.
        conDataTable = "server=" + ServerXXX + ";uid=" + UserXXX + ";pwd=" + DECRIPTA(PasswordXXX) + ";DATABASE=" + DataBaseXXX
        Dim conSQL As New SqlConnection(conDataTable)
        conSQL.Open()

        Dim mytransA As SqlTransaction = Nothing
        Dim cmd As SqlCommand
        Dim reader As SqlDataReader
        Dim CmdA As String
        Dim ImportoMovimento As Double
        Dim IDScrittura As Long
        Dim RigaScrittura As Integer

        ' The staging wipe, bulk copy, company delete and insert share this transaction, so a
        ' failure at any step rolls all of them back. Each command and the SqlBulkCopy must be
        ' given mytransA, because ADO.NET rejects commands on a connection with a pending local
        ' transaction unless they enlist in it.
        mytransA = conSQL.BeginTransaction
        Try
            'svuotamento tabella delle scritture provvisorie da Excel
            Frm_Attesa.Show()
            Frm_Attesa.Label1.Text = "Apro file Excel"
            Application.DoEvents()
            cmd = New SqlCommand("Delete from Scr_BC_PianoDeiConti_Excel", conSQL, mytransA)
            cmd.ExecuteNonQuery()

            Dim objConnectionExcel As Object
            objConnectionExcel = New OleDbConnection
            ' The ACE provider reads .xlsx as "Excel 12.0 Xml" and anything else as "Excel 8.0".
            ' HDR=YES makes the first sheet row the column names, which is where [Nr.], [Nome] and
            ' [Economico/Patrimoniale] in the insert below come from.
            objConnectionExcel.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MyFile & ";Extended Properties='" & If(MyFile.ToLower().EndsWith(".xlsx"), "Excel 12.0 Xml", "Excel 8.0") & ";HDR=YES;'"
            objConnectionExcel.Open()

            ' The trailing $ tells the Excel OLE DB provider to address the whole worksheet rather
            ' than a named range.
            Dim sheetName = "Piano dei conti$"

            Dim sql As String = "Select * from [" & sheetName & "]"

            sql = sql.Replace(vbNewLine, " ")
            sql = sql.Replace(vbTab, " ")

            Dim datasetExcel = New DataSet
            Dim dataAdapter As Object
            Dim objCommand As Object
            Dim dataTable As Object

            objCommand = New OleDbCommand()
            objCommand.Connection = objConnectionExcel
            objCommand.CommandText = sql

            dataTable = New DataTable
            dataTable.TableName = "Piano dei conti"

            dataAdapter = New OleDbDataAdapter()
            dataAdapter.SelectCommand = objCommand

            'trasferimento su tabella Excel del pian dei conti BC
            Using bulkCopy = New SqlBulkCopy(conSQL, SqlBulkCopyOptions.Default, mytransA)
                ' The adapter opens the sheet and loads every row into dataTable before anything
                ' is sent to SQL Server.
                dataAdapter.Fill(dataTable)
                datasetExcel.Tables.Add(dataTable)

                Frm_Attesa.Label1.Text = "Importo dati da Excel"
                Application.DoEvents()
                Threading.Thread.Sleep(1000)

                bulkCopy.DestinationTableName = "Scr_BC_PianoDeiConti_Excel"
                ' No ColumnMappings are set, so SqlBulkCopy maps by ordinal position. The sheet's
                ' column order must therefore match the column order of
                ' Scr_BC_PianoDeiConti_Excel.
                bulkCopy.WriteToServer(dataTable)
            End Using

            Frm_Attesa.Label1.Text = "Trasferisco i dati nella tabella"
            Application.DoEvents()
            Threading.Thread.Sleep(1000)

            'trasferimento dati nella tabella del piano dei conti
            cmd = New SqlCommand("Delete from BC_PianoDeiConti where Azienda = @Azienda", conSQL, mytransA)
            cmd.Parameters.AddWithValue("@Azienda", Azienda)
            cmd.ExecuteNonQuery()

            ' Keeps only 12-character account numbers whose last four characters are neither
            ' '0000' nor '9999', plus the single account CB0706090000, which the OR admits
            ' explicitly. For example, CB0706090001 is kept, CB0706099999 is dropped, and a
            ' 10-character number is dropped. Column D is 1 when the sheet says 'Patrimoniale' and
            ' 0 otherwise, including blank cells.
            CmdA = "Insert INTO BC_PianoDeiConti select @Azienda as A, [Nr.] as B, [Nome] as C,
                Case when [Economico/Patrimoniale] = 'Patrimoniale' then 1 else 0 End as D 
                from Scr_BC_PianoDeiConti_Excel where (Right([Nr.], 4) <> '0000' and Right([Nr.], 4) <> '9999' and Len([Nr.]) = 12) or ([Nr.] = 'CB0706090000')"

            cmd = New SqlCommand(CmdA, conSQL, mytransA)
            cmd.Parameters.AddWithValue("@Azienda", Azienda)
            cmd.ExecuteNonQuery()

            mytransA.Commit()
            Frm_Attesa.Close()
            conSQL.Close()

            MsgBox("Fine elaborazione")
        Catch ex As Exception
            ' Any exception rolls back the whole transaction, so the staging table and the
            ' company's previous accounts are left as they were before the import.
            MsgBox("Riscontrati errori..... " & ex.ToString)
            mytransA.Rollback()
            Frm_Attesa.Close()
            conSQL.Close()
        End Try
    End Sub

    Private Sub PlanQuinquennaleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PlanQuinquennaleToolStripMenuItem.Click

        Frm_Plan.ShowDialog()
    End Sub


    ''' <summary>
    ''' Collects journal lines that have a usage period from one or more companies and calls
    ''' GeneraRisconti once for each line.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        Dim StrSql As String = ""
        Dim RS1 As New ADODB.Recordset
        Dim AnnoCompetenza As Integer = 2024
        Dim Prima As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        ' The year of competence is read from the Valore column of parameter row 19 in
        ' AA_Parametri.
        StrSql = "Select * from AA_Parametri where Id = 19"
        RS1.Open(StrSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        AnnoCompetenza = RS1("Valore").Value
        RS1.Close()

        ' One UNION ALL branch is built per company with BC = 0 and SequenzaReport >= 0, and each
        ' branch reads that company's own DatabaseName. "Genera risconti provvisori" (the sender)
        ' takes only the company chosen in ComboBox1.
        Dim Scelta As String = If(sender Is GeneraRiscontiProvvisoriToolStripMenuItem, ComboBox1.Text.Substring(0, 2), "")
        StrSql = "Select * from AA_Aziende where BC = 0 and SequenzaReport >= 0 and (Codice = ? or ? = '') order By Codice"
        ' Both ? placeholders receive Scelta, so an empty Scelta matches every company and a code
        ' matches only that company.
        RS1.Open(ComandoSql(StrSql, Scelta, Scelta), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        StrSql = ""
        While Not RS1.EOF
            ' Prima keeps " Union all " from being placed in front of the first branch.
            If Prima = False Then StrSql = StrSql & " Union all "

            StrSql = StrSql & "Select '" & RS1("Codice").Value & "' as Azienda, TblA.JournalEntryId, TblA.Line, TblA.SubId, TblA.Account, TblE.Description, TblA.PostingDate, Cast(TblA.Amount as Decimal(15,2)) as Amount, " &
                                "StartingOfUseDate, EndingOfUseDate, '" & RS1("DatabaseName").Value & "' as dbName, TblF.CRRefId "
            ' The left join to BCO_PNotaRGenRisc lets the Stato test below keep lines with no
            ' record there, as well as lines whose Stato is anything other than 'OK'.
            StrSql = StrSql & "from " & RS1("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail as TblA " &
                              "Left Join BCO_PNotaRGenRisc AS TblC ON TblA.JournalEntryId = TblC.IdPNota and TblA.SubId = TblC.Riga and TblC.Azienda = '" & RS1("Codice").Value & "' "
            StrSql = StrSql & "Left Join " & RS1("DatabaseName").Value & ".dbo.MA_ChartOfAccounts as TblE on TblA.Account = TblE.Account "
            StrSql = StrSql & "Left Join " & RS1("DatabaseName").Value & ".dbo.MA_CostAccEntries as TblF on TblA.JournalEntrYId = TblF.CRRefId and TblA.SubId = TblF.CRRefSubId "

            ' The periods are compared as year*100+month. A line is kept when the start month
            ' differs from the end month or from the accrual month. For example, a start of
            ' Y*100+3 and an end of Y*100+5 differ, so the line is kept, while a line whose three
            ' dates all fall in one month is skipped. Requiring TblF.CrRefId to be non-null makes
            ' the cost-accounting join act as an inner join.
            StrSql = StrSql & "where Year(TblA.PostingDate) = " & AnnoCompetenza & " And ( Stato Is NULL Or Stato <> 'OK' )" &
                              " And YEAR ( StartingOfUseDate ) <> 1799 And YEAR ( EndingOfUseDate ) <> 1799 " &
                              "And (Year(StartingOfUseDate) * 100 + MONTH ( StartingOfUseDate ) <> YEAR ( EndingOfUseDate ) * 100 + MONTH ( EndingOfUseDate ) or " &
                              " Year(StartingOfUseDate) * 100 + MONTH ( StartingOfUseDate ) <> YEAR ( TblA.AccrualDate ) * 100 + MONTH ( TblA.AccrualDate )) " &
                              "And TblA.Account > 'C' and TblF.CrRefId is not Null "
            Prima = False

            RS1.MoveNext()
        End While
        RS1.Close()
        ' The ORDER BY is appended once after the last branch, so it sorts the combined UNION ALL
        ' result.
        StrSql = StrSql & "Order by Azienda, TblA.Account, TblA.PostingDate"
        RS1.Open(StrSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While Not RS1.EOF
            ' The last argument is the company code, a dash and the year, for example "03-"
            ' followed by AnnoCompetenza.
            GeneraRisconti(RS1("Azienda").Value, RS1("dbName").Value, RS1("JournalEntryId").Value, RS1("SubId").Value, RS1("Azienda").Value & "-" & AnnoCompetenza.ToString)

            ' Label27 counts the processed lines. Val turns a non-numeric caption into 0 before it
            ' is incremented.
            Label27.Text = Val(Label27.Text) + 1
            Application.DoEvents()
            RS1.MoveNext()
        End While
        RS1.Close()

        Cursor.Current = Cursors.Default
        MsgBox("Operazione terminata")

        Exit Sub

    End Sub

    ''' <summary>
    ''' Lists the year's cost-accounting movements that have no link in BCO_MovBudgetRDVociMovAnaR,
    ''' using a left join followed by an IS NULL test.
    ''' </summary>
    Private Sub ElencoMovimentiNonAssociatiToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ElencoMovimentiNonAssociatiToolStripMenuItem1.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere l'azienda su cui operare!")
            Me.ComboBox1.Focus()
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim quer As String
        Dim Azienda As String = TestoSql(ComboBox1.Text.Substring(0, 2))
        Dim Anno As Integer = CInt(ComboBox3.Text)
        quer = "Select Job as Commessa, TblB.Account as Conto, TbPdC.Description as DescrizioneConto, CostCenter as Centro, TblA.AccrualDate as DtaComp, " &
        "Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2))as Dare, "
        quer = quer & "Cast(Case When TblA.DebitCreditSign = 4980737 then Abs(Amount) else 0 End as Decimal(15,2)) as Avere, TblA.Notes as NoteSTD, TblA.EntryId "

        If BC = False Then
            quer = quer & "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
        Else
            ' This branch builds the same column set from BC_MovimentiIndustriale. Job comes from
            ' ComboBox2, CodeType is 0 so the CodeType filter always passes, and ValueDate serves
            ' as both AccrualDate and PostingDate. TblB rejoins the same table on Id only to
            ' supply Account.
            quer = quer & "FROM (Select *, Id as EntryId, 0 as Line, '" & TestoSql(Me.ComboBox2.Text) & "' as Job, 0 as CodeType, '' as CostCenter, ValueDate as AccrualDate, ValueDate as PostingDate, Id as RefNo, 0 as Perc, '' as Notes from BC_MovimentiIndustriale where Azienda = '" & Azienda & "') as TblA "
            quer = quer & "Left Join (Select Id, '' as Notes, Account from BC_MovimentiIndustriale where Azienda = '" & Azienda & "') as TblB on TblA.Id = TblB.Id "
        End If

        If BC = False Then
            quer = quer & "LEFT JOIN " & nDataBase & ".dbo.MA_ChartOfAccounts as TbPdC on TblB.Account = TbPdC.account "
        Else
            quer = quer & "LEFT JOIN (Select Conto, Descri as Description from BCO_ZRiclassifica_PDC_DB where Id_AZ = '" & Azienda & "') as TbPdC on TblB.Account = TbPdC.Conto "
        End If
        quer = quer & "LEFT JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and TblC.Azienda = '" & Azienda & "' and Anno = " & Anno.ToString()
        ' Account > 'CA' is a string comparison, so it keeps accounts that sort after 'CA'.
        quer = quer & " where Year(TblA.PostingDate) = " & Anno.ToString() & " and TblC.IdMovAna is Null and TblA.CodeType <> 7995392 and TblA.Account > 'CA' Order By TblB.Account "

        QryElenco = quer
        RSElenco.Open(quer, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()

    End Sub

    ''' <summary>
    ''' The form is closed explicitly after the modal dialog returns.
    ''' </summary>
    Private Sub ElencoContiperControlloNonRiclassificatiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoContiperControlloNonRiclassificatiToolStripMenuItem.Click
        Frm_RiclassificaConti_Economico.ShowDialog()
        Frm_RiclassificaConti_Economico.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds a monthly budget table with one row per company, job and account, summing
    ''' ImportoBudget from BCO_MovBudgetRDVociTempi into twelve month columns.
    ''' </summary>
    Private Sub RiepilogoVociTempiToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RiepilogoVociTempiToolStripMenuItem1.Click
        If ComboBox1.Text = "" Or ComboBox3.Text = "" Then
            MsgBox("Scegliere azienda e anno........", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        Dim StrSql As String = ""
        Dim Anno As Integer = CInt(ComboBox3.Text)
        ' The inner level groups by MeseComp and routes each amount into its month column through
        ' CASE. The outer level then sums over the months. For example, two rows with MeseComp 3
        ' worth 100 and 50 give MAR = 150 and zero in every other column. The year is written into
        ' the result as a literal Anno column.
        StrSql = "SELECT     Azienda, PdC, Descri, Commessa, " & Anno.ToString() & " as Anno, SUM(GEN) AS GEN, SUM(FEB) AS FEB, SUM(MAR) AS MAR, SUM(APR) AS APR, SUM(MAG) AS MAG, SUM(GIU) AS GIU, SUM(LUG) 
                      AS LUG, SUM(AGO) AS AGO, SUM([SET]) AS [SET], SUM(OTT) AS OTT, SUM(NOV) AS NOV, SUM(DIC) AS DIC, Riclassifica, RiclAgg
FROM         (SELECT     Azienda, Commessa, PdC, Descri, Riclassifica, RiclAgg, MeseComp, SUM(CASE MeseComp WHEN 1 THEN ImportoBudget ELSE 0 END) AS GEN, 
                                              SUM(CASE MeseComp WHEN 2 THEN ImportoBudget ELSE 0 END) AS FEB, SUM(CASE MeseComp WHEN 3 THEN ImportoBudget ELSE 0 END) AS MAR, 
                                              SUM(CASE MeseComp WHEN 4 THEN ImportoBudget ELSE 0 END) AS APR, SUM(CASE MeseComp WHEN 5 THEN ImportoBudget ELSE 0 END) AS MAG, 
                                              SUM(CASE MeseComp WHEN 6 THEN ImportoBudget ELSE 0 END) AS GIU, SUM(CASE MeseComp WHEN 7 THEN ImportoBudget ELSE 0 END) AS LUG, 
                                              SUM(CASE MeseComp WHEN 8 THEN ImportoBudget ELSE 0 END) AS AGO, SUM(CASE MeseComp WHEN 9 THEN ImportoBudget ELSE 0 END) AS [SET], 
                                              SUM(CASE MeseComp WHEN 10 THEN ImportoBudget ELSE 0 END) AS OTT, SUM(CASE MeseComp WHEN 11 THEN ImportoBudget ELSE 0 END) AS NOV, 
                                              SUM(CASE MeseComp WHEN 12 THEN ImportoBudget ELSE 0 END) AS DIC
                       FROM          (SELECT     BCO_MovBudgetRDVoci.Azienda, BCO_MovBudgetRDVoci.Commessa, BCO_MovBudgetRDVoci.PdC, 
                                                                      BCO_MovBudgetRDVociTempi.MeseComp, BCO_MovBudgetRDVociTempi.ImportoBudget
                                               FROM          BCO_MovBudgetRDVoci INNER JOIN
                                                                      BCO_MovBudgetRDVociTempi ON BCO_MovBudgetRDVoci.IdMov = BCO_MovBudgetRDVociTempi.IdMov
                                               WHERE      (BCO_MovBudgetRDVoci.Azienda = '" & TestoSql(ComboBox1.Text.Substring(0, 2)) & "') and Pdc > 'C'  and BCO_MovBudgetRDVoci.Anno = " & Anno.ToString() & " "
        ' An empty ComboBox2 leaves the job filter out, so every job of the company and year is
        ' listed.
        If ComboBox2.Text <> "" Then
            StrSql = StrSql & "AND (BCO_MovBudgetRDVoci.Commessa = '" & TestoSql(ComboBox2.Text) & "')"
        End If

        ' The RiclAgg <> 'ZZ' test sits in the ON clause of a left join. Accounts classified 'ZZ'
        ' therefore stay in the result, but with null Descri, Riclassifica and RiclAgg.
        StrSql = StrSql & ") Tbl1 Left Join BCO_ZRiclassifica_PDC_DB as Tbl3 on Tbl1.Pdc = Tbl3.Conto and Tbl1.Azienda = Tbl3.ID_Az and Tbl3.RiclAgg <> 'ZZ'
                       GROUP BY Azienda, Commessa, PdC, Descri, Riclassifica, RiclAgg, MeseComp) Tbl2
GROUP BY Azienda, Commessa, PdC, Descri, Riclassifica, RiclAgg

Order by Azienda, Commessa, Pdc"

        QryElenco = StrSql

        RSElenco.Open(StrSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

        Frmelenco.ShowDialog()
    End Sub


    Private Sub ElencoCompletoTempiToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ElencoCompletoTempiToolStripMenuItem1.Click

        Frm_EstraiArchiviazione.ShowDialog()
        Frm_EstraiArchiviazione.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Lists, per job, the sum of forecast minus actual amounts over its accounts, showing only
    ''' jobs whose total is not zero. It exits silently if the company or year is missing.
    ''' </summary>
    Private Sub CommesseConScrittureDaAssociareToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CommesseConScrittureDaAssociareToolStripMenuItem1.Click
        If ComboBox1.Text = "" Or ComboBox3.Text = "" Then Exit Sub

        Dim Azienda As String = TestoSql(ComboBox1.Text.Substring(0, 2))
        Dim Anno As Integer = CInt(ComboBox3.Text)

        Dim StrSql As String
        ' For each account and job, C is the forecast (the summed ImportoBudget taken from
        ' BCO_MovBudgetRDVociTempi through TblE) minus the T2 amount. For example, a forecast of
        ' 1000 with a T2 amount of 800 gives 200. The outermost level adds these per job and drops
        ' totals that round to 0.00.
        StrSql = "Select Commessa, Cast(Sum(C) as Decimal(10,2)) as DaAssociare from (

SELECT
	Commessa, Pdc,
	Descrizione,
	Forecast - ISNULL( C, 0 ) AS  C 
FROM
	(
	SELECT
		PdC, Commessa, 
		Descrizione,
		ISNULL( BGTIniziale, 0 ) AS BGTIniziale,
		SUM ( ISNULL( Forecast, 0 ) ) AS Forecast,
		MAX ( Consuntivo ) AS Consuntivo 
	FROM
		(
		SELECT
			TblB.IdMov,
			TblA.PdC, TblA.Commessa, 
			TblD.Description AS Descrizione,
			TblBudget.ImportoBGTInizio AS BGTIniziale,
			ImportoBudget AS Forecast,
		ISNULL( SUM ( CASE WHEN TblC.DebitCreditSign = 4980736 THEN - TblC.Amount ELSE TblC.Amount END ), 0 ) AS Consuntivo 
FROM
	BCO_MovBudgetRD AS TblA
	LEFT JOIN BCO_BudgetRD AS TblBudget ON TblA.Pdc = TblBudget.Pdc 
	AND TblBudget.Azienda = '" & Azienda & "' 
	AND TblA.Anno = TblBudget.Anno 
	AND TblA.Commessa = TblBudget.Commessa
	LEFT JOIN BCO_MovBudgetRDVoci AS TblB ON TblA.Pdc = TblB.Pdc 
	AND TblB.Azienda = '" & Azienda & "' 
	AND TblA.Anno = TblB.Anno 
	AND TblA.Commessa = TblB.Commessa
	LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntriesDetail AS TblC ON TblA.PdC = TblC.Account 
	AND YEAR ( TblC.AccrualDate ) = " & Anno.ToString() & " 
	AND Job <> '' 
	AND CodeType <> 7995392 "

        StrSql = StrSql & "LEFT JOIN " & nDataBase & ".dbo.MA_ChartOfAccounts AS TblD ON TblA.Pdc = TblD.Account "

        If BC = True Then
            StrSql = StrSql & "LEFT JOIN (Select Conto as Account, Descri as Description from BCO_ZRiclassifica_PDC_DB where Id_AZ = '" & Azienda & "') as TbPdC on TblA.Pdc = TbPdC.account "
        End If

        ' TblD.Description LIKE '%%' is false for a NULL description, so accounts missing from
        ' MA_ChartOfAccounts are excluded even though the join is a left join.
        StrSql = StrSql & "LEFT OUTER JOIN ( SELECT IdMov, SUM ( ImportoBudget ) AS ImportoBudget FROM BCO_MovBudgetRDVociTempi GROUP BY IdMov ) AS TblE ON TblB.IdMov = TblE.IdMov 
WHERE
	TblA.Azienda = '" & Azienda & "' 
	AND TblA.Anno = '" & Anno.ToString() & "' 
	AND TblD.Description LIKE '%%' 
	AND LEFT ( TblA.Pdc, 1 ) >= 'C' 
	AND TblA.Commessa <> '' 
GROUP BY
	TblB.IdMov,
	TblA.PdC, TblA.Commessa, 
	TblD.Description,
	TblBudget.ImportoBGTInizio,
	TblE.ImportoBudget 
	) AS T 
GROUP BY
	PdC, Commessa, 
	Descrizione,
	BGTIniziale 
	) AS T
	LEFT JOIN (
	SELECT
		Account, Job, 
	ISNULL( SUM ( CASE WHEN DebitCreditSign = 4980736 THEN - Amount ELSE Amount END ), 0 ) AS C 
FROM
	" & nDataBase & ".dbo.MA_CostAccEntriesDetail 
WHERE
	Job <> '' 
	AND CodeType = 7995393 
	AND YEAR ( AccrualDate ) = " & Anno.ToString() & " 
GROUP BY
	Account, Job 
	) AS T2 ON T.Pdc = T2.Account and T.Commessa = T2.Job) as TblGen
	Group By Commessa
having Cast(Sum(C) as Decimal(10,2)) <> 0
Order By Commessa"


        ' Turns the line breaks and tab indentation of the multi-line literal into spaces, so the
        ' SQL stored in QryElenco is a single line.
        StrSql = StrSql.Replace(vbNewLine, " ")
        StrSql = StrSql.Replace(vbTab, " ")

        QryElenco = StrSql
        RSElenco.Open(StrSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()

        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal, for example ab'c
    ''' becomes ab''c. Calling it on Nothing raises NullReferenceException.
    ''' </summary>
    Private Shared Function TestoSql(valore As String) As String
        Return valore.Replace("'", "''")
    End Function

End Class
