' Compares budget forecasts with posted amounts, and removes the deferral links of an analytical
' entry, working on one ADODB connection, Db, and the shared recordset RSElenco. One menu handler
' builds a two-part UNION query and shows the months whose amounts differ in Frmelenco. One half
' of that query reads BC_MovimentiIndustriale and the other reads Scr_MA_CostAccEntriesDetail_AD.
' Button21 hands ListView5 to CancellaRisconti, which finds the confirmed journal line and, inside
' one transaction, deletes the links of the entry and of its deferral entries, calls
' CancellaRisconto, and reloads ListView5, ListView3 and ListView4 before committing. Every
' parameterized query goes through ComandoSql, whose values must be passed in the same order as
' the ? marks.
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requires Db to be open and RSElenco to be closed on entry, because RSElenco is opened here
    ''' and closed only after the dialog returns.
    ''' </summary>
    Private Sub TestDispalmaAutomaticoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestDispalmaAutomaticoToolStripMenuItem.Click
        Dim Sql As String = ""
        Dim rs As New ADODB.Recordset
        Dim Anno As Integer = 2024
        Dim Aziende As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        ' The year comes from parameter row 19 and replaces the start value of 2024; only the
        ' first row is read, and a missing row raises an error at the read.
        Sql = "Select * from AA_Parametri where Id = 19"
        rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Anno = rs("Valore").Value
        rs.Close()

        ' Runs the stored procedure MA_CostAccEntriesDetail_AD before the comparison query is
        ' built; the second half of the UNION reads Scr_MA_CostAccEntriesDetail_AD.
        Dim cmdTmp As New ADODB.Command
        cmdTmp.ActiveConnection = Db
        cmdTmp.CommandText = "MA_CostAccEntriesDetail_AD"
        cmdTmp.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdTmp.Execute()

        ' For each budget row of year Anno, the inner query sums posted amounts per IdMov and
        ' month. A row is kept only when a posted sum exists and differs from ImportoBudget, so
        ' months with no postings or with an exact match are left out. The halves differ in source
        ' and in sign: the first gives -S1 - S2, the second -S1 + S2, where S1 and S2 are the sums
        ' for the two DebitCreditSign codes; with S1 = 100 and S2 = 30 that is -130 and -70.
        Sql = "SELECT
	TblC.Azienda,
	TblC.Pdc,
	TblA.IdMov,
	AnnoComp,
	MeseComp,
	ImportoBudget AS Forecast,
	TblB.Importo AS CONS 
FROM
	BCO_MovBudgetRDVociTempi AS TblA
	LEFT JOIN (
	SELECT
		TblC.IdMov, - SUM ( CAST ( CASE WHEN TblA.DebitCreditSign = 4980736 THEN Amount ELSE 0 END AS DECIMAL ( 15, 2 ) ) ) - SUM ( CAST ( CASE WHEN TblA.DebitCreditSign = 4980737 THEN Amount ELSE 0 END AS DECIMAL ( 15, 2 ) ) ) AS Importo,
		MONTH ( TblA.AccrualDate ) AS Mese 
	FROM
		(
		SELECT
			*,
			Id AS EntryId,
			0 AS Line,
			0 AS CodeType,
			'' AS CostCenter,
			ValueDate AS AccrualDate,
			Id AS RefNo,
			0 AS Perc,
			'' AS Notes 
		FROM
			BC_MovimentiIndustriale 
		) AS TblA
		LEFT JOIN ( SELECT Azienda, Id, '' AS Notes FROM BC_MovimentiIndustriale  ) AS TblB ON TblA.Id = TblB.Id and TblA.Azienda = TblB.Azienda
		LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.EntryId = TblC.IdMovAna 
		AND TblA.Line = TblC.Riga 
		AND Anno = " & Anno & " and TblA.Azienda = TblC.Azienda 
	WHERE
		TblA.CodeType <> 7995392 
	GROUP BY
		MONTH ( TblA.AccrualDate ),
		TblC.IdMov 
	) TblB ON TblA.IdMov = TblB.IdMov 
	AND TblA.MeseComp = TblB.Mese
	LEFT JOIN BCO_MovBudgetRDVoci AS TblC ON TblA.IdMov = TblC.IdMov 
