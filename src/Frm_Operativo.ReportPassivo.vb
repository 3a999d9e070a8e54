' Builds SQL text for purchase-document reports on the database named by NDataBase, and handles
' the report buttons that use that text. The builders return plain strings. They read ComboBox3 as
' the year, ComboBox4 as the month, and the Commessa, CentroCosto, Gruppo and TipoCC values. Only
' the grouped branch of QuadroEconomicoTemporale reads rows itself, to get the jobs of a group.
' Each handler stores its final statement in QryElenco and a code in TipoStampa before it starts
' printing, so those assignments must stay ahead of the print call. Button6 also fills Gruppo and
' GruppoX for a second, group-wide print and empties Gruppo again afterwards.
Imports System.Data.OleDb
Imports ADODB
Imports MstGrid

Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Job code that the handlers pass to the query builders. Inside those functions a parameter
    ''' with the same name hides this field.
    ''' </summary>
    Private Commessa As String
    Private Fornitore As String
    ''' <summary>
    ''' When not empty, limits Budget_Autorizzato, Budget_AutorizzatoCantiere and the Button7 report
    ''' to this one cost center code.
    ''' </summary>
    Private CentroCosto As String

    ''' <summary>
    ''' Its text is only tested for being empty, as a guard. The job actually queried comes from the
    ''' Commessa field.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its text is pasted into the SQL as the report year, so it must hold a plain number for the
    ''' statements to parse.
    ''' </summary>
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' SelectedIndex plus one becomes the month, so index 0 gives 1 and index 11 gives 12. With no
    ''' selection the index is -1, the month filter becomes 0 and no row matches.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Becomes the IsCosto flag that Button6 and Button7 pass to Da_Ordinato_A_Fatturato_SAL.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Its text is the cutoff date and time for the Button6 report.
    ''' </summary>
    Friend WithEvents DataLimite As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Returns a pivot of document amounts per cost center, by month, for the ComboBox3 year, with
    ''' an ANNIPREC column for earlier years. Inner rows carry Mese 1 to 12, or 0 for earlier years,
    ''' and each SUM(CASE ...) keeps one Mese. So a row with Mese 3 and Importo 100 adds 100 to MAR
    ''' and nothing elsewhere. In the single-job branch, AnniPrecedenti False produces no Mese 0
    ''' rows, so ANNIPREC is 0.
    ''' </summary>
    Private Function QuadroEconomicoTemporale(ByVal NDataBase As String, ByVal Commessa As String, Optional ByVal AnniPrecedenti As Boolean = True) As String
        Dim Qry As String

        ' With Gruppo empty, the query covers one job, or every job when Commessa is empty. Job
        ' stays an output and grouping column, so each job gets its own cost center rows.
        If Gruppo = "" Then
            Qry = "SELECT Tbl.CostCenter, Description, "
            Qry = Qry & "SUM(CASE Mese WHEN 1 THEN Importo ELSE 0 END) AS GEN, "
            Qry = Qry & "SUM(CASE Mese WHEN 2 THEN Importo ELSE 0 END) AS FEB, "
            Qry = Qry & "SUM(CASE Mese WHEN 3 THEN Importo ELSE 0 END) AS MAR, "
            Qry = Qry & "SUM(CASE Mese WHEN 4 THEN Importo ELSE 0 END) AS APR, "
            Qry = Qry & "SUM(CASE Mese WHEN 5 THEN Importo ELSE 0 END) AS MAG, "
            Qry = Qry & "SUM(CASE Mese WHEN 6 THEN Importo ELSE 0 END) AS GIU, "
            Qry = Qry & "SUM(CASE Mese WHEN 7 THEN Importo ELSE 0 END) AS LUG, "
            Qry = Qry & "SUM(CASE Mese WHEN 8 THEN Importo ELSE 0 END) AS AGO, "
            Qry = Qry & "SUM(CASE Mese WHEN 9 THEN Importo ELSE 0 END) AS [SET], "
            Qry = Qry & "SUM(CASE Mese WHEN 10 THEN Importo ELSE 0 END) AS OTT, "
            Qry = Qry & "SUM(CASE Mese WHEN 11 THEN Importo ELSE 0 END) AS NOV, "
            Qry = Qry & "SUM(CASE Mese WHEN 12 THEN Importo ELSE 0 END) AS DIC, Tbl.Job, "
            Qry = Qry & "SUM(CASE Mese WHEN 0 THEN Importo ELSE 0 END) AS ANNIPREC "
            Qry = Qry & "FROM ( "
            ' Current-year part: joins detail lines to their document header and keeps them only
            ' when BillOfLadingId and PymtSchedId are 0 and DocumentType equals the given code. It
            ' sums them per cost center, calendar month and job, and ISNULL turns an all-null sum
            ' into 0.
            Qry = Qry & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, Month(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) as Mese, ISNULL(Sum(TaxableAmount),0) as Importo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on "
            Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId where BillOfLadingId = 0 and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 and PymtSchedId = 0 and "
            ' Left(CostCenter,3) < '700' compares the first three characters as text, so a code
            ' starting '650' passes and one starting '712' does not.
            Qry = Qry & "Year(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) = " & ComboBox3.Text & " and Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter,3) < '700'  GROUP BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, Month(MA_PurchaseDoc.DocumentDate), " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job "
            ' HAVING filters after grouping. Because Job is a grouping column, it keeps the same
            ' rows a WHERE test would. Quotes in Commessa are doubled so the SQL literal stays
            ' closed.
            If Commessa <> "" Then Qry = Qry & " HAVING " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Replace(Commessa, "'", "''") & "'"
            ' Prior-years part: the same filters with Year below the chosen year and a constant
            ' Mese of 0. This folds all earlier months into one row per cost center and job.
            If AnniPrecedenti = True Then
                ' UNION ALL keeps duplicate rows, so equal amounts coming from both parts are both
                ' counted in the outer sums.
                Qry = Qry & "Union all "
                Qry = Qry & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, 0 as Mese, ISNULL(Sum(TaxableAmount),0) as Importo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on "
                Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId where BillOfLadingId = 0 and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 and PymtSchedId = 0 and "
                Qry = Qry & "Year(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) < " & ComboBox3.Text & " and Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter,3) < '700'  GROUP BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job "
                If Commessa <> "" Then Qry = Qry & " HAVING " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Replace(Commessa, "'", "''") & "'"
            End If
            Qry = Qry & ") as Tbl "
            ' The join to MA_CostCenters adds Description. Description sits in the outer GROUP BY
            ' because it is selected without aggregation.
            Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CostCenters on Tbl.CostCenter = " & NDataBase & ".dbo.MA_CostCenters.CostCenter GROUP BY Tbl.CostCenter, Tbl.Job, Description Order By Job, CostCenter"
        Else
            ' With Gruppo set, the code reads every job whose GroupCode equals Gruppo and chains
            ' one block per job. Job is reported as the literal Gruppo, so the whole group appears
            ' as a single job.
            Qry = "SELECT Tbl.CostCenter, Description, "
            Qry = Qry & "SUM(CASE Mese WHEN 1 THEN Importo ELSE 0 END) AS GEN, "
            Qry = Qry & "SUM(CASE Mese WHEN 2 THEN Importo ELSE 0 END) AS FEB, "
            Qry = Qry & "SUM(CASE Mese WHEN 3 THEN Importo ELSE 0 END) AS MAR, "
            Qry = Qry & "SUM(CASE Mese WHEN 4 THEN Importo ELSE 0 END) AS APR, "
            Qry = Qry & "SUM(CASE Mese WHEN 5 THEN Importo ELSE 0 END) AS MAG, "
            Qry = Qry & "SUM(CASE Mese WHEN 6 THEN Importo ELSE 0 END) AS GIU, "
            Qry = Qry & "SUM(CASE Mese WHEN 7 THEN Importo ELSE 0 END) AS LUG, "
            Qry = Qry & "SUM(CASE Mese WHEN 8 THEN Importo ELSE 0 END) AS AGO, "
            Qry = Qry & "SUM(CASE Mese WHEN 9 THEN Importo ELSE 0 END) AS [SET], "
            Qry = Qry & "SUM(CASE Mese WHEN 10 THEN Importo ELSE 0 END) AS OTT, "
            Qry = Qry & "SUM(CASE Mese WHEN 11 THEN Importo ELSE 0 END) AS NOV, "
            Qry = Qry & "SUM(CASE Mese WHEN 12 THEN Importo ELSE 0 END) AS DIC, '" & Replace(Gruppo, "'", "''") & "' as Job, "
            Qry = Qry & "SUM(CASE Mese WHEN 0 THEN Importo ELSE 0 END) AS ANNIPREC "
            Qry = Qry & "FROM ( "
            ' Keeps UNION ALL from being written before the first job's block.
            Dim PrimoGiro As Boolean = True
            Dim TbOrdini As New ADODB.Recordset
            TbOrdini.Open("Select Job From " & NDataBase & ".dbo.MA_Jobs where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While TbOrdini.EOF = False
                ' Assigning here changes only the ByVal parameter, not the form's Commessa field.
                Commessa = TbOrdini.Fields(0).Value
                If PrimoGiro = False Then
                    Qry = Qry & " UNION ALL "
                End If
                ' Each job adds a current-year block and a prior-years block, and prior years are
                ' added here whatever AnniPrecedenti says. The inner selects drop Job, so jobs J1
                ' and J2 each with 40 on cost center C in March give one C row with MAR 80.
                Qry = Qry & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, Month(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) as Mese, ISNULL(Sum(TaxableAmount),0) as Importo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on "
                Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId where BillOfLadingId = 0 and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 and PymtSchedId = 0 and "
                Qry = Qry & "Year(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) = " & ComboBox3.Text & " and Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter,3) < '700' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Replace(Commessa, "'", "''") & "' GROUP BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, Month(MA_PurchaseDoc.DocumentDate) "
                Qry = Qry & "Union all "
                Qry = Qry & "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, 0 as Mese, ISNULL(Sum(TaxableAmount),0) as Importo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on "
                Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId where BillOfLadingId = 0 and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 and PymtSchedId = 0 and "
                Qry = Qry & "Year(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) < " & ComboBox3.Text & " and Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter,3) < '700' and " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Replace(Commessa, "'", "''") & "' GROUP BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter "
                PrimoGiro = False
                TbOrdini.MoveNext()
            Loop
            TbOrdini.Close()
            Qry = Qry & ") as Tbl "
            ' Groups and orders by cost center only, since Job is a constant in this branch.
            Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CostCenters on Tbl.CostCenter = " & NDataBase & ".dbo.MA_CostCenters.CostCenter GROUP BY Tbl.CostCenter, Description Order By CostCenter"
        End If

        QuadroEconomicoTemporale = Qry

    End Function

    ''' <summary>
    ''' Returns the document lines of one month of the ComboBox3 year. Amounts are summed per cost
    ''' center, supplier, order number, reference, document number, date and job, with CompanyName
    ''' and InternalOrdNo joined in. An empty Commessa means all jobs.
    ''' </summary>
    Private Function ListaSAL(ByVal NDataBase As String, ByVal Commessa As String) As String

        Dim Qry As String

        Qry = "Select " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_CostCenters.Description, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Supplier, CompanyName, InternalOrdNo, "
        Qry = Qry & NDataBase & ".dbo.MA_PurchaseDoc.OurReference, " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, ISNULL(Sum(TaxableAmount),0) as Importo, "
        Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.Job "
        Qry = Qry & "FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CostCenters on " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter = " & NDataBase & ".dbo.MA_CostCenters.CostCenter "
        ' The CustSuppType test sits in the join, not in WHERE. A supplier with no matching record
        ' still yields a row, with a null CompanyName.
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp on " & NDataBase & ".dbo.MA_PurchaseDocDetail.Supplier = " & NDataBase & ".dbo.MA_CustSupp.CustSupp and " & NDataBase & ".dbo.MA_CustSupp.CustSuppType =  3211265 "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseOrd on " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId "
        Qry = Qry & "where "
        ' The optional job test comes first, ending in "and", so the fixed conditions always
        ' follow "where" without special cases.
        If Commessa <> "" Then
            Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.Job ='" & Replace(Commessa, "'", "''") & "' and "
        End If
        Qry = Qry & "BillOfLadingId = 0 And " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentType = 9830400 And PymtSchedId = 0 And Year(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) = " & ComboBox3.Text & " And "
        ' Example: ComboBox4 index 2 gives Month = 3. CostCenter < '600' is a text comparison on
        ' the whole code.
        Qry = Qry & "Month(" & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate) = " & ComboBox4.SelectedIndex + 1 & " and " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter < '600' GROUP BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_CostCenters.Description, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, "
        Qry = Qry & NDataBase & ".dbo.MA_PurchaseDocDetail.Supplier, CompanyName, InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseDoc.OurReference, " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate "
        Qry = Qry & "ORDER BY " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job, " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Supplier"

        ListaSAL = Qry

    End Function

    ''' <summary>
    ''' Returns the quotation lines of a job per cost center of CC_CentriDiCosto, with supplier
    ''' data. Each line carries the summed Amount of that job's cost-accounting entries of the given
    ''' CodeType.
    ''' </summary>
    Private Function Budget_Autorizzato(ByVal NDataBase As String, ByVal Commessa As String) As String

        Dim Qry As String

        ' The inner rows still differ by EntryId and Line, and the outer query folds them into one
        ' row per quotation line. For example, entries of 300 and 200 give one row with Amount
        ' 500. Notes is cut to five characters and returned as CME.
        Qry = "SELECT CostCenter, CCDescription, Sum(Amount) as Amount, QuotationNo, QuotationDate, Supplier, CompanyName, Description, TaxableAmount, Job, Notes as CME From("
        Qry = Qry & "Select CC_CentriDiCosto.Codice AS CostCenter,"
        ' TipoCC 1 picks Descrizione and any other value picks NuovaDescrizione. The same choice
        ' is repeated in the GROUP BY, which must name every selected column that is not
        ' aggregated.
        If TipoCC = 1 Then
            Qry = Qry & "CC_CentriDiCosto.Descrizione AS CCDescription, "
        Else
            Qry = Qry & "CC_CentriDiCosto.NuovaDescrizione AS CCDescription, "
        End If
        Qry = Qry & "EntryId, TblA.Line, ISNULL(Amount, 0) as Amount, QuotationNo, TblD.QuotationDate, TblB.Supplier, CompanyName, TblB.Description, TaxableAmount, TblB.Job, Left(TblB.Notes,5) as Notes FROM "
        Qry = Qry & "CC_CentriDiCosto LEFT JOIN " & NDataBase & ".dbo.MA_SuppQuotasDetail AS TblB ON CC_CentriDiCosto.Codice = TblB.CostCenter "
        ' The job test sits in the ON clause, so cost centers survive the join. The later WHERE on
        ' QuotationNo then drops rows with no matching quotation.
        Qry = Qry & "AND TblB.Job = '" & Replace(Commessa, "'", "''") & "' "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp AS TblC ON TblB.Supplier = TblC.CustSupp "
        Qry = Qry & "AND TblC.CustSuppType = 3211265 "
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_SuppQuotas AS TblD ON TblB.SuppQuotaId = TblD.SuppQuotaId "
        ' TblA is joined on cost center and job only, so every quotation line of the same cost
        ' center carries the same summed Amount. Entries that don't match leave Amount null, which
        ' ISNULL makes 0.
        Qry = Qry & "LEFT JOIN " & NDataBase & ".dbo.MA_CostAccEntriesDetail AS TblA ON TblB.CostCenter = TblA.CostCenter "
        Qry = Qry & "AND TblA.CodeType = 7995392  AND TblA.Job = '" & Replace(Commessa, "'", "''") & "' WHERE "
        Qry = Qry & "QuotationNo IS NOT NULL "
        If CentroCosto <> "" Then
            Qry = Qry & " and CC_CentriDiCosto.Codice = '" & Replace(CentroCosto, "'", "''") & "' "
        End If
        Qry = Qry & "    Group By CC_CentriDiCosto.Codice, "
        If TipoCC = 1 Then
            Qry = Qry & "CC_CentriDiCosto.Descrizione, "
        Else
            Qry = Qry & "CC_CentriDiCosto.NuovaDescrizione, "
        End If
        ' HAVING repeats the job filter on the grouped inner rows before they are wrapped as Tbl.
        Qry = Qry & "EntryId, TblA.Line, Amount, QuotationNo, TblD.QuotationDate, TblB.Supplier, CompanyName, TblB.Description, TaxableAmount, TblB.Job, Left(TblB.Notes,5) Having TblB.Job = '" & Replace(Commessa, "'", "''") & "') as Tbl "
        Qry = Qry & "Group By CostCenter, CCDescription, QuotationNo, QuotationDate, Supplier, CompanyName, Description, TaxableAmount, Job, Notes"

        Budget_Autorizzato = Qry

    End Function
    ''' <summary>
    ''' Same shape as Budget_Autorizzato, but the inner query lacks EntryId and TblA.Line, so
    ''' entries of a cost center with equal Amount merge before the outer sum. Amounts 300, 300 and
    ''' 200 give 500 here and 800 there. Amount has no ISNULL here, so a line with no entries sums
    ''' to null, not 0.
    ''' </summary>
    Private Function Budget_AutorizzatoCantiere(ByVal NDataBase As String, ByVal Commessa As String) As String

        Dim Qry As String
        Qry = "SELECT" & vbCrLf &
            vbTab & "CostCenter," & vbCrLf &
            vbTab & "CCDescription," & vbCrLf &
            vbTab & "Sum(Amount) as Amount," & vbCrLf &
            vbTab & "QuotationNo," & vbCrLf &
            vbTab & "QuotationDate," & vbCrLf &
            vbTab & "Supplier," & vbCrLf &
            vbTab & "CompanyName," & vbCrLf &
            vbTab & "Description," & vbCrLf &
            vbTab & "TaxableAmount, Job, Notes as CME " & vbCrLf &
            "From(" & vbCrLf &
            "SELECT" & vbCrLf &
            vbTab & "CC_CentriDiCosto.Codice AS CostCenter,"
        ' This TipoCC choice must match the one in the GROUP BY below.
        If TipoCC = 1 Then
            Qry = Qry & "CC_CentriDiCosto.Descrizione AS CCDescription, "
        Else
            Qry = Qry & "CC_CentriDiCosto.NuovaDescrizione AS CCDescription, "
        End If
        Qry = Qry & "Amount," & vbCrLf &
            vbTab & "QuotationNo," & vbCrLf &
            vbTab & "TblD.QuotationDate," & vbCrLf &
            vbTab & "TblB.Supplier," & vbCrLf &
            vbTab & "CompanyName," & vbCrLf &
            vbTab & "TblB.Description," & vbCrLf &
            vbTab & "TaxableAmount, TblB.Job, Left(TblB.Notes,5) as Notes " & vbCrLf &
            "FROM" & vbCrLf &
            vbTab & "CC_CentriDiCosto" & vbCrLf &
            vbTab & "LEFT JOIN " & NDataBase & ".dbo.MA_SuppQuotasDetail AS TblB ON CC_CentriDiCosto.Codice = TblB.CostCenter " & vbCrLf &
            vbTab & "AND TblB.Job = '" & Replace(Commessa, "'", "''") & "'" & vbCrLf &
            vbTab & "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp AS TblC ON TblB.Supplier = TblC.CustSupp " & vbCrLf &
            vbTab & "AND TblC.CustSuppType = 3211265" & vbCrLf &
            vbTab & "LEFT JOIN " & NDataBase & ".dbo.MA_SuppQuotas AS TblD ON TblB.SuppQuotaId = TblD.SuppQuotaId" & vbCrLf &
            vbTab & "LEFT JOIN " & NDataBase & ".dbo.MA_CostAccEntriesDetail AS TblA ON TblB.CostCenter = TblA.CostCenter " & vbCrLf &
            vbTab & "AND TblA.CodeType = 7995392  AND TblA.Job = '" & Replace(Commessa, "'", "''") & "' WHERE" & vbCrLf &
            vbTab & "QuotationNo IS NOT NULL"
        ' The leading space separates this condition from "IS NOT NULL", which ends without one.
        If CentroCosto <> "" Then
            Qry = Qry & " and CC_CentriDiCosto.Codice = '" & Replace(CentroCosto, "'", "''") & "' "
        End If
        Qry = Qry & "    Group By" & vbCrLf &
            "CC_CentriDiCosto.Codice, "
        If TipoCC = 1 Then
            Qry = Qry & "CC_CentriDiCosto.Descrizione, "
        Else
            Qry = Qry & "CC_CentriDiCosto.NuovaDescrizione, "
        End If
        Qry = Qry & "Amount," & vbCrLf &
            vbTab & "QuotationNo," & vbCrLf &
            vbTab & "TblD.QuotationDate," & vbCrLf &
            vbTab & "TblB.Supplier," & vbCrLf &
            vbTab & "CompanyName," & vbCrLf &
            vbTab & "TblB.Description," & vbCrLf &
            vbTab & "TaxableAmount, TblB.Job, Left(TblB.Notes,5) Having TblB.Job = '" & Replace(Commessa, "'", "''") & "') as Tbl" & vbCrLf &
            vbTab & "Group By" & vbCrLf &
            "CostCenter," & vbCrLf &
            vbTab & "CCDescription," & vbCrLf &
            vbTab & "QuotationNo," & vbCrLf &
            vbTab & "QuotationDate," & vbCrLf &
            vbTab & "Supplier," & vbCrLf &
            vbTab & "CompanyName," & vbCrLf &
            vbTab & "Description," & vbCrLf &
            vbTab & "TaxableAmount, Job, Notes"


        ' The query is laid out with line breaks and tabs for reading. Replacing each CrLf with a
        ' space makes it one line while keeping words apart, and the remaining tabs count as
        ' whitespace in SQL.
        Budget_AutorizzatoCantiere = Qry.Replace(vbCrLf, " ")

    End Function


    ''' <summary>
    ''' Prints a per-supplier summary built from Da_Ordinato_A_Fatturato_SAL for the Commessa job,
    ''' up to the DataLimite cutoff. If the job's GroupCode is set and differs from the job, it then
    ''' prints the group version.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere la commessa su cui operare......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        ' Cleared first so the first print covers the job alone.
        Gruppo = ""

        Dim IsCosto As Boolean = False
        If CheckBox3.Checked = True Then IsCosto = True

        Dim DataAl As String = DataLimite.Text
        Dim SQL As String = ""

        ' Reorders text shaped dd/MM/yyyy HH:mm:ss into yyyy-MM-dd HH:mm:ss for CONVERT style 102.
        ' The resulting condition is passed as the last argument.
        SQL = " and " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate <= " & "CONVERT(DATETIME, '" & Mid(DataAl, 7, 4) & "-" & Mid(DataAl, 4, 2) & "-" & Mid(DataAl, 1, 2) & " " & Mid(DataAl, 12, 8) & "', 102) "

        QryElenco = Da_Ordinato_A_Fatturato_SAL(NDataBase, Commessa, "", IsCosto, "", SQL)
        ' First layer: one row per document detail, with TAGdaSAL = SAL * PercTAG / 100. For
        ' example, SAL 1000 with PercTAG 5 gives 50.
        Dim Qry As String = "Select SupplierOrdine, Fornitore, InternalOrdNo, DtaOrdine, OurReference, Sum(Ordinato) as Ordinato, PurchaseOrdId, CostCenter, CCDescription, NDocSAL, SAL, SAL * PercTAG / 100 as TAGdaSAL, DocSALDate, PymtSchedId, PurchaseDocId, DocNo, Sum(TaxAmount) as TaxAmount, BillOfLadingNo, FatturatoDett, "
        Qry = Qry & "Acconti, ResoAcconti, TAG, ResoTAG, TotPartita FROM("
        Qry = Qry & QryElenco & ") as TblX GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, DtaOrdine, OurReference, PurchaseOrdId, CostCenter, CCDescription, NDocSAL, SAL, PercTAG, DocSALDate, PymtSchedId, PurchaseDocId, DocNo, BillOfLadingNo, FatturatoDett, Acconti, ResoAcconti, TAG, ResoTAG, TotPartita "
        QryElenco = Qry
        ' Second layer: one row per supplier, order number, Ordinato, SAL amount and SAL document.
        Qry = "Select SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, SAL, NDocSAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX2 GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, SAL, NDocSAL "
        QryElenco = Qry
        ' Third layer: SAL is summed per order, while Ordinato stays a grouping key so it is
        ' counted once. An order of 500 with SAL documents of 200 and 100 becomes one row:
        ' Ordinato 500, SAL 300.
        Qry = "Select SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, Sum(SAL) as SAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX3 GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, Ordinato "
        QryElenco = Qry
        ' Fourth layer: totals per supplier, which is where each order's Ordinato is finally added
        ' up.
        Qry = "Select SupplierOrdine, Fornitore, Sum(Ordinato) as Ordinato, Sum(SAL) as SAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX3 GROUP BY SupplierOrdine, Fornitore "
        Qry = Qry & "Order By Fornitore, SupplierOrdine"

        ' Flattens the nested text into a single line.
        Qry = Replace(Qry, vbCrLf, " ")
        Qry = Replace(Qry, vbTab, " ")

        QryElenco = Qry
        ' TipoStampa and QryElenco are both set before the modal dialog opens. The form is closed
        ' after the dialog returns.
        TipoStampa = 1004
        PrintForm.ShowDialog()
        PrintForm.Close()

        Dim RsGruppo As New ADODB.Recordset
        ' Looks up the group of the Commessa field, not of the ComboBox1 text.
        RsGruppo.Open("Select GroupCode from " & NDataBase & ".dbo.MA_Jobs where Job = '" & Replace(Commessa, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' An empty group code means there is no group print.
        If RsGruppo.Fields(0).Value = "" Then
            RsGruppo.Close()
            Exit Sub
        End If
        Gruppo = RsGruppo.Fields(0).Value

        ' A job whose group code equals its own code gets no second print, and Gruppo is left
        ' empty.
        If Gruppo = Commessa Then
            Gruppo = ""
            Exit Sub
        End If

        QryElenco = Da_Ordinato_A_Fatturato_SAL(NDataBase, Commessa, "", IsCosto, "", SQL)
        ' Second statement: the same four layers, but here the first layer sums the amount columns
        ' instead of grouping on them, and keeps Ordinato as a key.
        Qry = "Select SupplierOrdine, Fornitore, InternalOrdNo, DtaOrdine, OurReference, Ordinato, PurchaseOrdId, CostCenter, CCDescription, NDocSAL, SAL, SAL * PercTAG / 100 as TAGdaSAL, DocSALDate, PymtSchedId, PurchaseDocId, DocNo, Sum(TaxAmount) as TaxAmount, BillOfLadingNo, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG, TotPartita FROM("
        Qry = Qry & QryElenco & ") as TblX GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, DtaOrdine, OurReference, Ordinato, PurchaseOrdId, CostCenter, CCDescription, NDocSAL, SAL, PercTAG, DocSALDate, PymtSchedId, PurchaseDocId, DocNo, BillOfLadingNo, TotPartita "
        QryElenco = Qry
        Qry = "Select SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, SAL, NDocSAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX2 GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, SAL, NDocSAL "
        QryElenco = Qry
        Qry = "Select SupplierOrdine, Fornitore, InternalOrdNo, Ordinato, Sum(SAL) as SAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX3 GROUP BY SupplierOrdine, Fornitore, InternalOrdNo, Ordinato "
        QryElenco = Qry
        Qry = "Select SupplierOrdine, Fornitore, Sum(Ordinato) as Ordinato, Sum(SAL) as SAL, Sum(TAGdaSAL) as TAGdaSAL, Sum(TaxAmount) as TaxAmount, Sum(FatturatoDett) as FatturatoDett, "
        Qry = Qry & "Sum(Acconti) as Acconti, Sum(ResoAcconti) as ResoAcconti, Sum(TAG) as TAG, Sum(ResoTAG) as ResoTAG FROM("
        Qry = Qry & QryElenco & ") as TblX3 GROUP BY SupplierOrdine, Fornitore "
        Qry = Qry & "Order By Fornitore, SupplierOrdine"
        QryElenco = Qry

        RsGruppo.Close()

        RsGruppo.Open("Select Job from " & NDataBase & ".dbo.MA_Jobs where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Dim PrimoGiro As Boolean = True
        ' Builds a quoted, comma-separated job list, so jobs A and B give 'A', 'B'.
        GruppoX = "'"
        Do While RsGruppo.EOF = False
            If PrimoGiro = False Then
                GruppoX = GruppoX & ", '"
            End If
            GruppoX = GruppoX & RsGruppo.Fields("Job").Value & "'"
            PrimoGiro = False
            RsGruppo.MoveNext()
        Loop
        RsGruppo.Close()

        ' Second print, with code 3004, after Gruppo and GruppoX are set.
        TipoStampa = 3004
        PrintForm.ShowDialog()
        PrintForm.Close()

        ' Emptied so later QuadroEconomicoTemporale calls take the single-job branch.
        Gruppo = ""

    End Sub

    ''' <summary>
    ''' Prints the detailed Da_Ordinato_A_Fatturato_SAL rows for the job and optional CentroCosto,
    ''' with no date cutoff, using print code 1005.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click

        If ComboBox1.Text = "" Then
            MsgBox("Scegliere la commessa su cui operare......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        Dim IsCosto As Boolean = False
        If CheckBox3.Checked = True Then IsCosto = True

        QryElenco = Da_Ordinato_A_Fatturato_SAL(NDataBase, Commessa, CentroCosto, IsCosto, "", "")
        ' The ORDER BY is appended to the end of the returned statement, before it is flattened to
        ' one line.
        QryElenco = QryElenco & " ORDER BY CostCenter, SuppQuotaId, InternalOrdNo, BillOfLadingNo"

        QryElenco = Replace(QryElenco, vbCrLf, " ")
        QryElenco = Replace(QryElenco, vbTab, " ")

        TipoStampa = 1005
        PrintForm.ShowDialog()
        PrintForm.Close()

    End Sub


    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        'Analisi Temporale Costi Opeartivi
        QryElenco = QuadroEconomicoTemporale(NDataBase, Commessa, False)
        ' Uses the pivot with no prior-year column when Gruppo is empty. This print goes through
        ' Stampe_Cantieri.RiepilogoAvanzamentoLavori_New rather than PrintForm.
        TipoStampa = 1006
        Stampe_Cantieri.RiepilogoAvanzamentoLavori_New()

    End Sub
End Class
