Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Frm_CommesseIntercompany
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one SQL Server statement over every company that shares the job chosen in ComboBox1
    ''' and sends it to a Stampe_Cantieri report. SqlCom is a fixed shell of three nested derived
    ''' tables. SqlString is a template of UNION ALL blocks, each returning one Attività, Tipo,
    ''' Importo row. The loop over CC_CommesseGruppo copies the template for each company, rewrites
    ''' its placeholders and chains the copies, and SqlOUT closes the nesting. Button4_Click calls
    ''' this same handler with Committente True, which labels the rows by company and picks the
    ''' Committente report instead of the Direzione one.
    ''' </summary>
    Private Sub CmdStampa_Click(sender As Object, e As EventArgs) Handles CmdStampa.Click
		' The job code keys every CC_CommesseGruppo lookup and replaces the template's job
		' placeholder, so an empty combo text would match no company. The check runs before the
		' wait form is shown, so leaving early changes nothing on screen.
		If ComboBox1.Text = "" Then
			' A plain message box; the user stays on the form with the other fields as typed.
			MsgBox("Scegliere la commessa.....")
			' Leaving here does not touch Committente. When the call came from Button4_Click, that
			' handler's Finally block still sets it back to False.
			Exit Sub
		End If

		' TextBox2 holds the cutoff date. IsDate only checks that the text parses as a date under
		' the current culture. The text itself, not a reformatted date, is what later sits between
		' the quotes of each Convert(DateTime, ..., 103) <= '...' comparison in the template.
		If IsDate(TextBox2.Text) = False Then
			' There is no range check, so any date that parses is accepted, past or future.
			MsgBox("Inserire una data valida.....")
			' Returns before the wait form appears and before any recordset is opened, so nothing
			' needs releasing.
			Exit Sub
		End If

		' The wait form is shown before the slow work. This handler keeps the UI thread busy until
		' the report call, so the form can only paint through the explicit DoEvents calls that
		' follow.
		Frm_Attesa.Show()
		' The first pump lets the newly shown form handle its pending paint and layout messages.
		Application.DoEvents()
		' Sleeps the UI thread for one second. No window responds during it, so every print pays
		' this fixed delay whatever the size of the data.
		System.Threading.Thread.Sleep(1000)
		' The second pump clears anything queued during the pause before the blocking recordset
		' work begins.
		Application.DoEvents()


		' One recordset object serves three successive CC_CommesseGruppo queries: the
		' Progettazione row, the supplier list and the full company list. ADODB raises an error
		' when Open is called on a recordset that is already open, so each use ends with Close
		' before the next Open.
		Dim Rs As New ADODB.Recordset
		' Holds the per-company template: many UNION ALL blocks, each returning Attività, Tipo and
		' Importo. They are written with placeholder job, database, company, activity and supplier
		' values that the company loop swaps out, so the template is never sent to the server as
		' written.
		Dim SqlString As String
		' The outer shell, placed only in front of the first company's copy. It ends inside three
		' unclosed parentheses that SqlOUT closes after the last copy, so changing the nesting in
		' one string means changing it in the other.
		Dim SqlCom As String

		' Filled by three appends: construction blocks, Progettazione blocks from the MA_ tables,
		' then Progettazione blocks from CC_Documenti. Each piece ends without a trailing Union
		' and the next one starts with one, so the pieces join into a single list of blocks.
		SqlString = ""

		' The shell has three layers, read from the inside out. The innermost sums Importo per
		' Attività and Tipo over all companies' rows. The middle one pivots: each Tipo string
		' feeds exactly one column through its CASE. So the rows (A, 'SAL', 150) and (A, 'PAGATO',
		' 90) become one row for A with SAL 150, Pagato 90 and 0 in every other column, and a Tipo
		' missing from this list is dropped. The outer layer sums the columns per Attività again.
		' The text ends with an open FROM ( that the chained blocks fill.
		SqlCom = "Select Attività," & vbCrLf &
					"		SUM(Budget) as Budget," & vbCrLf &
					"		SUM(BudgetActual) as BudgetActual," & vbCrLf &
					"		SUM(Autorizzazioni) as Autorizzazioni," & vbCrLf &
					"		SUM(Contratti) as Contratti," & vbCrLf &
					"		SUM(SAL) as SAL," & vbCrLf &
					"		SUM(TAGx) as TAGx," & vbCrLf &
					"		SUM(Fatturato) as Fatturato," & vbCrLf &
					"		SUM(Acconti) as Acconti," & vbCrLf &
					"		SUM(ResoAcconti) as ResoAcconti," & vbCrLf &
					"		SUM(TAG) as TAG," & vbCrLf &
					"		SUM(ResoTAG) as ResoTAG," & vbCrLf &
					"		SUM(Pagato) as Pagato," & vbCrLf &
					"		SUM(DaPagare) as DaPagare," & vbCrLf &
					"		SUM(ExtraFatturato) as ExtraFatturato" & vbCrLf &
					"		" & vbCrLf &
					"		FROM (" & vbCrLf &
					"" & vbCrLf &
					"" & vbCrLf &
					"		Select Attività, " & vbCrLf &
					"" & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'BUDGET1' THEN Importo ELSE 0 END ) AS Budget," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'BUDGET2' THEN Importo ELSE 0 END ) AS BudgetActual," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'AUTORIZZATO' THEN Importo ELSE 0 END ) AS Autorizzazioni," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'ORDINATO' THEN Importo ELSE 0 END ) AS Contratti," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'SAL' THEN Importo ELSE 0 END ) AS SAL," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'TAGx' THEN Importo ELSE 0 END ) AS TAGx," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'FATTURATO' THEN Importo ELSE 0 END ) AS Fatturato," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'ACCONTI' THEN Importo ELSE 0 END ) AS Acconti," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'RESOACCONTI' THEN Importo ELSE 0 END ) AS ResoAcconti," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'TAG' THEN Importo ELSE 0 END ) AS TAG," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'RESOTAG' THEN Importo ELSE 0 END ) AS ResoTAG," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'PAGATO' THEN Importo ELSE 0 END ) AS Pagato," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'DAPAGARE' THEN Importo ELSE 0 END ) AS DaPagare," & vbCrLf &
					"		SUM ( CASE Tipo WHEN 'EXTRAFATTURATO' THEN Importo ELSE 0 END ) AS ExtraFatturato" & vbCrLf &
					"		" & vbCrLf &
					"		FROM (" & vbCrLf &
					"		" & vbCrLf &
					"" & vbCrLf &
					"" & vbCrLf &
					"Select Attività, Tipo, Sum(Importo) as Importo" & vbCrLf &
					"" & vbCrLf &
					"" & vbCrLf &
					"FROM ("


		' Construction blocks, limited to suppliers whose SupplierSpecification is not 'PROJ'.
		' Each SELECT aggregates without GROUP BY, so it returns exactly one row even when nothing
		' matches: 0, or NULL where ISNULL is absent, and the outer SUMs skip NULL. Rows dated on
		' or before TextBox2 are kept, but DAPAGARE has no date filter. FATTURATO adds type
		' 9830401 and subtracts the rest, so 1000 and a 300 type 9830402 give 700. TAGx is
		' TaxableAmount × NetWeight / 100, so 2000 with 5 gives 100. ACCONTI keeps the positive
		' signed amounts and RESOACCONTI the negative ones. TAG keeps the negatives and RESOTAG
		' the positives.
		SqlString = SqlString & "Select '1 - COSTRUZIONE' as Attività, 'BUDGET1' as Tipo, ISNULL(Sum(Importo), 0) as Importo from CC_CommesseGruppo_Budget as A " & vbCrLf &
				"		LEFT JOIN CC_CommesseGruppo as B on A.Azienda = B.Azienda and A.Commessa = B.Commessa" & vbCrLf &
				"		WHERE" & vbCrLf &
				"			A.Commessa = 'ABIDO006' " & vbCrLf &
				"AND A.Azienda = 'XXX'" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"Select '1 - COSTRUZIONE' as Attività, 'BUDGET2' as Tipo, ISNULL(Sum(ImportoActual), 0) as Importo from CC_CommesseGruppo_Budget as A " & vbCrLf &
				"		LEFT JOIN CC_CommesseGruppo as B on A.Azienda = B.Azienda and A.Commessa = B.Commessa" & vbCrLf &
				"		WHERE" & vbCrLf &
				"			A.Commessa = 'ABIDO006' " & vbCrLf &
				"AND A.Azienda = 'XXX'" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"Select '1 - COSTRUZIONE' AS Attività, 'AUTORIZZATO' AS Tipo, ISNULL(SUM(TaxableAmount), 0) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_SuppQuotas" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_SuppQuotasDetail ON Briririo_Net.dbo.MA_SuppQuotas.SuppQuotaId = Briririo_Net.dbo.MA_SuppQuotasDetail.SuppQuotaId" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_SuppQuotas.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE	Briririo_Net.dbo.MA_SuppQuotasDetail.Job IN ( 'ABIDO006' ) and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_SuppQuotas.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_SuppQuotas.QuotationDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'ORDINATO' AS Tipo,	ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseOrd" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseOrdDetails ON Briririo_Net.dbo.MA_PurchaseOrd.PurchaseOrdId = Briririo_Net.dbo.MA_PurchaseOrdDetails.PurchaseOrdId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseOrd.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseOrdDetails.Job IN ( 'ABIDO006' ) and Briririo_Net.dbo.MA_PurchaseOrdDetails.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseOrdDetails.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseOrdDetails.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseOrd.OrderDate, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'SAL' AS Tipo, ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'EXTRAFATTURATO' AS Tipo, ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> '' And Briririo_Net.dbo.MA_PurchaseDocDetail.Packing = 'XX'  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'TAGx' AS Tipo, ISNULL( SUM ( TaxableAmount * MA_PurchaseDocShipping.NetWeight / 100 ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocShipping ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDocShipping.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'FATTURATO' AS Tipo, SUM ( CASE Briririo_Net.dbo.MA_PurchaseDoc.DocumentType WHEN 9830401 THEN TaxableAmount ELSE TaxableAmount * - 1 END ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDoc.DocumentType IN ( 9830401, 9830402 )  " & vbCrLf &
				"AND (LEFT ( OffSet, 2 ) in ('CB') or OffSet in ('BD0602020010','AB0204010010','AB0201070010','AB0203010010','AB0204020010'))" & vbCrLf &
				"AND Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' AND Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ'  " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'ACCONTI' AS Tipo, SUM ( CASE WHEN Acconto > 0 THEN Acconto ELSE 0 END ) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto" & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Offset <> 'AC0205030031'" & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId <> 0 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and MA_PurchaseDocDetail.CostCenter <> '' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ'" & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				") as TblAcconti" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'RESOACCONTI' AS Tipo, ISNULL(SUM ( CASE WHEN Acconto < 0 THEN Acconto ELSE 0 END ), 0) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					0 AS PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Offset <> 'AC0205030031'" & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdNo <> '' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					0 AS IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita and CC_TAG_CC.Commessa = 'ABIDO006' " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Offset <> 'AC0205030031'" & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ'" & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				" " & vbCrLf &
				"				) AS TblResoAcconti " & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'TAG' AS Tipo, SUM ( CASE WHEN TAG < 0 THEN TAG ELSE 0 END ) AS Importo" & vbCrLf &
				"			FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType IN ( 9830401, 9830402 ) and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"					UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0 and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTAG " & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"	" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'RESOTAG' AS Tipo, SUM ( CASE WHEN TAG > 0 THEN TAG ELSE 0 END ) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0 and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				) AS TblResoTAG" & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'PAGATO' AS Tipo, ISNULL(Sum(PAGATO),0) as Importo FROM CC_PAGATO_DAPAGARE_CC " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON CC_PAGATO_DAPAGARE_CC.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"where Job = 'ABIDO006' and (Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' or Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification is Null)" & vbCrLf &
				"and CC_PAGATO_DAPAGARE_CC.Supplier not in ('NOFORNITORI') and Convert(DateTime, CC_PAGATO_DAPAGARE_CC.DataChiusura, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"SELECT '1 - COSTRUZIONE' AS Attività, 'DAPAGARE' AS Tipo, ISNULL(Sum(DAPAGARE), 0) as DaPagare FROM CC_PAGATO_DAPAGARE_CC" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON CC_PAGATO_DAPAGARE_CC.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"where Job = 'ABIDO006' and (Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' or Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification is Null)" & vbCrLf &
				"and CC_PAGATO_DAPAGARE_CC.Supplier not in ('NOFORNITORI')" & vbCrLf


		' The same measures as the construction part, without the two BUDGET rows, limited to
		' SupplierSpecification = 'PROJ' and labelled 'X - Progettazione'. In the journal-based
		' blocks, a line with DebitCreditSign 4980736 keeps its Amount and any other sign is
		' negated before the positive/negative split. The construction PAGATO and DAPAGARE blocks
		' also accept a NULL SupplierSpecification, but the ones here need exactly 'PROJ'. So for
		' those two measures, a supplier without an options row counts under construction only.
		SqlString = SqlString & "Union all" & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"Select 'X - Progettazione' AS Attività, 'AUTORIZZATO' AS Tipo, ISNULL(SUM(TaxableAmount), 0) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_SuppQuotas" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_SuppQuotasDetail ON Briririo_Net.dbo.MA_SuppQuotas.SuppQuotaId = Briririo_Net.dbo.MA_SuppQuotasDetail.SuppQuotaId" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_SuppQuotas.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE	Briririo_Net.dbo.MA_SuppQuotasDetail.Job IN ( 'ABIDO006' ) and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_SuppQuotas.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_SuppQuotas.QuotationDate, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'ORDINATO' AS Tipo,	ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseOrd" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseOrdDetails ON Briririo_Net.dbo.MA_PurchaseOrd.PurchaseOrdId = Briririo_Net.dbo.MA_PurchaseOrdDetails.PurchaseOrdId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseOrd.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseOrdDetails.Job IN ( 'ABIDO006' ) and Briririo_Net.dbo.MA_PurchaseOrdDetails.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseOrdDetails.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseOrd.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseOrd.OrderDate, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'SAL' AS Tipo, ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'EXTRAFATTURATO' AS Tipo, ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> '' And Briririo_Net.dbo.MA_PurchaseDocDetail.Packing = 'XX'  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'TAGx' AS Tipo, ISNULL( SUM ( TaxableAmount * MA_PurchaseDocShipping.NetWeight / 100 ), 0 ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocShipping ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDocShipping.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'FATTURATO' AS Tipo, SUM ( CASE Briririo_Net.dbo.MA_PurchaseDoc.DocumentType WHEN 9830401 THEN TaxableAmount ELSE TaxableAmount * - 1 END ) AS Importo " & vbCrLf &
				"FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDoc.DocumentType IN ( 9830401, 9830402 )  " & vbCrLf &
				"AND (LEFT ( OffSet, 2 ) in ('CB') or OffSet in ('BD0602020010','AB0204010010','AB0201070010','AB0203010010','AB0204020010'))" & vbCrLf &
				"AND Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' AND Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> ''  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ'  " & vbCrLf &
				"and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'ACCONTI' AS Tipo, SUM ( CASE WHEN Acconto > 0 THEN Acconto ELSE 0 END ) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto" & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId <> 0 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and MA_PurchaseDocDetail.CostCenter <> '' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ'" & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				") as TblAcconti" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'RESOACCONTI' AS Tipo, ISNULL(SUM ( CASE WHEN Acconto < 0 THEN Acconto ELSE 0 END ), 0) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					0 AS PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdNo <> '' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					0 AS IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS Acconto," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ'" & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				" " & vbCrLf &
				"				) AS TblResoAcconti " & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'TAG' AS Tipo, SUM ( CASE WHEN TAG < 0 THEN TAG ELSE 0 END ) AS Importo" & vbCrLf &
				"			FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType IN ( 9830401, 9830402 ) and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"					UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0 and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTAG " & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"	" & vbCrLf &
				"" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'RESOTAG' AS Tipo, SUM ( CASE WHEN TAG > 0 THEN TAG ELSE 0 END ) AS Importo" & vbCrLf &
				"FROM" & vbCrLf &
				"				(" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp " & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0  and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId UNION" & vbCrLf &
				"				SELECT" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"				CASE" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign " & vbCrLf &
				"						WHEN 4980736 THEN" & vbCrLf &
				"						Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount ELSE Briririo_Net.dbo.MA_JournalEntriesGLDetail.Amount * - 1 " & vbCrLf &
				"					END AS TAG," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				FROM" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId = Briririo_Net.dbo.MA_PurchaseDoc.JournalEntryId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_PurchaseDocDetail ON Briririo_Net.dbo.MA_PurchaseDoc.PurchaseDocId = Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp = Briririo_Net.dbo.MA_CustSupp.CustSupp" & vbCrLf &
				"					LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"					LEFT JOIN CC_TAG_CC ON Briririo_Net.dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_CC.IdPartita " & vbCrLf &
				"				WHERE" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) " & vbCrLf &
				"					AND Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 " & vbCrLf &
				"					AND IdOrd <> 0 and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"					and Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier not in ('NOFORNITORI') and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"				GROUP BY" & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.CustSupp," & vbCrLf &
				"					Briririo_Net.dbo.MA_CustSupp.CompanyName," & vbCrLf &
				"					CC_TAG_CC.IdOrd," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.Job," & vbCrLf &
				"					Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.DebitCreditSign," & vbCrLf &
				"					MA_JournalEntriesGLDetail.Amount," & vbCrLf &
				"					Briririo_Net.dbo.MA_JournalEntriesGLDetail.JournalEntryId " & vbCrLf &
				"				) AS TblResoTAG" & vbCrLf &
				"WHERE CostCenter < '700' and CostCenter <> ''" & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'PAGATO' AS Tipo, ISNULL(Sum(PAGATO),0) as Importo FROM CC_PAGATO_DAPAGARE_CC " & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON CC_PAGATO_DAPAGARE_CC.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"where Job = 'ABIDO006' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and CC_PAGATO_DAPAGARE_CC.Supplier not in ('NOFORNITORI') and Convert(DateTime, CC_PAGATO_DAPAGARE_CC.DataChiusura, 103) <= '" & TextBox2.Text & "' " & vbCrLf &
				"Union All" & vbCrLf &
				"" & vbCrLf &
				"" & vbCrLf &
				"SELECT 'X - Progettazione' AS Attività, 'DAPAGARE' AS Tipo, ISNULL(Sum(DAPAGARE), 0) as DaPagare FROM CC_PAGATO_DAPAGARE_CC" & vbCrLf &
				"LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON CC_PAGATO_DAPAGARE_CC.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
				"where Job = 'ABIDO006' and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification = 'PROJ' " & vbCrLf &
				"and CC_PAGATO_DAPAGARE_CC.Supplier not in ('NOFORNITORI')" & vbCrLf

		' Progettazione amounts read from CC_Documenti. The table has no database prefix, so it is
		' read on the connection's own database for every company, and the 'AB' filter is turned
		' into each company's code. TipoDocumento 2 feeds ORDINATO, 3 feeds SAL and 4 feeds the
		' rest. DAPAGARE is computed here rather than read: Imponibile 1000, Acconto 200,
		' StornoAcconto -50, TAG -100, StornoTAG 0 and Pagato 600 give 1000 + 200 - 50 - 100 + 0 -
		' 600 = 450. Every SUM is wrapped in ISNULL, so a company with no documents adds zeros.
		SqlString = SqlString & "Union all" & vbCrLf &
												vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'ORDINATO' AS Tipo,	ISNULL( SUM ( Imponibile ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 2 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'SAL' AS Tipo,	ISNULL( SUM ( Imponibile ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 3 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'FATTURATO' AS Tipo,	ISNULL( SUM ( Imponibile ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'ACCONTI' AS Tipo,	ISNULL( SUM ( Acconto ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'RESOACCONTI' AS Tipo,	ISNULL( SUM ( StornoAcconto ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'TAG' AS Tipo,	ISNULL( SUM ( TAG ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'RESOTAG' AS Tipo,	ISNULL( SUM ( StornoTAG ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'PAGATO' AS Tipo,	ISNULL( SUM ( Pagato ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												vbCrLf &
												vbCrLf &
												"		Union all" & vbCrLf &
												"		SELECT 'X - Progettazione' AS Attività, 'DAPAGARE' AS Tipo,	ISNULL( SUM ( Imponibile ), 0 ) + ISNULL( SUM ( Acconto ), 0 ) + ISNULL( SUM ( StornoAcconto ), 0 ) + ISNULL( SUM ( TAG ), 0 ) + ISNULL( SUM ( StornoTAG ), 0 ) - ISNULL( SUM ( Pagato ), 0 ) AS Importo " & vbCrLf &
												"		FROM CC_Documenti" & vbCrLf &
												"		WHERE Commessa IN ( 'ABIDO006' ) and TipoDocumento = 4 and Azienda = 'AB'" & vbCrLf &
												"		and Fornitore not in ('NOFORNITORI') and Convert(DateTime, DtaDoc, 103) <= '" & TextBox2.Text & "'" & vbCrLf &
												"" & vbCrLf &
												"" & vbCrLf &
												"" & vbCrLf &
												"		"


		' Each company's rewritten copy of SqlString. It is reset from the template at the top of
		' every pass, so one company's substitutions never carry over into the next.
		Dim SqlSub As String
		' Accumulates SqlCom followed by every company's copy joined by UNION ALL; it stays empty
		' until the first pass.
		Dim SqlUni As String = ""

		' Quotes are doubled once here because the job code lands inside string literals, both in
		' these lookups and, through the template's 'ABIDO006' placeholder, throughout the big
		' query. A job code such as O'1 becomes O''1.
		Dim Ese As String = Replace(ComboBox1.Text, "'", "''")
		' The row flagged Progettazione = 1 supplies the one activity label under which the
		' PROJ-supplier and CC_Documenti blocks of every company are grouped.
		Rs.Open("Select * from CC_CommesseGruppo where Commessa = '" & Ese & "' and Progettazione = 1", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
		' Read without an EOF check, so at least one such row must exist for the job, otherwise
		' ADO raises an error here. When there are several, only the first one returned is used. A
		' Sequenza of 7 later gives the label prefix 07.
		Dim DimensioniCS As Integer = Rs.Fields("Sequenza").Value
		' Concatenating with an empty string turns a NULL description into empty text. Doubling
		' the quotes keeps the value valid inside the SQL literal it replaces.
		Dim DimensioniAtt As String = Replace(Rs.Fields("DescrizioneAttività").Value & "", "'", "''")

		' Closed before the same object is reopened for the supplier list.
		Rs.Close()

		' Starts with an empty-string literal so the list is never empty. With no matching rows
		' the filter becomes not in (''), which is still valid SQL.
		Dim ListaForn As String = "''"

		' Every company row of the job whose Committente is 0 adds its CodFornCommittente to the
		' suppliers left out of all supplier-filtered blocks.
		Rs.Open("Select * from CC_CommesseGruppo where Commessa = '" & Ese & "' and Committente = 0", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
		' One pass per row. Order does not matter because the codes only end up in an IN list.
		Do While Rs.EOF = False

			' Codes F01 and F02 give '', 'F01', 'F02'. A NULL code adds one more '' entry, and a
			' repeated code is harmless in an IN list.
			ListaForn = ListaForn & ", '" & Replace(Rs.Fields("CodFornCommittente").Value & "", "'", "''") & "'"

			' Advancing is what ends the loop once EOF is reached.
			Rs.MoveNext()
		Loop


		' Closed so the recordset can be reopened for the full company list.
		Rs.Close()
		' There is no flag filter here, so each company linked to the job gets its own copy of the
		' template, including the Progettazione row and any Committente row.
		Rs.Open("Select * from CC_CommesseGruppo where Commessa = '" & Ese & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

		' True only until the first company's copy has been placed after SqlCom.
		Dim PrimaVolta As Boolean = True
		' Reaching this loop means the Progettazione = 1 row was found, and that row also matches
		' this query. So the first pass runs whenever the table is unchanged in between.
		Do While Rs.EOF = False

			' Starts every pass from the untouched template. Replacing inside SqlString itself
			' would use up the placeholders on the first company.
			SqlSub = SqlString
			' Tabs and line breaks become spaces so each copy joins the union as one line. No
			' placeholder contains either character, so the later Replace calls still find them.
			SqlSub = Replace(SqlSub, vbTab, " ")
			' The whole statement is flattened again at the end, which also covers SqlCom and
			' SqlOUT.
			SqlSub = Replace(SqlSub, vbCrLf, " ")
			' Every 'ABIDO006' becomes the job, including the CC_TAG_CC.Commessa join condition,
			' the budget filter and the CC_Documenti Commessa lists. So each block sees only this
			' job.
			SqlSub = Replace(SqlSub, "ABIDO006", Ese)
			' Rewrites every Briririo_Net.dbo qualifier to the current company's database, so that
			' company's MA_ tables are read. Unqualified tables such as CC_CommesseGruppo_Budget,
			' CC_TAG_CC, CC_PAGATO_DAPAGARE_CC and CC_Documenti stay on the connection's database.
			SqlSub = Replace(SqlSub, "Briririo_Net", Rs.Fields("NomeDatabase").Value)
			' In Committente mode both activity labels become the company code before the next two
			' Replace calls run, so those calls find nothing left to replace. With Azienda AB,
			' every block of that company is labelled AB, and the grouping then yields one row per
			' company.
			If Committente Then SqlSub = Replace(Replace(SqlSub, "1 - COSTRUZIONE", Rs.Fields("Azienda").Value & ""), "X - Progettazione", Rs.Fields("Azienda").Value & "")
			' In normal mode the construction blocks take the company row's own label. Format pads
			' Sequenza to two digits, so 3 gives 03 followed by " - " and its description.
			SqlSub = Replace(SqlSub, "1 - COSTRUZIONE", Format(Rs.Fields("Sequenza").Value, "00") & " - " & Replace(Rs.Fields("DescrizioneAttività").Value & "", "'", "''"))
			' Every company gets the Progettazione row's label here, so their design amounts merge
			' into a single Attività row when the outer layers group.
			SqlSub = Replace(SqlSub, "X - Progettazione", Format(DimensioniCS, "00") & " - " & DimensioniAtt)
			' Only the two budget blocks contain 'XXX', so they read only this company's
			' CC_CommesseGruppo_Budget rows for the job.
			SqlSub = Replace(SqlSub, "XXX", Replace(Rs.Fields("Azienda").Value & "", "'", "''"))
			SqlSub = Replace(SqlSub, "9999999999", Rs.Fields("Budget").Value)
			' The token is replaced together with its quotes, so not in ('NOFORNITORI') becomes,
			' for example, not in ('', 'F01', 'F02') in every supplier filter of the copy.
			SqlSub = Replace(SqlSub, "'NOFORNITORI'", ListaForn)

			' Kept as an Object and reused for the next three rewrites; & "" turns a NULL into
			' empty text where it is concatenated.
			Dim Az As Object = Rs.Fields("Azienda").Value

			' Only the CC_Documenti filters contain 'AB' with a quote on both sides. Account codes
			' such as 'AB0204010010' have no closing quote right after AB, so they are left alone.
			SqlSub = Replace(SqlSub, "'AB'", "'" & Replace(Az & "", "'", "''") & "'")

			' Raises the cost-centre ceiling in every block. The comparison is between strings, so
			' '750' now passes because digits sort before letters, while the <> '' checks still
			' drop blank cost centres.
			SqlSub = Replace(SqlSub, "< '700'", "< 'ZZZ'")

			' For company AB, the advance blocks (ACCONTI and RESOACCONTI) read account
			' AC0205070010 instead of AC0105010010. Every other company keeps the template's
			' account.
			If Az = "AB" Then SqlSub = Replace(SqlSub, "AC0105010010", "AC0205070010")

			' Matches the end of CC_PAGATO_DAPAGARE_CC, so company AB reads CC_PAGATO_DAPAGARE_AB
			' in its PAGATO and DAPAGARE blocks, and each company reads its own table.
			SqlSub = Replace(SqlSub, "RE_CC", "RE_" & Az)


			' The first copy follows SqlCom directly and fills its open FROM (.
			If PrimaVolta Then
				' SqlCom is attached to the first copy only. Attaching it again would nest another
				' shell and leave its parentheses without matching closes.
				SqlUni = SqlCom & SqlSub
			Else
				' Later copies are chained with UNION ALL, so three companies give SqlCom A UNION
				' ALL B UNION ALL C. Identical rows from different companies all survive to be
				' summed, which a plain UNION would collapse.
				SqlUni = SqlUni & " UNION ALL " & SqlSub

			End If

			' Cleared after every pass; only the first pass sees it True.
			PrimaVolta = False

			' Advancing before Loop re-tests EOF; without it the same company would be appended
			' again and again.
			Rs.MoveNext()
		Loop
		' Released before the report runs; nothing after this reads the company rows.
		Rs.Close()

		' Closes the three layers opened by SqlCom in order. The union becomes TBLEstrazione,
		' grouped by Attività and Tipo. That result becomes TblRaggruppata, grouped by Attività
		' for the pivot. The pivot becomes TblGenerale, grouped by Attività once more for the
		' final row per activity label.
		Dim SqlOUT As String = ") as TBLEstrazione" & vbCrLf &
"GROUP BY Attività, Tipo) as TblRaggruppata" & vbCrLf &
"GROUP BY Attività) as TblGenerale" & vbCrLf &
"GROUP BY Attività"

		' Appended once after all copies, so the parentheses balance however many companies were
		' joined.
		SqlUni = SqlUni & SqlOUT
		' The second flattening covers SqlCom and SqlOUT, which were never flattened in the loop,
		' so the finished statement is a single line.
		SqlUni = Replace(SqlUni, vbTab, " ")
		SqlUni = Replace(SqlUni, vbCrLf, " ")
		' Neither report call below takes the statement as an argument; it is left in QryElenco
		' instead.
		QryElenco = SqlUni

		' Set before the branch, so both report paths run with TipoStampa 5002.
		TipoStampa = 5002
		' Committente is True only while Button4_Click's call is in progress; its Finally block
		' sets it back to False afterwards.
		If Committente Then
			' Start 1 and count 1 rename only the first match, which is the outermost select from
			' SqlCom. The final column is called Azienda, while the inner layers and their GROUP
			' BY clauses still use Attività.
			QryElenco = Replace(QryElenco, "Select Attività,", "Select Attività as Azienda,", 1, 1)
			' The rows here are one per company, because both activity labels were replaced with
			' the company code in the loop.
			Call Stampe_Cantieri.RiepilogoFinanziarioDiCommessa_Committente("")
			' Stops here so the Direzione report does not also run for the same query.
			Exit Sub
		End If
		' In normal mode the rows are one per activity label, with every company's design amounts
		' under the Progettazione row's label.
		Call Stampe_Cantieri.RiepilogoFinanziarioDiCommessa_Direzione_New("")
	End Sub


End Class
