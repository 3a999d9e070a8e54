Imports System.Math
Imports System.Data.SqlClient
Imports ADODB
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Chilkat

Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds and returns the SQL text of a report query that follows each supplier quotation
    ''' through its orders, SAL documents, posted invoices with tax, advances, TAG amounts and
    ''' payment totals, and adds rows from the corrections table. The only database read here is the
    ''' list of a group's jobs, through Db. With Gruppo empty, one job (Commessa) is queried.
    ''' Otherwise one block per job of the group is chained with UNION ALL. DataLimite is pasted
    ''' verbatim into three WHERE clauses, so it must be empty or an SQL condition fragment that
    ''' starts with AND.
    ''' </summary>
    Private Function Da_Ordinato_A_Fatturato_SAL(ByVal NDataBase As String, ByVal Commessa As String, ByVal CentroCosto As String, ByVal IncludiNonAutorizzati As Boolean, Optional ByVal Fornitore As String = "", Optional ByVal DataLimite As String = "") As String
        Dim Criterio As String
        ' Doubling single quotes keeps each value one SQL string literal once it is wrapped in
        ' quotes below. For example, AB'1 becomes 'AB''1'. An empty Fornitore stays empty and adds
        ' no filter.
        Commessa = Replace(Commessa, "'", "''")
        CentroCosto = Replace(CentroCosto, "'", "''")
        Fornitore = Replace(Fornitore, "'", "''")
        ' An empty Gruppo selects the single-job query. Any other value switches to the per-job
        ' loop further down, where Commessa is overwritten by each job code read.
        If Gruppo = "" Then
            ' The outer SELECT repeats the inner columns by name so the final GROUP BY can
            ' collapse identical rows. This list must match the corrections SELECT appended with
            ' UNION below, position by position, because UNION pairs columns by position and takes
            ' the names from this first list.
            Criterio = "SELECT Job, QuotationNo, QuotationDate, Supplier, CostCenter, Notes, CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
            Criterio = Criterio & "isNULL(InternalOrdNo,'') as InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
            Criterio = Criterio & "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, isNULL(FatturatoDett,0) as FatturatoDett, PymtSchedId, Acconti, ResoAcconti, TAG, ResoTAG, TotPartita, "
            Criterio = Criterio & "TaxAmount FROM ("
            ' Rows start from every quotation header in MA_SuppQuotas, and all other data hangs
            ' off it through LEFT JOINs. A quotation with no order, SAL or invoice therefore still
            ' yields a row with NULLs, which the ISNULL wrappers turn into 0 for the amount
            ' columns.
            Criterio = Criterio & "SELECT TblOffertaDett.Job, QuotationNo, " & NDatabase & ".dbo.MA_SuppQuotas.QuotationDate, " & NDatabase & ".dbo.MA_SuppQuotas.Supplier, TblOffertaDett.CostCenter, TblOrdini.Notes, TblCentriDiCosto.Description as CCDescription, TblSuppOfferte.CompanyName, Autorizzato, " & NDatabase & ".dbo.MA_SuppQuotas.SuppQuotaId, "
            Criterio = Criterio & "TblOrdini.InternalOrdNo, TblOrdini.OrderDate as DtaOrdine, TblOrdini.PurchaseOrdId, TblOrdini.Supplier AS SupplierOrdine, TblSuppOrdine.CompanyName AS Fornitore, TblOrdini.OurReference, TblOrdini.Ordinato, BillOfLadingNo, TblSAL.BillOfLadingId, TblSAL.PurchaseDocId as NDocSAL, TblSAL.DocumentDate AS DocSALDate, TblSAL.SupplierSAL,"
            Criterio = Criterio & "TblDescrSAL.Description, TblSAL.SAL, NetWeight as PercTAG, TblFATTDett.PurchaseDocId, TblFATTDett.DocNo, TblFATTDett.DocumentDate AS FATTDettDate, TblFATTDett.FatturatoDett, TblFATTDett.PymtSchedId, ISNULL( TblAcconti.Acconti, 0 ) AS Acconti, ISNULL( TblAcconti.ResoAcconti, 0 ) AS ResoAcconti, "
            Criterio = Criterio & "ISNULL( TblTAG.TAG, 0 ) AS TAG, ISNULL( TblTAG.ResoTAG, 0 ) AS ResoTAG, ISNULL( TblPartite.Amount, 0 ) AS TotPartita, "
            Criterio = Criterio & "ISNULL(TblFATTDett.TaxAmount,0) as TaxAmount "
            ' TblOffertaDett sums the detail TaxableAmount into Autorizzato per quotation, cost
            ' center and job. For example, two detail lines of 300 and 200 on the same quotation,
            ' cost center and job give one row with Autorizzato 500. A quotation spread over two
            ' cost centers yields two rows, each matched to orders on the quotation id only.
            Criterio = Criterio & "FROM " & NDatabase & ".dbo.MA_SuppQuotas LEFT JOIN (Select SuppQuotaId, Sum(TaxableAmount) as Autorizzato, CostCenter, Job FROM " & NDataBase & ".dbo.MA_SuppQuotasDetail Group By SuppQuotaId, CostCenter, Job) as TblOffertaDett ON " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOffertaDett.SuppQuotaId "
            ' TblOrdini totals order detail TaxableAmount into Ordinato per order, quotation and
            ' cost center. It also splits by the first two characters of the detail Notes, so one
            ' order whose lines carry different note prefixes returns one row per prefix.
            Criterio = Criterio & "LEFT JOIN (SELECT " & NDatabase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDatabase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDatabase & ".dbo.MA_PurchaseOrd.Supplier, " & NDatabase & ".dbo.MA_PurchaseOrd.OurReference, SUM ( " & NDatabase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount ) AS Ordinato, "
            Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.CostCenter, Left(" & NDatabase & ".dbo.MA_PurchaseOrdDetails.Notes,2) as Notes, " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId FROM " & NDatabase & ".dbo.MA_PurchaseOrd "
            If IncludiNonAutorizzati = True Then
                Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails ON " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
            Else
                Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails ON " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
            End If
            Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDatabase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDatabase & ".dbo.MA_PurchaseOrd.Supplier, " & NDatabase & ".dbo.MA_PurchaseOrd.OurReference, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId, "
            Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrdDetails.CostCenter, Left(" & NDatabase & ".dbo.MA_PurchaseOrdDetails.Notes,2), " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId) AS TblOrdini ON " & NDatabase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOrdini.SuppQuotaId "
            ' Both supplier name lookups filter MA_CustSupp on the same fixed CustSuppType value.
            ' The first names the quotation's supplier and the second names the order's supplier,
            ' which may be a different code.
            Criterio = Criterio & "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDatabase & ".dbo.MA_CustSupp where CustSuppType = 3211265) AS TblSuppOfferte ON " & NDatabase & ".dbo.MA_SuppQuotas.Supplier = TblSuppOfferte.CustSupp "
            Criterio = Criterio & "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDatabase & ".dbo.MA_CustSupp where CustSuppType = 3211265 ) AS TblSuppOrdine ON TblOrdini.Supplier = TblSuppOrdine.CustSupp "
            ' TipoCC chooses which description column of CC_CentriDiCosto is shown as
            ' CCDescription: 1 takes Descrizione and any other value takes NuovaDescrizione. The
            ' corrections part below always reads Descrizione.
            If TipoCC = 1 Then
                Criterio = Criterio & "LEFT JOIN ( SELECT Codice, Descrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
            Else
                Criterio = Criterio & "LEFT JOIN ( SELECT Codice, NuovaDescrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
            End If
            ' TblSAL sums TaxableAmount into SAL per document of DocumentType 9830400 and per
            ' detail cost center, keeping the order id the line points to. It is joined on both
            ' order id and cost center, so SAL lines of another cost center do not attach to this
            ' order row.
            Criterio = Criterio & "LEFT JOIN ( SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo as BillOfLadingNo, BillOfLadingId, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDatabase & ".dbo.MA_PurchaseDoc.Supplier as SupplierSAL, Sum(TaxableAmount) AS SAL, PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter "
            Criterio = Criterio & "FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail ON " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            ' DataLimite is followed directly by GROUP BY with no separating space, so a non-empty
            ' value must end with a space.
            Criterio = Criterio & "WHERE " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 " & DataLimite
            Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, BillOfLadingId, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDatabase & ".dbo.MA_PurchaseDoc.Supplier, PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter) AS TblSAL ON TblOrdini.PurchaseOrdId = TblSAL.PurchaseOrdId and TblOrdini.CostCenter = TblSAL.CostCenter "
            Criterio = Criterio & "LEFT JOIN (Select PurchaseDocId, Line, Description FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail) As TblDescrSAL ON TblSAL.PurchaseDocId = TblDescrSAL.PurchaseDocId and TblDescrSAL.Line = 1 "
            ' The SAL document's shipping row is joined by document id. The outer column list
            ' returns NetWeight under the name PercTAG.
            Criterio = Criterio & "Left Join " & NDatabase & ".dbo.MA_PurchaseDocShipping ON TblSAL.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocShipping.PurchaseDocId "
            ' TblFATTDett merges two document types into one row per document. The first branch
            ' sums amounts as they are, and the UNION ALL branch negates them, so a document of
            ' type 9830402 with taxable 200 gives FatturatoDett -200. Both branches keep only
            ' documents with nonzero BillOfLadingId and JournalEntryId, a detail cost center below
            ' '700', and an OffSet that starts with CB or equals one of the five listed codes.
            Criterio = Criterio & "LEFT JOIN (SELECT DocNo, DocumentDate, Sum(FatturatoDett) as FatturatoDett, Sum(TaxAmount) as TaxAmount, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId FROM ("
            Criterio = Criterio & "SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, "
            Criterio = Criterio & "SUM(TaxableAmount) As FatturatoDett, "
            ' Tax is summed only for lines whose TaxCode neither ends in RC nor starts with CE. A
            ' line with a code ending in RC and TaxAmount 44 adds 0, while a line with any other
            ' code adds 44. The vbTab between CASE and WHEN is read by SQL as whitespace.
            Criterio = Criterio & "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN TaxAmount ELSE 0 END ) AS TaxAmount, "
            Criterio = Criterio & "PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail On " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Criterio = Criterio & "WHERE (((BillOfLadingId <> 0 )) AND " & NDatabase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830401 " & DataLimite & " and " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
            Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
            Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId "
            Criterio = Criterio & "UNION ALL "
            Criterio = Criterio & "SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, "
            ' This branch must keep the same columns in the same order as the first one so that
            ' UNION ALL can line them up; only the signs differ.
            Criterio = Criterio & "SUM(-TaxableAmount) As FatturatoDett, "
            Criterio = Criterio & "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN -TaxAmount ELSE 0 END ) AS TaxAmount, "
            Criterio = Criterio & "PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail On " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            Criterio = Criterio & "WHERE (((BillOfLadingId <> 0)) AND " & NDatabase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830402 " & DataLimite & " and " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
            Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
            ' The outer GROUP BY re-adds the two branches per document key. Since each document
            ' has a single type, each key comes from one branch and keeps its sign.
            Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId) As TblFTDT GROUP BY DocNo, DocumentDate, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId"
            ' An invoice attaches to a SAL row when its BillOfLadingId equals the SAL document's
            ' PurchaseDocId. Invoice data reaches the result only through this join.
            Criterio = Criterio & ") AS TblFATTDett ON  TblSAL.PurchaseDocId = TblFATTDett.BillOfLadingId "
            ' TblPartite totals the schedule's detail Amount for installments of type 5505025 and
            ' adds WithHoldingTax, with NULL counted as 0. For example, installments of 600 and
            ' 400 with withholding 100 give TotPartita 1100. The total is matched through the
            ' invoice's PymtSchedId.
            Criterio = Criterio & "LEFT JOIN ( SELECT Sum(TblA.Amount) + ISNULL(WithHoldingTax,0) as Amount, TblA.PymtSchedId  FROM " & NDatabase & ".dbo.MA_PyblsRcvblsDetails as TblA LEFT JOIN " & NDatabase & ".dbo.MA_Fees as TblB On TblA.PymtSchedId = TblB.PymtSchedId WHERE InstallmentType = 5505025 GROUP BY TblA.PymtSchedId, WithHoldingTax) AS TblPartite ON TblFATTDett.PymtSchedId = TblPartite.PymtSchedId "
            Criterio = Criterio & "LEFT JOIN ( SELECT TblB.PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, "
            Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
            Criterio = Criterio & "AND TblB.Line = 1 WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) AND TblB.PurchaseOrdId <> 0 "
            ' The second part reads the order id from the CC_TAG table in XX_ForeCash, chosen by
            ' SuffissoTabelle and matched on the document's PymtSchedId. UNION drops rows
            ' identical to ones from the first part, so a line found both ways with the same order
            ' id counts once.
            Criterio = Criterio & "UNION SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, "
            Criterio = Criterio & "CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA "
            Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId And TblB.Line = 1 LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId "
            Criterio = Criterio & "LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) "
            ' The join uses the invoice's PurchaseDocId only; the PurchaseOrdId computed inside
            ' TblAcconti is not part of it.
            Criterio = Criterio & ") As TblAcconti On TblFATTDett.PurchaseDocId = TblAcconti.PurchaseDocId "
            ' TblTAG mirrors TblAcconti with the sign split reversed. Lines posted to OffSet
            ' BD0603010010 give TAG when negative and ResoTAG when positive, so -80 yields TAG -80
            ' and ResoTAG 0. The first part pairs each line with the line of the same number and
            ' limits it to DocumentType 9830401 or 9830402.
            Criterio = Criterio & "LEFT JOIN (Select TblB.PurchaseOrdId, Case When TblA.TaxableAmount < 0 Then TblA.TaxableAmount Else 0 End As TAG, Case When TblA.TaxableAmount > 0 Then TblA.TaxableAmount Else 0 End As ResoTAG,"
            Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail As TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail As TblB On TblA.PurchaseDocId = TblB.PurchaseDocId and TblA.Line = TblB.Line "
            Criterio = Criterio & "WHERE ( TblA.Offset = 'BD0603010010') AND TblB.PurchaseOrdId <> 0 "
            Criterio = Criterio & "and TblB.DocumentType in (9830401, 9830402) "
            Criterio = Criterio & "UNION "
            ' The second TAG source resolves the order through the CC_TAG table by payment
            ' schedule, in the same way as for advances.
            Criterio = Criterio & "SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0  END AS TAG, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0  END AS ResoTAG, "
            Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
            Criterio = Criterio & "And TblB.Line = 1 LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita "
            Criterio = Criterio & "WHERE ( TblA.Offset = 'BD0603010010')  ) AS TblTAG ON TblFATTDett.PurchaseDocId = TblTAG.PurchaseDocId "
            If IncludiNonAutorizzati = True Then
                Criterio = Criterio & "WHERE TblOffertaDett.Job = '" & Commessa & "' "
            Else
                Criterio = Criterio & "WHERE TblOffertaDett.Job = '" & Commessa & "' "
            End If
            Criterio = Criterio & ") as TblGenerale "
            ' Cost centers are compared as strings, so '650' passes and '710' is dropped. A
            ' non-empty CentroCosto or Fornitore narrows the rows further by exact match on the
            ' quotation cost center or the order's supplier.
            Criterio = Criterio & "Where CostCenter < '700' "
            If CentroCosto <> "" Then
                Criterio = Criterio & "AND CostCenter = '" & CentroCosto & "' "
            End If
            If Fornitore <> "" Then
                Criterio = Criterio & "AND SupplierOrdine = '" & Fornitore & "' "
            End If
            ' Grouping on every selected column with no aggregate acts as DISTINCT, collapsing the
            ' duplicate rows that the joins can produce.
            Criterio = Criterio & "GROUP BY Job, QuotationNo, QuotationDate, Supplier, CostCenter,Notes,CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
            Criterio = Criterio & "InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
            Criterio = Criterio & "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, FatturatoDett, PymtSchedId, Acconti, ResoAcconti, "
            Criterio = Criterio & "TAG, ResoTAG, TotPartita, "
            Criterio = Criterio & "TaxAmount "
            ' The CC_Fatturato_Correzioni table for SuffissoTabelle supplies extra rows already in
            ' the report's shape. Here 'xx' fills Notes, NrSAL is repeated to fill both
            ' BillOfLadingNo and NDocSAL, and constant 0 fills PercTAG, PurchaseDocId and
            ' TaxAmount, so the column count matches the first SELECT. UNION also removes exact
            ' duplicates between the two parts.
            Criterio = Criterio & "UNION SELECT Commessa, NrOfferta, DtaOfferta, Fornitore, CentroDiCosto, 'xx' as Notes, CC_CentriDiCosto.Descrizione as CCDescription, " & NDatabase & ".dbo.MA_CustSupp.CompanyName, Autorizzato, IdOfferta, "
            Criterio = Criterio & "isNULL(NrOrdForInt,'') as InternalOrdNo, DtaOrdFor, IdOrdForStd, FornitoreOrd, " & NDatabase & ".dbo.MA_CustSupp.CompanyName as Fornitore, DescrizioneOrd, Ordinato, NrSAL, IdSAL, NrSAL, DtaSAL, FornitoreSAL,"
            Criterio = Criterio & "DescrSAL, Eseguito, 0 as PercTAG, 0 as PurchaseDocId, NrFT, DtaFT, isNULL(Fatturato,0) as Fatturato, IdPartita, Acconto, ChiusuraAcconto, TAG, SvincoloTAG, Totale, "
            Criterio = Criterio & "0 as TaxAmount FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " LEFT JOIN " & NDatabase & ".dbo.MA_CustSupp on CC_Fatturato_Correzioni_" & SuffissoTabelle & ".FornitoreOrd = " & NDatabase & ".dbo.MA_CustSupp.CustSupp and CustSuppType = 3211265 "
            Criterio = Criterio & "LEFT JOIN CC_CentriDiCosto ON CC_Fatturato_Correzioni_" & SuffissoTabelle & ".CentroDiCosto = CC_CentriDiCosto.Codice "
            ' The job, cost center and supplier filters are repeated here because the WHERE
            ' clauses above apply only to the first part of the UNION.
            Criterio = Criterio & "Where Commessa = '" & Commessa & "' and CentroDiCosto < '700' "
            If CentroCosto <> "" Then
                Criterio = Criterio & "AND CentroDiCosto = '" & CentroCosto & "' "
            End If
            If Fornitore <> "" Then
                Criterio = Criterio & "AND FornitoreOrd = '" & Fornitore & "' "
            End If

        Else
            ' PrimoGiro suppresses the UNION ALL separator before the first job's block, so the
            ' text does not start with it.
            Dim PrimoGiro As Boolean
            Dim RsSAL As New ADODB.Recordset
            PrimoGiro = True
            Criterio = ""
            ' A static read-only recordset on Db lists the group's jobs, and Gruppo is
            ' quote-doubled inline because it is not escaped above. If the group has no jobs, the
            ' loop never runs and an empty string is returned.
            RsSAL.Open("Select Job From " & NDatabase & ".dbo.MA_Jobs where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            While Not RsSAL.EOF
                ' Each job code is quote-doubled before it is embedded. Commessa is reused, so the
                ' value passed in is not used in this branch.
                Commessa = Replace(RsSAL.Fields(0).Value, "'", "''")
                If PrimoGiro = False Then
                    Criterio = Criterio & " UNION ALL "
                End If
                ' This per-job query has no Notes column and no split of orders by note prefix.
                ' Its column list and the corrections SELECT below must stay aligned with each
                ' other.
                Criterio = Criterio & "SELECT Job, QuotationNo, QuotationDate, Supplier, CostCenter, CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
                Criterio = Criterio & "isNULL(InternalOrdNo,'') as InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
                Criterio = Criterio & "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, isNULL(FatturatoDett,0) as FatturatoDett, PymtSchedId, Acconti, ResoAcconti, TAG, ResoTAG, TotPartita, "
                Criterio = Criterio & "TaxAmount FROM ("
                Criterio = Criterio & "SELECT TblOffertaDett.Job, QuotationNo, " & NDatabase & ".dbo.MA_SuppQuotas.QuotationDate, " & NDatabase & ".dbo.MA_SuppQuotas.Supplier, TblOffertaDett.CostCenter, TblCentriDiCosto.Description as CCDescription, TblSuppOfferte.CompanyName, Autorizzato, " & NDatabase & ".dbo.MA_SuppQuotas.SuppQuotaId, "
                Criterio = Criterio & "TblOrdini.InternalOrdNo, TblOrdini.OrderDate as DtaOrdine, TblOrdini.PurchaseOrdId, TblOrdini.Supplier AS SupplierOrdine, TblSuppOrdine.CompanyName AS Fornitore, TblOrdini.OurReference, TblOrdini.Ordinato, BillOfLadingNo, TblSAL.BillOfLadingId, TblSAL.PurchaseDocId as NDocSAL, TblSAL.DocumentDate AS DocSALDate, TblSAL.SupplierSAL,"
                Criterio = Criterio & "TblDescrSAL.Description, TblSAL.SAL, NetWeight as PercTAG, TblFATTDett.PurchaseDocId, TblFATTDett.DocNo, TblFATTDett.DocumentDate AS FATTDettDate, TblFATTDett.FatturatoDett, TblFATTDett.PymtSchedId, ISNULL( TblAcconti.Acconti, 0 ) AS Acconti, ISNULL( TblAcconti.ResoAcconti, 0 ) AS ResoAcconti, "
                Criterio = Criterio & "ISNULL( TblTAG.TAG, 0 ) AS TAG, ISNULL( TblTAG.ResoTAG, 0 ) AS ResoTAG, ISNULL( TblPartite.Amount, 0 ) AS TotPartita, "
                Criterio = Criterio & "ISNULL(TblFATTDett.TaxAmount,0) as TaxAmount "
                ' Here quotation details are also grouped by ReferenceDocNo. One quotation, cost
                ' center and job with two reference numbers therefore yields two Autorizzato rows
                ' instead of one.
                Criterio = Criterio & "FROM " & NDatabase & ".dbo.MA_SuppQuotas LEFT JOIN (Select SuppQuotaId, Sum(TaxableAmount) as Autorizzato, CostCenter, Job, ReferenceDocNo FROM " & NDatabase & ".dbo.MA_SuppQuotasDetail Group By SuppQuotaId, CostCenter, Job, ReferenceDocNo) as TblOffertaDett ON " & NDatabase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOffertaDett.SuppQuotaId "
                Criterio = Criterio & "LEFT JOIN (SELECT " & NDatabase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDatabase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDatabase & ".dbo.MA_PurchaseOrd.Supplier, " & NDatabase & ".dbo.MA_PurchaseOrd.OurReference, SUM ( " & NDatabase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount ) AS Ordinato, "
                Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.CostCenter, " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId FROM " & NDatabase & ".dbo.MA_PurchaseOrd "
                If IncludiNonAutorizzati = True Then
                    Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails ON " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
                Else
                    Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseOrdDetails ON " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
                End If
                Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDatabase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDatabase & ".dbo.MA_PurchaseOrd.Supplier, " & NDatabase & ".dbo.MA_PurchaseOrd.OurReference, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDatabase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId, "
                ' Without the Notes prefix in the grouping, TblOrdini here has one row per order,
                ' quotation and cost center.
                Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseOrdDetails.CostCenter, " & NDatabase & ".dbo.MA_PurchaseOrd.PurchaseOrdId) AS TblOrdini ON " & NDatabase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOrdini.SuppQuotaId "
                Criterio = Criterio & "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDatabase & ".dbo.MA_CustSupp where CustSuppType = 3211265) AS TblSuppOfferte ON " & NDatabase & ".dbo.MA_SuppQuotas.Supplier = TblSuppOfferte.CustSupp "
                Criterio = Criterio & "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDatabase & ".dbo.MA_CustSupp where CustSuppType = 3211265 ) AS TblSuppOrdine ON TblOrdini.Supplier = TblSuppOrdine.CustSupp "
                If TipoCC = 1 Then
                    Criterio = Criterio & "LEFT JOIN ( SELECT Codice, Descrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
                Else
                    Criterio = Criterio & "LEFT JOIN ( SELECT Codice, NuovaDescrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
                End If
                Criterio = Criterio & "LEFT JOIN ( SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo as BillOfLadingNo, BillOfLadingId, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDatabase & ".dbo.MA_PurchaseDoc.Supplier as SupplierSAL, Sum(TaxableAmount) AS SAL, PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter "
                Criterio = Criterio & "FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail ON " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Criterio = Criterio & "WHERE " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 " & DataLimite
                Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, BillOfLadingId, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDatabase & ".dbo.MA_PurchaseDoc.Supplier, PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter) AS TblSAL ON TblOrdini.PurchaseOrdId = TblSAL.PurchaseOrdId and TblOrdini.CostCenter = TblSAL.CostCenter "
                Criterio = Criterio & "LEFT JOIN (Select PurchaseDocId, Line, Description FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail) As TblDescrSAL ON TblSAL.PurchaseDocId = TblDescrSAL.PurchaseDocId and TblDescrSAL.Line = 1 "
                Criterio = Criterio & "Left Join " & NDatabase & ".dbo.MA_PurchaseDocShipping ON TblSAL.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocShipping.PurchaseDocId "
                Criterio = Criterio & "LEFT JOIN (SELECT DocNo, DocumentDate, Sum(FatturatoDett) as FatturatoDett, Sum(TaxAmount) as TaxAmount, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId FROM ("
                Criterio = Criterio & "SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, "
                Criterio = Criterio & "SUM(TaxableAmount) As FatturatoDett, "
                Criterio = Criterio & "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN TaxAmount ELSE 0 END ) AS TaxAmount, "
                Criterio = Criterio & "PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail On " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Criterio = Criterio & "WHERE (((BillOfLadingId <> 0 )) AND " & NDatabase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830401 " & DataLimite & " and " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
                Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
                Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId "
                Criterio = Criterio & "UNION ALL "
                Criterio = Criterio & "SELECT " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, "
                Criterio = Criterio & "SUM(-TaxableAmount) As FatturatoDett, "
                Criterio = Criterio & "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN -TaxAmount ELSE 0 END ) AS TaxAmount, "
                Criterio = Criterio & "PurchaseOrdId, " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDatabase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail On " & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDatabase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                Criterio = Criterio & "WHERE (((BillOfLadingId <> 0)) AND " & NDatabase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentType = 9830402 " & DataLimite & " and " & NDatabase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
                Criterio = Criterio & "GROUP BY " & NDatabase & ".dbo.MA_PurchaseDoc.DocNo, " & NDatabase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
                Criterio = Criterio & NDatabase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDatabase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId) As TblFTDT GROUP BY DocNo, DocumentDate, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId"
                Criterio = Criterio & ") AS TblFATTDett ON  TblSAL.PurchaseDocId = TblFATTDett.BillOfLadingId "
                Criterio = Criterio & "LEFT JOIN ( SELECT Sum(TblA.Amount) + ISNULL(WithHoldingTax,0) as Amount, TblA.PymtSchedId  FROM " & NDatabase & ".dbo.MA_PyblsRcvblsDetails as TblA LEFT JOIN " & NDatabase & ".dbo.MA_Fees as TblB On TblA.PymtSchedId = TblB.PymtSchedId WHERE InstallmentType = 5505025 GROUP BY TblA.PymtSchedId, WithHoldingTax) AS TblPartite ON TblFATTDett.PymtSchedId = TblPartite.PymtSchedId "
                Criterio = Criterio & "LEFT JOIN ( SELECT TblB.PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, "
                Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
                Criterio = Criterio & "AND TblB.Line = 1 WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) AND TblB.PurchaseOrdId <> 0 "
                Criterio = Criterio & "UNION SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, "
                Criterio = Criterio & "CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA "
                Criterio = Criterio & "LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId And TblB.Line = 1 LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId "
                Criterio = Criterio & "LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) "
                Criterio = Criterio & ") As TblAcconti On TblFATTDett.PurchaseDocId = TblAcconti.PurchaseDocId "
                Criterio = Criterio & "LEFT JOIN (Select TblB.PurchaseOrdId, Case When TblA.TaxableAmount < 0 Then TblA.TaxableAmount Else 0 End As TAG, Case When TblA.TaxableAmount > 0 Then TblA.TaxableAmount Else 0 End As ResoTAG,"
                ' In this version each TAG line is paired with every detail line of the same
                ' document that has a nonzero order id, with no line number or document type
                ' restriction.
                Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail As TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail As TblB On TblA.PurchaseDocId = TblB.PurchaseDocId "
                Criterio = Criterio & "WHERE ( TblA.Offset = 'BD0603010010') AND TblB.PurchaseOrdId <> 0 UNION "
                Criterio = Criterio & "SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0  END AS TAG, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0  END AS ResoTAG, "
                Criterio = Criterio & "TblA.PurchaseDocId FROM " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
                Criterio = Criterio & "AND TblB.Line = 1 LEFT JOIN " & NDatabase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita "
                Criterio = Criterio & "WHERE ( TblA.Offset = 'BD0603010010')  ) AS TblTAG ON TblFATTDett.PurchaseDocId = TblTAG.PurchaseDocId "
                If IncludiNonAutorizzati = True Then
                    Criterio = Criterio & "WHERE TblOffertaDett.Job = '" & Commessa & "' "
                Else
                    Criterio = Criterio & "WHERE TblOffertaDett.Job = '" & Commessa & "' "
                End If
                Criterio = Criterio & ") as TblGenerale "
                ' The same string comparison on cost center applies, so '650' passes and '710' is
                ' dropped for every job block.
                Criterio = Criterio & "Where CostCenter < '700' "
                If CentroCosto <> "" Then
                    Criterio = Criterio & "AND CostCenter = '" & CentroCosto & "' "
                End If
                If Fornitore <> "" Then
                    Criterio = Criterio & "AND SupplierOrdine = '" & Fornitore & "' "
                End If
                Criterio = Criterio & "GROUP BY Job, QuotationNo, QuotationDate, Supplier, CostCenter,CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
                Criterio = Criterio & "InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
                Criterio = Criterio & "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, FatturatoDett, PymtSchedId, Acconti, ResoAcconti, "
                Criterio = Criterio & "TAG, ResoTAG, TotPartita, "
                Criterio = Criterio & "TaxAmount "
                ' These are the same correction rows as in the single-job query but without the
                ' Notes column, matching this block's shorter list.
                Criterio = Criterio & "UNION SELECT Commessa, NrOfferta, DtaOfferta, Fornitore, CentroDiCosto, CC_CentriDiCosto.Descrizione as CCDescription, " & NDatabase & ".dbo.MA_CustSupp.CompanyName, Autorizzato, IdOfferta, "
                Criterio = Criterio & "isNULL(NrOrdForInt,'') as InternalOrdNo, DtaOrdFor, IdOrdForStd, FornitoreOrd, " & NDatabase & ".dbo.MA_CustSupp.CompanyName as Fornitore, DescrizioneOrd, Ordinato, NrSAL, IdSAL, NrSAL, DtaSAL, FornitoreSAL,"
                Criterio = Criterio & "DescrSAL, Eseguito, 0 as PercTAG, 0 as PurchaseDocId, NrFT, DtaFT, isNULL(Fatturato,0) as Fatturato, IdPartita, Acconto, ChiusuraAcconto, TAG, SvincoloTAG, Totale, "
                Criterio = Criterio & "0 as TaxAmount FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " LEFT JOIN " & NDatabase & ".dbo.MA_CustSupp on CC_Fatturato_Correzioni_" & SuffissoTabelle & ".FornitoreOrd = " & NDatabase & ".dbo.MA_CustSupp.CustSupp and CustSuppType = 3211265 "
                Criterio = Criterio & "LEFT JOIN CC_CentriDiCosto ON CC_Fatturato_Correzioni_" & SuffissoTabelle & ".CentroDiCosto = CC_CentriDiCosto.Codice "
                ' Commessa here holds the current job from the recordset, so each block pulls only
                ' that job's corrections.
                Criterio = Criterio & "Where Commessa = '" & Commessa & "' and CentroDiCosto < '700' "
                If CentroCosto <> "" Then
                    Criterio = Criterio & "AND CentroDiCosto = '" & CentroCosto & "' "
                End If
                If Fornitore <> "" Then
                    Criterio = Criterio & "AND FornitoreOrd = '" & Fornitore & "' "
                End If

                ' PrimoGiro is cleared after the first block so that each later job is prefixed
                ' with UNION ALL. For example, jobs A, B and C give blockA UNION ALL blockB UNION
                ' ALL blockC.
                PrimoGiro = False
                RsSAL.MoveNext()
            End While
            ' The recordset is closed once all jobs are read; only the assembled SQL text leaves
            ' the function.
            RsSAL.Close()
        End If
        ' The caller receives the query text without it being executed. In the group case, each
        ' job block carries its own UNION with the corrections rows, and SQL evaluates UNION and
        ' UNION ALL from left to right.
        Return Criterio
    End Function

End Class