WHERE
	TblA.AnnoComp = " & Anno & " 
	AND TblB.Importo IS NOT NULL 
	AND ImportoBudget <> TblB.Importo 

Union all 

Select 
    TblC.Azienda,
	TblC.Pdc,
	TblA.IdMov,
	AnnoComp,
	MeseComp,
	ImportoBudget AS Forecast,
	TblB.Importo AS CONS 
FROM
	BCO_MovBudgetRDVociTempi AS TblA
	LEFT JOIN (
	
	
	
	SELECT
		TblC.IdMov, - SUM ( CAST ( CASE WHEN TblA.DebitCreditSign = 4980736 THEN Amount ELSE 0 END AS DECIMAL ( 15, 2 ) ) ) + SUM ( CAST ( CASE WHEN TblA.DebitCreditSign = 4980737 THEN Amount ELSE 0 END AS DECIMAL ( 15, 2 ) ) ) AS Importo,
		MONTH ( TblA.AccrualDate ) AS Mese 
	FROM
			Scr_MA_CostAccEntriesDetail_AD 
		 AS TblA
		LEFT JOIN BCO_MovBudgetRDVociMovAnaR AS TblC ON TblA.Azienda = TblC.Azienda AND TblC.Anno = " & Anno & "
        AND TblA.EntryId = TblC.IdMovAna 
		AND TblA.Line = TblC.Riga 
	WHERE
		TblA.CodeType <> 7995392 
	GROUP BY
		MONTH ( TblA.AccrualDate ),
		TblC.IdMov 
	
	
	
	) TblB ON TblA.IdMov = TblB.IdMov 
	AND TblA.MeseComp = TblB.Mese
	LEFT JOIN BCO_MovBudgetRDVoci AS TblC ON TblA.IdMov = TblC.IdMov
