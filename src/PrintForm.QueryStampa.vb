' Prepares and starts the form's report printing. QuerySet clears the running totals and the
' last-seen key fields, names the print document after the report selected by TipoStampa and, for
' most report codes, opens the shared ADO recordset RS on Db, usually from the SQL already stored
' in QryElenco. Button10_Click calls QuerySet and then prints _PDoc directly to the printer chosen
' in Combo2, so the reset state and the open recordset are in place before the first page is
' requested. DisegnaBordo is a drawing helper that outlines a rectangle, with optional rounded
' corners, on the page being printed.
Imports ADODB
Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the shared report state back to its starting values and opens the data source for the
    ''' report selected by TipoStampa. It must run before each print run because the totals and
    ''' flags it resets would otherwise carry over from the previous run.
    ''' </summary>
    Private Sub QuerySet()

        ' Indices 0 to 30 are cleared, so each of the three total arrays must have at least 31
        ' elements; every run then accumulates from zero rather than adding onto the last run's
        ' figures.
        For i = 0 To 30 ' azzera totali
            TotOrdine(i) = 0
            TotFornitore(i) = 0
            TotCommessa(i) = 0
        Next
        ' The Old* key fields are emptied, together with the SAL total and number, so no value
        ' from an earlier run remains in them when the new run starts.
        TotaleSAL = 0
        OldFornitore = ""
        OldCommessa = ""
        OldCostCenterDescr = ""
        OldCostCenter = ""
        OldNDocSAL = 0
        OldOfferta = ""
        OldOrdine = ""

        BudgetResiduo = 0
        FuoriBudget = ""
        GiaAutorizzato = 0

        ' Both flags start as True on every run; some branches below set them again.
        PrimaRigaOrdine = True
        Iniz = True

        Approvato = 0

        NumeroTest = -1

        ' The document name chosen here is the name the print job carries. A code with no matching
        ' Case leaves the name and RS unchanged. Codes listed together in one Case get the same
        ' name and the same query.
        Select Case TipoStampa
            ' Codes 1, 3302, 4000, 6000, 7013, 8000 and 8100 only set the document name and open
            ' no recordset in this method.
            Case 1 ' manda in stampa i risultati
                PrintPreviewControl1.Document.DocumentName = "Stampa cashflow"
            Case 2
                PrintPreviewControl1.Document.DocumentName = "Stampa scritture zoppe MAGO"
                Dim StrSQL As String
                ' Selects the movements that have an empty Commessa or Gruppo or a Riga of zero,
                ' sorted by Azienda, Pdc, DataReg and IdMov.
                StrSQL = "SELECT * " & _
                    "from XX_Actual where Commessa = '' or Gruppo = '' or Riga = 0 ORDER BY Azienda, Pdc, DataReg, IdMov"
                ' The dynamic cursor is scrollable, which is what makes MoveFirst possible, and
                ' the read-only lock matches a report that only reads data. ADO raises an error
                ' when Open is called on a recordset that is already open, so RS has to be closed
                ' before QuerySet runs again.
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Iniz = True
            Case 3
                PrintPreviewControl1.Document.DocumentName = "Stampa etichette per DDT"
                ' QryElenco must already contain the SQL text for the selected report; from here
                ' on, most branches do nothing more than open it.
                RS.Open(QryElenco, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Iniz = True
            Case 1001
                PrintPreviewControl1.Document.DocumentName = "Operativo - Stampa scheda fornitore"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                PrimaRigaOrdine = True
            Case 1002
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1003
                PrintPreviewControl1.Document.DocumentName = "Operativo - Check pagato fornitore"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1004, 3004, 11004, 13004
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario"
                OldOfferta = ""
                OldOrdine = ""
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1005
                PrintPreviewControl1.Document.DocumentName = "Operativo - Autorizzato/Ordinato"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1006, 4006, 5006
                PrintPreviewControl1.Document.DocumentName = "Quadro Economico Temporale"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1007
                PrintPreviewControl1.Document.DocumentName = "Lista SAL"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                OldCostCenter = ""
                Iniz = True
            Case 1008
                PrintPreviewControl1.Document.DocumentName = "Operativo - Ordinato/Eseguito"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1009
                PrintPreviewControl1.Document.DocumentName = "Operativo - Eseguito/Fatturato"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1010
                PrintPreviewControl1.Document.DocumentName = "Operativo - Budget/Autorizzato"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1014, 2014
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1015
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo (riepilogo)"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 1914
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario passivo"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 2002
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 2024
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo - Versione 2"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 3002, 3003
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4)"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 3302
                PrintPreviewControl1.Document.DocumentName = "Operativo - Previsione SAL attivi"
            Case 3500, 3501, 3502
                PrintPreviewControl1.Document.DocumentName = "Grand Hotel - Report"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 3902
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4) - Riepilogo"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 4000
                PrintPreviewControl1.Document.DocumentName = "Stampa certificato SAL"
            Case 4001
                PrintPreviewControl1.Document.DocumentName = "Stampa certificato SAL (lista)"

                Dim StrSQL As String
                ' Every table is qualified with the NDataBase database name, so SQL Server
                ' resolves it in that database and not in the connection's default one.
                StrSQL = "SELECT InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.ExpectedDeliveryDate as DataFinalePrevista, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Department, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " &
                    NDataBase & ".dbo.MA_PurchaseOrdDetails.Description as DescrizioneOrdine, "
                StrSQL &= NDataBase & ".dbo.MA_PurchaseOrdDetails.Job, " & NDataBase & ".dbo.MA_Jobs.Description, ISNULL(" & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, '') as DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.ExpectedDeliveryDate as Scadenza, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Line, "
                StrSQL &= NDataBase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount as Ordinato, ISNULL(" & NDataBase & ".dbo.MA_PurchaseDocDetail.TaxableAmount, 0) AS Eseguito, " & NDataBase & ".dbo.MA_PurchaseDocShipping.NoOfPacks AS ArtContratto, "
                StrSQL &= NDataBase & ".dbo.MA_PurchaseDocShipping.NetWeight AS PercTAG, " & NDataBase & ".dbo.MA_PurchaseDocShipping.GrossWeight AS PenaliIntermedie, " & NDataBase & ".dbo.MA_PurchaseDocShipping.GrossVolume AS PenaliFinali, "
                ' LEFT JOINs are used so that order lines with no linked document still produce
                ' rows. In those rows DocNo becomes '' and Eseguito becomes 0 because of the
                ' ISNULL wrappers.
                StrSQL &= "CompanyName, Address, ZIPCode, City, County, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Line FROM " & NDataBase & ".dbo.MA_PurchaseOrd "
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseOrdDetails on " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId "
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_Jobs ON " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job = " & NDataBase & ".dbo.MA_Jobs.Job "
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocDetail ON " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdId and " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Position = " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseOrdPos "
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDocShipping ON " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDocShipping.PurchaseDocId "
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_PurchaseDoc ON " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId "
                ' The supplier join is restricted to one fixed CustSuppType value, so only a party
                ' of that type supplies CompanyName and the address fields.
                StrSQL &= "LEFT JOIN " & NDataBase & ".dbo.MA_CustSupp ON MA_PurchaseOrd.Supplier = " & NDataBase & ".dbo.MA_CustSupp.CustSupp AND " & NDataBase & ".dbo.MA_CustSupp.CustSuppType = 3211265 "
                ' Single quotes in the typed order number are doubled so the text stays inside the
                ' SQL string literal. The DocumentType test keeps detail rows of one fixed type,
                ' plus rows whose type is NULL because the LEFT JOIN found no document at all.
                StrSQL &= "WHERE InternalOrdNo = '" & Replace(Frm_Certificati.TextBox1.Text, "'", "''") & "' AND (" & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 or " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType IS NULL) "
                ' The GROUP BY lists every selected column. As a result, identical rows repeated
                ' by the joins, for example one for each shipping record, are merged into a single
                ' row.
                StrSQL &= "GROUP BY InternalOrdNo, " & NDataBase & ".dbo.MA_PurchaseOrd.OrderDate, " & NDataBase & ".dbo.MA_PurchaseOrd.ExpectedDeliveryDate, " & NDataBase & ".dbo.MA_PurchaseDocDetail.Department, " & NDataBase & ".dbo.MA_PurchaseOrd.Supplier, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Description, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job, "
                StrSQL &= NDataBase & ".dbo.MA_Jobs.Description, " & NDataBase & ".dbo.MA_PurchaseDoc.DocNo, " & NDataBase & ".dbo.MA_PurchaseDoc.DocumentDate, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.ExpectedDeliveryDate, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Line, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.TaxableAmount, "
                StrSQL &= NDataBase & ".dbo.MA_PurchaseDocDetail.TaxableAmount, " & NDataBase & ".dbo.MA_PurchaseDocShipping.NoOfPacks, " & NDataBase & ".dbo.MA_PurchaseDocShipping.NetWeight, " & NDataBase & ".dbo.MA_PurchaseDocShipping.GrossWeight, "
                StrSQL &= NDataBase & ".dbo.MA_PurchaseDocShipping.GrossVolume, CompanyName, Address, ZIPCode, City, County, " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Line" & vbTab
                ' Sorting by order line and then by DocNo keeps all the documents of one order
                ' line next to each other, and a line with no documents (DocNo '') sorts first
                ' within its group.
                StrSQL &= "ORDER BY " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Line, DocNo"

                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                ' When no rows match the order number, the recordset and the form are closed and
                ' the method exits, so nothing else in this branch runs.
                If RS.EOF Then
                    RS.Close()
                    Me.Close()
                    Exit Sub
                End If

                ' Scans every row for the document whose DocNo equals the number in
                ' Frm_Certificati.TextBox2. When several rows match, the last one read wins. For
                ' example, with DocNo values '', '1', '2', '2' and a typed value of '2', NumeroSAL
                ' becomes '2' and DataSAL becomes that document's date written as
                ' day/month/four-digit year.
                While Not RS.EOF
                    If RS.Fields("DocNo").Value = Frm_Certificati.TextBox2.Text Then
                        NumeroSAL = RS.Fields("DocNo").Value
                        DataSAL = Format(RS.Fields("DocumentDate").Value, "dd/MM/yyyy")
                    End If
                    RS.MoveNext()
                End While

                ' Moves back to the first row after the scan, so reading for the printed pages
                ' starts from the top. This only works because the cursor opened above is
                ' scrollable.
                RS.MoveFirst()
            Case 5000
                PrintPreviewControl1.Document.DocumentName = "Stampa richiesta autorizzazione"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 5001
                PrintPreviewControl1.Document.DocumentName = "Stampa richiesta acquisto"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 5014
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo - Elenco SAL"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 5501
                PrintPreviewControl1.Document.DocumentName = "Stampa ordine acquisto"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 6000
                PrintPreviewControl1.Document.DocumentName = "Stampa carta intestata"
            Case 7001
                PrintPreviewControl1.Document.DocumentName = "Stampa scheda scadenze"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 7002, 7003, 7004
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco scadenze"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 7013
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco polizze"
            Case 8000
                PrintPreviewControl1.Document.DocumentName = "Tesoreria - Mandato pagamento"
            Case 8005
                PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Autorizzato/Ordinato"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 8008
                PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Ordinato/Eseguito"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 8100
                PrintPreviewControl1.Document.DocumentName = "Tesoreria - Richiesta emissione fattura"
            Case 9002
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico - Direzione Cantieri"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Case 9010
                PrintPreviewControl1.Document.DocumentName = "Operativo - CME/Autorizzato"
                Dim StrSQL As String
                StrSQL = QryElenco
                RS.Open(StrSQL, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        End Select
    End Sub

    ''' <summary>
    ''' Prints the selected report straight to the printer, with no preview and no dialog box.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim PSize As PaperSize

        If TipoStampa = 1 Then
            PSize = New PaperSize("A3", 1169, 1654)
        ElseIf TipoStampa <> 3 Then
            PSize = New PaperSize("A4", 1169, 1169)
        End If

        ' The page counter is set back to zero before the run, so counting starts again for each
        ' print.
        NPagina = 0

        Dim PgDial As New PrintDialog

        ' QuerySet has to run before Print, because printing begins immediately and the pages read
        ' the state and the recordset that QuerySet prepares.
        QuerySet()

        ' The printer is chosen by the name shown in Combo2. An unknown name makes
        ' PrinterSettings.IsValid false, and printing then fails.
        _PDoc.PrinterSettings.PrinterName = Combo2.Text
        ' Always uses the printer's first paper source. A printer that reports no sources would
        ' make Item(0) throw.
        _PDoc.PrinterSettings.DefaultPageSettings.PaperSource = _PDoc.PrinterSettings.PaperSources.Item(0)
        ' StandardPrintController sends the pages without the progress window that the default
        ' controller displays.
        _PDoc.PrintController = New Printing.StandardPrintController
        ' Print raises the document's PrintPage event once for each page, for as long as the
        ' handler sets HasMorePages to True.
        _PDoc.Print()

    End Sub

    ''' <summary>
    ''' Outlines a box that is Lung wide and Alz high, with its top-left corner at X,Y. CrnL is the
    ''' diameter of the rounded corners, and 0 gives square corners.
    ''' </summary>
    Private Sub DisegnaBordo(e As PrintPageEventArgs, Penna As Pen, X As Integer, Y As Integer, Lung As Integer, Alz As Integer, CrnL As Integer)
        If CrnL = 0 Then
            e.Graphics.DrawRectangle(Penna, X, Y, Lung, Alz)
        Else
            ' Halves the diameter to get the radius r. The division returns a Double, which VB
            ' converts back to Integer using banker's rounding: 10 gives 5, 7 (3.5) gives 4, and 5
            ' (2.5) gives 2.
            CrnL = CrnL / 2
            ' The top and bottom edges are shortened by r at each end to leave room for the arcs.
            ' With X=100, Lung=200 and r=5, they run from 105 to 295.
            e.Graphics.DrawLine(Penna, X + CrnL, Y, X + CrnL + Lung - CrnL * 2, Y)
            e.Graphics.DrawLine(Penna, X + CrnL, Y + Alz, X + CrnL + Lung - CrnL * 2, Y + Alz)

            ' The left and right edges are shortened by r in the same way, running from Y+r down
            ' to Y+Alz-r.
            e.Graphics.DrawLine(Penna, X, Y + CrnL, X, Y + Alz - CrnL)
            e.Graphics.DrawLine(Penna, X + Lung, Y + CrnL, X + Lung, Y + Alz - CrnL)

            ' Each arc is a quarter of a circle inside a 2r square placed in one corner. GDI+
            ' measures angles clockwise from 3 o'clock, so a start of 270 gives the top-right
            ' corner, 180 the top-left, 0 the bottom-right and 90 the bottom-left, each sweeping
            ' 90 degrees.
            e.Graphics.DrawArc(Penna, X + Lung - CrnL * 2, Y, CrnL * 2, CrnL * 2, 270, 90)
            e.Graphics.DrawArc(Penna, X, Y, CrnL * 2, CrnL * 2, 180, 90)
            e.Graphics.DrawArc(Penna, X + Lung - CrnL * 2, Y + Alz - CrnL * 2, CrnL * 2, CrnL * 2, 0, 90)
            e.Graphics.DrawArc(Penna, X, Y + Alz - CrnL * 2, CrnL * 2, CrnL * 2, 90, 90)
        End If
    End Sub
End Class
