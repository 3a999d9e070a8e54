' Builds, without running it, one SQL Server statement that totals a job's money movements per
' cost center. It can also total every job in a group. Each movement kind has its own SELECT that
' emits rows of cost center, amount and a type label (BUDGETINIZIO, BUDGET, AUTORIZZATO,
' CONTRATTI, SAL, TAGx, FATTURATO, ACCONTI, RESOACCONTI, TAG, RESOTAG). These are stacked with
' UNION ALL, summed per cost center and label, then turned into one column per label by
' conditional SUMs. The result is left-joined onto CC_CentriDiCosto, so listed cost centers appear
' even with no movements. Gruppo chooses between the single-job and group forms; in group form the
' job list is read first, the only query this code runs itself.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System


Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Returns the finished SQL text for the caller to execute; no rows are read here except the
    ''' job list in group mode. NDataBase is pasted in front of every ERP table as a three-part
    ''' name, so the statement can run from another database. Commessa is the job code used when
    ''' Gruppo is empty. TipoCC, Gruppo and SuffissoTabelle are read from outside this method, and
    ''' SuffissoTabelle picks which set of CC_ tables is used.
    ''' </summary>
    Private Function RiepilogoFinanziario(ByVal NDataBase As String, ByVal Commessa As String) As String
        ' The recordset is opened only in the group branch, to walk the jobs of the group; in
        ' single-job mode it is created but never opened.
        Dim Rs1 As ADODB.Recordset
        Dim Testo As String
        ' True until the first job's block has been appended. It keeps the UNION ALL separator
        ' from going in front of the first block and, if still True after the loop, shows that the
        ' group had no jobs.
        Dim PrimaPassata As Boolean
        Rs1 = New ADODB.Recordset
        ' Doubling single quotes lets a job code such as O'BRIEN sit inside the '...' literals
        ' below without ending them early. In group mode this value is replaced per job, and each
        ' of those is escaped the same way.
        Commessa = Replace(Commessa, "'", "''")

        ' The outer SELECT reads from CC_CentriDiCosto, so its column list decides the result
        ' shape the caller sees: Codice, Descrizione and the eleven totals.
        Testo = "Select Codice, "
        ' With TipoCC = 1 the plain description is returned. Any other value returns
        ' NuovaDescrizione under the same column name, so callers can read Descrizione either way.
        If TipoCC = 1 Then
            Testo = Testo & "Descrizione, "
        Else
            Testo = Testo & "NuovaDescrizione as Descrizione, "
        End If
        ' ISNULL is needed because the LEFT JOIN gives NULL totals to cost centers with no
        ' movements. For example, a cost center with no purchase orders shows Contratti = 0 rather
        ' than NULL.
        Testo = Testo & "ISNULL(BUDGETINIZIALE,0) as BudgetIniziale, ISNULL(BUDGET,0) as Budget, ISNULL(Autorizzazioni,0) as Autorizzazioni, ISNULL(CONTRATTI,0) as Contratti, ISNULL(SAL,0) as SAL, ISNULL(TAGx,0) as TAGx, ISNULL(FATTURATO,0) as Fatturato, "
        Testo = Testo & "ISNULL(ACCONTI,0) as Acconti, ISNULL(RESOACCONTI,0) as ResoAcconti, ISNULL(TAG,0) as TAG, ISNULL(RESOTAG,0) as ResoTAG from CC_CentriDiCosto Left Join ("
        ' This middle level is the pivot. Each input row carries one Tipo label, and each CASE
        ' keeps only its own label's amounts. Take rows (100, 'SAL', 50) and (100, 'BUDGET', 80):
        ' they become one row for 100 with SAL 50, Budget 80 and every other column 0. The label
        ' 'BUDGETINIZIO' feeds the BudgetIniziale column.
        Testo = Testo & "Select CostCenter, SUM(CASE Tipo WHEN 'BUDGETINIZIO' THEN Importo Else 0 End) as BudgetIniziale, SUM(CASE Tipo WHEN 'BUDGET' THEN Importo Else 0 End) as Budget, SUM(CASE Tipo WHEN 'AUTORIZZATO' THEN Importo Else 0 End) as Autorizzazioni, "
        Testo = Testo & "SUM(CASE Tipo WHEN 'CONTRATTI' THEN Importo Else 0 End) as Contratti, SUM(CASE Tipo WHEN 'SAL' THEN Importo Else 0 End) as SAL, SUM(CASE Tipo WHEN 'TAGx' THEN Importo Else 0 End) as TAGx, SUM(CASE Tipo WHEN 'FATTURATO' THEN Importo Else 0 End) as Fatturato, "
        Testo = Testo & "SUM(CASE Tipo WHEN 'ACCONTI' THEN Importo Else 0 End) as Acconti, SUM(CASE Tipo WHEN 'RESOACCONTI' THEN Importo Else 0 End) as ResoAcconti, SUM(CASE Tipo WHEN 'TAG' THEN Importo Else 0 End) as TAG, "
        ' The derived table opened here is closed as TblPIVOT near the end of the method. Both
        ' branches below must leave it holding exactly CostCenter, Importo and Tipo columns,
        ' whatever they are named inside.
        Testo = Testo & "SUM(CASE Tipo WHEN 'RESOTAG' THEN Importo Else 0 End) as ResoTAG FROM ("
        ' An empty Gruppo means a single-job report for Commessa. Any other value switches to one
        ' block per job found in MA_Jobs with that GroupCode.
        If Gruppo = "" Then
            ' Starting balances come row by row from the CC_BudgetStorico table for this suffix.
            ' They are not grouped here, because the enclosing TblGEN query sums them per cost
            ' center and label.
            Testo = Testo & "Select CostCenter, Sum(Importo) as Importo, Tipo FROM (Select CC_BudgetStorico_" & SuffissoTabelle & ".CentroDiCosto as CostCenter, ISNULL(Importo,0) as Importo, 'BUDGETINIZIO' as Tipo from CC_BudgetStorico_" & SuffissoTabelle & " where CC_BudgetStorico_" & SuffissoTabelle & ".Commessa in ('" & Commessa & "') "
            ' UNION ALL keeps repeated rows. Plain UNION would drop duplicates, so two budget rows
            ' of 100 on the same cost center would count as 100 instead of 200.
            Testo = Testo & "UNION ALL "
            ' CONTRATTI totals TaxableAmount of purchase order lines for the job, one row per cost
            ' center. The WHERE on the detail's Job means order headers with no matching line
            ' contribute nothing.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'CONTRATTI' as Tipo from " & NDataBase & ".dbo.MA_PurchaseOrd Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails on " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job in ('" & Commessa & "') Group By " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter "
            Testo = Testo & "UNION ALL "
            ' BUDGET sums cost accounting lines with one fixed CodeType. The third column has no
            ' alias, but a UNION takes its column names from its first SELECT, so it still arrives
            ' as Tipo.
            Testo = Testo & "Select CostCenter, ISNULL(Sum(Amount),0) as Importo,'BUDGET' FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail " & " where CodeType = 7995392 and Job in ('" & Commessa & "') Group By CostCenter "
            Testo = Testo & "UNION ALL "
            ' SAL sums purchase document lines whose own DocumentType equals the fixed code
            ' 9830400. The header join does not narrow the rows, because the filter is on the
            ' detail. MA_PurchaseDoc without the database prefix still resolves, since SQL Server
            ' exposes a three-part table name by its last part.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'SAL' as Tipo "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
            Testo = Testo & "UNION ALL "
            ' TAGx takes NetWeight from the shipping row as a percentage of each line's amount. A
            ' line of 2000 with NetWeight 10 gives 200. A line with no shipping row yields NULL,
            ' which SUM ignores, and ISNULL turns an all-NULL group into 0.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, ISNULL(Sum(TaxableAmount * MA_PurchaseDocShipping.NetWeight / 100),0) as Importo, 'TAGx' as Tipo "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocShipping on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDocShipping.PurchaseDocId "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
            Testo = Testo & "UNION ALL "
            ' FATTURATO keeps the amount when the header type is 9830401 and negates it for
            ' 9830402. Lines of 1000 (first type) and 200 (second type) on one cost center net to
            ' 800.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, SUM ( Case " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType when 9830401 then TaxableAmount else TaxableAmount * -1 END) AS Importo, 'FATTURATO' as Tipo "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase
            Testo = Testo & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') "
            ' Only lines whose offset account starts with CB, or equals one of the five listed
            ' accounts, count toward FATTURATO. Other offsets on the same documents are ignored.
            Testo = Testo & " And " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType In (9830401, 9830402) and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
            ' CostCenter is compared as text, so '650' and '1000' both pass (since '1' sorts
            ' before '7') while '8' and '700' do not. Empty cost centers and lines with
            ' BillOfLadingId 0 are excluded too.
            Testo = Testo & "AND  " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter <> ''  and " & NDataBase & ".dbo.MA_PurchaseDocDetail.BillOfLadingId <> 0 "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
            Testo = Testo & "UNION ALL "
            ' AUTORIZZATO sums supplier quota lines for the job per cost center, built the same
            ' way as CONTRATTI.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'AUTORIZZATO' as Tipo "
            Testo = Testo & "from " & NDataBase & ".dbo.MA_SuppQuotas Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail on " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job in ('" & Commessa & "') Group By " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter "
            Testo = Testo & "UNION ALL "

            ' In single-job mode, ACCONTI keeps only positive values from the inner query. Each
            ' inner row is one distinct combination of supplier, job, cost center, amount and
            ' journal entry.
            Testo = Testo & "Select CostCenter, SUM(Case WHEN Acconto > 0 THEN Acconto ELSE 0 END) as Importo, 'ACCONTI' as Tipo FROM "
            ' The amount here is the purchase line's TaxableAmount, not the journal line's Amount.
            ' That differs from the group-mode ACCONTI, which signs the journal Amount instead.
            Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & NDataBase & ".dbo.MA_PurchaseDocDetail.TaxableAmount AS Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            ' The chain goes journal lines, then the purchase document posted by the same journal
            ' entry, then its lines, then the customer/supplier record. One journal line can
            ' therefore repeat once per document line.
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            ' CustSuppType sits in the ON clause of a LEFT JOIN, so rows of another type are not
            ' removed. They only get a NULL CompanyName.
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp and " & NDataBase & ".dbo.MA_CustSupp.CustSuppType = 3211265 "
            ' Conditions on MA_PurchaseDocDetail columns in WHERE drop rows where the LEFT JOIN
            ' found no detail, because NULL never passes IN or <>. The supplier test keeps only
            ' journal lines posted to the document's own supplier.
            Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.OffSet  in ('AC0105010010') AND " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_PurchaseDoc.Supplier and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId <> 0  "
            ' Grouping on every selected column plus DebitCreditSign collapses identical rows. For
            ' example, two journal lines of the same entry and supplier that meet the same
            ' document line count that line's amount once, not twice.
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_PurchaseDocDetail.TaxableAmount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & ") as TblTmpAcconti "
            ' The outer grouping still yields one row per journal entry and supplier. The TblGEN
            ' level later folds them into one total per cost center.
            Testo = Testo & "Group By CustSupp, CompanyName, Job, CostCenter, JournalEntryId "

            Testo = Testo & "UNION ALL "

            ' RESOACCONTI keeps only negative signed values, so this column comes out zero or
            ' below. For example, an entry of -400 adds -400, while +1000 is skipped here.
            Testo = Testo & "Select CostCenter, SUM(Case WHEN Acconto < 0 THEN Acconto ELSE 0 END) as Importo, 'RESOACCONTI' as Tipo "
            Testo = Testo & "FROM "
            ' The order id column is forced to 0 in both halves of this union. Rows that differ
            ' only by order therefore stay apart only when another column differs.
            Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, 0 as PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            ' Journal lines with the fixed sign code 4980736 keep their Amount, and all others are
            ' negated. Amount 500 becomes +500 or -500 depending on DebitCreditSign.
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            ' The first half covers document lines linked to a purchase order. The second half
            ' covers lines with no order whose payment schedule has an entry in the CC_TAG table.
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account  in ('AC0105010010') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            ' Plain UNION drops rows that are equal in every column across the two halves. The
            ' same journal amount, cost center and entry reached through both an ordered and an
            ' unordered line is counted once.
            Testo = Testo & "UNION "
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, 0 as IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign When 4980736 Then " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount Else " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 End As Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc On " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp On " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            ' Payment schedule ids are matched against IdPartita in the CC_TAG table for this
            ' suffix. Documents with no entry there get NULL IdOrd and fail the test below.
            Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
            ' IdOrd here names the joined CC_TAG column, not the 0 alias in this SELECT, because
            ' SQL Server evaluates WHERE before the select list.
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account  in ('AC0105010010') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & ") as TblTmpAcconti "
            Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

            Testo = Testo & "UNION ALL "

            ' RESOTAG uses the same signed journal amounts as the advances, but on account
            ' BD0603010010 and keeping only positive values.
            Testo = Testo & "Select CostCenter, SUM(Case WHEN TAG > 0 THEN TAG ELSE 0 END) as Importo, 'RESOTAG' as Tipo "
            Testo = Testo & "FROM "
            ' Unlike RESOACCONTI, the real PurchaseOrdId is carried, so the same amount on the
            ' same entry under two different orders yields two rows.
            Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "UNION "
            ' For document lines with no order, the order id comes from the CC_TAG table. Rows
            ' found through an ordered line and through CC_TAG with different ids therefore stay
            ' separate after UNION.
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
            ' The derived table is closed here, with the CC_TAG grouping, as the last part of this
            ' union.
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTmpAcconti "
            Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

            'TAG
            Testo = Testo & "UNION ALL "

            ' TAG keeps only negative signed amounts on account BD0603010010, the mirror of
            ' RESOTAG. One entry's amount lands in one column or the other depending on its sign.
            Testo = Testo & "Select CostCenter, SUM(Case WHEN TAG < 0 THEN TAG ELSE 0 END) as Importo, 'TAG' as Tipo "
            Testo = Testo & "FROM "
            Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
            ' Only this ordered half also requires detail DocumentType 9830401 or 9830402. The
            ' CC_TAG half below applies no document type filter.
            Testo = Testo & "and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType in (9830401, 9830402) "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "UNION "
            Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
            Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
            Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
            Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
            Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
            Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTmpAcconti "
            Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

            Testo = Testo & "UNION ALL "

            ' Manual corrections from the CC_Fatturato_Correzioni table for this suffix are added
            ' under the same labels. The pivot sums them with the computed values, and their sign
            ' is not filtered, so a stored Acconto of -50 lowers Acconti by 50.
            Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(Acconto) as Importo, 'ACCONTI' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
            Testo = Testo & "UNION ALL "
            Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(ChiusuraAcconto) as Importo, 'RESOACCONTI' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
            Testo = Testo & "UNION ALL "
            Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(Tag) as Importo, 'TAG' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
            Testo = Testo & "UNION ALL "
            Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(SvincoloTag) as Importo, 'RESOTAG' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
            ' TblGEN gives one row per cost center and label for this job. BUDGETINIZIO rows or
            ' duplicate labels from several branches are summed here before the pivot.
            Testo = Testo & ") as TblGEN Group By CostCenter, Tipo "
        Else
            ' Reset before the loop, so the first job's block goes in with no leading UNION ALL.
            PrimaPassata = True
            ' Gruppo is escaped separately because Commessa's escaping does not cover it. Job
            ' order only sets the order of the blocks in the text, not the result.
            Rs1.Open("Select Job From " & NDataBase & ".dbo.MA_Jobs where GroupCode = '" & Replace(Gruppo, "'", "''") & "'  order By Job", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not Rs1.EOF
                ' Each job code is escaped again, because this value goes straight into the IN
                ' ('...') literals of the block below.
                Commessa = Replace(CStr(Rs1.Fields(0).Value), "'", "''")
                ' Blocks after the first are joined with UNION ALL, so the pivot sums across jobs.
                ' If job A has CONTRATTI 300 and job B 200 on cost center 100, Contratti shows
                ' 500.
                If PrimaPassata = False Then
                    Testo = Testo & " UNION ALL "
                End If
                ' Each job repeats the whole single-job set of branches, closed as its own TblGEN.
                ' The text grows by one full block per job in the group.
                Testo = Testo & "Select CostCenter, Sum(Importo) as Importo, Tipo FROM (Select CC_BudgetStorico_" & SuffissoTabelle & ".CentroDiCosto as CostCenter, ISNULL(Importo,0) as Importo, 'BUDGETINIZIO' as Tipo from CC_BudgetStorico_" & SuffissoTabelle & " where CC_BudgetStorico_" & SuffissoTabelle & ".Commessa in ('" & Commessa & "') "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'CONTRATTI' as Tipo from " & NDataBase & ".dbo.MA_PurchaseOrd Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails on " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job in ('" & Commessa & "') Group By " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select CostCenter, ISNULL(Sum(Amount),0) as Importo,'BUDGET' FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail " & " where CodeType = 7995392 and Job in ('" & Commessa & "') Group By CostCenter "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'SAL' as Tipo "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, ISNULL(Sum(TaxableAmount * MA_PurchaseDocShipping.NetWeight / 100),0) as Importo, 'TAGx' as Tipo "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocShipping on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDocShipping.PurchaseDocId "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, SUM ( Case " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType when 9830401 then TaxableAmount else TaxableAmount * -1 END) AS Importo, 'FATTURATO' as Tipo "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase
                Testo = Testo & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') "
                Testo = Testo & " And " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType In (9830401, 9830402) and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
                ' This per-job FATTURATO has no BillOfLadingId <> 0 condition, so group totals for
                ' a job can differ from its single-job FATTURATO.
                Testo = Testo & "AND  " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter <> '' "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter, ISNULL(Sum(TaxableAmount),0) as Importo, 'AUTORIZZATO' as Tipo "
                Testo = Testo & "from " & NDataBase & ".dbo.MA_SuppQuotas Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail on " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job in ('" & Commessa & "') Group By " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter "
                Testo = Testo & "UNION ALL "

                Testo = Testo & "Select CostCenter, SUM(Case WHEN Acconto > 0 THEN Acconto ELSE 0 END) as Importo, 'ACCONTI' as Tipo FROM "
                ' In group mode ACCONTI also carries PurchaseOrdId and uses the signed journal
                ' Amount. It keeps only positive values.
                Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                ' The filter is on the journal line's Account rather than the document line's
                ' OffSet. There is no supplier match and no CustSuppType join condition, unlike
                ' the single-job ACCONTI.
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId <> 0  "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & ") as TblTmpAcconti "
                Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

                Testo = Testo & "UNION ALL "

                Testo = Testo & "Select CostCenter, SUM(Case WHEN Acconto < 0 THEN Acconto ELSE 0 END) as Importo, 'RESOACCONTI' as Tipo "
                Testo = Testo & "FROM "
                Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, 0 as PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "UNION "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, 0 as IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign When 4980736 Then " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount Else " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 End As Acconto, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc On " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp On " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'AC0105010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & ") as TblTmpAcconti "
                Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

                Testo = Testo & "UNION ALL "

                Testo = Testo & "Select CostCenter, SUM(Case WHEN TAG > 0 THEN TAG ELSE 0 END) as Importo, 'RESOTAG' as Tipo "
                Testo = Testo & "FROM "
                Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "UNION "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTmpAcconti "
                Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

                'TAG
                Testo = Testo & "UNION ALL "

                Testo = Testo & "Select CostCenter, SUM(Case WHEN TAG < 0 THEN TAG ELSE 0 END) as Importo, 'TAG' as Tipo "
                Testo = Testo & "FROM "
                Testo = Testo & "(Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId <> 0 "
                Testo = Testo & "and " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType in (9830401, 9830402) "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "UNION "
                Testo = Testo & "Select " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, "
                Testo = Testo & "Case " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign WHEN 4980736 THEN " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount ELSE " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Amount * -1 END as TAG, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId "
                Testo = Testo & "FROM " & NDataBase & ".dbo.MA_JournalEntriesGLDetail "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId = " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail on " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Testo = Testo & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp "
                Testo = Testo & "LEFT JOIN  CC_TAG_" & SuffissoTabelle & " on " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId = CC_TAG_" & SuffissoTabelle & ".IdPartita "
                Testo = Testo & "where " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.Account = 'BD0603010010' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job in ('" & Commessa & "') and " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = 0 and IdOrd <> 0 "
                Testo = Testo & "Group By " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.CustSupp, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, CC_TAG_" & SuffissoTabelle & ".IdOrd,  " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.DebitCreditSign, MA_JournalEntriesGLDetail.Amount, " & NDataBase & ".dbo.MA_JournalEntriesGLDetail.JournalEntryId) as TblTmpAcconti "
                Testo = Testo & "Group By CustSupp, CompanyName, PurchaseOrdId, Job, CostCenter, JournalEntryId "

                Testo = Testo & "UNION ALL "

                Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(Acconto) as Importo, 'ACCONTI' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(ChiusuraAcconto) as Importo, 'RESOACCONTI' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(Tag) as Importo, 'TAG' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
                Testo = Testo & "UNION ALL "
                Testo = Testo & "Select CentroDiCosto as CostCenter, Sum(SvincoloTag) as Importo, 'RESOTAG' as Tipo FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " where Commessa in ('" & Commessa & "') GROUP BY CentroDiCosto "
                Testo = Testo & ") as TblGEN Group By CostCenter, Tipo "
                ' Cleared after the first block, so every later job is preceded by UNION ALL.
                PrimaPassata = False
                ' Without MoveNext the loop would never reach EOF and would append the same job
                ' forever.
                Rs1.MoveNext()
            Loop
            ' A group with no jobs still needs one branch that yields no rows.
            If PrimaPassata Then
                ' The columns match what the pivot reads and WHERE 1 = 0 returns nothing. The
                ' statement still parses, and every listed cost center comes out with zero totals.
                Testo = Testo & "Select '' as CostCenter, 0 as Importo, '' as Tipo where 1 = 0 "
            End If
            ' The job list is fully consumed into the text, so the recordset is closed before the
            ' statement is finished.
            Rs1.Close()
        End If
        ' This closes TblPIVOT and reduces the stacked rows to one per cost center, each holding
        ' the eleven conditional sums.
        Testo = Testo & ") As TblPIVOT Group By CostCenter "
        ' ISNULL maps a NULL cost center from the movement queries to '', so such amounts join a
        ' CC_CentriDiCosto row with an empty Codice if one exists. Cost centers missing from that
        ' table are dropped by the LEFT JOIN.
        Testo = Testo & ") as TblFinale on CC_CentriDiCosto.Codice = ISNULL(TblFinale.CostCenter, '') "
        ' With TipoCC = 0, rows with Ordinamento 0 are left out and the rest are sorted by
        ' Ordinamento. For any other value there is neither filter nor ORDER BY, so row order is
        ' not fixed.
        If TipoCC = 0 Then
            Testo = Testo & "where Ordinamento <> 0 Order By Ordinamento"
        End If
        ' The caller gets the text only and must execute it on a connection where the CC_ tables
        ' and NDataBase are both reachable.
        RiepilogoFinanziario = Testo
    End Function
End Class
