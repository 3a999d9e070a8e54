' Automatically links this year's unlinked cost-accounting rows to budget items. QueryAssociazione
' reads the year from parameter row 19. For each company with SequenzaReport >= 0, it appends one
' SELECT block to a single UNION ALL string. The menu handler runs that string with the
' Associabili filter inside one transaction. For each result row, it first makes sure the row's
' budget item (IdMov) has monthly rows in BCO_MovBudgetRDVociTempi, then inserts a link into
' BCO_MovBudgetRDVociMovAnaR unless that exact link already exists. At the end it reports how many
' links were written.
Imports ADODB
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Math

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>The rows the automatic link takes: a single/unique item found, amount under 100,000.</summary>
    Private Const Associabili As String = "( C.Azienda IS NOT NULL AND Dare + Avere < 100000 )"

    ''' <summary>
    ''' The UNION ALL query over all reported companies of this year's (parameter 19) unlinked
    ''' cost-accounting entries whose row fits Condizione (Associabili: the ones the automatic
    ''' link takes), each with the budget item (IdMov) of its account and job.
    ''' </summary>
    Private Function QueryAssociazione(Condizione As String) As String
        Dim SQLOpzionale As String = ""

        Dim rs As ADODB.Recordset = New ADODB.Recordset
        ' The default year is always overwritten from the parameter row before it is used in any
        ' SQL text.
        Dim Anno As Integer = 2024
        ' Primo keeps the " Union all " separator off the first company's block, so separators
        ' appear only between blocks.
        Dim Primo As Boolean = True
        Dim BC As Integer

        Cursor.Current = Cursors.WaitCursor
        SQLOpzionale = "Select * from AA_Parametri where Id = 19"
        rs.Open(SQLOpzionale, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Anno = rs.Fields("Valore").Value
        rs.Close()

        SQLOpzionale = "Select * from AA_Aziende where SequenzaReport >= 0 order By Codice"
        rs.Open(SQLOpzionale, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Primo = True
        ' The variable held the companies query text; it is emptied here so it can accumulate the
        ' union.
        SQLOpzionale = ""
        Do While Not rs.EOF

            ' BC picks the source. When it is 0, the company's own database (named in
            ' DatabaseName) is read through two unioned sub-queries. When it is anything else, the
            ' shared BC_MovimentiIndustriale and BC_MovimentiCoGe tables are read, filtered by
            ' company code.
            BC = rs.Fields("BC").Value
            ' Doubling single quotes lets the code sit inside a SQL string literal, and appending
            ' "" turns a DBNull code into an empty string.
            Dim CodiceSQL As String = Replace(rs.Fields("Codice").Value & "", "'", "''")
            If Not Primo Then
                SQLOpzionale = SQLOpzionale & " Union all "
            End If
            If BC = 0 Then
                ' The first sub-query matches BCO_MovBudgetRDVociSingole_New on company, account,
                ' job, CliFor and year. It keeps rows with a non-empty CliFor, or with account
                ' CB0710010040 or CB14*, whose CliFor is forced to '0'. The second sub-query
                ' matches BCO_MovBudgetRDVociUniche without CliFor. Both keep only rows whose
                ' AccrualDate falls in Anno and that have no link yet for this company and year
                ' (IdMovAna IS NULL). IdMov then comes from BCO_MovBudgetRDVoci.
                SQLOpzionale = SQLOpzionale & "SELECT
	T.*,
	IdMov 
FROM
	(
	SELECT
	CASE
			
		WHEN
			C.Clifor IS NOT NULL THEN
				C.CliFor ELSE TblGenA.CliFor 
				END AS CliForXX,
			TblGenA.*,
			C.Azienda,
			C.Anno,
			C.Pdc,
			C.Commessa,
			C.Anno AS AnnoXX 
		FROM
			(
			SELECT
				'" & CodiceSQL & "' AS AziendaXX,
			CASE
					
					WHEN TblA.CodeType = 7995394 THEN
					'P' ELSE 'C' 
				END AS TP,
				CostCenter AS Centro,
				TblA.AccrualDate AS DtaComp,
				RefNo AS NrRif,
				Perc,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980736 THEN
					TblA.Amount ELSE 0 
				END AS Dare,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980737 THEN
					Abs( TblA.Amount ) ELSE 0 
				END AS Avere,
			CASE
					
					WHEN TblA.Notes <> '' THEN
					TblA.Notes ELSE TblB.Notes 
				END AS NoteSTD,
				TblA.Account,
				TblA.Job,
				TblA.EntryId,
				TblA.Line,
				TblD.JournalEntryId AS JournalEntryIdXX,
				IsNull(TblD.DebitCreditSign, 0) AS DebitCreditSignXX,
				IsNull(TblD.Amount, 0) AS AmountXX,
			CASE
					
					WHEN TblA.Account = 'CB0710010040' 
					OR TblA.Account LIKE 'CB14%' THEN
						'0' ELSE ( CASE WHEN TblB.CustSupp = '' THEN TblD.CustSupp ELSE TblB.CustSupp END ) 
							END AS CliFor,
						TblD.CustSupp AS CliPN,
						TblB.CustSupp AS CliAnalitica,
						Item 
					FROM
						" & rs.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail AS TblA
						LEFT JOIN " & rs.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntries AS TblB ON TblA.EntryId = TblB.EntryId
						LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.EntryId = TblC.IdMovAna 
						AND TblA.Line = TblC.Riga 
						AND TblC.Azienda = '" & CodiceSQL & "' 
						AND Anno = " & Anno & "
						LEFT JOIN " & rs.Fields("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail AS TblD ON TblB.CrRefId = TblD.JournalEntryId 
						AND TblB.CrRefSubId = TblD.SubId 
					WHERE
						YEAR ( TblA.AccrualDate ) = " & Anno & " 
						AND IdMovAna IS NULL 
						AND TblA.CodeType <> 7995392 
					) AS TblGenA
					LEFT JOIN BCO_MovBudgetRDVociSingole_New AS C ON TblGenA.AziendaXX = C.Azienda 
					AND TblGenA.Account = C.Pdc 
					AND TblGenA.Job = C.Commessa
				AND TblGenA.CliFor = C.CliFor	
					AND C.Anno = " & Anno & " 
				WHERE
					( C.CliFor <> '' OR Account = 'CB0710010040' OR Account LIKE 'CB14%' ) 
					AND " & Condizione & " 
				) AS T
				LEFT JOIN BCO_MovBudgetRDVoci AS X ON T.Azienda = X.Azienda 
				AND T.Pdc = X.Pdc 
			AND T.Commessa = X.Commessa
		AND T.CliFor = X.CliFor	
	AND T.Anno = X.Anno 


Union all


SELECT
	T.*,
	IdMov 
FROM
	(
	SELECT
	 TblGenA.CliFor AS CliForXX,
			TblGenA.*,
			C.Azienda,
			C.Anno,
			C.Pdc,
			C.Commessa,
			C.Anno AS AnnoXX 
		FROM
			(
			SELECT
				'" & CodiceSQL & "' AS AziendaXX,
			CASE
					
					WHEN TblA.CodeType = 7995394 THEN
					'P' ELSE 'C' 
				END AS TP,
				CostCenter AS Centro,
				TblA.AccrualDate AS DtaComp,
				RefNo AS NrRif,
				Perc,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980736 THEN
					TblA.Amount ELSE 0 
				END AS Dare,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980737 THEN
					Abs( TblA.Amount ) ELSE 0 
				END AS Avere,
			CASE
					
					WHEN TblA.Notes <> '' THEN
					TblA.Notes ELSE TblB.Notes 
				END AS NoteSTD,
				TblA.Account,
				TblA.Job,
				TblA.EntryId,
				TblA.Line,
				TblD.JournalEntryId AS JournalEntryIdXX,
				IsNull(TblD.DebitCreditSign,0) AS DebitCreditSignXX,
				IsNull(TblD.Amount,0) AS AmountXX,
			CASE
					
					WHEN TblA.Account = 'CB0710010040' 
					OR TblA.Account LIKE 'CB14%' THEN
						'0' ELSE ( CASE WHEN TblB.CustSupp = '' THEN TblD.CustSupp ELSE TblB.CustSupp END ) 
							END AS CliFor,
						TblD.CustSupp AS CliPN,
						TblB.CustSupp AS CliAnalitica,
						Item 
					FROM
						" & rs.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail AS TblA
						LEFT JOIN " & rs.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntries AS TblB ON TblA.EntryId = TblB.EntryId
						LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.EntryId = TblC.IdMovAna 
						AND TblA.Line = TblC.Riga 
						AND TblC.Azienda = '" & CodiceSQL & "' 
						AND Anno = " & Anno & "
						LEFT JOIN " & rs.Fields("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail AS TblD ON TblB.CrRefId = TblD.JournalEntryId 
						AND TblB.CrRefSubId = TblD.SubId 
					WHERE
						YEAR ( TblA.AccrualDate ) = " & Anno & " 
						AND IdMovAna IS NULL 
						AND TblA.CodeType <> 7995392 
					) AS TblGenA
					LEFT JOIN BCO_MovBudgetRDVociUniche AS C ON TblGenA.AziendaXX = C.Azienda 
					AND TblGenA.Account = C.Pdc 
					AND TblGenA.Job = C.Commessa
					AND C.Anno = " & Anno & " 
				WHERE
					 " & Condizione & " 
				) AS T
				LEFT JOIN BCO_MovBudgetRDVoci AS X ON T.Azienda = X.Azienda 
				AND T.Pdc = X.Pdc 
			AND T.Commessa = X.Commessa
	AND T.Anno = X.Anno "
            Else
                ' For non-zero BC companies, Job is a fixed code written into every row, and
                ' company "SL" gets a different one. That code is what gets matched against
                ' Commessa.
                Dim CliProv As String = "ABIDO002"
                If rs.Fields("Codice").Value = "SL" Then
                    CliProv = "LOTM4001"
                End If
                ' In this block, EntryId is the movement Id, Line is always 0, the date is
                ' ValueDate, and CliFor comes from the linked BC_MovimentiCoGe row. The budget
                ' match uses BCO_MovBudgetRDVociSingole on company, account, job and year.
                SQLOpzionale = SQLOpzionale & "SELECT
	T.*,
	IdMov 
FROM




	(
SELECT
	CASE
			
		WHEN
			C.Clifor IS NOT NULL THEN
				C.CliFor ELSE TblGenA.CliFor 
				END AS CliForXX,
			TblGenA.*,
			C.Azienda,
			C.Anno,
			C.Pdc,
			C.Commessa,
			C.Anno AS AnnoXX 
		FROM
			(
			SELECT
				'" & CodiceSQL & "' AS AziendaXX,
				'C' AS TP,
				'' AS Centro,
				TblA.ValueDate AS DtaComp,
				TblA.NrDocumento AS NrRif,
				0 as Perc,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980736 THEN
					TblA.Amount ELSE 0 
				END AS Dare,
			CASE
					
					WHEN TblA.DebitCreditSign = 4980737 THEN
					Abs( TblA.Amount ) ELSE 0 
				END AS Avere,
			  '' AS NoteSTD,
				TblA.Account,
				'" & CliProv & "' as Job,
				TblA.Id as EntryId,
				0 as Line,
				TblA.IdCOGE AS JournalEntryIdXX,
				IsNull( TblD.DebitCreditSign, 0 ) AS DebitCreditSignXX,
				IsNull( TblD.Amount, 0 ) AS AmountXX,
			CASE
					
					WHEN TblA.Account = 'CB0710010040' 
					OR TblA.Account LIKE 'CB14%' THEN
						'0' ELSE TblD.CliFor
							END AS CliFor,
						TblD.CliFor AS CliPN,
						'' AS CliAnalitica,
						'' as Item 
					FROM
						BC_MovimentiIndustriale AS TblA
							LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.Id = TblC.IdMovAna 
						AND TblA.Azienda = TblC.Azienda
						AND Anno = " & Anno & " 
						LEFT JOIN BC_MovimentiCoGe AS TblD ON TblA.IdCOGE = TblD.Id and TblA.Azienda = TblD.Azienda
					WHERE
						TblA.Azienda = '" & CodiceSQL & "' and YEAR ( TblA.ValueDate ) = " & Anno & "  
						AND IdMovAna IS NULL 
					) AS TblGenA
					LEFT JOIN BCO_MovBudgetRDVociSingole AS C ON TblGenA.AziendaXX = C.Azienda 
					AND TblGenA.Account = C.Pdc 
					AND TblGenA.Job = C.Commessa 
						AND C.Anno = " & Anno & "  
				WHERE
					 " & Condizione & " 
					 
				) AS T
				
				
				
				
				LEFT JOIN BCO_MovBudgetRDVoci AS X ON T.Azienda = X.Azienda 
				AND T.Pdc = X.Pdc 
				AND T.Commessa = X.Commessa 
				AND T.Anno = X.Anno	"
            End If
            Primo = False
            rs.MoveNext()
        Loop
        rs.Close()
        ' The string has no trailing ORDER BY, so callers can append their own ordering to the
        ' whole union.
        Return SQLOpzionale
    End Function

    Private Sub AssociazioneScrittureAnaliticaAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AssociazioneScrittureAnaliticaAToolStripMenuItem.Click
        ' Passing Associabili restricts the union to rows that found a budget row and whose amount
        ' is under the threshold.
        Dim SQLOpzionale As String = QueryAssociazione(Associabili)
        Dim rs As New ADODB.Recordset
        ' The ORDER BY is appended once after the last block, so it sorts the combined union by
        ' the aliased columns AziendaXX, Account and DtaComp.
        SQLOpzionale = SQLOpzionale & " ORDER BY AziendaXX, Account, DtaComp"

        ' The multi-line literal is flattened to one line, turning line breaks and tabs into
        ' spaces so that adjacent tokens stay separated.
        SQLOpzionale = SQLOpzionale.Replace(vbCrLf, " ")
        SQLOpzionale = SQLOpzionale.Replace(vbTab, " ")
        Dim I As Integer = 0
        Dim J As Integer = 0
        Dim T As Long
        Dim rsTempi As ADODB.Recordset = New ADODB.Recordset
        ListView2.Items.Clear()
        ListView3.Items.Clear()
        ListView4.Items.Clear()
        ListView5.Items.Clear()

        ' Every time-row and link insert below belongs to this one transaction. It is committed
        ' only after the whole result has been walked.
        Db.BeginTrans()
        Try

        rs.Open(SQLOpzionale, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Do While Not rs.EOF
            SQLOpzionale = "Select * from BCO_MovBudgetRDVociTempi where IdMov = " & rs.Fields("IdMov").Value

            rsTempi.Open(SQLOpzionale, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' Monthly rows are created only when the budget item has none yet, so a rerun does not
            ' duplicate them.
            If rsTempi.EOF Then
                rsTempi.Close()
                rsTempi.Open("Select Max(IdMovTempi) as IdMovTempi from BCO_MovBudgetRDVociTempi", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ' New ids continue from the current maximum, or from 0 on an empty table. For
                ' example, with a maximum of 480 the item gets ids 481 to 492 for J = 1 to 12.
                T = If(IsDBNull(rsTempi.Fields("IdMovTempi").Value), 0, rsTempi.Fields("IdMovTempi").Value)
                J = 1
                ' Because the test is at the bottom, the body runs for J = 1 through 12, exactly
                ' twelve inserts.
                Do
                    ' Each row holds the new id and the budget item. It then has the year and
                    ' month J written twice, followed by three zeros.
                    SQLOpzionale = "Insert into BCO_MovBudgetRDVociTempi Values(" & T + J & ", " & rs.Fields("IdMov").Value & ", " & rs.Fields("Anno").Value & ", " & J & ", " & rs.Fields("Anno").Value & ", " & J & ", 0,0,0)"
                    Db.Execute(SQLOpzionale)
                    J = J + 1
                Loop While J <= 12
            End If
            rsTempi.Close()
            Dim SQL As String = ""

            ' A link is identified by company, entry, line and budget item. An existing one means
            ' the row was already linked, so nothing is inserted.
            RSElenco.Open("Select * from BCO_MovBudgetRDVociMovAnaR where Azienda = '" & Replace(rs.Fields("Azienda").Value & "", "'", "''") & "' and IdMovAna = " & rs.Fields("EntryId").Value & " And Riga = " & rs.Fields("Line").Value & " And IdMov =" & rs.Fields("IdMov").Value, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If RSElenco.EOF Then
                SQL = "Insert INTO BCO_MovBudgetRDVociMovAnaR Values('" & Replace(rs.Fields("Azienda").Value & "", "'", "''") & "', " & rs.Fields("EntryId").Value & ", " & rs.Fields("Line").Value & ", " & rs.Fields("IdMov").Value & ", '" & Replace(rs.Fields("Account").Value & "", "'", "''") & "', '"
                ' Style 103 makes SQL Server read the date text as day/month/year, so the date's
                ' string form must come out in that order.
                SQL = SQL & Replace(rs.Fields("Job").Value & "", "'", "''") & "', Convert(DateTime, '" & rs.Fields("DtaComp").Value & "', 103), "
                ' The comma-to-dot swap turns a comma-decimal amount into a SQL numeric literal,
                ' for example 1234,5 becoming 1234.5. DebitCreditSignXX and AmountXX are 0 when no
                ' general-ledger row was joined.
                SQL = SQL & rs.Fields("DebitCreditSignXX").Value & ", " & Replace(rs.Fields("AmountXX").Value, ",", ".")
                SQL = SQL & ", " & rs.Fields("Anno").Value & ", 'OK')"
                ' A failing link insert is caught and skipped. That row is not counted, the loop
                ' goes on, and the transaction is not rolled back for it.
                Try
                    Db.Execute(SQL)
                    I = I + 1
                Catch ex As Exception

                End Try
            End If
            RSElenco.Close()


            rs.MoveNext()
        Loop
        rs.Close()
        Db.CommitTrans()
        Catch
            ' Any other error closes whichever recordsets are still open and rolls back every
            ' insert made so far, time rows included. It then rethrows, so the count message is
            ' never shown.
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            If rsTempi.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTempi.Close()
            If RSElenco.State <> ADODB.ObjectStateEnum.adStateClosed Then RSElenco.Close()
            Db.RollbackTrans()
            Throw
        End Try

        ' The message reports only links written in this run, not monthly time rows.
        MsgBox("Associate " & I.ToString & " scrittura/e")
    End Sub

End Class