WHERE
	TblA.AnnoComp = " & Anno & " 
	AND TblB.Importo IS NOT NULL 
	AND ImportoBudget <> TblB.Importo order by Azienda, Pdc, IdMov"
        ' Turns the multi-line literal into one line; QryElenco keeps that same text alongside the
        ' open recordset.
        Sql = Sql.Replace(vbCrLf, " ")
        Sql = Sql.Replace(vbTab, " ")

        QryElenco = Sql
        ' riempio_elenco reads RSElenco, so the recordset stays open until the modal dialog is
        ' closed.
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "")
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Expects the list's selected row to carry the analytical entry id in sub-item 9, the company
    ''' code in the first two characters of ComboBox1, the year in ComboBox3 and the job in
    ''' ComboBox2.
    ''' </summary>
    Private Sub CancellaRisconti(ListView As ListView)
        Dim RsRisc As New ADODB.Recordset
        Dim Sql As String
        Dim Commessa As String
        Dim Id As Long
        Dim IdPNota As Long
        Dim cnt As Integer
        Dim Line As Integer
        Dim Valori As New System.Collections.Generic.List(Of Object)


        Try
            ' With nothing selected, SelectedItems(0) throws, and so does text that does not
            ' convert to Long; both cases end with the prompt to select a row.
            Id = ListView.SelectedItems(0).SubItems(9).Text
        Catch ex As Exception
            MsgBox("Selezionare la riga da cancellare")
            Exit Sub
        End Try

        ' Finds the journal line the entry came from, but only when BCO_PNotaRGenRisc marks that
        ' journal line with Stato 'OK'; only the first matching row is used.
        Sql = "Select B.JournalEntryId, B.Line from 
" & nDataBase & ".dbo.MA_CostAccEntries as A 
Left Join " & nDataBase & ".dbo.MA_JournalEntriesGLDetail as B on A.JournalEntryId = B.JournalEntryId and A.CRRefSubID = B.Line 
Left Join BCO_PNotaRGenRisc AS C ON A.JournalEntryId = C.IdPNota and A.CRRefSubID = C.Riga 
where EntryId = " & Id & " and C.Stato = 'OK'"
        RsRisc.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RsRisc.EOF = True Then
            RsRisc.Close()
            MsgBox("Riga non riscontata......")
            Exit Sub
        End If
        IdPNota = RsRisc("JournalEntryId").Value
        Line = RsRisc("Line").Value
        ' Commessa is the JournalEntryId in hex, a dash and the line, for example 255 and 3 give
        ' "FF-3". The query at 187 matches a RefNo equal to this text or followed by "-", as
        ' the deferral entries "FF-3-1", "FF-3-2"... (not those of line 30, "FF-30-1").
        Commessa = Hex(RsRisc("JournalEntryId").Value).ToString & "-" & RsRisc("Line").Value.ToString

        RsRisc.Close()

        'se ho cliccato annulla esco senza fare niente
        If MsgBox("Storno i risconti?", vbDefaultButton2 + vbQuestion + vbYesNo, "Cancellazione risconti....") = MsgBoxResult.Yes Then
            Try
                ' The deletions, CancellaRisconto and the reloads below all run on Db inside this
                ' transaction, so the reload queries already see the removed links, and a failure
                ' anywhere before the commit undoes the deletions.
                Db.BeginTrans()
                'estraggo tutte le righe del conto e della commessa con dare e avere
                ComandoSql("Delete FROM BCO_MovBudgetRDVociMovAnaR where Azienda = ? and IdMovAna = " & Id & " and Anno = ?", ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text)).Execute()
                ' RsRisc was closed above and is reused here for the entries whose RefNo is built
                ' from Commessa.
                Sql = "Select * from " & nDataBase & ".dbo.MA_CostAccEntries as A where (RefNo = '" & Commessa & "' or RefNo like '" & Commessa & "-%')"
                RsRisc.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                While Not RsRisc.EOF
                    ' Also removes the links of every deferral entry of the line.
                    ComandoSql("Delete FROM BCO_MovBudgetRDVociMovAnaR where Azienda = ? and IdMovAna = " & RsRisc("EntryId").Value & " and Anno = ?", ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text)).Execute()
                    RsRisc.MoveNext()
                End While
                RsRisc.Close()
            Catch ex As Exception
                ' Only the deletions are undone here, since CancellaRisconto has not run yet.
                Db.RollbackTrans()
                MsgBox(ErrorToString())
                Exit Sub
            End Try

            Try
            ' Receives the company code, the database name, and the journal entry and line read
            ' before the transaction.
            CancellaRisconto(ComboBox1.Text.Substring(0, 2), nDataBase, IdPNota, Line)

            ' Without a selected budget item in ListView2, the ListView5 and ListView3 reloads are
            ' skipped and only ListView4 is reloaded.
            If ListView2.SelectedItems.Count = 0 Then
            Else

                ' Movimenti starts with 0, so the IN list below is never empty; links 12 and 15
                ' give "0, 12, 15".
                Movimenti = "0"
                Sql = "Select IdMovAna FROM BCO_MovBudgetRDVociMovAnaR WHERE IdMov = ? and Anno = ?"
                ' Collects every analytical entry still linked to the selected budget item for the
                ' year, after the deletions above.
                RSElenco.Open(ComandoSql(Sql, CLng(ListView2.SelectedItems(0).SubItems(1).Text), CInt(ComboBox3.Text)), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                While Not RSElenco.EOF
                    Movimenti += ", " & RSElenco(0).Value
                    RSElenco.MoveNext()
                End While
                RSElenco.Close()

                ' Lists the linked entries for ListView5; the outer GROUP BY over every selected
                ' column folds inner rows that match in all of them, such as rows differing only
                ' by Line.
                Sql = "Select TP,Centro, DtaComp, NrRif, Perc, "
                Sql += " Dare, Avere, NoteSTD, EntryId FROM "
                Sql += "(Select  Case when TblA.CodeType = 7995394 then 'P' else 'C' End as TP, TblB.CustSupp, TblA.AccrualDate as DtaComp, RefNo as NrRif, Cast(Perc as Decimal(10,2)) as Perc, "
                ' SQL Server money style 1 writes 1234.5 as 1,234.50; the three Replace calls swap
                ' the separators through a slash, giving 1/234.50, then 1/234,50, then 1.234,50.
                Sql += "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Dare, "
                Sql += "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980737 then Abs(Amount) else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Avere, "
                Sql += "Case when TblA.Notes <> '' then TblA.Notes else TblB.Notes End as NoteSTD, "
                Sql += "TblA.EntryId, TblA.Line, CostCenter as Centro "
                If BC = False Then
                    Sql += "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
                Else
                    Sql += "FROM (SELECT *, Id AS EntryId, 0 AS Line, ? AS Job, 0 AS CodeType, '' AS CostCenter, ValueDate AS AccrualDate, Id AS RefNo, 0 AS Perc, NoteSTD AS Notes FROM "
                    Sql += "BC_MovimentiIndustriale as A LEFT JOIN ( SELECT Azienda as Aziendax, Id AS IdCOGEx, Descrizione AS NoteSTD FROM BC_MovimentiCoGe ) AS B ON A.IdCOGE = B.IdCOGEx and A.Azienda = B.Aziendax WHERE Azienda = ?) AS TblA "
                    Sql += "Left Join (Select Id, '' as Notes from BC_MovimentiIndustriale where Azienda = ?) as TblB on TblA.Id = TblB.Id "
                    ' These three values fill the ? for Job and the two Azienda filters; they must
                    ' precede the values added after the If, matching the order of the ? marks in
                    ' the text.
                    Valori.Add(ComboBox2.Text)
                    Valori.Add(ComboBox1.Text.Substring(0, 2))
                    Valori.Add(ComboBox1.Text.Substring(0, 2))
                End If
                Sql += "LEFT JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and Anno = ?"
                Sql += " WHERE TblA.EntryId in(" & Movimenti & ") and TblA.Job = ? and TblC.IdMov = ?"
                Valori.Add(CInt(ComboBox3.Text))
                Valori.Add(ComboBox2.Text)
                Valori.Add(CLng(ListView2.SelectedItems(0).SubItems(1).Text))
                ' The CodeType filter and the closing parenthesis end the inner query, so the
                ' filter joins the WHERE built above.
                Sql += " and TblA.CodeType <> 7995392) as TblX "
                Sql += "Group by TP,Centro, DtaComp, NrRif, Perc, "
                Sql += " Dare, Avere, NoteSTD, EntryId Order by DtaComp "
                RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Valori.Clear()
                riempio_elenco_Fisso(Me, "", ListView5, "")
                RSElenco.Close()

                ListView5.Columns(1).Width = 35
                ListView5.Columns(2).Width = 50
                ListView5.Columns(3).Width = 75
                ListView5.Columns(4).Width = 75
                ' A width of 0 hides column 5 without removing it.
                ListView5.Columns(5).Width = 0
                ListView5.Columns(6).Width = 70
                ListView5.Columns(7).Width = 70
                ListView5.Columns(8).Width = 290
                ListView5.Columns(9).Width = 10

                ListView5.Columns(6).TextAlign = HorizontalAlignment.Right
                ListView5.Columns(7).TextAlign = HorizontalAlignment.Right

                ' Resets the posted column of all twelve months to zero and sets the difference to
                ' column 5 minus column 6, so months with no rows from the next query show a zero
                ' posting.
                For cnt = 1 To 12
                    ListView3.Items(cnt - 1).SubItems(6).Text = "0,00"
                    ListView3.Items(cnt - 1).SubItems(7).Text = Format((ListView3.Items(cnt - 1).SubItems(5).Text) - (ListView3.Items(cnt - 1).SubItems(6).Text), "#,##0.00")
                Next

                If BC = False Then

                    ' Builds the monthly posted total for the selected budget item: -S1 + S2 here
                    ' and -S1 - S2 for BC, the same sign rules as the two halves of the comparison
                    ' query.
                    Sql = "Select -Sum(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2))) + Sum(Cast(Case When TblA.DebitCreditSign = 4980737 then Amount else 0 End as Decimal(15,2))) as Importo, Month(TblA.AccrualDate) as Mese "
                    Sql += "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
                Else

                    Sql = "Select -Sum(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2))) - Sum(Cast(Case When TblA.DebitCreditSign = 4980737 then Amount else 0 End as Decimal(15,2))) as Importo, Month(TblA.AccrualDate) as Mese "
                    Sql += "FROM (Select *, Id as EntryId, 0 as Line, ? as Job, 0 as CodeType, '' as CostCenter, ValueDate as AccrualDate, Id as RefNo, 0 as Perc, '' as Notes from BC_MovimentiIndustriale where Azienda = ?) as TblA "
                    Sql += "Left Join (Select Id, '' as Notes from BC_MovimentiIndustriale where Azienda = ?) as TblB on TblA.Id = TblB.Id "
                    Valori.Add(ComboBox2.Text)
                    Valori.Add(ComboBox1.Text.Substring(0, 2))
                    Valori.Add(ComboBox1.Text.Substring(0, 2))
                End If
                Sql += "LEFT JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and Anno = ?"
                Sql += " WHERE TblC.Azienda = ? and TblA.CodeType <> 7995392 and TblC.IdMov = ? "
                Valori.Add(CInt(ComboBox3.Text))
                Valori.Add(Mid(ComboBox1.Text, 1, 2))
                Valori.Add(CLng(ListView2.SelectedItems(0).SubItems(1).Text))
                Sql += "Group By Month(TblA.AccrualDate) "
                RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Valori.Clear()
                While RSElenco.EOF = False
                    ' Mese values 1 to 12 map to items 0 to 11. With 1000 in column 5 and an
                    ' Importo of 250, column 7 becomes 750, formatted by #,##0.00 in the current
                    ' culture.
                    ListView3.Items(RSElenco("Mese").Value - 1).SubItems(6).Text = Format(RSElenco("Importo").Value, "#,##0.00")
                    ListView3.Items(RSElenco("Mese").Value - 1).SubItems(7).Text = Format((ListView3.Items(RSElenco("Mese").Value - 1).SubItems(5).Text) - (ListView3.Items(RSElenco("Mese").Value - 1).SubItems(6).Text), "#,##0.00")
                    RSElenco.MoveNext()
                End While
                RSElenco.Close()
            End If

            ' Reloads ListView4 with the entries of the account, job and year that have no link
            ' for the company and year (IdMovAna is Null); these now include the entries unlinked
            ' above.
            Sql = "Select Case when TblA.CodeType = 7995394 then 'P' else 'C' End  as TP, TblB.CustSupp, TblA.AccrualDate as DtaComp, RefNo as NrRif, Perc, "
            Sql += "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Dare, "
            Sql += "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980737 then Abs(Amount) else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Avere, "
            Sql += "Case when TblA.Notes <> '' then TblA.Notes else TblB.Notes End as NoteSTD, "
            Sql += "TblA.EntryId, TblA.Line "
            If BC = False Then
                Sql += "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
            Else
                Sql += "FROM (SELECT *, Id AS EntryId, 0 AS Line, ? AS Job, 0 AS CodeType, '' AS CostCenter, ValueDate AS AccrualDate, Id AS RefNo, 0 AS Perc, NoteSTD AS Notes FROM "
                Sql += "BC_MovimentiIndustriale as A LEFT JOIN ( SELECT Azienda as Aziendax, Id AS IdCOGEx, Descrizione AS NoteSTD FROM BC_MovimentiCoGe ) AS B ON A.IdCOGE = B.IdCOGEx and A.Azienda = B.Aziendax WHERE Azienda = ?) AS TblA "
                Sql += "Left Join (Select Id, '' as Notes from BC_MovimentiIndustriale where Azienda = ?) as TblB on TblA.Id = TblB.Id "
                Valori.Add(ComboBox2.Text)
                Valori.Add(ComboBox1.Text.Substring(0, 2))
                Valori.Add(ComboBox1.Text.Substring(0, 2))
            End If
            Sql += "LEFT JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna And TblA.Line = TblC.Riga and TblC.Azienda = ? and Anno = ?"
            Sql += " where TblA.Account = ? and Job = ? and Year(TblA.AccrualDate) = ? and IdMovAna is Null and TblA.CodeType <> 7995392  order by TblA.AccrualDate"
            ' These five values follow the three BC values, in the order of the ? marks: company,
            ' year, account, job and year again. ListView1 must have a selected row, otherwise the
            ' error path rolls everything back.
            Valori.Add(ComboBox1.Text.Substring(0, 2))
            Valori.Add(CInt(ComboBox3.Text))
            Valori.Add(ListView1.SelectedItems(0).SubItems(1).Text)
            Valori.Add(ComboBox2.Text)
            Valori.Add(CInt(ComboBox3.Text))
            RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Valori.Clear()
            riempio_elenco_Fisso(Me, "", ListView4, "")
            RSElenco.Close()

            ListView4.Columns(1).Width = 35
            ListView4.Columns(2).Width = 50
            ListView4.Columns(3).Width = 75
            ListView4.Columns(4).Width = 75
            ListView4.Columns(5).Width = 0
            ListView4.Columns(6).Width = 70
            ListView4.Columns(7).Width = 70
            ListView4.Columns(8).Width = 290
            ListView4.Columns(9).Width = 10
            ListView4.Columns(10).Width = 10

            ListView4.Columns(6).TextAlign = HorizontalAlignment.Right
            ListView4.Columns(7).TextAlign = HorizontalAlignment.Right
            Catch ex As Exception
                ' Closes whichever recordset was left open before rolling back, so both can be
                ' reopened on the next call.
                If RSElenco.State <> ADODB.ObjectStateEnum.adStateClosed Then RSElenco.Close()
                If RsRisc.State <> ADODB.ObjectStateEnum.adStateClosed Then RsRisc.Close()
                Db.RollbackTrans()
                MsgBox(ErrorToString())
                Exit Sub
            End Try


            Try
                ' Reached only when both blocks above succeeded, since each error path exits after
                ' rolling back.
                Db.CommitTrans()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a command on Db with positional parameters, one per value, in argument order. Strings
    ''' become adVarChar sized to their length with a floor of 1, so "" gets size 1 and "AB" size 2.
    ''' A Long becomes adBigInt, and every other type, such as the CInt years, is bound as
    ''' adInteger.
    ''' </summary>
    Private Function ComandoSql(Sql As String, ParamArray Valori() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = Db
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = Sql
        For Each Valore As Object In Valori
            If TypeOf Valore Is String Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, CStr(Valore).Length), Valore))
            ElseIf TypeOf Valore Is Long Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adBigInt, ADODB.ParameterDirectionEnum.adParamInput, , Valore))
            Else
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Valore))
            End If
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Passes ListView5, whose selected row supplies the entry id at sub-item 9.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        CancellaRisconti(ListView5)
    End Sub
End Class
