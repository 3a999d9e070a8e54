' Builds SQL Server reports and list queries as concatenated text and passes them through shared
' state: QryElenco, TipoStampa, RSElenco, Db, NDataBase and VoceElenco. Button24 only prepares a
' job-budget query and opens PrintForm. Button25 and Button27 follow a fixed order: open RSElenco
' on Db, fill Frmelenco through riempio_elenco, show it modally, then close RSElenco so it can be
' reopened. Button25 repeats this in a loop and can write a payment schedule ID back to a purchase
' document.
Imports ADODB

Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When checked, Button24 reads every table from the second company database instead of the
    ''' default one.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton

    Private Sub Button24_Click(sender As System.Object, e As System.EventArgs) Handles Button24.Click
        ' NDataBase is set on every click before the query is built, so the report never inherits
        ' a database left by another handler.
        NDataBase = "Briririo_Net"
        If RadioButton2.Checked = True Then
            NDataBase = "DorbeVan_Net"
        End If
        ' The query has four levels: the innermost query joins each job to its sale lines,
        ' customer, budget, contract and SAL totals; Tbl groups by customer; Tbl2 casts and sums;
        ' Tbl1 sums Budget per job. Qry is an Object, so & is late-bound but still yields a
        ' string.
        Dim Qry As Object = "SELECT Job, Description, GroupCode, Sum( Cast(Budget as Decimal(15,2))) AS Budget, Contratto, SALAttivo, Notes FROM "
        Qry = Qry & "(SELECT Job, Description, GroupCode, '' AS CostCenter, ( Cast(Budget as Decimal(15,2)) ) AS Budget, "
        Qry = Qry & "(ISNULL( Cast(Contratto as Decimal(15,2)), 0 )) AS Contratto, "
        Qry = Qry & "(ISNULL( Cast(SALAttivo as Decimal(15,2)), 0 )) AS SALAttivo, "
        ' SALTAG is negated here, so the sign SALTAG has in this column is the reverse of the one
        ' it had in TblSommaSAL.
        Qry = Qry & "Sum(ISNULL( Cast(-SALTAG as Decimal(15,2)), 0 )) AS SALTAG, "
        Qry = Qry & "Sum(ISNULL( Cast(FatturatoLordo as Decimal(15,2)), 0 )) AS FatturatoLordo, "
        Qry = Qry & "Sum(ISNULL( Cast(Acconti as Decimal(15,2)), 0 )) AS Acconti, "
        Qry = Qry & "Sum(ISNULL( Cast(ResoAcconti as Decimal(15,2)), 0 )) AS ResoAcconti, "
        Qry = Qry & "Sum(ISNULL( Cast(TAG as Decimal(15,2)), 0 )) AS TAG, "
        Qry = Qry & "Sum(ISNULL( Cast(ResoTAG as Decimal(15,2)), 0 )) AS ResoTAG, "
        Qry = Qry & "Notes  "
        Qry = Qry & "FROM "
        Qry = Qry & "(SELECT Job, Description, GroupCode, '' AS CostCenter, CustSupp, CompanyName, Budget, Contratto, "
        Qry = Qry & "SALAttivo, SALTAG, SUM ( FatturatoLordo ) AS FatturatoLordo, "
        Qry = Qry & "SUM ( Acconti ) AS Acconti, "
        Qry = Qry & "SUM ( ResoAcconti ) AS ResoAcconti, "
        Qry = Qry & "SUM ( TAG ) AS TAG, "
        Qry = Qry & "SUM ( ResoTAG ) AS ResoTAG, "
        Qry = Qry & "Notes "
        Qry = Qry & "FROM "
        Qry = Qry & "(SELECT " & NDataBase & ".dbo.MA_Jobs.Job, " & NDataBase & ".dbo.MA_Jobs.Description, " & NDataBase & ".dbo.MA_Jobs.GroupCode, TblVenduto.CustSupp, CompanyName, TblVenduto.DocNo, "
        Qry = Qry & "ISNULL( Budget, 0 ) AS Budget, "
        Qry = Qry & "ISNULL( Contratto, 0 ) AS Contratto, "
        Qry = Qry & "SALAttivo, SALTAG, "
        ' The OffSet account prefix decides which column a sale line feeds, and for two prefixes
        ' the sign splits amounts from their returns. For example, an OffSet starting 'BD050201'
        ' with TaxableAmount -100 gives Acconti 0 and ResoAcconti -100.
        Qry = Qry & "CASE WHEN TblVenduto.OffSet Like 'CA010201%' THEN TblVenduto.TaxableAmount ELSE 0 END AS FatturatoLordo, "
        Qry = Qry & "CASE WHEN TblVenduto.OffSet LIKE 'BD050201%' AND TblVenduto.TaxableAmount > 0 THEN TblVenduto.TaxableAmount ELSE 0 END AS Acconti, "
        Qry = Qry & "CASE WHEN TblVenduto.OffSet LIKE 'BD050201%' AND TblVenduto.TaxableAmount < 0 THEN TblVenduto.TaxableAmount ELSE 0 END AS ResoAcconti, "
        Qry = Qry & "CASE WHEN TblVenduto.OffSet LIKE 'AC020105%' AND TblVenduto.TaxableAmount < 0 THEN TblVenduto.TaxableAmount ELSE 0 END AS TAG, "
        Qry = Qry & "CASE WHEN TblVenduto.OffSet LIKE 'AC020105%' AND TblVenduto.TaxableAmount > 0 THEN TblVenduto.TaxableAmount ELSE 0 END AS ResoTAG, "
        Qry = Qry & "TblBudget.Notes "
        Qry = Qry & "FROM " & NDataBase & ".dbo.MA_Jobs "
        Qry = Qry & "Left JOIN "
        Qry = Qry & "(Select " & NDataBase & ".dbo.MA_SaleDoc.CustSupp, " & NDataBase & ".dbo.MA_SaleDoc.DocumentType, " & NDataBase & ".dbo.MA_SaleDoc.DocNo, " & NDataBase & ".dbo.MA_SaleDoc.DocumentDate, " & NDataBase & ".dbo.MA_SaleDocDetail.TaxableAmount, " & NDataBase & ".dbo.MA_SaleDocDetail.OffSet, "
        Qry = Qry & NDataBase & ".dbo.MA_SaleDocDetail.Job From " & NDataBase & ".dbo.MA_SaleDocDetail Left Join " & NDataBase & ".dbo.MA_SaleDoc on " & NDataBase & ".dbo.MA_SaleDocDetail.SaleDocId = " & NDataBase & ".dbo.MA_SaleDoc.SaleDocId "
        ' Lines of document type 3407873 are left out of the invoiced columns. They are the only
        ' lines kept by the HAVING in TblSommaSAL, so they feed SALAttivo and SALTAG alone.
        Qry = Qry & "where " & NDataBase & ".dbo.MA_SaleDocDetail.DocumentType <> 3407873) as TblVenduto ON " & NDataBase & ".dbo.MA_Jobs.Job = TblVenduto.Job "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp ON TblVenduto.CustSupp = " & NDataBase & ".dbo.MA_CustSupp.CustSupp And " & NDataBase & ".dbo.MA_CustSupp.CustSuppType = 3211264 "
        Qry = Qry & "LEFT JOIN (SELECT CustSuppType, CustSupp, Job, CostCenter, SUM ( TotalAmount ) AS Budget, " & NDataBase & ".dbo.MA_CostAccEntries.Notes FROM " & NDataBase & ".dbo.MA_CostAccEntries "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CostAccEntriesDetail ON " & NDataBase & ".dbo.MA_CostAccEntries.EntryId = " & NDataBase & ".dbo.MA_CostAccEntriesDetail.EntryId "
        Qry = Qry & "WHERE " & NDataBase & ".dbo.MA_CostAccEntries.CodeType = 7995392 GROUP BY CustSuppType, CustSupp, Job, CostCenter, " & NDataBase & ".dbo.MA_CostAccEntries.Notes) AS TblBudget ON "
        Qry = Qry & NDataBase & ".dbo.MA_Jobs.Job = TblBudget.Job AND TblBudget.CustSuppType = 6094848 "
        ' Contract totals match on the budget row's customer, so a job without a matching budget
        ' row gets a null Contratto, which the ISNULL above turns into 0.
        Qry = Qry & "LEFT JOIN ( SELECT Customer, Job, SUM ( TaxableAmount ) AS Contratto FROM " & NDataBase & ".dbo.MA_CustQuotasDetail GROUP BY Customer, Job ) AS TblContratto ON TblBudget.CustSupp = TblContratto.Customer AND " & NDataBase & ".dbo.MA_Jobs.Job = TblContratto.Job "
        Qry = Qry & "LEFT JOIN (Select Sum(SALAttivo) as SALAttivo, Sum(SALTAG) as SALTAG, CustSupp, Job, DocumentType From("
        Qry = Qry & "Select " & NDataBase & ".dbo.MA_SaleDocDetail.CustSupp, Case When OffSet Like 'CA010201%' THEN Sum(TaxableAmount) ELSE 0 END AS SALAttivo, CASE WHEN OffSet LIKE 'AC020105%' THEN Sum(TaxableAmount) ELSE 0 END AS SALTAG, Job, OffSet, DocumentType From "
        Qry = Qry & NDataBase & ".dbo.MA_SaleDocDetail Group By " & NDataBase & ".dbo.MA_SaleDocDetail.CustSupp, Job, OffSet, DocumentType) AS BolleRighe Group By CustSupp, Job, DocumentType having DocumentType = 3407873) as TblSommaSAL ON " & NDataBase & ".dbo.MA_Jobs.Job = TblSommaSAL.Job and TblContratto.Customer = TblSommaSAL.CustSupp "
        ' Only jobs whose ProjectCode is 'ATTIVO' reach the report.
        Qry = Qry & "WHERE " & NDataBase & ".dbo.MA_Jobs.ProjectCode = 'ATTIVO') AS Tbl "
        Qry = Qry & "GROUP BY SALAttivo, SALTAG, Job, Description, GroupCode, CustSupp, CompanyName, Budget, Contratto, Notes) AS Tbl2 "
        Qry = Qry & "GROUP BY Job, Description, GroupCode, "
        Qry = Qry & "Cast(Budget as Decimal(15,2)), "
        Qry = Qry & "Cast(Contratto as Decimal(15,2)), "
        Qry = Qry & "Cast(SALAttivo as Decimal(15,2)), "
        ' Tbl1 still groups by Budget, so the outer Sum adds distinct budgets of one job. For
        ' example, rows with budgets 100 and 50 that share Contratto, SALAttivo and Notes give
        ' Budget 150.
        Qry = Qry & "Notes ) as Tbl1 Group By Job, Description, GroupCode, CostCenter, Contratto, SALAttivo, Notes "
        ' CostCenter is always the empty string, so rows end up ordered by Job alone.
        Qry = Qry & "ORDER BY Job, costCenter "
        ' The query is not run here; it is stored with TipoStampa before PrintForm is shown.
        QryElenco = Qry

        TipoStampa = 5014
        PrintForm.ShowDialog()
        PrintForm.Close()

    End Sub

    Private Sub Button25_Click(sender As System.Object, e As System.EventArgs) Handles Button25.Click
        ' Each pass lists purchase documents that have a job and cost center but no row in
        ' MA_PyblsRcvbls for their PymtSchedId, excluding 99999, with nonzero totals. The loop
        ' ends only when the list closes with no selection.
        Do

            ' Every table is read from NDataBase, which keeps whatever value the company choice or
            ' the last Button24 click set.
            Dim Qry As String = "SELECT
CASE
		
	WHEN
		TblA.DocumentType = 9830400 THEN
			'SAL' 
			WHEN TblA.DocumentType = 9830401 THEN
			'Fattura' ELSE 'Nota credito' 
		END AS DocumentType,
		TblA.PurchaseDocId,
		TblA.DocNo,
		TblA.DocumentDate,
		TblA.Supplier,
		TblC.CompanyName,
		TblD.Job,
		TblA.PymtSchedId,
	  Sum(TblD.TaxableAmount) as Importo_Documento	
	FROM
		" & NDataBase & ".dbo.MA_PurchaseDoc AS TblA
		LEFT JOIN " & NDataBase & ".dbo.MA_PyblsRcvbls AS TblB ON TblA.PymtSchedId = TblB.PymtSchedId
		LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp AS TblC ON TblA.Supplier = TblC.CustSupp 
		AND TblC.CustSuppType = 3211265
		LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail AS TblD ON TblA.PurchaseDocId = TblD.PurchaseDocId 
	WHERE
		TblA.DocumentType IN ( 9830401, 9830402 ) 
		AND TblD.Job <> '' 
		AND TblA.CostCenter < '700' 
		AND TblD.CostCenter <> '' 
		AND TblB.PymtSchedId IS NULL 
		AND TblA.PymtSchedId <> 99999 
	AND TblD.Job <> 'GENER001' 
	AND YEAR ( TblA.DocumentDate ) > 2017
	Group By TblA.DocumentType,
		TblA.PurchaseDocId,
		TblA.DocNo,
		TblA.DocumentDate,
		TblA.Supplier,
		TblC.CompanyName,
		TblD.Job,
		TblA.PymtSchedId
		having Sum(TblD.TaxableAmount) <> 0"

            QryElenco = Qry

            ' The recordset is opened static and read-only and closed after the dialog, because
            ' the next pass reopens the same RSElenco.
            RSElenco.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Documenti senza partite", 1000, 1000, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            RSElenco.Close()

            ' The code relies on VoceElenco holding the chosen row, with index 1 being
            ' PurchaseDocId, the second column of the query.
            If VoceElenco(0) = "" Then Exit Do

            ' The default answer is 0. Cancel returns an empty string, and Val of that, or of any
            ' non-numeric text, is 0, which skips the update; Val("12abc") is 12.
            Dim Risposta = InputBox("Inserire il numero identificativo (ID) della partita a cui si riferisce", "Sistemazione SAL senza partite", 0)

            If Val(Risposta) = 0 Then
                GoTo OltreIns
            End If

            Dim rispostaMsg As MsgBoxResult = MsgBox("Si è sicuri di voler inserire l'ID " & Risposta & " sulla scrittura selezionata?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "A T T E N Z I O N E !!!")
            If rispostaMsg = MsgBoxResult.Yes Then
                ' CLng rounds rather than truncates, so an answer of 12.6 stores 13. The document
                ' disappears from the next list only if that ID exists in MA_PyblsRcvbls.
                Db.Execute("Update " & NDataBase & ".dbo.MA_PurchaseDoc Set PymtSchedId = " & CLng(Val(Risposta)) & " where PurchaseDocId = " & VoceElenco(1))
            End If
' The label sits at the end of the loop body, so the GoTo above just starts the next pass.
OltreIns:
        Loop
    End Sub

    Private Sub Button26_Click(sender As System.Object, e As System.EventArgs) Handles Button26.Click
        ' Opens the payment-item status form modally.
        Frm_SituazionePartite.ShowDialog()
    End Sub


    Private Sub Button27_Click(sender As System.Object, e As System.EventArgs) Handles Button27.Click
        ' Reads both company databases regardless of NDataBase and tags each row with Azienda.
        ' DW_Documenti is unqualified, so it resolves in the connection's default database.
        ' CostCenter < '700' compares text, so '1000' passes but '85' does not.
        QryElenco = "Select 'OL' as Azienda, PurchaseOrdNo, B.DocNo, A.DocumentDate, CompanyName, Stato_DW from Briririo_Net.dbo.MA_PurchaseDocDetail as A Left Join Briririo_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId Left Join DW_Documenti as C on A.PurchaseDocId = C.IdDoc Left Join Briririo_Net.dbo.MA_CustSupp as D on A.Supplier = D.CustSupp and D.CustSuppType = 3211265 where A.DocumentType = 9830400 and Year(A.DocumentDate) >= 2021 and B.Invoiced = 0 and A.CostCenter < '700' and CodDocumento = 'SAL' Group By PurchaseOrdNo, B.DocNo, CompanyName, A.DocumentDate, Stato_DW " & vbNewLine & _
                              "Union All" & vbNewLine & _
                              "Select 'IE' as Azienda, PurchaseOrdNo, B.DocNo, A.DocumentDate, CompanyName, Stato_DW from DorbeVan_Net.dbo.MA_PurchaseDocDetail as A Left Join DorbeVan_Net.dbo.MA_PurchaseDoc as B on A.PurchaseDocId = B.PurchaseDocId Left Join DW_Documenti as C on A.PurchaseDocId = C.IdDoc Left Join DorbeVan_Net.dbo.MA_CustSupp as D on A.Supplier = D.CustSupp and D.CustSuppType = 3211265 where A.DocumentType = 9830400 and Year(A.DocumentDate) >= 2021 and B.Invoiced = 0 and A.CostCenter < '700' and CodDocumento = 'SAL' Group By PurchaseOrdNo, B.DocNo, CompanyName, A.DocumentDate, Stato_DW " & vbNewLine & _
                              "Order By Azienda, PurchaseOrdNo "

        ' Line breaks become spaces rather than being removed, which keeps 'Union All' and 'Order
        ' By' separated from the SQL around them.
        QryElenco = QryElenco.Replace(vbNewLine, " ")
        QryElenco = QryElenco.Replace(vbTab, " ")

        ' Same open, fill, show and close order as Button25, leaving RSElenco closed for the next
        ' query.
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Interrogazione SAL aperti", 1000, 1000, False, Nothing, 0, False)

        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

End Class
