''' <summary>
''' The windows written from their callers and the Mod_Stampa reports started from them.
''' Companies W1/W2 on the ERP database DorbeVan_Net, suppliers and accounts W9….
''' </summary>
Public Class FinestreReportTests

    ''' <summary>
    ''' Deletes and reinserts companies W1 and W2 and suppliers W9F01 and W9F02, so every run starts
    ''' from the same rows. The report tests read the RagSociale and the supplier names and
    ''' addresses from these rows.
    ''' </summary>
    Private Shared Sub Aziende()
        ' Both suppliers use the CustSuppType value that the MA_PyblsRcvbls rows of the second
        ' test also use.
        Sql("Delete from AA_Aziende where Codice in ('W1', 'W2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, Attiva, RagSociale) Values ('W1', 'Wnove uno', 'DorbeVan_Net', 1, 'W1 Costruzioni Spa'), ('W2', 'Wnove due', 'DorbeVan_Net', 1, 'W2 Immobiliare Srl')",
            "Delete from DorbeVan_Net.MA_CustSupp where CustSupp like 'W9%'",
            "Insert into DorbeVan_Net.MA_CustSupp (CustSuppType, CustSupp, CompanyName, Address, City) Values (3211265, 'W9F01', 'Wnove Forniture Srl', 'Via Roma 1', 'Milano'), (3211265, 'W9F02', 'Wnove Impianti Spa', 'Via Po 2', 'Torino')")
    End Sub

    ''' <summary>A small JPEG as a MariaDB hex literal (letterhead, signature).</summary>
    Private Shared Function Jpeg() As String
        ' Draws a blank 20 by 20 bitmap and encodes it as JPEG into memory. The Using block
        ' disposes the bitmap and the stream once the return value is built.
        Using B As New Bitmap(20, 20), M As New IO.MemoryStream
            B.Save(M, Imaging.ImageFormat.Jpeg)
            ' BitConverter.ToString writes each byte as two hex digits joined by dashes. Dropping
            ' the dashes and prefixing 0x gives a literal that the Insert statements splice
            ' straight into their Values lists.
            Return "0x" & BitConverter.ToString(M.ToArray()).Replace("-", "")
        End Using
    End Function

    ''' <summary>Frm_ReportGH › Stampa: orders of the year by account, subtotals per account and month.</summary>
    <Fact>
    Public Sub ReportGHPrintsOrdersOfTheAccountWithSubtotals()
        ' Every test passes its whole body to Esegui as one lambda.
        Esegui(Sub()
                   Aziende()
                   ' The deletes run first so that ids 990001 and 990002 and the W9 account rows
                   ' are free for the inserts on every run.
                   Sql("Delete from DorbeVan_Net.MA_PurchaseOrd where InternalOrdNo like 'W9%'",
                       "Delete from DorbeVan_Net.MA_PurchaseOrdDetails where `OffSet` like 'W9%'",
                       "Insert into DorbeVan_Net.MA_PurchaseOrd (PurchaseOrdId, InternalOrdNo, Supplier) Values (990001, 'W9-0001', 'W9F01'), (990002, 'W9-0002', 'W9F02')",
                       "Insert into DorbeVan_Net.MA_PurchaseOrdDetails (PurchaseOrdId, Line, `OffSet`, Description, ExpectedDeliveryDate, ReferenceDocNo, TaxableAmount) Values " &
                       "(990001, 1, 'W9CONTO00001', 'Noli W9', '2019-03-10', 'OK', 1000), (990001, 2, 'W9CONTO00001', 'Noli W9', '2019-03-20', '', 250.5), (990002, 1, 'W9CONTO00001', 'Noli W9', '2019-03-15', 'OK', 400)")
                   ' The window does not build the list's query (nothing in the program shows it): its caller leaves it in QryElenco.
                   QryElenco = "Select D.OffSet, D.Description, Min(D.ExpectedDeliveryDate) as ExpectedDeliveryDate, O.InternalOrdNo, O.Supplier, C.CompanyName, " &
                       "Sum(D.TaxableAmount) as Ordinato, Sum(Case when D.ReferenceDocNo = 'OK' then D.TaxableAmount else 0 End) as Eseguito, Sum(Case when D.ReferenceDocNo = 'OK' then 0 else D.TaxableAmount End) as Delta " &
                       "from DorbeVan_Net.dbo.MA_PurchaseOrdDetails as D inner join DorbeVan_Net.dbo.MA_PurchaseOrd as O on D.PurchaseOrdId = O.PurchaseOrdId left join DorbeVan_Net.dbo.MA_CustSupp as C on O.Supplier = C.CustSupp " &
                       "where D.OffSet like 'W9%' and Year(D.ExpectedDeliveryDate) = 2019 Group By D.OffSet, D.Description, O.InternalOrdNo, O.Supplier, C.CompanyName Order By D.OffSet, O.InternalOrdNo"
                   ' The window comes from Finestre, is shown, driven through its controls and
                   ' closed, and then the PDF it leaves behind is read back.
                   Dim F = Finestre.Frm_ReportGH
                   F.Show()
                   ' The combo text joins Codice and Descrizione of the AA_Aziende row. The header
                   ' is expected to carry that row's RagSociale, W1 Costruzioni Spa.
                   F.ComboBox1.Text = "W1 - Wnove uno"
                   ' 2019 is the year of all three seeded delivery dates and the year the query
                   ' filters on, so every detail row is kept. It also appears in the title checked
                   ' below.
                   F.ComboBox2.Text = "2019"
                   F.CmdStampa.PerformClick()
                   F.Close()
                   ' StampaOrdiniGHAD saves through its own loop, not CreaPDF: the newest Temp_NNN.pdf.
                   Dim Pdf = IO.Directory.GetFiles(IO.Path.Combine(Environment.CurrentDirectory, "C:/windows/temp"), "Temp_*.pdf").OrderBy(Function(p) IO.File.GetLastWriteTime(p)).Last()
                   ' The other tests check UltimoPDF and call TestoPdf with no argument. Here the
                   ' file found by name is passed explicitly.
                   Dim T = TestoPdf(Pdf)
                   Assert.Contains("W1 Costruzioni Spa", T)
                   Assert.Contains("Lista ordini dell'anno 2019 del Conto W9CONTO00001 - Noli W9", T)
                   ' The W9F02 name reaches the report through the left join of the order's
                   ' Supplier with MA_CustSupp.
                   Assert.Contains("Wnove Impianti Spa", T)
                   ' Ordered 1.250,50 + 400, executed 1.000 + 400, to execute 250,50.
                   Assert.Contains("1.650,50", T)
                   Assert.Contains("1.400,00", T)
                   Assert.Contains("250,50", T)
               End Sub)
    End Sub

    ''' <summary>Frm_Operativo › Situazione partite opens Frm_SituazionePartite, whose Stampa lists the suppliers' items.</summary>
    <Fact>
    Public Sub SituazionePartitePrintsSuppliersWithTotals()
        Esegui(Sub()
                   Aziende()
                   ' All payment documents belong to W9 suppliers, so one delete per table clears
                   ' them. Detail rows link to their document through PymtSchedId.
                   Sql("Delete from DorbeVan_Net.MA_PyblsRcvbls where CustSupp like 'W9%'",
                       "Delete from DorbeVan_Net.MA_PyblsRcvblsDetails where CustSupp like 'W9%'",
                       "Insert into DorbeVan_Net.MA_PyblsRcvbls (PymtSchedId, CustSuppType, CustSupp, DocumentDate, Job, LogNo) Values " &
                       "(990001, 3211265, 'W9F01', '2019-02-01', 'W9JOB1', 'P-101'), (990002, 3211265, 'W9F01', '2019-03-01', 'W9JOB1', ''), (990003, 3211265, 'W9F02', '2019-04-01', 'W9JOB2', 'P-300')",
                       "Insert into DorbeVan_Net.MA_PyblsRcvblsDetails (PymtSchedId, CustSuppType, CustSupp, InstallmentType, Amount) Values " &
                       "(990001, 3211265, 'W9F01', 1, 100), (990001, 3211265, 'W9F01', 0, 200), (990002, 3211265, 'W9F01', 0, 50.25), (990003, 3211265, 'W9F02', 1, 1000)")
                   ' Paid items (InstallmentType 1) and items to pay, per document; the caller leaves the query in QryElenco.
                   QryElenco = "Select P.CustSupp, C.CompanyName, P.Job as Commessa, P.LogNo as Protocollo, P.PymtSchedId as DocNo, P.DocumentDate, " &
                       "Sum(Case when D.InstallmentType = 1 then D.Amount else 0 End) as PAGATO, Sum(Case when D.InstallmentType = 1 then 0 else D.Amount End) as DAPAGARE " &
                       "from DorbeVan_Net.dbo.MA_PyblsRcvbls as P inner join DorbeVan_Net.dbo.MA_PyblsRcvblsDetails as D on P.PymtSchedId = D.PymtSchedId left join DorbeVan_Net.dbo.MA_CustSupp as C on P.CustSupp = C.CustSupp " &
                       "where P.CustSupp like 'W9%' Group By P.CustSupp, C.CompanyName, P.Job, P.LogNo, P.PymtSchedId, P.DocumentDate Order By P.CustSupp, P.PymtSchedId"
                   ' Clearing UltimoPDF first means the NotNull check below can only pass on a PDF
                   ' written by this print.
                   UltimoPDF = Nothing
                   ' The handler is registered before Button26 is clicked, because that click
                   ' opens Frm_SituazionePartite and the handler is what fills it, prints and
                   ' closes it.
                   Rispondi("Frm_SituazionePartite", Sub(f)
                                                         Dim S = DirectCast(f, Frm_SituazionePartite)
                                                         ' W2 is chosen here, so the header is expected to
                                                         ' show W2 Immobiliare Srl, although the listed items
                                                         ' are the same W9 rows.
                                                         S.ComboBox1.Text = "W2 - Wnove due"
                                                         ' The two pickers set the period printed in the
                                                         ' title. The seeded document dates, February to
                                                         ' April 2019, fall inside it.
                                                         S.DateTimePicker1.Value = New Date(2019, 1, 1)
                                                         S.DateTimePicker2.Value = New Date(2019, 6, 30)
                                                         S.CmdStampa.PerformClick()
                                                         S.Close()
                                                     End Sub)
                   Dim O = Finestre.Frm_Operativo
                   O.Show()
                   O.Button26.PerformClick()
                   O.Close()
                   Assert.NotNull(UltimoPDF)
                   Dim T = TestoPdf()
                   Assert.Contains("W2 Immobiliare Srl", T)
                   Assert.Contains("Lista partite fornitori (IVA inclusa) dal 01/01/2019 al 30/06/2019", T)
                   Assert.Contains("Pagina 1 di 1", T)
                   ' Document 990002 is the one seeded with an empty LogNo.
                   Assert.Contains("***990002", T)
                   ' W9F01: paid 100, to pay 250,25; grand total paid 1.100, to pay 250,25.
                   Assert.Contains("250,25", T)
                   Assert.Contains("1.100,00", T)
                   ' The pattern accepts any whitespace between the label and the two totals, but
                   ' requires the paid total before the to-pay total on that line.
                   Assert.Matches("TOTALE GENERALE\s+1\.100,00\s+250,25", T)
               End Sub)
    End Sub

    ''' <summary>Frm_RichiestaFatture › Stampa: the letter on the company's paper, with the taxable amount of the rows.</summary>
    <Fact>
    Public Sub RichiestaFatturePrintsTheLetterOnTheCompanyPaper()
        Esegui(Sub()
                   Aziende()
                   ' The same image serves as the W1 letterhead and as signature 1.
                   Dim Img = Jpeg()
                   ' Only W1 gets a row in AA_Aziende_Lettere, which the combo checks below rely
                   ' on. The signature insert is guarded by not exists, so an existing Id 1 is
                   ' kept and a rerun adds no duplicate.
                   Sql("Delete from AA_Aziende_Lettere where Codice in ('W1', 'W2')",
                       "Insert into AA_Aziende_Lettere (Codice, Lettera) Values ('W1', " & Img & ")",
                       "Insert into AA_Firme (Id, Firma) Select 1, " & Img & " from DUAL where not exists (Select * from AA_Firme where Id = 1)",
                       "Delete from DorbeVan_Net.MA_PurchaseOrdDetails where `OffSet` = 'W9FATT'",
                       "Insert into DorbeVan_Net.MA_PurchaseOrdDetails (PurchaseOrdId, Line, `OffSet`, Description, Supplier, TaxableAmount) Values (990010, 1, 'W9FATT', 'Lavori W9', 'W9F02', 1200), (990010, 2, 'W9FATT', 'Lavori W9', 'W9F02', 34.56)")
                   ' The two W9FATT rows group into one line, 1200 + 34.56 = 1234.56, which the
                   ' letter is expected to print as 1.234,56.=. The tax codes and bank details are
                   ' constants of the query.
                   QryElenco = "Select Sum(D.TaxableAmount) as TaxableAmount, C.CompanyName, C.Address, C.City, '01234567890' as TaxIdNumber, 'WNVFSC' as FiscalCode, D.Description, " &
                       "'BB30' as Payment, 'Bonifico 30 gg' as PaymentDescription, 'Banca W9' as DescrBanca, 'IT00W9' as IBAN " &
                       "from DorbeVan_Net.dbo.MA_PurchaseOrdDetails as D left join DorbeVan_Net.dbo.MA_CustSupp as C on D.Supplier = C.CustSupp where D.OffSet = 'W9FATT' Group By C.CompanyName, C.Address, C.City, D.Description"
                   Dim F = Finestre.Frm_RichiestaFatture
                   F.Show()
                   ' The combo is read right after Show, so it must already be filled by then.
                   Assert.Contains("W1 - Wnove uno", F.ComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                   ' Only companies with paper are offered.
                   Assert.DoesNotContain("W2 - Wnove due", F.ComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                   F.ComboBox1.Text = "W1 - Wnove uno"
                   ' Cleared so that the NotNull check proves this Stampa produced the PDF.
                   UltimoPDF = Nothing
                   F.CmdStampa.PerformClick()
                   F.Close()
                   Assert.NotNull(UltimoPDF)
                   Dim T = TestoPdf()
                   ' CartaAzienda must name the company chosen in the combo, W1, the one whose
                   ' paper was seeded.
                   Assert.Equal("W1", CartaAzienda)
                   Assert.Contains("Wnove Impianti Spa", T)
                   ' The W9F02 Address and City are expected joined by a dash.
                   Assert.Contains("Via Po 2 - Torino", T)
                   Assert.Contains("1.234,56.=", T)
                   Assert.Contains("IBAN: IT00W9", T)
               End Sub)
    End Sub

    ''' <summary>Frm_Menu_SZ › Dati di base opens Frm_Progetti_SZ, whose Stampa scheda prints its fields and grids.</summary>
    <Fact>
    Public Sub ProgettiSZPrintsTheProjectSheet()
        Esegui(Sub()
                   Finestre.Frm_Menu_SZ.Show()
                   ' After Button14, the test expects the menu to have left Frm_Progetti_SZ
                   ' visible in Finestre.
                   Finestre.Frm_Menu_SZ.Button14.PerformClick()
                   Dim F = Finestre.Frm_Progetti_SZ
                   Assert.True(F.Visible)
                   F.ComboBox1.Text = "W9JOB1 -- Residenza Wnove"
                   F.TextBox1.Text = "Committente W9"
                   F.TextBox10.Text = "500"
                   ' Three rows are set up: row 0 is left unfilled, and rows 1 and 2 carry the
                   ' data.
                   F.Grd1.RowCount = 3
                   For Each R In {1, 2}
                       For C = 0 To 6
                           ' Columns 0 to 2 get the row label and columns 3 to 6 get 1. Column 7
                           ' is set separately below.
                           F.Grd1.Cell(R, C).Text = If(C < 3, "W9R" & R, "1")
                       Next
                   Next
                   ' Column 7 is the only column whose values differ between the rows, and the
                   ' 1.545 expected below is their sum.
                   F.Grd1.Cell(1, 7).Text = "1200"
                   F.Grd1.Cell(2, 7).Text = "345"
                   UltimoPDF = Nothing
                   F.CmdStampaScheda.PerformClick()
                   F.Close()
                   Finestre.Frm_Menu_SZ.Close()
                   Assert.NotNull(UltimoPDF)
                   Dim T = TestoPdf()
                   Assert.Contains("W9JOB1 -- Residenza Wnove", T)
                   Assert.Contains("Committente W9", T)
                   ' The revenue total: 1.200 + 345.
                   Assert.Contains("1.545", T)
               End Sub)
    End Sub

    ''' <summary>Stampa scheda with the own-means coverage box empty and more revenue rows than one A4 page holds.</summary>
    <Fact>
    Public Sub ProgettiSZPrintsLongGridsOnFurtherPages()
        Esegui(Sub()
                   Finestre.Frm_Menu_SZ.Show()
                   Finestre.Frm_Menu_SZ.Button14.PerformClick()
                   Dim F = Finestre.Frm_Progetti_SZ
                   ' An empty coverage box is one of the two cases this test covers.
                   F.TextBox10.Text = ""
                   ' 81 rows leave 80 data rows after row 0, enough to run past the first page.
                   F.Grd1.RowCount = 81
                   For R = 1 To 80
                       For C = 0 To 7
                           ' Here the loop also fills column 7, so every row holds 11 there.
                           F.Grd1.Cell(R, C).Text = If(C < 3, "W9R" & R, "11")
                       Next
                   Next
                   ' Cleared so that TestoPdf reads the sheet printed by this click.
                   UltimoPDF = Nothing
                   F.CmdStampaScheda.PerformClick()
                   F.Close()
                   Finestre.Frm_Menu_SZ.Close()
                   Dim T = TestoPdf()
                   ' The last row and the revenue total (80 x 11) go on the second page.
                   Assert.Contains("W9R80", T)
                   ' 880 is the column 7 total, 80 rows of 11, expected after the last row.
                   Assert.Contains("880", T)
               End Sub)
    End Sub

    ''' <summary>FrmMDI › Cash flow allows one open window: closing it clears the flag, so the menu opens it again.</summary>
    <Fact>
    Public Sub CashFlowClosedCanBeOpenedAgainFromTheMenu()
        Esegui(Sub()
                   Aziende()
                   ' The flag is cleared first, so a value left by an earlier test cannot stop the
                   ' menu from opening the window.
                   frm_CashFlow_attivo = False
                   ' The Aziende rows are seeded before the MDI starts, because the cash flow
                   ' combo is expected to list W1.
                   Dim Mdi = AvviaMdi("W9ADMIN")
                   Try
                       Mdi.ToolStripMenuItem4.PerformClick()
                       Assert.True(Finestre.FrmCashFlow.Visible)
                       Assert.Contains("W1 - Wnove uno", Finestre.FrmCashFlow.ComboBox1.Items.Cast(Of Object).Select(Function(o) o.ToString()))
                       Finestre.FrmCashFlow.Close()
                       ' Closing the window is what must clear the flag. The second click then
                       ' shows that the menu opens the window again.
                       Assert.False(frm_CashFlow_attivo)
                       Mdi.ToolStripMenuItem4.PerformClick()
                       Assert.True(Finestre.FrmCashFlow.Visible)
                       Finestre.FrmCashFlow.Close()
                   Finally
                       ' Finally closes the MDI window even when an assertion fails, so it does
                       ' not outlive the test.
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

End Class
