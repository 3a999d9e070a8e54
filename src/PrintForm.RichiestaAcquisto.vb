' Draws the printed purchase request, one page per PrintPage event, from the open recordset RS
' whose rows are the request's lines. The first page carries the job header, the job-wide and
' cost-center budget figures queried on the spot, the authorization reference, the supplier and
' the payment terms. Each page then lists lines until it fills, and the page where RS runs out
' adds the request total and checks the linked supplier quotation against orders already issued on
' it. Form fields carry state between events: PrimaRigaOrdine limits the header block to the first
' page, GiaAutorizzato and TotOrdine(1) track the switch from pending to already approved lines,
' BudgetResiduo and FuoriBudget carry the cost-center residual to the total, and _currentPage and
' NPagina count pages. The print settings' FromPage and ToPage decide which pages are kept and
' when printing stops, and RS is closed once it is exhausted or the last requested page is drawn.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports ADODB
Imports MstGrid.Modules
Imports QRCoder
Imports System.Drawing.Text
Imports ChilkatPdf
Imports Chilkat
Imports System.Data.SqlClient


Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders one page per call. The Do loop only repeats to draw and throw away pages that come
    ''' before FromPage, so RS must already sit on the first unprinted line when the event fires.
    ''' </summary>
    Private Sub StampaRichiestaAcquisto(ByVal e As PrintPageEventArgs)
        'qui stampo le richieste di acquisto
        Do
            ' Counts every page drawn, discarded ones included, so it can be compared directly
            ' with FromPage and ToPage below.
            _currentPage += 1

            Dim topMargin As Single = 0
            Dim bottomMargin As Single = 0
            Dim leftmargin As Single = 0
            Dim rightmargin As Single = 0
            Dim pagarea As Single = 0

            Dim margins As MarginInfo
            ' The device context is borrowed only to read the margin offsets. It is released in
            ' Finally because e.Graphics cannot be drawn on while the handle is held.
            Dim hDC As IntPtr = e.Graphics.GetHdc

            Try
                margins = New MarginInfo(hDC.ToInt32)
            Finally
                e.Graphics.ReleaseHdc(hDC)

            End Try

            ' From here on one unit is a hundredth of an inch, so the 760-wide bars are 7.6
            ' inches. Fonts built with GraphicsUnit.World use the same units, so size 18 gives a
            ' 0.18-inch em.
            e.Graphics.PageUnit = GraphicsUnit.Inch
            e.Graphics.PageScale = 0.01
            ' Moves the origin back by the MarginInfo offsets. The translation is undone before
            ' the loop repeats, so the offsets do not pile up from one pass to the next.
            e.Graphics.TranslateTransform(-margins.Left, -margins.Top)

            Dim fBrush As Brush = Brushes.LightGray
            Dim dPen As Pen = New Pen(Brushes.Black, 1)
            dPen.DashStyle = Drawing2D.DashStyle.Dot
            Dim uBrush As Brush = Brushes.Black
            Dim rsTemp As Recordset
            rsTemp = New Recordset
            Dim TBDocumentId As Long

            leftmargin = e.MarginBounds.Left
            rightmargin = e.MarginBounds.Right
            topMargin = e.MarginBounds.Top - margins.Top
            bottomMargin = e.MarginBounds.Bottom

            pagarea = bottomMargin - topMargin
            pageWidth = rightmargin - leftmargin

            Dim hHeight, bHeight As Single

            hHeight = _headerFont.GetHeight(e.Graphics)
            bHeight = _bodyFont.GetHeight(e.Graphics)
            Dim HeaderRect As RectangleF = New RectangleF(leftmargin, topMargin, pageWidth, hHeight)

            Dim PageBodyRect As RectangleF = New RectangleF(leftmargin, HeaderRect.Bottom, pageWidth, (pagarea - HeaderRect.Height - bHeight))

            Dim FooterRect As RectangleF = New RectangleF(leftmargin, PageBodyRect.Bottom, pageWidth, bHeight * 2)

            Dim Perc_Spese As Double
            If Frm_Operativo.TextBox1.Text.Contains(",") Then
                Perc_Spese = CDbl(Frm_Operativo.TextBox1.Text) / 100
            Else
                Perc_Spese = Val(Frm_Operativo.TextBox1.Text) / 100
            End If

            ' Thin light-gray rule across the top, drawn before the logo so the image covers its
            ' left part.
            e.Graphics.FillRectangle(LightGrayBrush, 50, 40, 760, 2)

            ' The logo depends on which database NDataBase names. Both images go in the same 150
            ' by 80 box.
            If NDataBase = "Briririo_Net" Then
                e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
            Else
                e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
            End If

            _Font = New Font("Arial", 18, FontStyle.Italic Or FontStyle.Bold, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString("RICHIESTA DI ACQUISTO", _Font)
            ' Right-aligns the title so that its right edge falls at 780. For example, a title 300
            ' wide gives CurrentX 480 and a gray box from 460 to 800.
            CurrentX = 830 - TextMeasurement.Width - 50
            Dim LarghezzaTesto As Integer = CInt(TextMeasurement.Width)
            Dim PosizioneXRettangolo As Integer = CInt(CurrentX - 20)

            e.Graphics.DrawRectangle(Pens.Gray, PosizioneXRettangolo, 55, CInt(TextMeasurement.Width) + 40, 80)

            ' Two black bars, one under the box and one on its right side, offset from its edges
            ' by 10 and 6, which give the box its shadow.
            e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + 10, 55 + 82, LarghezzaTesto + 35, 4)
            e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + LarghezzaTesto + 42, 55 + 6, 4, 80)

            'GENERO QR CODE
            Dim RdAInterna As String = CStr(RS.Fields("InternalOrdNo").Value)
            Dim Testo As String
            Dim QR_Text As String
            ' The encoded text is a prefix plus the internal request number and a trailing dash.
            ' For example, InternalOrdNo 123 gives "OL-AUT-123-", or "IE-AUT-123-" when
            ' RadioButton2 on Frm_Autorizzazioni is checked.
            Testo = "OL-AUT-" & RdAInterna & "-"
            If Frm_Autorizzazioni.RadioButton2.Checked Then
                Testo = "IE-AUT-" & RdAInterna & "-"
            End If
            QR_Text = Testo

            Dim QrGenerator As QRCodeGenerator = New QRCodeGenerator()
            ' Error-correction level Q. GetGraphic(6) renders 6 pixels per module, and the bitmap
            ' is kept in PicQRCode.Image before being scaled into a 70 by 70 square beside the
            ' logo.
            Dim QRCodeSample As QRCodeData = QrGenerator.CreateQrCode(QR_Text, QRCodeGenerator.ECCLevel.Q)
            Dim QrCodeGrafico As QRCode = New QRCode(QRCodeSample)
            PicQRCode.Image = QrCodeGrafico.GetGraphic(6)
            e.Graphics.DrawImage(PicQRCode.Image, 250, 80, 70, 70)

            e.Graphics.DrawString("RICHIESTA DI ACQUISTO", _Font, Brushes.DarkBlue, CSng(CurrentX), CSng(0 + 55 + 5))
            e.Graphics.DrawLine(Pens.LightGray, (CInt(CurrentX)) - 3, 80, (CInt(CurrentX)) + LarghezzaTesto + 6, 80)
            e.Graphics.DrawLine(Pens.LightGray, (CInt(CurrentX)) - 3, 81, (CInt(CurrentX)) + LarghezzaTesto + 6, 81)

            _Font = New Font("Arial", 14, FontStyle.Italic Or FontStyle.Bold, GraphicsUnit.World)
            CurrentY = 60 + TextMeasurement.Height + 10
            ' The four cells split the title width into sixths. With a title 300 wide, "N°" is at
            ' CurrentX-7 and 50 wide, the number at +40 and 100 wide, "DEL" at +140 and 55 wide,
            ' and the date at +195 and 110 wide.
            StampaIntestazione(e, CInt(CurrentX - 7), CInt(LarghezzaTesto / 6), _Font, Brushes.DarkBlue, "S", "  N°", CLng(CurrentY), False, Nothing, False)
            StampaIntestazione(e, CInt(CurrentX + (LarghezzaTesto / 6) - 10), CInt(LarghezzaTesto / 3), _Font, Brushes.DarkBlue, "C", CStr(RS.Fields("InternalOrdNo").Value), CLng(CurrentY), True, Nothing, False)
            StampaIntestazione(e, CInt(CurrentX + (LarghezzaTesto / 2) - 10), CInt((LarghezzaTesto / 6) + 5), _Font, Brushes.DarkBlue, "C", "DEL", CLng(CurrentY), False, Nothing, False)
            StampaIntestazione(e, CInt(CurrentX + ((LarghezzaTesto / 6) * 4) - 5), CInt((LarghezzaTesto / 3) + 10), _Font, Brushes.DarkBlue, "C", Format(RS.Fields("OrderDate").Value, "dd-MMM-yy"), CLng(CurrentY), True, Nothing, False)

            ' TextMeasurement still holds the size-18 title, not the size-14 font. A title 20 high
            ' puts CurrentY at 90 and then at 148, which becomes the top of the body on every
            ' page.
            CurrentY = CurrentY + TextMeasurement.Height + 38
            Dim Riga As Integer
            Riga = CurrentY

            e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

            Dim JobCode As String
            Dim sSql1 As String
            ' Job header, budget table, authorization and supplier blocks appear only while
            ' PrimaRigaOrdine is True. It is cleared at the end of the block, so later pages start
            ' their lines right under the title.
            If PrimaRigaOrdine = True Then
                e.Graphics.DrawRectangle(Pens.Black, 50, Riga + 8, 760, 40)
                _Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)
                ' Single quotes are doubled only in the copy used inside SQL literals. The printed
                ' caption uses the raw Job value.
                JobCode = Replace(CStr(RS.Fields("Job").Value), "'", "''")
                e.Graphics.DrawString("Commessa                " & RS.Fields("Job").Value & "     " & RS.Fields("JobDescription").Value, _Font, Brushes.Black, 60, CSng(Riga + 20))
                _Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.World)
                'stampo la situazione dell'Ordine
                StampaIntestazione(e, 50, 150, _Font, Brushes.DarkBlue, "C", "SITUAZIONE ALLA DATA", CLng(Riga + 55), True, Nothing, False)
                ' Date and time are taken from the clock at printing, so the "situation" reflects
                ' the moment the page is drawn.
                StampaIntestazione(e, 200, 100, _Font, Brushes.DarkBlue, "C", Format(Now, "dd-MMM-yyyy"), CLng(Riga + 55), True, Nothing, False)
                StampaIntestazione(e, 300, 100, _Font, Brushes.DarkBlue, "C", Format(Now, "HH:mm:ss"), CLng(Riga + 55), True, Nothing, False)
                ' This box encloses the two heading rows of the budget table. Its top again uses
                ' the title measurement kept in TextMeasurement.
                e.Graphics.DrawRectangle(Pens.Gray, 50, (Riga + 55) + TextMeasurement.Height + 2, 760, 45)

                CurrentY += 55 + TextMeasurement.Height + 5

                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
                ' Eleven widths for the budget table. The Stampa calls that follow pass column
                ' indexes 1 to 11.
                LCol(1) = 60
                LCol(2) = 70
                LCol(3) = 120
                LCol(4) = 65
                LCol(5) = 60
                LCol(6) = 65
                LCol(7) = 60
                LCol(8) = 65
                LCol(9) = 60
                LCol(10) = 65
                LCol(11) = 60

                Riga = CInt(CurrentY + 4)
                StampaIntestazione(e, 50, 250, _Font, Brushes.DarkBlue, "C", "Descrizioni", Riga, False, Nothing, False)
                ' Four group captions, each 120 wide and 125 apart, over the column pairs 4-5,
                ' 6-7, 8-9 and 10-11 whose sub-captions follow.
                StampaIntestazione(e, 305, 120, _Font, Brushes.DarkBlue, "C", "BUDGET", Riga, True, Color.FromArgb(240, 240, 240), False)
                StampaIntestazione(e, 430, 120, _Font, Brushes.DarkBlue, "C", "AUTORIZZAZIONI", Riga, True, Color.FromArgb(240, 240, 240), False)
                StampaIntestazione(e, 555, 120, _Font, Brushes.DarkBlue, "C", "ORDINATO", Riga, True, Color.FromArgb(240, 240, 240), False)
                StampaIntestazione(e, 680, 120, _Font, Brushes.DarkBlue, "C", "ESEGUITO", Riga, True, Color.FromArgb(240, 240, 240), False)

                Riga = CInt(CurrentY + 20)
                Stampa(e, 4, 5, _Font, Brushes.DarkBlue, "C", "Iniziale", Riga, True, Nothing, False)
                Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", "Attuale", Riga, True, Nothing, False)
                Stampa(e, 6, 5, _Font, Brushes.DarkBlue, "C", "Autorizzato", Riga, True, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", "Da autorizz.", Riga, True, Nothing, False)
                Stampa(e, 8, 5, _Font, Brushes.DarkBlue, "C", "Ordinato", Riga, True, Nothing, False)
                Stampa(e, 9, 0, _Font, Brushes.DarkBlue, "C", "Da ordinare", Riga, True, Nothing, False)
                Stampa(e, 10, 5, _Font, Brushes.DarkBlue, "C", "Eseguito", Riga, True, Nothing, False)
                Stampa(e, 11, 0, _Font, Brushes.DarkBlue, "C", "Da Eseg.", Riga, True, Nothing, False)

                ' Builds one row of five totals. Each UNION ALL branch yields a single summed
                ' amount tagged in Tipo, and the outer SUM(CASE) turns those tagged rows into the
                ' columns BudgetIniziale, Budget, Autorizzazioni, Contratti and SAL.
                sSql1 = "Select SUM(CASE  WHEN Tipo = 'BUDGETINIZIO' THEN ISNULL(Importo,0) Else 0 End) as BudgetIniziale, SUM(CASE  WHEN Tipo = 'BUDGET' THEN ISNULL(Importo,0) Else 0 End) as Budget, "
                sSql1 = sSql1 & "SUM(CASE Tipo WHEN 'AUTORIZZATO' THEN Importo Else 0 End) as Autorizzazioni, SUM(CASE Tipo WHEN 'CONTRATTI' THEN Importo Else 0 End) as Contratti, SUM(CASE Tipo WHEN 'SAL' THEN Importo Else 0 End) as SAL "
                sSql1 = sSql1 & "FROM( "
                ' This is the only source without the NDataBase prefix. Its name is built from
                ' SuffissoTabelle and it is read from the connection's own database.
                sSql1 = sSql1 & "Select ISNULL(Sum(Importo), 0) As Importo, 'BUDGETINIZIO' AS Tipo FROM CC_BudgetStorico_" & SuffissoTabelle & " WHERE CC_BudgetStorico_" & SuffissoTabelle & ".Commessa = '" & JobCode & "' "
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'CONTRATTI' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseOrd Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails "
                sSql1 = sSql1 & "ON " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId WHERE " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job = '" & JobCode & "' "
                ' Left(CostCenter, 3) < '700' is a string comparison. Centers starting "699" are
                ' summed, while those starting "700" or "710" are left out of the job-wide
                ' figures.
                sSql1 = sSql1 & "And ReferenceDocNo = 'OK' and Left(" & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, 3) < '700' "
                ' Only rows with this fixed CodeType feed the value tagged BUDGET.
                sSql1 = sSql1 & "UNION ALL Select ISNULL(Sum(Amount),0) As Importo, 'BUDGET' as Tipo FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail WHERE CodeType = 7995392 And Job = '" & JobCode & "' "
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'AUTORIZZATO' as Tipo from " & NDataBase & ".dbo.MA_SuppQuotas Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail ON "
                sSql1 = sSql1 & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job ='" & JobCode & "' and ReferenceDocNo = 'OK' "
                sSql1 = sSql1 & "And Left(" & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter, 3) < '700' "
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'SAL' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail Left Join " & NDataBase & ".dbo.MA_PurchaseDoc "
                sSql1 = sSql1 & "ON " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId WHERE " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & JobCode & "' And BillOfLadingId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 "
                sSql1 = sSql1 & "And PymtSchedId = 0 And Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, 3) < '700' "
                sSql1 = sSql1 & ") As TblPivot "

                ' The outer query has aggregates and no GROUP BY, so it returns exactly one row
                ' and no EOF check is made before reading its fields.
                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                Riga = CInt(CurrentY + 50)
                Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", "GRUPPO", Riga, True, Nothing, False)
                Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "S", "CV_B", Riga, False, Nothing, False)
                Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", "COSTI VARIABILI", Riga, False, Nothing, False)
                ' The figures alternate between an amount and a remainder. For example, Budget
                ' 10,000, Autorizzazioni 12,000, Contratti 9,000 and SAL 4,000 print "Da
                ' autorizz." -2,000, "Da ordinare" 3,000 and "Da Eseg." 6,000.
                Stampa(e, 4, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("BudgetIniziale").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value, "#,##0"), Riga, True, Nothing, False)
                Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Autorizzazioni").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value - rsTemp.Fields("Autorizzazioni").Value, "#,##0"), Riga, True, Nothing, False)
                If rsTemp.Fields("Budget").Value - rsTemp.Fields("Autorizzazioni").Value < 0 Then
                    ' A negative "Da autorizz." also gets the warning icon at x 551, next to
                    ' column 7.
                    e.Graphics.DrawImage(PictureBox7.Image, 551, Riga - 1, 12, 12)
                End If
                Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Contratti").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 9, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Autorizzazioni").Value - rsTemp.Fields("Contratti").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("SAL").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value - rsTemp.Fields("SAL").Value, "#,##0"), Riga, False, Nothing, False)
                rsTemp.Close()

                ' The second query has the same shape, restricted to this request's cost center
                ' and without the '700' prefix filter. It fills the CDC row under the job-wide
                ' GRUPPO row.
                Dim CostCenterSql As String = Replace(RS.Fields("CostCenter").Value & "", "'", "''")
                sSql1 = "Select SUM(CASE  WHEN Tipo = 'BUDGETINIZIO' THEN ISNULL(Importo,0) Else 0 End) as BudgetIniziale, SUM(CASE  WHEN Tipo = 'BUDGET' THEN ISNULL(Importo,0) Else 0 End) as Budget, "
                sSql1 = sSql1 & "SUM(CASE Tipo WHEN 'AUTORIZZATO' THEN Importo Else 0 End) as Autorizzazioni, SUM(CASE Tipo WHEN 'CONTRATTI' THEN Importo Else 0 End) as Contratti, SUM(CASE Tipo WHEN 'SAL' THEN Importo Else 0 End) as SAL "
                sSql1 = sSql1 & "FROM( "
                sSql1 = sSql1 & "Select ISNULL(Sum(Importo), 0) As Importo, 'BUDGETINIZIO' AS Tipo FROM CC_BudgetStorico_" & SuffissoTabelle & " WHERE CC_BudgetStorico_" & SuffissoTabelle & ".Commessa = '" & JobCode & "' And CC_BudgetStorico_" & SuffissoTabelle & ".CentroDiCosto = '" & CostCenterSql & "'"
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'CONTRATTI' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseOrd Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails "
                sSql1 = sSql1 & "ON " & NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId WHERE " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job = '" & JobCode & "' "
                sSql1 = sSql1 & "And ReferenceDocNo = 'OK' And " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter = '" & CostCenterSql & "' "
                sSql1 = sSql1 & "UNION ALL Select ISNULL(Sum(Amount),0) As Importo, 'BUDGET' as Tipo FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail WHERE CodeType = 7995392 And Job = '" & JobCode & "' And " & NDataBase & ".dbo.MA_CostAccEntriesDetail.CostCenter = '" & CostCenterSql & "'"
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'AUTORIZZATO' as Tipo from " & NDataBase & ".dbo.MA_SuppQuotas Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail ON "
                sSql1 = sSql1 & NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job ='" & JobCode & "' and ReferenceDocNo = 'OK' "
                sSql1 = sSql1 & "And " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter = '" & CostCenterSql & "' "
                sSql1 = sSql1 & "UNION ALL Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'SAL' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail Left Join " & NDataBase & ".dbo.MA_PurchaseDoc "
                sSql1 = sSql1 & "ON " & NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId WHERE " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & JobCode & "' And BillOfLadingId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 "
                sSql1 = sSql1 & "And PymtSchedId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter = '" & CostCenterSql & "') as TblPivot "

                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                Dim WMTipo As String
                Dim WMDescrizione As String
                WMTipo = RS.Fields("CostCenter").Value & ""
                WMDescrizione = RS.Fields("CCDescription").Value & ""
                Riga = Riga + 18
                e.Graphics.DrawLine(Pens.DarkBlue, 50, Riga, 810, Riga)
                Riga = Riga + 7
                ' The CDC row goes 25 units under the GRUPPO row, with a dark-blue rule between
                ' them. Its values come from the cost-center recordset just opened.
                Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", "CDC:", Riga, True, Nothing, False)
                Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "S", RS.Fields("CostCenter").Value & "", Riga, False, Nothing, False)
                Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", RS.Fields("CCDescription").Value & "", Riga, False, Nothing, False)

                Stampa(e, 4, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("BudgetIniziale").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value, "#,##0"), Riga, True, Nothing, False)
                Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Autorizzazioni").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value - rsTemp.Fields("Autorizzazioni").Value, "#,##0"), Riga, True, Nothing, False)
                If rsTemp.Fields("Budget").Value - rsTemp.Fields("Autorizzazioni").Value < 0 Then
                    e.Graphics.DrawImage(PictureBox7.Image, 551, Riga - 1, 12, 12)
                End If
                Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Contratti").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 9, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Autorizzazioni").Value - rsTemp.Fields("Contratti").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(rsTemp.Fields("SAL").Value, "#,##0"), Riga, False, Nothing, False)
                Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(rsTemp.Fields("Budget").Value - rsTemp.Fields("SAL").Value, "#,##0"), Riga, False, Nothing, False)

                ' Keeps the cost-center budget minus its authorizations for the line loop, which
                ' subtracts the pending request total from it. The warning text is stored without
                ' its amount, which is appended when it is printed.
                BudgetResiduo = rsTemp.Fields("Budget").Value - rsTemp.Fields("Autorizzazioni").Value
                FuoriBudget = "ATTENZIONE IL CENTRO DI COSTO " & RS.Fields("CostCenter").Value & " - " & RS.Fields("CCDescription").Value & " E' FUORI BUDGET DI € "

                rsTemp.Close()

                Riga = Riga + 20
                e.Graphics.DrawLine(Pens.LightGray, 50, Riga, 810, Riga)
                Riga = Riga + 5
                e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

                Riga = Riga + 10
                ' Nine widths for the authorization row. Captions go in columns 1, 2, 4 and 6, and
                ' values go in columns 3, 5 and 7.
                LCol(1) = 100
                LCol(2) = 30
                LCol(3) = 70
                LCol(4) = 30
                LCol(5) = 70
                LCol(6) = 30
                LCol(7) = 70
                LCol(8) = 20
                LCol(9) = 300

                'QUI DEVO STAMPARE I NUMERI DELLA AUTORIZZAZIONE
                Dim NrAutorizzazione As String
                Dim DataAutorizzazione As String   'qui c'è la data
                Dim TotAutorizzato As Double
                TotAutorizzato = 0

                ' A null QuotationNo means the request has no authorization. Otherwise a null
                ' Autorizzato still prints as 0.00 because TotAutorizzato starts at zero.
                If Not IsDBNull(RS.Fields("QuotationNo").Value) Then
                    NrAutorizzazione = RS.Fields("QuotationNo").Value
                    DataAutorizzazione = RS.Fields("QuotationDate").Value
                    If Not IsDBNull(RS.Fields("Autorizzato").Value) Then
                        TotAutorizzato = CDbl(RS.Fields("Autorizzato").Value)
                    End If

                    Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", NrAutorizzazione, Riga, True, Nothing, False)
                    Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", DataAutorizzazione, Riga, True, Nothing, False)
                    Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", Format(TotAutorizzato, "#,##0.00"), Riga, True, Nothing, False)
                Else
                    ' With no authorization the value cells are left blank, the amount is the
                    ' literal "0,00", and the icon plus the red notice are drawn in column 9.
                    Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", "", Riga, True, Nothing, False)
                    Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", "", Riga, True, Nothing, False)
                    Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", "0,00", Riga, True, Nothing, False)
                    e.Graphics.DrawImage(PictureBox7.Image, 455, Riga - 1, 12, 12)
                    Stampa(e, 9, 0, _Font, Brushes.Red, "C", "ATTENZIONE!!! LA RDA E' SENZA AUTORIZZAZIONE", Riga, False, Nothing, False)
                End If

                ' Captions are drawn after the values but on the same Riga, filling the columns in
                ' between.
                Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "C", "Autorizzazione", Riga, True, Nothing, False)
                Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "C", "Nr°", Riga, False, Nothing, False)
                Stampa(e, 4, 0, _Font, Brushes.DarkBlue, "C", "del", Riga, False, Nothing, False)
                Stampa(e, 6, 0, _Font, Brushes.DarkBlue, "C", "di €", Riga, False, Nothing, False)

                Riga = Riga + 20
                e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

                Riga = Riga + 10

                _Font = New Font("Arial", 12, FontStyle.Italic Or FontStyle.Bold, GraphicsUnit.World)
                TextMeasurement = e.Graphics.MeasureString("DESCRIZIONE", _Font)
                LarghezzaTesto = CInt(TextMeasurement.Width)
                ' Centers "DESCRIZIONE" on x 455. The gray box reaches 100 units past the text on
                ' each side, with the same shadow bars as the title.
                CurrentX = 455 - (CInt(LarghezzaTesto) / 2)
                PosizioneXRettangolo = CInt(CurrentX - 100)
                e.Graphics.DrawRectangle(Pens.Gray, PosizioneXRettangolo, Riga, CInt(LarghezzaTesto) + 200, 25)
                e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + 10, Riga + 27, LarghezzaTesto + 195, 4)
                e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + LarghezzaTesto + 202, Riga + 4, 4, 27)
                e.Graphics.DrawString("DESCRIZIONE", _Font, Brushes.DarkBlue, CSng(CurrentX), CSng(Riga + 5))
                Riga = Riga + 40

                e.Graphics.DrawLine(Pens.LightGray, 50, Riga, 810, Riga)
                Riga = Riga + 10

                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
                StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "FORNITORE", Riga, True, Nothing, False)
                StampaIntestazione(e, 180, 80, _Font, Brushes.Black, "C", RS.Fields("Supplier").Value, Riga, True, Nothing, False)
                ' Line feeds in CompanyName become dashes so the name stays on one printed line.
                e.Graphics.DrawString(Replace(RS.Fields("CompanyName").Value, vbLf, "-"), _Font, Brushes.Black, 270, CSng(Riga))

                Riga = Riga + 20
                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
                StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "CondPagamento", Riga, True, Nothing, False)
                ' The payment terms are drawn only when PaymentDescription is not null, so a
                ' missing value leaves the caption alone.
                If Not IsDBNull(RS.Fields("PaymentDescription").Value) Then
                    e.Graphics.DrawString(RS.Fields("PaymentDescription").Value, _Font, Brushes.Black, 190, CSng(Riga))
                End If

                Riga = Riga + 25
                e.Graphics.DrawLine(Pens.LightGray, 50, Riga, 810, Riga)
                PrimaRigaOrdine = False
            End If

            ' Widths for the line table on every page. The first five add up to 660, and 50 + 660
            ' = 710 is where the IMPORTO caption below is drawn.
            LCol(1) = 310
            LCol(2) = 347
            LCol(3) = 1
            LCol(4) = 1
            LCol(5) = 1
            LCol(6) = 90

            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            Riga = Riga + 20
            StampaIntestazione(e, 50, 180, _Font, Brushes.DarkBlue, "C", "FORNITURA/PRESTAZIONE", Riga, True, Nothing, False)
            StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", "IMPORTO", Riga, True, Color.FromArgb(240, 240, 240), False)

            ' GiaAutorizzato is 0 until the first approved line is met, 1 for the single step that
            ' prints the approved-lines caption, and 2 afterwards. A value left from a previous
            ' page is forced to 2, so that caption is not repeated.
            If GiaAutorizzato = 0 Then
            Else
                GiaAutorizzato = 2
            End If
            Do Until RS.EOF

                ' Closes the pending part at the first line whose ReferenceDocNo is "OK". The
                ' subtotal therefore covers only pending lines if RS lists them before the
                ' approved ones.
                If RS.Fields("ReferenceDocNo").Value = "OK" And GiaAutorizzato = 0 Then
                    GiaAutorizzato = 1

                    Riga = Riga + 25
                    e.Graphics.DrawString("Totale Richiesta di Acquisto", _Font, Brushes.DarkBlue, 565, CSng(Riga))
                    StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0"), Riga, True, Color.LightYellow, False)

                    ' Worked case: a residual of 5,000 and pending lines totalling 7,500 leave
                    ' -2,500, so the red line reads the FuoriBudget text followed by 2,500.
                    BudgetResiduo -= TotOrdine(1)

                    If BudgetResiduo < 0 Then
                        Riga = Riga + 25
                        e.Graphics.DrawLine(Pens.LightGray, 50, Riga, 810, Riga)
                        Riga = Riga + 10
                        e.Graphics.DrawString(FuoriBudget & Format(-BudgetResiduo, "#,##0"), _Font, Brushes.Red, 50, CSng(Riga))
                    End If

                    ' From here TotOrdine(1) sums only approved lines, and that is what the final
                    ' total prints when an approved line exists. It is zeroed only here, so it
                    ' must be zero when the first page starts.
                    TotOrdine(1) = 0
                End If

                If GiaAutorizzato = 1 Then
                    Riga = Riga + 20
                    StampaIntestazione(e, 50, 240, _Font, Brushes.DarkBlue, "C", "FORNITURA/PRESTAZIONE GIA' APPROVATA", Riga, True, Nothing, False)
                    StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", "IMPORTO", Riga, True, Color.FromArgb(240, 240, 240), False)
                    GiaAutorizzato = 2
                End If

                ' Holds the order id of the last line read. The summary queries after the loop use
                ' it to find the linked quotation.
                TBDocumentId = RS.Fields("PurchaseOrdId").Value

                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

                ' Row pitch is the height of "X" in the 10-unit font plus 5.
                TextMeasurement = e.Graphics.MeasureString("X", _Font)
                Riga = CInt(Riga + (TextMeasurement.Height + 5))

                Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", RS.Fields("ITEMDescription").Value, Riga, False, Nothing, False)
                Stampa(e, 6, 0, _Font, Brushes.Black, "D", Format(RS.Fields("TaxableAmount").Value, "#,##0.00"), Riga, True, Nothing, False)

                ' The amount is added before MoveNext, so the line just drawn is always counted in
                ' the running total.
                TotOrdine(1) += RS.Fields("TaxableAmount").Value
                RS.MoveNext()

                ' The check runs after a line is drawn, so a line may start just past 780. The
                ' rest moves to the next page, and the summary block is drawn only once RS is
                ' exhausted.
                If Riga > 780 Then
                    Exit Do
                End If

            Loop

            ' Summary for the last page only: the closing total, then the quotation check.
            If RS.EOF Then
                Riga = Riga + 25
                e.Graphics.DrawLine(Pens.LightGray, 50, Riga, 810, Riga)
                Riga = Riga + 15
                e.Graphics.DrawString("Totale Richiesta di Acquisto", _Font, Brushes.DarkBlue, 565, CSng(Riga))
                ' The closing total uses two decimals, while the pending subtotal above is rounded
                ' to whole units.
                StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0.00"), Riga, True, Color.LightYellow, True)

                Riga = Riga + 30
                e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

                Riga = Riga + 30
                e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

                _Font = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
                Riga = Riga + 10
                LCol(1) = 150
                LCol(2) = 120
                LCol(3) = 200
                LCol(4) = 120
                LCol(5) = 150

                Stampa(e, 1, 0, _Font, Brushes.Black, "C", "RIF. AUTORIZZAZIONE", Riga, True, Nothing, False)
                Stampa(e, 2, 0, _Font, Brushes.Black, "C", "ORD. GIA' APPROVATI", Riga, True, Nothing, False)
                Stampa(e, 3, 0, _Font, Brushes.Black, "C", "ORD.DA APPROVARE (compresa questo)", Riga, True, Nothing, False)
                Stampa(e, 4, 0, _Font, Brushes.Black, "C", "RESIDUO", Riga, True, Nothing, False)

                TextMeasurement = e.Graphics.MeasureString("X", _Font)
                Riga = CInt(Riga + (TextMeasurement.Height + 20))
                _Font = New Font("Arial", 9, GraphicsUnit.World)

                Dim TotOrdiniDoc As Double
                Dim TotOrdiniNoDoc As Double
                Dim YSuppQuotaId As Long
                TotOrdiniDoc = 0
                TotOrdiniNoDoc = 0
                YSuppQuotaId = 0
                ' Takes the SuppQuotaId of the first group returned for this order's lines.
                ' YSuppQuotaId stays 0 when the order has no detail rows, and the later queries
                ' then run with 0.
                sSql1 = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini, SuppQuotaId from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where PurchaseOrdId = " & TBDocumentId & " Group By SuppQuotaId"
                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not rsTemp.EOF Then
                    YSuppQuotaId = rsTemp.Fields("SuppQuotaId").Value
                End If
                rsTemp.Close()

                ' Sums the lines already approved, across all orders drawn on the same quotation.
                sSql1 = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini, SuppQuotaId from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where ReferenceDocNo = 'OK' and SuppQuotaId = " & YSuppQuotaId & " Group By SuppQuotaId"
                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not rsTemp.EOF Then
                    TotOrdiniDoc = rsTemp.Fields("VecchiOrdini").Value
                End If
                rsTemp.Close()

                ' Sums the lines not yet approved on that quotation, which the column caption says
                ' includes this request.
                sSql1 = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini, SuppQuotaId from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where ReferenceDocNo <> 'OK' and SuppQuotaId = " & YSuppQuotaId & " Group By SuppQuotaId"
                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not rsTemp.EOF Then
                    TotOrdiniNoDoc = rsTemp.Fields("VecchiOrdini").Value
                End If
                rsTemp.Close()

                Dim NrQuotation As String
                NrQuotation = ""
                sSql1 = "Select QuotationNo from " & NDataBase & ".dbo.MA_SuppQuotas where SuppQuotaId = " & YSuppQuotaId
                rsTemp.Open(sSql1, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not rsTemp.EOF Then
                    NrQuotation = rsTemp.Fields("QuotationNo").Value
                End If
                rsTemp.Close()

                ' No GROUP BY and an ISNULL around the sum, so one row comes back with 0 when
                ' nothing matches, and no EOF check is needed.
                rsTemp.Open("Select ISNULL(Sum(TaxableAmount),0) As Importo From " & NDataBase & ".dbo.MA_SuppQuotasDetail where ReferenceDocNo = 'OK' and SuppQuotaId = " & YSuppQuotaId, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Dim TotAmount As Double = rsTemp.Fields("Importo").Value
                rsTemp.Close()

                Stampa(e, 1, 0, _Font, Brushes.Black, "C", NrQuotation, Riga, False, Nothing, False)
                Stampa(e, 2, 3, _Font, Brushes.Black, "C", Format(TotOrdiniDoc, "#,##0.00"), Riga, False, Nothing, False)
                Stampa(e, 3, 3, _Font, Brushes.Black, "C", Format(TotOrdiniNoDoc, "#,##0.00"), Riga, False, Nothing, False)
                _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
                ' Residual authorization = quotation total - approved orders - pending orders. For
                ' example, 10,000 - 6,000 - 3,500 prints 500.00.
                Stampa(e, 4, 1, _Font, Brushes.Black, "D", Format(TotAmount - TotOrdiniDoc - TotOrdiniNoDoc, "#,##0.00"), Riga, True, Nothing, False)
                ' Each amount is rounded to two decimals through Format before subtracting, and
                ' -0.001 is tolerated. For example, 10,000 - 6,000 - 4,500 = -500 draws the stamp
                ' at (420,70) in the page header and the red notice.
                If Format(TotAmount, "0.00") - Format(TotOrdiniDoc, "0.00") - Format(TotOrdiniNoDoc, "0.00") >= -0.001 Then
                    Stampa(e, 5, 20, _Font, Brushes.Black, "C", "IN LINEA", Riga, False, Nothing, False)
                Else
                    e.Graphics.DrawImage(PictureBox5.Image, 420, 70, 75, 60)
                    Stampa(e, 5, 20, _Font, Brushes.Red, "C", "FUORI AUTORIZZAZIONE", Riga, False, Nothing, False)
                End If

                Riga = Riga + 30
                e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)
            End If

            ' The footer is placed at fixed heights, whatever the body reached, so the line loop
            ' stops well above 1025.
            Riga = 1025
            e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)

            Riga = 1040
            StampaIntestazione(e, 200, 150, _Font, Brushes.DarkBlue, "C", "Richiedente", Riga, False, Nothing, False)
            StampaIntestazione(e, 350, 150, _Font, Brushes.DarkBlue, "C", "Persona autorizzata", Riga, False, Nothing, False)
            StampaIntestazione(e, 500, 150, _Font, Brushes.DarkBlue, "C", "Autorizzazione", Riga, False, Nothing, False)
            StampaIntestazione(e, 650, 150, _Font, Brushes.DarkBlue, "C", "Data", Riga, False, Nothing, False)

            ' The signature grid has four columns, each 150 wide, starting at 200. Each has an
            ' 18-high caption row over a 40-high box.
            e.Graphics.DrawRectangle(Pens.LightGray, 200, Riga - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 350, Riga - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 500, Riga - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 650, Riga - 2, 150, 18)

            Riga = Riga + 16
            e.Graphics.DrawRectangle(Pens.LightGray, 200, Riga - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 350, Riga - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 500, Riga - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 650, Riga - 2, 150, 40)

            Dim _FontN As Font = New Font("Arial", 11, FontStyle.Italic)
            Dim rsUtente As Recordset
            rsUtente = New Recordset

            ' Puts the requester's name, taken from the first AA_Utenti row for NomeUtente, and
            ' the print time into the "Richiedente" box. The code is quoted the same way as
            ' JobCode.
            rsUtente.Open("Select * from AA_Utenti where Codice = '" & Replace(NomeUtente, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            e.Graphics.DrawString(rsUtente.Fields("Nome").Value, _FontN, _defaultBrush, 205, CSng(Riga))
            e.Graphics.DrawString(Format(Now, "dd/MM/yyyy HH:mm"), _Font, _defaultBrush, 205, CSng(Riga + 15))
            rsUtente.Close()

            Riga = 1050
            _Font = New Font("Arial", 12, FontStyle.Italic Or FontStyle.Bold, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString("FIRME", _Font)
            LarghezzaTesto = CInt(TextMeasurement.Width)
            ' Centers "FIRME" on x 125, left of the grid, with the same box and shadow bars as the
            ' other captions.
            CurrentX = 125 - (CInt(LarghezzaTesto) / 2)
            PosizioneXRettangolo = CInt(CurrentX - 20)
            e.Graphics.DrawRectangle(Pens.Gray, PosizioneXRettangolo, Riga, CInt(LarghezzaTesto) + 40, 25)
            e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + 10, Riga + 27, LarghezzaTesto + 35, 4)
            e.Graphics.FillRectangle(Brushes.Black, PosizioneXRettangolo + LarghezzaTesto + 42, Riga + 4, 4, 27)
            e.Graphics.DrawString("FIRME", _Font, Brushes.DarkBlue, CSng(CurrentX), CSng(Riga + 5))

            Riga = 1110
            e.Graphics.FillRectangle(Brushes.LightGray, 50, Riga, 760, 4)
            _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)
            ' Bottom line: long date on the left, the internal-use note centered on x 455, and the
            ' page number right-aligned to 810.
            e.Graphics.DrawString(Format(Now, "dddd dd MMMM yyyy"), _Font, Brushes.DarkBlue, CSng(80), CSng(1120))

            TextMeasurement = e.Graphics.MeasureString("Report ad esclusivo uso interno", _Font)
            LarghezzaTesto = CInt(TextMeasurement.Width)
            CurrentX = 455 - (CInt(LarghezzaTesto) / 2)
            e.Graphics.DrawString("Report ad esclusivo uso interno", _Font, Brushes.DarkBlue, CSng(CurrentX), CSng(1120))

            ' NPagina advances on every pass, discarded pages included. " di N" is added when
            ' UltimaPaginaDI is non-zero, for example "Pagina 2 di 3".
            NPagina += 1
            Dim sPageNr = "Pagina " & NPagina
            If UltimaPaginaDI Then sPageNr &= " di " & UltimaPaginaDI
            TextMeasurement = e.Graphics.MeasureString(sPageNr, _Font)
            LarghezzaTesto = TextMeasurement.Width
            CurrentX = 810 - LarghezzaTesto
            e.Graphics.DrawString(sPageNr, _Font, Brushes.DarkBlue, CSng(CurrentX), CSng(1120))


            ' With ToPage 0 no page range is set, so each page records itself as the last one.
            ' After the final page UltimaPagina holds the count and Label1 shows it.
            If _PDoc.PrinterSettings.ToPage = 0 Then
                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina
            End If

            ' When RS is exhausted, printing ends here. RS is closed and the method returns before
            ' the ToPage check below.
            If RS.EOF Then
                e.HasMorePages = False
                RS.Close()
                Return
            End If

            ' Pages before FromPage are drawn and then wiped. With FromPage 3, passes 1 and 2 are
            ' cleared and pass 3 leaves the loop.
            If Not (_currentPage < _PDoc.PrinterSettings.FromPage) Then
                Exit Do
            End If
            e.Graphics.Clear(System.Drawing.Color.White)
            ' Reverses the shift made at the top of the loop, so the next pass starts from the
            ' same origin.
            e.Graphics.TranslateTransform(margins.Left, margins.Top)
        Loop

        ' Stops at the last requested page, closing RS and setting PaginaCorrente back to 1.
        ' Otherwise another PrintPage event follows, which also happens whenever ToPage is 0 and
        ' lines remain.
        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
        Else
            e.HasMorePages = True
        End If
    End Sub

End Class
