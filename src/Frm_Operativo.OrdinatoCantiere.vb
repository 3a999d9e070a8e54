' Builds the SQL text of a job-cost report that follows each supplier quotation through its
' purchase orders, its type-9830400 documents, the type-9830401 and type-9830402 documents linked
' to those, advance and TAG lines, and payment-schedule totals, then adds manual correction rows.
' Nested derived tables are chained with LEFT JOINs from the quotation header, so a quotation with
' no order or document still yields a row with nulls or zeros. An outer select groups on every
' column, applies the cost-centre and supplier filters, and appends correction rows with UNION.
' When Gruppo is empty one such block is built for Commessa; otherwise one block per job of the
' group is chained with UNION ALL. Apart from the lookup of the group's jobs nothing is run: the
' text is only returned.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Text.RegularExpressions

Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NDataBase is pasted in front of every ERP table as "&lt;NDataBase&gt;.dbo.", so it must name
    ''' a database reachable from the connection that runs the query. CentroCosto and Fornitore
    ''' narrow the result only when they are not empty. The fields Gruppo, TipoCC and
    ''' SuffissoTabelle are read here and must be set before the call.
    ''' </summary>
    Private Function Da_Ordinato_A_Fatturato_SAL_Cantiere(NDataBase As String, Commessa As String, CentroCosto As String, Optional Fornitore As String = "") As String

        Dim StringaSql As String

        ' Single-job branch. Unlike the group branch it carries a Notes column and matches
        ' quotation, order, progress and invoice lines on the first five characters of their
        ' notes.
        If Gruppo = "" Then
            ' The outer column order must match the correction select added after UNION, because
            ' UNION pairs columns by position. A column added here also has to go into the GROUP
            ' BY and into the correction select. IsNull turns a missing Notes value into an empty
            ' string.
            StringaSql = "SELECT Job, QuotationNo, QuotationDate, Supplier, CostCenter, IsNull(Notes, '') as Notes, CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
            StringaSql &= "isNULL(InternalOrdNo,'') as InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
            StringaSql &= "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, isNULL(FatturatoDett,0) as FatturatoDett, PymtSchedId, Acconti, ResoAcconti, TAG, ResoTAG, TotPartita, "
            StringaSql &= "TaxAmount FROM ("
            ' The inner select starts from the quotation header and pulls every other value from
            ' the joined derived tables. These are defined below and named TblOffertaDett,
            ' TblOrdini, TblSAL, TblFATTDett, TblAcconti, TblTAG and TblPartite.
            StringaSql &= "SELECT TblOffertaDett.Job, QuotationNo, " & NDataBase & ".dbo.MA_SuppQuotas.QuotationDate, " & NDataBase & ".dbo.MA_SuppQuotas.Supplier, TblOffertaDett.CostCenter, TblOffertaDett.Notes, TblCentriDiCosto.Description as CCDescription, TblSuppOfferte.CompanyName, Autorizzato, " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId, "
            StringaSql &= "TblOrdini.InternalOrdNo, TblOrdini.OrderDate as DtaOrdine, TblOrdini.PurchaseOrdId, TblOrdini.Supplier AS SupplierOrdine, TblSuppOrdine.CompanyName AS Fornitore, TblOrdini.OurReference, TblOrdini.Ordinato, BillOfLadingNo, TblSAL.BillOfLadingId, TblSAL.PurchaseDocId as NDocSAL, TblSAL.DocumentDate AS DocSALDate, TblSAL.SupplierSAL,"
            ' PercTAG is read straight from the NetWeight column. TblFATTDett.PurchaseDocId is the
            ' invoice or credit document itself, while NDocSAL is the progress document it refers
            ' to.
            StringaSql &= "TblDescrSAL.Description, TblSAL.SAL, NetWeight as PercTAG, TblFATTDett.PurchaseDocId, TblFATTDett.DocNo, TblFATTDett.DocumentDate AS FATTDettDate, TblFATTDett.FatturatoDett, TblFATTDett.PymtSchedId, ISNULL( TblAcconti.Acconti, 0 ) AS Acconti, ISNULL( TblAcconti.ResoAcconti, 0 ) AS ResoAcconti, "
            StringaSql &= "ISNULL( TblTAG.TAG, 0 ) AS TAG, ISNULL( TblTAG.ResoTAG, 0 ) AS ResoTAG, ISNULL( TblPartite.Amount, 0 ) AS TotPartita, "
            StringaSql &= "ISNULL(TblFATTDett.TaxAmount,0) as TaxAmount "
            ' TblOffertaDett sums quotation detail per quotation, cost centre, job and
            ' five-character note prefix into Autorizzato. For example, lines of 300 and 200 with
            ' notes "LOT01-a" and "LOT01-b" give one row with Notes "LOT01" and Autorizzato 500.
            StringaSql &= "FROM " & NDataBase & ".dbo.MA_SuppQuotas LEFT JOIN (Select SuppQuotaId, Sum(TaxableAmount) as Autorizzato, CostCenter, Job, Left(Notes,5) as Notes FROM " & NDataBase & ".dbo.MA_SuppQuotasDetail Group By SuppQuotaId, CostCenter, Job, Left(Notes,5)) as TblOffertaDett ON " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOffertaDett.SuppQuotaId "
            ' TblOrdini sums order detail TaxableAmount into Ordinato for each order, quotation,
            ' cost centre and five-character note prefix. An order with lines from two quotations
            ' therefore gives two rows.
            StringaSql &= "LEFT JOIN (SELECT " & NDataBase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " & NDataBase & ".dbo.MA_PurchaseOrd.OurReference, SUM ( " & NDataBase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount ) AS Ordinato, "
            StringaSql &= NDataBase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, Left(" & NDataBase & ".dbo.MA_PurchaseOrdDetails.Notes,5) as Notes, " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId FROM " & NDataBase & ".dbo.MA_PurchaseOrd "
            StringaSql &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseOrdDetails ON " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
            StringaSql &= NDataBase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " & NDataBase & ".dbo.MA_PurchaseOrd.OurReference, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId, "
            ' The join needs both the quotation id and the note prefix to match, so an order line
            ' attaches only to the quotation rows that share its five-character prefix.
            StringaSql &= NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, Left(" & NDataBase & ".dbo.MA_PurchaseOrdDetails.Notes,5), " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId) AS TblOrdini ON TblOffertaDett.SuppQuotaId = TblOrdini.SuppQuotaId and TblOffertaDett.Notes = TblOrdini.Notes "
            ' MA_CustSupp is read twice with the same CustSuppType filter. The first read names
            ' the quotation supplier (CompanyName) and the second names the order supplier
            ' (Fornitore), which may differ.
            StringaSql &= "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDataBase & ".dbo.MA_CustSupp where CustSuppType = 3211265) AS TblSuppOfferte ON " & NDataBase & ".dbo.MA_SuppQuotas.Supplier = TblSuppOfferte.CustSupp "
            StringaSql &= "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDataBase & ".dbo.MA_CustSupp where CustSuppType = 3211265 ) AS TblSuppOrdine ON TblOrdini.Supplier = TblSuppOrdine.CustSupp "
            ' TipoCC chooses which description column of CC_CentriDiCosto is shown. TipoCC 1 reads
            ' Descrizione and any other value reads NuovaDescrizione. Both are aliased
            ' Description, so the rest of the query does not change.
            If TipoCC = 1 Then
                StringaSql &= "LEFT JOIN ( SELECT Codice, Descrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
            Else
                StringaSql &= "LEFT JOIN ( SELECT Codice, NuovaDescrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
            End If
            ' The shipping table is joined one-to-one by order id, with no aggregate on it.
            StringaSql &= "Left Join " & NDataBase & ".dbo.MA_PurchaseOrdShipping ON TblOrdini.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdShipping.PurchaseOrdId "
            ' TblSAL sums, for each document of type 9830400 and each of its notes, the detail
            ' TaxableAmount into SAL. The document's DocNo is exposed as BillOfLadingNo and its
            ' supplier as SupplierSAL.
            StringaSql &= "LEFT JOIN ( SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo as BillOfLadingNo, BillOfLadingId, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseDoc.Supplier as SupplierSAL, Sum(TaxableAmount) AS SAL, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes "
            StringaSql &= "FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail ON " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            StringaSql &= "WHERE " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 "
            ' A progress document attaches to an order only when the order id matches and the
            ' first five characters of the notes match.
            StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, BillOfLadingId, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseDoc.Supplier, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes) AS TblSAL ON TblOrdini.PurchaseOrdId = TblSAL.PurchaseOrdId and Left(TblOrdini.Notes,5) = Left(TblSAL.Notes,5) "
            StringaSql &= "LEFT JOIN (Select PurchaseDocId, Line, Description FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail) As TblDescrSAL ON TblSAL.PurchaseDocId = TblDescrSAL.PurchaseDocId and TblDescrSAL.Line = 1 "
            ' TblFATTDett first builds TblFTDT, a UNION ALL of type-9830401 rows and sign-reversed
            ' type-9830402 rows, then sums them again on the same keys. Each document keeps one
            ' row per note text.
            StringaSql &= "LEFT JOIN (SELECT DocNo, DocumentDate, Sum(FatturatoDett) as FatturatoDett, Sum(TaxAmount) as TaxAmount, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId, Notes FROM ("
            StringaSql &= "SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, "
            StringaSql &= "SUM(TaxableAmount) As FatturatoDett, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes, "
            ' Only tax amounts whose code neither ends in 'RC' nor starts with 'CE' are counted.
            ' Lines with tax 22 under code '22' and tax 10 under a code ending 'RC' give TaxAmount
            ' 22.
            StringaSql &= "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN TaxAmount ELSE 0 END ) AS TaxAmount, "
            StringaSql &= "PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            ' A line is counted only if its document has non-zero BillOfLadingId and
            ' JournalEntryId and a detail cost centre below '700'. Its offset must also start with
            ' 'CB' or equal one of the five listed codes. The same filter is repeated for the
            ' type-9830402 branch and must be kept in step with it.
            StringaSql &= "WHERE (((BillOfLadingId <> 0 )) AND " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830401 and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
            StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes, "
            StringaSql &= NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId "
            ' UNION ALL keeps two identical rows from the two branches. A plain UNION would merge
            ' them before summing and lose amounts.
            StringaSql &= "UNION ALL "
            StringaSql &= "SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, "
            ' The type-9830402 branch negates both amounts. A document with lines of 100 and 20
            ' gives FatturatoDett -120, which lowers the invoiced total when rows are added up.
            StringaSql &= "SUM(-TaxableAmount) As FatturatoDett, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes, "
            StringaSql &= "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN -TaxAmount ELSE 0 END ) AS TaxAmount, "
            StringaSql &= "PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
            StringaSql &= "WHERE (((BillOfLadingId <> 0)) AND " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830402 and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
            StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Notes, "
            StringaSql &= NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId) As TblFTDT GROUP BY DocNo, DocumentDate, Notes, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId"
            ' An invoice or credit attaches to the progress document it names in BillOfLadingId,
            ' and only where their notes share the first five characters.
            StringaSql &= ") AS TblFATTDett ON  TblSAL.PurchaseDocId = TblFATTDett.BillOfLadingId and Left(TblSAL.Notes,5) = Left(TblFATTDett.Notes,5)  "
            ' TblPartite adds up, per payment schedule, the Amount of instalments of type 5505025
            ' and adds WithHoldingTax, with null counted as 0. Instalments of 1000 and 220 with a
            ' withholding of 40 give TotPartita 1260, provided one fee row matches.
            StringaSql &= "LEFT JOIN ( SELECT Sum(TblA.Amount) + ISNULL(WithHoldingTax,0) as Amount, TblA.PymtSchedId  FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as TblA LEFT JOIN " & NDataBase & ".dbo.MA_Fees as TblB On TblA.PymtSchedId = TblB.PymtSchedId WHERE InstallmentType = 5505025 GROUP BY TblA.PymtSchedId, WithHoldingTax) AS TblPartite ON TblFATTDett.PymtSchedId = TblPartite.PymtSchedId "
            StringaSql &= "LEFT JOIN ( SELECT TblB.PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, "
            StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
            StringaSql &= "AND TblB.Line = 1 WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) AND TblB.PurchaseOrdId <> 0 "
            ' The second branch finds the order id through CC_TAG_<SuffissoTabelle> by payment
            ' schedule instead. The UNION removes rows that both branches produce alike.
            StringaSql &= "UNION SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, "
            StringaSql &= "CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA "
            StringaSql &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId And TblB.Line = 1 LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId "
            ' This table sits in the XX_ForeCash database, and its name ends with SuffissoTabelle.
            StringaSql &= "LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) "
            ' The join uses only the document id. The PurchaseOrdId column built inside TblAcconti
            ' does not take part in it.
            StringaSql &= ") As TblAcconti On TblFATTDett.PurchaseDocId = TblAcconti.PurchaseDocId "
            ' TblTAG takes lines with offset 'BD0603010010'. It splits them by sign the opposite
            ' way to advances: -300 becomes TAG -300, and 300 becomes ResoTAG 300.
            StringaSql &= "LEFT JOIN (Select TblB.PurchaseOrdId, Case When TblA.TaxableAmount < 0 Then TblA.TaxableAmount Else 0 End As TAG, Case When TblA.TaxableAmount > 0 Then TblA.TaxableAmount Else 0 End As ResoTAG,"
            StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail As TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail As TblB On TblA.PurchaseDocId = TblB.PurchaseDocId "
            StringaSql &= "WHERE ( TblA.Offset = 'BD0603010010') AND TblB.PurchaseOrdId <> 0 "
            StringaSql &= "and TblB.DocumentType in (9830401, 9830402) "
            StringaSql &= "UNION "
            ' The second TAG branch takes the order id from CC_TAG_<SuffissoTabelle> through the
            ' document's payment schedule, the same way the advances do.
            StringaSql &= "SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0  END AS TAG, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0  END AS ResoTAG, "
            StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
            StringaSql &= "And TblB.Line = 1 LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita "
            StringaSql &= "WHERE ( TblA.Offset = 'BD0603010010')  ) AS TblTAG ON TblFATTDett.PurchaseDocId = TblTAG.PurchaseDocId "
            ' Only rows whose quotation detail job equals Commessa are kept. Doubling each single
            ' quote keeps the value inside the SQL string literal, so O'Brien becomes O''Brien.
            StringaSql &= "WHERE TblOffertaDett.Job = '" & Replace(Commessa, "'", "''") & "' "
            StringaSql &= ") as TblGenerale "
            ' The comparison is textual. '650' and '1000' sort below '700' and pass, while '80'
            ' sorts above it and is dropped.
            StringaSql &= "Where CostCenter < '700' "
            ' The optional filters are applied after the joins. The supplier filter tests the
            ' order supplier (SupplierOrdine), not the quotation supplier.
            If CentroCosto <> "" Then StringaSql &= "AND CostCenter = '" & Replace(CentroCosto, "'", "''") & "' "
            If Fornitore <> "" Then StringaSql &= "AND SupplierOrdine = '" & Replace(Fornitore, "'", "''") & "' "
            ' Grouping on every selected column with no aggregate acts like DISTINCT. Rows
            ' repeated by the one-to-many joins above collapse into one.
            StringaSql &= "GROUP BY Job, QuotationNo, QuotationDate, Supplier, CostCenter,Notes,CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
            StringaSql &= "InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
            StringaSql &= "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, FatturatoDett, PymtSchedId, Acconti, ResoAcconti, "
            StringaSql &= "TAG, ResoTAG, TotPartita, "
            StringaSql &= "TaxAmount "
            ' The correction rows from CC_Fatturato_Correzioni_<SuffissoTabelle> are mapped by
            ' position onto the report columns. Notes is fixed to 'xx', NrSAL fills both
            ' BillOfLadingNo and NDocSAL, and PercTAG, PurchaseDocId and TaxAmount are 0. The
            ' description is always Descrizione, whatever TipoCC is.
            StringaSql &= "UNION SELECT Commessa, NrOfferta, DtaOfferta, Fornitore, CentroDiCosto, 'xx' as Notes, CC_CentriDiCosto.Descrizione as CCDescription, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, Autorizzato, IdOfferta, "
            StringaSql &= "isNULL(NrOrdForInt,'') as InternalOrdNo, DtaOrdFor, IdOrdForStd, FornitoreOrd, " & NDataBase & ".dbo.MA_CustSupp.CompanyName as Fornitore, DescrizioneOrd, Ordinato, NrSAL, IdSAL, NrSAL, DtaSAL, FornitoreSAL,"
            StringaSql &= "DescrSAL, Eseguito, 0 as PercTAG, 0 as PurchaseDocId, NrFT, DtaFT, isNULL(Fatturato,0) as Fatturato, IdPartita, Acconto, ChiusuraAcconto, TAG, SvincoloTAG, Totale, "
            ' The supplier name is looked up from the order supplier FornitoreOrd. It feeds both
            ' CompanyName and Fornitore.
            StringaSql &= "0 as TaxAmount FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on CC_Fatturato_Correzioni_" & SuffissoTabelle & ".FornitoreOrd = " & NDataBase & ".dbo.MA_CustSupp.CustSupp and CustSuppType = 3211265 "
            StringaSql &= "LEFT JOIN CC_CentriDiCosto ON CC_Fatturato_Correzioni_" & SuffissoTabelle & ".CentroDiCosto = CC_CentriDiCosto.Codice "
            ' The same job, cost-centre and supplier limits are repeated on the correction table's
            ' own columns, so both halves of the UNION obey the same filters.
            StringaSql &= "Where Commessa = '" & Replace(Commessa, "'", "''") & "' and CentroDiCosto < '700' "
            If CentroCosto <> "" Then StringaSql &= "AND CentroDiCosto = '" & Replace(CentroCosto, "'", "''") & "' "
            If Fornitore <> "" Then StringaSql &= "AND FornitoreOrd = '" & Replace(Fornitore, "'", "''") & "' "
        Else
            ' Group branch: one report block per job of the group, with no Notes column.
            Dim Primaloop As Boolean = True
            ' This recordset is used only to list the group's jobs. The report query itself is not
            ' run here.
            Dim Rs As New ADODB.Recordset
            StringaSql = ""
            ' It reads with a static, read-only cursor the jobs whose GroupCode equals Gruppo,
            ' with single quotes doubled as for the other literals.
            Rs.Open("Select Job From " & NDataBase & ".dbo.MA_Jobs where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            While Rs.EOF = False
                ' Commessa is reused for the current job. VB passes the parameter ByVal by
                ' default, so the caller's value is unchanged.
                Commessa = Rs.Fields(0).Value
                ' Primaloop keeps UNION ALL out of the text before the first block. Every later
                ' block is joined so that rows from different jobs are not merged.
                If Primaloop = False Then StringaSql &= " UNION ALL "
                ' The column list leaves out Notes but otherwise keeps the order of the single-job
                ' select, and the correction select below follows it.
                StringaSql &= "SELECT Job, QuotationNo, QuotationDate, Supplier, CostCenter, CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
                StringaSql &= "isNULL(InternalOrdNo,'') as InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
                StringaSql &= "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, isNULL(FatturatoDett,0) as FatturatoDett, PymtSchedId, Acconti, ResoAcconti, TAG, ResoTAG, TotPartita, "
                StringaSql &= "TaxAmount FROM ("
                StringaSql &= "SELECT TblOffertaDett.Job, QuotationNo, " & NDataBase & ".dbo.MA_SuppQuotas.QuotationDate, " & NDataBase & ".dbo.MA_SuppQuotas.Supplier, TblOffertaDett.CostCenter, TblCentriDiCosto.Description as CCDescription, TblSuppOfferte.CompanyName, Autorizzato, " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId, "
                StringaSql &= "TblOrdini.InternalOrdNo, TblOrdini.OrderDate as DtaOrdine, TblOrdini.PurchaseOrdId, TblOrdini.Supplier AS SupplierOrdine, TblSuppOrdine.CompanyName AS Fornitore, TblOrdini.OurReference, TblOrdini.Ordinato, BillOfLadingNo, TblSAL.BillOfLadingId, TblSAL.PurchaseDocId as NDocSAL, TblSAL.DocumentDate AS DocSALDate, TblSAL.SupplierSAL,"
                StringaSql &= "TblDescrSAL.Description, TblSAL.SAL, NetWeight as PercTAG, TblFATTDett.PurchaseDocId, TblFATTDett.DocNo, TblFATTDett.DocumentDate AS FATTDettDate, TblFATTDett.FatturatoDett, TblFATTDett.PymtSchedId, ISNULL( TblAcconti.Acconti, 0 ) AS Acconti, ISNULL( TblAcconti.ResoAcconti, 0 ) AS ResoAcconti, "
                StringaSql &= "ISNULL( TblTAG.TAG, 0 ) AS TAG, ISNULL( TblTAG.ResoTAG, 0 ) AS ResoTAG, ISNULL( TblPartite.Amount, 0 ) AS TotPartita, "
                StringaSql &= "ISNULL(TblFATTDett.TaxAmount,0) as TaxAmount "
                ' Here quotation detail is grouped by ReferenceDocNo instead of the note prefix.
                ' Lines with different ReferenceDocNo stay separate rows, even though that column
                ' is not shown.
                StringaSql &= "FROM " & NDataBase & ".dbo.MA_SuppQuotas LEFT JOIN (Select SuppQuotaId, Sum(TaxableAmount) as Autorizzato, CostCenter, Job, ReferenceDocNo FROM " & NDataBase & ".dbo.MA_SuppQuotasDetail Group By SuppQuotaId, CostCenter, Job, ReferenceDocNo) as TblOffertaDett ON " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOffertaDett.SuppQuotaId "
                StringaSql &= "LEFT JOIN (SELECT " & NDataBase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " & NDataBase & ".dbo.MA_PurchaseOrd.OurReference, SUM ( " & NDataBase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount ) AS Ordinato, "
                StringaSql &= NDataBase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId FROM " & NDataBase & ".dbo.MA_PurchaseOrd "
                StringaSql &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseOrdDetails ON " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId GROUP BY "
                StringaSql &= NDataBase & ".dbo.MA_PurchaseOrd.InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " & NDataBase & ".dbo.MA_PurchaseOrd.OurReference, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.SuppQuotaId, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId, "
                ' Orders join on the quotation id alone, so each order row of a quotation pairs
                ' with each TblOffertaDett row of that quotation.
                StringaSql &= NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId) AS TblOrdini ON " & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = TblOrdini.SuppQuotaId "
                StringaSql &= "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDataBase & ".dbo.MA_CustSupp where CustSuppType = 3211265) AS TblSuppOfferte ON " & NDataBase & ".dbo.MA_SuppQuotas.Supplier = TblSuppOfferte.CustSupp "
                StringaSql &= "LEFT JOIN ( SELECT CustSupp, CompanyName FROM " & NDataBase & ".dbo.MA_CustSupp where CustSuppType = 3211265 ) AS TblSuppOrdine ON TblOrdini.Supplier = TblSuppOrdine.CustSupp "
                If TipoCC = 1 Then
                    StringaSql &= "LEFT JOIN ( SELECT Codice, Descrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
                Else
                    StringaSql &= "LEFT JOIN ( SELECT Codice, NuovaDescrizione as Description FROM CC_CentriDiCosto ) AS TblCentriDiCosto ON TblOffertaDett.CostCenter = TblCentriDiCosto.Codice "
                End If
                StringaSql &= "Left Join " & NDataBase & ".dbo.MA_PurchaseOrdShipping ON TblOrdini.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdShipping.PurchaseOrdId "
                ' Progress documents are summed per document with no notes key and attach to
                ' orders by order id only.
                StringaSql &= "LEFT JOIN ( SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo as BillOfLadingNo, BillOfLadingId, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseDoc.Supplier as SupplierSAL, Sum(TaxableAmount) AS SAL, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId "
                StringaSql &= "FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail ON " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                StringaSql &= "WHERE " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 "
                StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, BillOfLadingId, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseDoc.Supplier, PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId) AS TblSAL ON TblOrdini.PurchaseOrdId = TblSAL.PurchaseOrdId "
                StringaSql &= "LEFT JOIN (Select PurchaseDocId, Line, Description FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail) As TblDescrSAL ON TblSAL.PurchaseDocId = TblDescrSAL.PurchaseDocId and TblDescrSAL.Line = 1 "
                ' Invoices and credits are summed per document with no notes key, using the same
                ' type, journal, cost-centre and offset filters as the single-job branch.
                StringaSql &= "LEFT JOIN (SELECT DocNo, DocumentDate, Sum(FatturatoDett) as FatturatoDett, Sum(TaxAmount) as TaxAmount, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId FROM ("
                StringaSql &= "SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, "
                StringaSql &= "SUM(TaxableAmount) As FatturatoDett, "
                ' Same tax rule as the single-job branch: codes ending 'RC' or starting 'CE' count
                ' as 0.
                StringaSql &= "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN TaxAmount ELSE 0 END ) AS TaxAmount, "
                StringaSql &= "PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                StringaSql &= "WHERE (((BillOfLadingId <> 0 )) AND " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830401 and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
                StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
                StringaSql &= NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId "
                StringaSql &= "UNION ALL "
                StringaSql &= "SELECT " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, "
                StringaSql &= "SUM(-TaxableAmount) As FatturatoDett, "
                ' The type-9830402 amounts are negated here too, so credits reduce FatturatoDett
                ' and TaxAmount.
                StringaSql &= "SUM (Case" & vbTab & "When RIGHT ( TaxCode, 2 ) <> 'RC' AND LEFT ( TaxCode, 2 ) <> 'CE' THEN -TaxAmount ELSE 0 END ) AS TaxAmount, "
                StringaSql &= "PurchaseOrdId, " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId FROM " & NDataBase & ".dbo.MA_PurchaseDoc LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail On " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId "
                StringaSql &= "WHERE (((BillOfLadingId <> 0)) AND " & NDataBase & ".dbo.MA_PurchaseDoc.JournalEntryId <> 0) and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830402 and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '700' and (Left(OffSet,2) = 'CB' or OffSet = 'BD0602020010' or OffSet = 'AB0204010010' or OffSet = 'AB0201070010' or OffSet = 'AB0203010010' or OffSet = 'AB0204020010') "
                StringaSql &= "GROUP BY " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, PurchaseOrdId, "
                StringaSql &= NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId, " & NDataBase & ".dbo.MA_PurchaseDoc.PymtSchedId, BillOfLadingId) As TblFTDT GROUP BY DocNo, DocumentDate, PurchaseOrdId, PurchaseDocId, PymtSchedId, BillOfLadingId"
                ' The join is on BillOfLadingId only, with no note-prefix condition.
                StringaSql &= ") AS TblFATTDett ON  TblSAL.PurchaseDocId = TblFATTDett.BillOfLadingId "
                ' TblPartite, TblAcconti and TblTAG are built exactly as in the single-job branch.
                StringaSql &= "LEFT JOIN ( SELECT Sum(TblA.Amount) + ISNULL(WithHoldingTax,0) as Amount, TblA.PymtSchedId  FROM " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as TblA LEFT JOIN " & NDataBase & ".dbo.MA_Fees as TblB On TblA.PymtSchedId = TblB.PymtSchedId WHERE InstallmentType = 5505025 GROUP BY TblA.PymtSchedId, WithHoldingTax) AS TblPartite ON TblFATTDett.PymtSchedId = TblPartite.PymtSchedId "
                StringaSql &= "LEFT JOIN ( SELECT TblB.PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, "
                StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
                StringaSql &= "AND TblB.Line = 1 WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) AND TblB.PurchaseOrdId <> 0 "
                StringaSql &= "UNION SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0 END AS Acconti, "
                StringaSql &= "CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0 END AS ResoAcconti, TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA "
                StringaSql &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId And TblB.Line = 1 LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId "
                StringaSql &= "LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita WHERE ( TblA.Item = 'AC0105010010' OR TblA.Item = 'CTO FORN RIMAN' ) "
                StringaSql &= ") As TblAcconti On TblFATTDett.PurchaseDocId = TblAcconti.PurchaseDocId "
                StringaSql &= "LEFT JOIN (Select TblB.PurchaseOrdId, Case When TblA.TaxableAmount < 0 Then TblA.TaxableAmount Else 0 End As TAG, Case When TblA.TaxableAmount > 0 Then TblA.TaxableAmount Else 0 End As ResoTAG,"
                StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail As TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail As TblB On TblA.PurchaseDocId = TblB.PurchaseDocId "
                ' In this first TAG branch there is no document-type filter on TblB.
                StringaSql &= "WHERE ( TblA.Offset = 'BD0603010010') AND TblB.PurchaseOrdId <> 0 UNION "
                StringaSql &= "SELECT TblD.IdOrd AS PurchaseOrdId, CASE WHEN TblA.TaxableAmount < 0 THEN TblA.TaxableAmount ELSE 0  END AS TAG, CASE WHEN TblA.TaxableAmount > 0 THEN TblA.TaxableAmount ELSE 0  END AS ResoTAG, "
                StringaSql &= "TblA.PurchaseDocId FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblA LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblB ON TblA.PurchaseDocId = TblB.PurchaseDocId "
                StringaSql &= "AND TblB.Line = 1 LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc AS TblC ON TblA.PurchaseDocId = TblC.PurchaseDocId LEFT JOIN XX_ForeCash.dbo.CC_TAG_" & SuffissoTabelle & " AS TblD ON TblC.PymtSchedId = TblD.IdPartita "
                StringaSql &= "WHERE ( TblA.Offset = 'BD0603010010')  ) AS TblTAG ON TblFATTDett.PurchaseDocId = TblTAG.PurchaseDocId "
                ' Only this job's quotation rows are kept in this block.
                StringaSql &= "WHERE TblOffertaDett.Job = '" & Replace(Commessa, "'", "''") & "' "
                StringaSql &= ") as TblGenerale "
                StringaSql &= "Where CostCenter < '700' "
                If CentroCosto <> "" Then StringaSql &= "AND CostCenter = '" & Replace(CentroCosto, "'", "''") & "' "
                If Fornitore <> "" Then StringaSql &= "AND SupplierOrdine = '" & Replace(Fornitore, "'", "''") & "' "
                ' Grouping on every column again collapses repeated join rows within the block.
                StringaSql &= "GROUP BY Job, QuotationNo, QuotationDate, Supplier, CostCenter,CCDescription, CompanyName, Autorizzato, SuppQuotaId, "
                StringaSql &= "InternalOrdNo, DtaOrdine, PurchaseOrdId, SupplierOrdine, Fornitore, OurReference, Ordinato, BillOfLadingNo, BillOfLadingId, NDocSAL, DocSALDate, SupplierSAL,"
                StringaSql &= "Description, SAL, PercTAG, PurchaseDocId, DocNo, FATTDettDate, FatturatoDett, PymtSchedId, Acconti, ResoAcconti, "
                StringaSql &= "TAG, ResoTAG, TotPartita, "
                StringaSql &= "TaxAmount "
                ' This is the correction select of this job. It matches the Notes-free column list
                ' of the group branch.
                StringaSql &= "UNION SELECT Commessa, NrOfferta, DtaOfferta, Fornitore, CentroDiCosto, CC_CentriDiCosto.Descrizione as CCDescription, " & NDataBase & ".dbo.MA_CustSupp.CompanyName, Autorizzato, IdOfferta, "
                StringaSql &= "isNULL(NrOrdForInt,'') as InternalOrdNo, DtaOrdFor, IdOrdForStd, FornitoreOrd, " & NDataBase & ".dbo.MA_CustSupp.CompanyName as Fornitore, DescrizioneOrd, Ordinato, NrSAL, IdSAL, NrSAL, DtaSAL, FornitoreSAL,"
                StringaSql &= "DescrSAL, Eseguito, 0 as PercTAG, 0 as PurchaseDocId, NrFT, DtaFT, isNULL(Fatturato,0) as Fatturato, IdPartita, Acconto, ChiusuraAcconto, TAG, SvincoloTAG, Totale, "
                StringaSql &= "0 as TaxAmount FROM CC_Fatturato_Correzioni_" & SuffissoTabelle & " LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on CC_Fatturato_Correzioni_" & SuffissoTabelle & ".FornitoreOrd = " & NDataBase & ".dbo.MA_CustSupp.CustSupp and CustSuppType = 3211265 "
                StringaSql &= "LEFT JOIN CC_CentriDiCosto ON CC_Fatturato_Correzioni_" & SuffissoTabelle & ".CentroDiCosto = CC_CentriDiCosto.Codice "
                ' The correction rows use the current Commessa, so every job of the group gets its
                ' own correction rows in its own block.
                StringaSql &= "Where Commessa = '" & Replace(Commessa, "'", "''") & "' and CentroDiCosto < '700' "
                If CentroCosto <> "" Then StringaSql &= "AND CentroDiCosto = '" & Replace(CentroCosto, "'", "''") & "' "
                If Fornitore <> "" Then StringaSql &= "AND FornitoreOrd = '" & Replace(Fornitore, "'", "''") & "' "
                ' Set after the first block so that every later block is preceded by UNION ALL.
                Primaloop = False
                ' Advance to the next job. The loop ends when the recordset reaches EOF.
                Rs.MoveNext()
            End While
            ' The recordset is closed once every job has been appended. A group with no jobs
            ' leaves StringaSql as it was set before the loop.
            Rs.Close()
        End If
        ' Returns the SQL text for the caller to run. Its columns are, in order, those of the
        ' outer select above.
        Return StringaSql

    End Function
End Class
