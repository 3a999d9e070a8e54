' Draws one printed page of a purchase authorization request from the shared recordset RS, taking
' the PrintPage event arguments and setting HasMorePages to drive the print job. The first page
' draws the header, the job and cost-center budget summary (read with aggregate ADODB queries) and
' the supplier data. Every page then lists lines from RS, with lines not yet approved ahead of an
' approved section, followed by the notes, QR code, signature and footer blocks at fixed
' positions. State that must survive between pages lives in form fields: RS's cursor,
' PrimaRigaOrdine, GiaAutorizzato, the TotOrdine totals and the page counters. Pages before the
' requested first page are drawn, wiped and replaced through a recursive call.
Imports ADODB
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports QRCoder
Imports System.Runtime.InteropServices


Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requires RS to be open and positioned on the next line to print, since its fields are read
    ''' at once; the method advances it and closes it on the final page. After the transform below,
    ''' coordinates are hundredths of an inch, so the 760-wide bars starting at 50 span 7.6 inches.
    ''' </summary>
    Private Sub StampaRichiestaAutorizzazione(ByVal e As  System.Drawing.Printing.PrintPageEventArgs)
        ' Counts every rendered page, including pages later wiped because they fall before
        ' FromPage; the range checks at the end compare against this value.
        _currentPage += 1
        Dim Zona As String = "Intestazione"
        Dim LeftPos As Single = 0.0F
        Dim RightPos As Single = 0.0F
        Dim TopPos As Single = 0.0F
        Dim BottomPos As Single = 0.0F
        Dim BodyHeight As Single = 0.0F
        Dim pageMargins As MarginInfo
        ' While GetHdc holds the device context, no GDI+ drawing may happen on this Graphics, so
        ' the Finally releases the handle even if MarginInfo throws.
        Dim hdc As IntPtr = e.Graphics.GetHdc()
        Try
            pageMargins = New MarginInfo(hdc.ToInt32())
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try
        ' Inch units scaled by 0.01 make one unit a hundredth of an inch, the same unit as the
        ' PrintPageEventArgs margins, and size the GraphicsUnit.World fonts below in it: a size of
        ' 10 is 0.10 inch, about 7.2 points.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01F
        ' The recursive call at the end resets the transform first, because a second
        ' TranslateTransform on the same Graphics would add to this offset instead of replacing
        ' it.
        e.Graphics.TranslateTransform(-pageMargins.Left, -pageMargins.Top)
        Dim ContourBrush As System.Drawing.Brush = System.Drawing.Brushes.Gray
        Dim ContourPen As New Pen(Brushes.Black, 1.0F)
        ContourPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim FontBrush As System.Drawing.Brush = System.Drawing.Brushes.Black
        Dim RS1 As New ADODB.Recordset
        Dim Commessa As String
        Dim CCDescription As String = ""
        Dim CostCenter As String = ""
        Dim strSQLGruppo As String = ""
        Dim CCBudget As Double = 0
        Dim CCAutorizzazioni As Double = 0
        Dim CCOrdinato As Double = 0
        Dim RifFornitore As String = ""
        Dim CNota As Double
        Dim OL_IE As String
        Dim NumeroDoc As String
        Dim QR As String

        LeftPos = e.MarginBounds.Left
        RightPos = e.MarginBounds.Right
        ' The top is taken as MarginBounds.Top less the MarginInfo top offset, the same amount the
        ' transform above shifts the origin by.
        TopPos = e.MarginBounds.Top - pageMargins.Top
        BottomPos = e.MarginBounds.Bottom
        BodyHeight = BottomPos - TopPos
        pageWidth = RightPos - LeftPos
        ''' Calcolo altezze delle righe e varibili di spazio
        Dim HHeader As Single = _headerFont.GetHeight(e.Graphics)
        Dim HBody As Single = _bodyFont.GetHeight(e.Graphics)
        Dim rectHeader As New RectangleF(LeftPos, TopPos, pageWidth, HHeader)
        ' The body fills the margin height less one header line and one body line; the footer
        ' starts at the body's bottom and is two body lines tall, so it ends one body line below
        ' BottomPos.
        Dim rectBody As New RectangleF(LeftPos, rectHeader.Bottom, pageWidth, BodyHeight - rectHeader.Height - HBody)
        Dim rectFooter As New RectangleF(LeftPos, rectBody.Bottom, pageWidth, HBody * 2)
        Dim Perc As Double
        ' Val stops at the first character it cannot read, so Val("12,5") would give 12; text with
        ' a comma goes through the culture-aware implicit conversion instead, which under a
        ' comma-decimal culture gives 12.5 and a Perc of 0.125. Text like "12.5" goes through Val
        ' and also gives 0.125.
        If Frm_Operativo.TextBox1.Text.Contains(",") = True Then
            Perc = Frm_Operativo.TextBox1.Text / 100
        Else
            Perc = Val(Frm_Operativo.TextBox1.Text) / 100
        End If
        ' The light rule is drawn before the logo, whose box starts at y 30, so the logo paints
        ' over its left part.
        e.Graphics.FillRectangle(LightGrayBrush, 50, 40, 760, 2)
        ' The logo depends on which database NDataBase names; every other name gets PictureBox8's
        ' image.
        If ModVariabili.NDataBase = "Briririo_Net" Then e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80) Else e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        _Font = New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString($"RICHIESTA DI AUTORIZZAZIONE", _Font)
        ' Right-aligns the title so its right edge sits at 800 - 50 = 750. For a measured width of
        ' 300, CurrentX is 450 and the framed box runs from 430 to 770, with black shadow bars
        ' just outside its bottom and right edges.
        CurrentX = 800 - TextMeasurement.Width - 50
        Dim W As Integer = TextMeasurement.Width
        Dim LL As Integer = CurrentX - 20
        e.Graphics.DrawRectangle(Pens.Gray, LL, 55, W + 40, 80)
        e.Graphics.FillRectangle(Brushes.Black, LL + 10, 55 + 80 + 2, W + 35, 4)
        e.Graphics.FillRectangle(Brushes.Black, LL + W + 42, 55 + 6, 4, 80)
        ' The OL or IE prefix chosen here, like NumeroDoc below, only feeds the QR text built near
        ' the end of the page.
        OL_IE = "OL"
        If Frm_Autorizzazioni.RadioButton2.Checked = True Then OL_IE = "IE"
        NumeroDoc = RS!QuotationNo
        e.Graphics.DrawString($"RICHIESTA DI AUTORIZZAZIONE", _Font, Brushes.DarkBlue, CurrentX, 60)
        Dim xx As Integer
        Dim WW As Integer
        xx = CurrentX
        WW = TextMeasurement.Width
        e.Graphics.DrawLine(Pens.Gray, xx - 3, 55 + 25, xx + WW + 6, 55 + 25)
        e.Graphics.DrawLine(Pens.Gray, xx - 3, 55 + 26, xx + WW + 6, 55 + 26)
        _Font = New Font("Arial", 14, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
        CurrentY = 60 + TextMeasurement.Height + 10
        ' The four cells split the title width WW into sixths and thirds that add up to the whole
        ' title: with WW = 300 they are 50, 100, 50 and 100 wide, starting at CurrentX, +50, +150
        ' and +200, so number and date line up under the title.
        StampaIntestazione(e, CurrentX, WW / 6, _Font, Brushes.DarkBlue, "S", "  N°", CurrentY, False)
        StampaIntestazione(e, CurrentX + WW / 6, WW / 3, _Font, Brushes.DarkBlue, "C", RS!QuotationNo, CurrentY, True)
        StampaIntestazione(e, CurrentX + WW / 2, WW / 6, _Font, Brushes.DarkBlue, "C", "DEL", CurrentY, False)
        StampaIntestazione(e, CurrentX + WW / 6 * 4, WW / 3, _Font, Brushes.DarkBlue, "C", Format((RS!QuotationDate), "dd-MMM-yy"), CurrentY, True)
        CurrentY = CurrentY + TextMeasurement.Height + 38
        Dim O As Integer
        O = CurrentY
        e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O, 760, 4)
        ' Single quotes are doubled because the job code is pasted into every SQL literal below;
        ' A'1 becomes A''1.
        Commessa = Replace(RS!Job, "'", "''")
        ' Runs only while PrimaRigaOrdine is True and clears it at the end, so the caller must set
        ' the flag before printing for the summary to appear once. The cost-center values loaded
        ' here are locals, so on any page that skips this block they keep their empty or zero
        ' defaults.
        If PrimaRigaOrdine = True Then
            ' The notes become the text of the NOTE box at the bottom; on pages that skip this
            ' block RifFornitore stays empty, so that box is left blank.
            If IsDBNull(RS!Notes.Value) = False Then RifFornitore = RS!Notes
            e.Graphics.DrawRectangle(Pens.Black, 50, O + 8, 760, 40)
            _Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString("Commessa                " & RS!Job & "     " & RS!JobDescription, _Font, Brushes.Black, 60, O + 20)
            _Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 50, 150, _Font, Brushes.DarkBlue, "C", "SITUAZIONE ALLA DATA", O + 55, True)
            StampaIntestazione(e, 200, 100, _Font, Brushes.DarkBlue, "C", Format(Now, "dd-MMM-yyyy"), O + 55, True)
            StampaIntestazione(e, 300, 100, _Font, Brushes.DarkBlue, "C", Format(Now, "HH:mm:ss"), O + 55, True)
            e.Graphics.DrawRectangle(Pens.Gray, 50, O + 55 + TextMeasurement.Height + 2, 760, 45)
            CurrentY += 55 + TextMeasurement.Height + 5
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            ' LCol is reloaded before each table and the Stampa calls pass column numbers, so the
            ' values in LCol at call time decide where each cell lands.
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
            O = CurrentY + 4
            StampaIntestazione(e, 50, 250, _Font, Brushes.DarkBlue, "C", "Descrizioni", O, False)
            StampaIntestazione(e, 305, 120, _Font, Brushes.DarkBlue, "C", "BUDGET", O, True, Color.FromArgb(240, 240, 240))
            StampaIntestazione(e, 430, 120, _Font, Brushes.DarkBlue, "C", "AUTORIZZAZIONI", O, True, Color.FromArgb(240, 240, 240))
            StampaIntestazione(e, 555, 120, _Font, Brushes.DarkBlue, "C", "ORDINATO", O, True, Color.FromArgb(240, 240, 240))
            StampaIntestazione(e, 680, 120, _Font, Brushes.DarkBlue, "C", "ESEGUITO", O, True, Color.FromArgb(240, 240, 240))
            ' Righe
            O = CurrentY + 20
            ' The sub-headings pair up under the four group headings, each pair being a total and
            ' a remaining amount: Iniziale/Attuale, Autorizzato/Da autorizz., Ordinato/Da
            ' ordinare, Eseguito/Da Eseg.
            Stampa(e, 4, 5, _Font, Brushes.DarkBlue, "C", "Iniziale", O, True)
            Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", "Attuale", O, True)
            Stampa(e, 6, 5, _Font, Brushes.DarkBlue, "C", "Autorizzato", O, True)
            Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", "Da autorizz.", O, True)
            Stampa(e, 8, 5, _Font, Brushes.DarkBlue, "C", "Ordinato", O, True)
            Stampa(e, 9, 0, _Font, Brushes.DarkBlue, "C", "Da ordinare", O, True)
            Stampa(e, 10, 5, _Font, Brushes.DarkBlue, "C", "Eseguito", O, True)
            Stampa(e, 11, 0, _Font, Brushes.DarkBlue, "C", "Da Eseg.", O, True)
            ' Builds one row of five totals for the whole job: each inner SELECT of the UNION ALL
            ' returns one row tagged by Tipo, and the outer SUM(CASE ...) turns those rows into
            ' columns. A subquery with no matches gives NULL, but the outer SUM also sees zeros
            ' from the other four rows and returns 0, so the Format calls below get a number.
            strSQLGruppo = "Select SUM(CASE  WHEN Tipo = 'BUDGETINIZIO' THEN ISNULL(Importo,0) Else 0 End) as BudgetIniziale, SUM(CASE  WHEN Tipo = 'BUDGET' THEN ISNULL(Importo,0) Else 0 End) as Budget, "
            strSQLGruppo = strSQLGruppo & "SUM(CASE Tipo WHEN 'AUTORIZZATO' THEN Importo Else 0 End) as Autorizzazioni, SUM(CASE Tipo WHEN 'CONTRATTI' THEN Importo Else 0 End) as Contratti, SUM(CASE Tipo WHEN 'SAL' THEN Importo Else 0 End) as SAL "
            strSQLGruppo = strSQLGruppo & "FROM( "
            strSQLGruppo = strSQLGruppo & "Select ISNULL(Sum(Importo), 0) As Importo, 'BUDGETINIZIO' AS Tipo FROM CC_BudgetStorico_" & SuffissoTabelle & " WHERE CC_BudgetStorico_" & SuffissoTabelle & ".Commessa = '" & Commessa & "' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'CONTRATTI' AS Tipo " &
                    "FROM " & NDataBase & ".dbo.MA_PurchaseOrd " &
                    "Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails ON " &
                    NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId " &
                    "WHERE " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job = '" & Commessa & "' "
            ' Compares the first three characters of the cost center as text, character by
            ' character: '650' and '69A' are counted, while '700', '7B0' and '80' are not. The
            ' same filter applies to the AUTORIZZATO and SAL parts, but not to BUDGET or
            ' BUDGETINIZIO.
            strSQLGruppo = strSQLGruppo & "And ReferenceDocNo = 'OK' and Left(" & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter, 3) < '700' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select ISNULL(Sum(Amount),0) As Importo, 'BUDGET' as Tipo FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail WHERE CodeType = 7995392 And Job = '" & Commessa & "' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'AUTORIZZATO' as Tipo from " & NDataBase & ".dbo.MA_SuppQuotas " &
                    "Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail ON " &
                    NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId " &
                    "where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job ='" & Commessa & "' and ReferenceDocNo = 'OK' "
            strSQLGruppo = strSQLGruppo & "And Left(" & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter, 3) < '700' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'SAL' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail " &
                    "Left Join " & NDataBase & ".dbo.MA_PurchaseDoc ON " &
                    NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = " & NDataBase & ".dbo.MA_PurchaseDoc.PurchaseDocId " &
                    "WHERE " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Commessa & "' And BillOfLadingId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 "
            strSQLGruppo = strSQLGruppo & "And PymtSchedId = 0 And Left(" & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter, 3) < '700' "
            strSQLGruppo = strSQLGruppo & ") As TblPivot "
            ' A static, read-only cursor is enough because the single row is read once and closed
            ' before RS1 is reused for the next query.
            RS1.Open(strSQLGruppo, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            O = CurrentY + 50
            Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", "GRUPPO", O, True)
            Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "S", "CV_B", O, False)
            Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", "COSTI VARIABILI", O, False)
            Stampa(e, 4, 10, _Font, Brushes.Black, "D", Format(RS1!BudgetIniziale, "#,##0"), O, False)
            Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(RS1!Budget, "#,##0"), O, True)
            Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(RS1!Autorizzazioni, "#,##0"), O, False)
            ' Remaining amounts are differences of the pivot columns: with Budget 100,000,
            ' Autorizzazioni 60,000, Contratti 45,000 and SAL 30,000 the row shows 40,000 to
            ' authorize, 15,000 to order and 70,000 to execute.
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(RS1!Budget - RS1!Autorizzazioni, "#,##0"), O, True)
            Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(RS1!Contratti, "#,##0"), O, False)
            Stampa(e, 9, 0, _Font, Brushes.Black, "D", Format(RS1!Autorizzazioni - RS1!Contratti, "#,##0"), O, False)
            Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(RS1!SAL, "#,##0"), O, False)
            Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(RS1!Budget - RS1!SAL, "#,##0"), O, False)
            RS1.Close()
            ' The same pivot again, restricted to the cost center of the current RS line and
            ' without the below-700 filter, so this row can include amounts the group row leaves
            ' out.
            strSQLGruppo = "Select SUM(CASE  WHEN Tipo = 'BUDGETINIZIO' THEN ISNULL(Importo,0) Else 0 End) as BudgetIniziale, SUM(CASE  WHEN Tipo = 'BUDGET' THEN ISNULL(Importo,0) Else 0 End) as Budget, "
            strSQLGruppo = strSQLGruppo & "SUM(CASE Tipo WHEN 'AUTORIZZATO' THEN Importo Else 0 End) as Autorizzazioni, SUM(CASE Tipo WHEN 'CONTRATTI' THEN Importo Else 0 End) as Contratti, SUM(CASE Tipo WHEN 'SAL' THEN Importo Else 0 End) as SAL "
            strSQLGruppo = strSQLGruppo & "FROM( "
            strSQLGruppo = strSQLGruppo & "Select ISNULL(Sum(Importo), 0) As Importo, 'BUDGETINIZIO' AS Tipo FROM CC_BudgetStorico_" & SuffissoTabelle & " WHERE CC_BudgetStorico_" & SuffissoTabelle & ".Commessa = '" & Commessa & "' And CC_BudgetStorico_" & SuffissoTabelle & ".CentroDiCosto = '" & Replace(RS!CostCenter & "", "'", "''") & "'"
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'CONTRATTI' AS Tipo " &
                    "FROM " & NDataBase & ".dbo.MA_PurchaseOrd " &
                    "Left Join " & NDataBase & ".dbo.MA_PurchaseOrdDetails ON " &
                    NDataBase & ".dbo.MA_PurchaseOrd.PurchaseOrdId = " & NDataBase & ".dbo.MA_PurchaseOrdDetails.PurchaseOrdId " &
                    "WHERE " & NDataBase & ".dbo.MA_PurchaseOrdDetails.Job = '" & Commessa & "' "
            strSQLGruppo = strSQLGruppo & "And ReferenceDocNo = 'OK' And " & NDataBase & ".dbo.MA_PurchaseOrdDetails.CostCenter = '" & Replace(RS!CostCenter & "", "'", "''") & "' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select ISNULL(Sum(Amount),0) As Importo, 'BUDGET' as Tipo FROM " & NDataBase & ".dbo.MA_CostAccEntriesDetail WHERE CodeType = 7995392 And Job = '" & Commessa & "' And " & NDataBase & ".dbo.MA_CostAccEntriesDetail.CostCenter = '" & Replace(RS!CostCenter & "", "'", "''") & "'"
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'AUTORIZZATO' as Tipo from " & NDataBase & ".dbo.MA_SuppQuotas " &
                    "Left Join " & NDataBase & ".dbo.MA_SuppQuotasDetail ON " &
                    NDataBase & ".dbo.MA_SuppQuotas.SuppQuotaId = " & NDataBase & ".dbo.MA_SuppQuotasDetail.SuppQuotaId " &
                    "where " & NDataBase & ".dbo.MA_SuppQuotasDetail.Job ='" & Commessa & "' and ReferenceDocNo = 'OK' "
            strSQLGruppo = strSQLGruppo & "And " & NDataBase & ".dbo.MA_SuppQuotasDetail.CostCenter = '" & Replace(RS!CostCenter & "", "'", "''") & "' "
            strSQLGruppo = strSQLGruppo & "UNION ALL " &
                    "Select Sum(ISNULL(TaxableAmount, 0)) As Importo, 'SAL' AS Tipo FROM " & NDataBase & ".dbo.MA_PurchaseDocDetail " &
                    "Left Join " & NDataBase & ".dbo.MA_PurchaseDoc ON " &
                    NDataBase & ".dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " &
                    "WHERE " & NDataBase & ".dbo.MA_PurchaseDocDetail.Job = '" & Commessa & "' And BillOfLadingId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.DocumentType = 9830400 "
            strSQLGruppo = strSQLGruppo & "And PymtSchedId = 0 And " & NDataBase & ".dbo.MA_PurchaseDocDetail.CostCenter = '" & Replace(RS!CostCenter & "", "'", "''") & "') as TblPivot "
            RS1.Open(strSQLGruppo, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            O = O + 18
            e.Graphics.DrawLine(System.Drawing.Pens.DarkBlue, 50, O, 810, O)
            O = O + 7
            Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", "CDC:", O, True)
            Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "S", RS!CostCenter, O, False)
            Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", RS!CCDescription, O, False)
            ' The cost center, its description, its budget and its authorized total are kept for
            ' the authorization summary printed after the lines to approve.
            CostCenter = RS!CostCenter
            CCDescription = RS!CCDescription
            Stampa(e, 4, 10, _Font, Brushes.Black, "D", Format(RS1!BudgetIniziale, "#,##0"), O, False)
            Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(RS1!Budget, "#,##0"), O, True)
            CCBudget = RS1!Budget
            Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(RS1!Autorizzazioni, "#,##0"), O, False)
            CCAutorizzazioni = RS1!Autorizzazioni
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(RS1!Budget - RS1!Autorizzazioni, "#,##0"), O, True)
            Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(RS1!Contratti, "#,##0"), O, False)
            Stampa(e, 9, 0, _Font, Brushes.Black, "D", Format(RS1!Autorizzazioni - RS1!Contratti, "#,##0"), O, False)
            Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(RS1!SAL, "#,##0"), O, False)
            Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(RS1!Budget - RS1!SAL, "#,##0"), O, False)
            ' BudgetResiduo is a form field, so the budget left after authorizations for this cost
            ' center remains available after the call returns.
            BudgetResiduo = RS1!Budget - RS1!Autorizzazioni
            RS1.Close()
            Dim TotOrdini As Double = 0
            Dim NumOr As Long = 0
            Dim TotFatturato As Double = 0
            ' The sum covers every quotation of this job and cost center not yet approved, and
            ' the total is read into CCOrdinato.
            strSQLGruppo = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini " &
                       "from " & NDataBase & ".dbo.MA_SuppQuotasDetail " &
                       "where Job = '" & Commessa & "' and CostCenter = '" & Replace(CostCenter, "'", "''") & "' and ReferenceDocNo <> 'OK'"
            RS1.Open(strSQLGruppo, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' The aggregate returns a row even when nothing matches, and ISNULL turns an empty sum
            ' into 0, so CCOrdinato is 0 when no quotation is pending.
            If RS1.EOF = False Then
                CCOrdinato = RS1!VecchiOrdini
            End If
            RS1.Close()
            ' TotOrdini is still 0 here, so this compares the cost-center budget with the pending
            ' quotations alone: a budget of 50,000 against 55,000 pending gives -5,000, and the
            ' PictureBox5 image is drawn into the header at 350,70.
            If CCBudget - TotOrdini - CCOrdinato < 0 Then e.Graphics.DrawImage(PictureBox5.Image, 350, 70, 75, 60)

            O = O + 20
            e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, O, 810, O)

            O = O + 5
            e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O, 760, 4)
            O = O + 10
            _Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString($"DESCRIZIONE", _Font)
            W = TextMeasurement.Width
            ' Centers the DESCRIZIONE caption on x = 455: the box starts 100 left of the text and
            ' is 200 wider than it, so both sides get the same margin.
            CurrentX = 455 - W / 2
            LL = CurrentX - 100
            e.Graphics.DrawRectangle(Pens.Gray, LL, O, W + 200, 25)
            e.Graphics.FillRectangle(Brushes.Black, LL + 10, O + 27, W + 195, 4)
            e.Graphics.FillRectangle(Brushes.Black, LL + W + 202, O + 4, 4, 27)
            e.Graphics.DrawString($"DESCRIZIONE", _Font, Brushes.DarkBlue, CurrentX, O + 5)
            O = O + 40
            e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, O, 810, O)
            O = O + 10
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "FORNITORE", O, True)

            StampaIntestazione(e, 180, 80, _Font, Brushes.Black, "C", RS!Supplier, O, True)  'Infatti con questa impostazione la distanza va bene!
            e.Graphics.DrawString(Replace(RS!CompanyName, vbLf, "-"), _Font, Brushes.Black, 270, O)
            O = O + 20
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "CondPagamento", O, True)

            ' DBNull is checked first so the fixed text Non definito prints when no payment
            ' description is recorded.
            If IsDBNull(RS!PaymentDescription.Value) = False Then
                e.Graphics.DrawString(RS!PaymentDescription, _Font, Brushes.Black, 190, O)
            Else
                e.Graphics.DrawString("Non definito", _Font, Brushes.Black, 190, O)
            End If

            O = O + 25
            e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, O, 810, O)
            PrimaRigaOrdine = False
        End If
        ' Every page draws the line list from here; these are the line-table widths, restored
        ' after each summary block below switches LCol to its own layout.
        LCol(1) = 310
        LCol(2) = 120
        LCol(3) = 60
        LCol(4) = 100
        LCol(5) = 70
        LCol(6) = 90
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        O = O + 20
        StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", "IMPORTO", O, True, Color.FromArgb(240, 240, 240))
        ' GiaAutorizzato tracks the line section: 0 while lines not yet approved are listed, 1
        ' right after the first approved line is met, and 2 once the GIA' AUTORIZZATO heading is
        ' drawn. A page that starts with a non-zero value continues the approved section, so it
        ' repeats that heading with the approval-date column.
        If GiaAutorizzato = 0 Then
            StampaIntestazione(e, 50, 180, _Font, Brushes.DarkBlue, "C", "FORNITURA/PRESTAZIONE", O, True)
        Else
            O = O + 20
            StampaIntestazione(e, 50, 180, _Font, Brushes.DarkBlue, "C", "GIA' AUTORIZZATO", O, True)
            StampaIntestazione(e, 355, 130, _Font, Brushes.DarkBlue, "C", "DATA APPROVAZIONE", O, True, Color.FromArgb(240, 240, 240))
            GiaAutorizzato = 2
        End If
        ' Reads RS from wherever the previous page left it, so lines flow across pages; TotOrdine
        ' is a form field, so its totals also carry from page to page until they are printed and
        ' reset.
        Do Until RS.EOF = True
            ' The switch to the approved section happens only once, on the first OK line seen
            ' while the state is 0, so the order of RS decides which lines fall under each
            ' heading; a later line without OK still prints under the approved heading.
            If RS!ReferenceDocNo = "OK" And GiaAutorizzato = 0 Then
                GiaAutorizzato = 1
                O = O + 25
                e.Graphics.DrawString("Totale Autorizzazione", _Font, Brushes.DarkBlue, 600, O)
                ' Prints the sum of the lines listed so far and zeroes it, because the summary
                ' below reuses TotOrdine(1) for the pending total.
                StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0"), O, True, Color.LightYellow)
                TotOrdine(1) = 0
                O = O + 25
                _Font = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
                O = O + 10
                ' Columns 2 and 3 are set to width 1, so the 260-wide first heading covers the 50
                ' + 60 + 150 of the code, label and description columns set for the data row
                ' below.
                LCol(1) = 260
                LCol(2) = 1
                LCol(3) = 1
                LCol(4) = 80
                LCol(5) = 190
                LCol(6) = 80
                Stampa(e, 1, 0, _Font, Brushes.Black, "C", "CENTRO DI COSTO", O, True)
                Stampa(e, 4, 0, _Font, Brushes.Black, "C", "AUT. GIA' APPROVATE", O, True)
                Stampa(e, 5, 0, _Font, Brushes.Black, "C", "AUT.DA APPROVARE (compresa questa)", O, True)
                Stampa(e, 6, 0, _Font, Brushes.Black, "C", "RESIDUO", O, True)
                TextMeasurement = e.Graphics.MeasureString("X", _Font)
                LCol(1) = 50
                LCol(2) = 60
                LCol(3) = 150
                LCol(4) = 80
                LCol(5) = 190
                LCol(6) = 80
                LCol(7) = 120
                Dim TotOrdini As Double = 0
                Dim NumOr As Long = 0
                Dim TotFatturato As Double = 0
                ' Replaces TotOrdine(1) with the database total of quotations without OK for this
                ' job and cost center, which is the figure the AUT.DA APPROVARE column shows, not
                ' the page sum.
                strSQLGruppo = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini " &
                        "from " & NDataBase & ".dbo.MA_SuppQuotasDetail as TblA " &
                        "Left Join " & NDataBase & ".dbo.MA_SuppQuotas as TblB on TblA.SuppQuotaId = TblB.SuppQuotaId " &
                        "where TblA.Job = '" & Commessa & "' and TblA.CostCenter = '" & Replace(CostCenter, "'", "''") & "' and ReferenceDocNo <> 'OK' "
                RS1.Open(strSQLGruppo, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If RS1.EOF = False Then
                    TotOrdine(1) = RS1!VecchiOrdini
                End If
                RS1.Close()
                O = O + 15
                Stampa(e, 1, 0, _Font, Brushes.Black, "C", "Conto", O, False)
                Stampa(e, 2, 0, _Font, Brushes.Black, "S", CostCenter, O, False)
                Stampa(e, 3, 0, _Font, Brushes.Black, "S", CCDescription, O, False)
                Stampa(e, 4, 5, _Font, Brushes.Black, "D", Format(CCAutorizzazioni, "#,##0.00"), O, False)
                Stampa(e, 5, 3, _Font, Brushes.Black, "C", Format(TotOrdine(1), "#,##0.00"), O, False)
                _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
                ' RESIDUO is budget minus approved minus pending: 100,000 - 60,000 - 30,000 leaves
                ' 10,000 and prints IN LINEA CON BUDGET, while 45,000 pending leaves -5,000,
                ' prints FUORI BUDGET in red and stamps the PictureBox5 image into the header.
                Stampa(e, 6, 1, _Font, Brushes.Black, "C", Format(CCBudget - CCAutorizzazioni - TotOrdine(1), "#,##0.00"), O, True)
                If CCBudget - CCAutorizzazioni - TotOrdine(1) >= 0 Then
                    Stampa(e, 7, 20, _Font, Brushes.Black, "C", "IN LINEA CON BUDGET", O, False)
                Else
                    e.Graphics.DrawImage(PictureBox5.Image, 350, 70, 75, 60)
                    Stampa(e, 7, 20, _Font, Brushes.Red, "C", "FUORI BUDGET", O, False)
                End If
            End If
            ' Draws the approved-section heading on the same page right after the summary, then
            ' moves to state 2 so the heading is not drawn again.
            If GiaAutorizzato = 1 Then
                e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O + 20, 760, 4)
                O = O + 40
                StampaIntestazione(e, 50, 180, _Font, Brushes.DarkBlue, "C", "GIA' AUTORIZZATO", O, True)
                StampaIntestazione(e, 355, 130, _Font, Brushes.DarkBlue, "C", "DATA APPROVAZIONE", O, True, Color.FromArgb(240, 240, 240))
                StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", "IMPORTO", O, True, Color.FromArgb(240, 240, 240))
                GiaAutorizzato = 2
            End If
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            O = O + 25
            LCol(1) = 310
            LCol(2) = 120
            LCol(3) = 60
            LCol(4) = 100
            LCol(5) = 70
            LCol(6) = 90
            ' Each line prints its description in column 1 and its amount in column 6; approved
            ' lines also get their approval date in column 2.
            Stampa(e, 1, 0, _Font, Brushes.DarkBlue, "S", RS!ITEMDescription, O, False)
            If RS!ReferenceDocNo <> "OK" Then
            Else
                ' The approval date is looked up by company code, taken as the first two
                ' characters of SuffissoTabelle, together with the quotation id and line number;
                ' when no archive row matches, the date cell stays empty.
                RS1.Open("Select DtaApprovazione From CC_Archivio_Autorizzazioni where Azienda = '" & Mid(SuffissoTabelle, 1, 2) & "' and IdOfferta = '" & Replace(RS!SuppQuotaId & "", "'", "''") & "' and Riga = " & CLng(RS!Line), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If RS1.EOF = False Then
                    Stampa(e, 2, 0, _Font, Brushes.DarkBlue, "C", Format(RS1!DtaApprovazione, "dd/MM/yyyy"), O, True)
                End If
                RS1.Close()
                ' TotOrdine(2) collects only approved lines, for the Totale già autorizzato line,
                ' while TotOrdine(1) below collects every line printed.
                TotOrdine(2) += RS!TaxableAmount
            End If
            Stampa(e, 6, 0, _Font, Brushes.Black, "D", Format(RS!TaxableAmount, "#,##0"), O, True)
            TotOrdine(1) += RS!TaxableAmount
            RS.MoveNext()
            ' The check comes after MoveNext, so the line just drawn is consumed and the next page
            ' starts with the following line. Stopping past 780 keeps the body above the notes
            ' block, which is fixed at 890 and below. Past 719 the last line of lines to approve
            ' also goes on the next page, so that the totals and budget block after it (146 high)
            ' stays above the notes as well.
            If O > 780 Or (O > 719 And GiaAutorizzato = 0 And RS.AbsolutePosition = RS.RecordCount) Then Exit Do
        Loop
        O = O + 25


        e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, O, 810, O)

        ' The authorization total and cost-center summary print here only when RS ran out while
        ' still in state 0, that is when every remaining line lacked OK; a page that broke off
        ' early leaves them for the page that ends the list.
        If GiaAutorizzato = 0 And RS.EOF = True Then
            O = O + 15
            e.Graphics.DrawString("Totale Autorizzazione", _Font, Brushes.DarkBlue, 600, O)
            StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0"), O, True, Color.LightYellow)
            TotOrdine(1) = 0
            O = O + 25
            _Font = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
            O = O + 10
            ' The same summary as inside the loop, with its own column widths and the shorter IN
            ' LINEA label for an amount within budget.
            LCol(1) = 238
            LCol(2) = 1
            LCol(3) = 1
            LCol(4) = 115
            LCol(5) = 195
            LCol(6) = 80
            Stampa(e, 1, 0, _Font, Brushes.Black, "C", "CENTRO DI COSTO", O, True)
            Stampa(e, 4, 0, _Font, Brushes.Black, "C", "AUT. GIA' APPROVATE", O, True)
            Stampa(e, 5, 0, _Font, Brushes.Black, "C", "AUT.DA APPROVARE (compresa questa)", O, True)
            Stampa(e, 6, 0, _Font, Brushes.Black, "C", "RESIDUO", O, True)
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            LCol(1) = 40
            LCol(2) = 60
            LCol(3) = 140
            LCol(4) = 115
            LCol(5) = 195
            LCol(6) = 80
            LCol(7) = 100
            Dim TotOrdini As Double = 0
            Dim NumOr As Long = 0
            Dim TotFatturato As Double = 0
            strSQLGruppo = "Select ISNULL(Sum(TaxableAmount),0) as VecchiOrdini " &
                            "from " & NDataBase & ".dbo.MA_SuppQuotasDetail as TblA " &
                            "Left Join " & NDataBase & ".dbo.MA_SuppQuotas as TblB on TblA.SuppQuotaId = TblB.SuppQuotaId " &
                            "where TblA.Job = '" & Commessa & "' and TblA.CostCenter = '" & Replace(CostCenter, "'", "''") & "' and ReferenceDocNo <> 'OK' "
            RS1.Open(strSQLGruppo, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If RS1.EOF = False Then
                TotOrdine(1) = RS1!VecchiOrdini
            End If
            RS1.Close()
            O = O + 15
            Stampa(e, 1, 0, _Font, Brushes.Black, "C", "Conto", O, False)
            Stampa(e, 2, 0, _Font, Brushes.Black, "S", CostCenter, O, False)
            Stampa(e, 3, 0, _Font, Brushes.Black, "S", CCDescription, O, False)
            Stampa(e, 4, 5, _Font, Brushes.Black, "C", Format(CCAutorizzazioni, "#,##0.00"), O, False)
            Stampa(e, 5, 3, _Font, Brushes.Black, "C", Format(TotOrdine(1), "#,##0.00"), O, False)
            _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
            Stampa(e, 6, 1, _Font, Brushes.Black, "C", Format(CCBudget - CCAutorizzazioni - TotOrdine(1), "#,##0.00"), O, True)
            If CCBudget - CCAutorizzazioni - TotOrdine(1) >= 0 Then
                Stampa(e, 7, 20, _Font, Brushes.Black, "C", "IN LINEA", O, False)
            Else
                e.Graphics.DrawImage(PictureBox5.Image, 350, 70, 75, 60)
                Stampa(e, 7, 20, _Font, Brushes.Red, "C", "FUORI BUDGET", O, False)
            End If
            If BudgetResiduo < 0 Then
            End If
            O = O + 50
            e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O, 760, 6)
        Else
            ' When the list ended inside the approved section, the page closes it with
            ' TotOrdine(2), the sum of approved lines across every page of that section.
            If RS.EOF = True Then
                GiaAutorizzato = 2
                O = O + 15
                e.Graphics.DrawString("Totale già autorizzato", _Font, Brushes.DarkBlue, 600, O)
                StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(2), "#,##0"), O, True, Color.LightYellow)
                O = O + 25
            End If
        End If
        ' Notes, signatures and footer use fixed positions, so they appear on every page
        ' regardless of how far the body went.
        e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, 890, 800, 890)
        O = 895
        e.Graphics.DrawString($"     NOTE:", _Font, Brushes.DarkBlue, 50, O)
        e.Graphics.DrawLine(System.Drawing.Pens.Gray, 50, O + 10, 120, O + 11)
        O = 910
        e.Graphics.FillRectangle(Brushes.Gray, 50, O, 660, 4)
        O = 920
        e.Graphics.DrawRectangle(Pens.Gray, 50, O, 660, 100)
        e.Graphics.DrawLine(Pens.Gray, 60, O + 25, 700, O + 25)
        e.Graphics.DrawLine(Pens.Gray, 60, O + 50, 700, O + 50)
        e.Graphics.DrawLine(Pens.Gray, 60, O + 75, 700, O + 75)
        LCol(1) = 10
        LCol(2) = 700
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        CNota = StampaMultilinea(e, 2, 20, _Font, _defaultBrush, "S", RifFornitore, O + 5, False)
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        ' Joins the OL or IE prefix, the fixed -APP- marker and the quotation number, with a
        ' trailing dash; quotation 123 with the OL choice encodes OL-APP-123-.
        QR = OL_IE & "-APP-" & NumeroDoc & "-"
        Dim qrGen As New QRCodeGenerator
        ' ECC level Q lets the code still be read with roughly a quarter of it damaged;
        ' GetGraphic(6) renders six pixels per module, and the bitmap is then scaled into a 70 by
        ' 70 square beside the notes box.
        Dim qrCodeData = qrGen.CreateQrCode(QR, QRCodeGenerator.ECCLevel.Q)
        Dim qrcode_ As New QRCode(qrCodeData)
        ' The bitmap is also stored in PicQRCode, so the form keeps the code of the last page
        ' printed.
        PicQRCode.Image = qrcode_.GetGraphic(6)
        e.Graphics.DrawImage(PicQRCode.Image, 730, O - 10, 70, 70)
        O = 1025
        e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O, 760, 4)
        O += 15
        ' Four 150-wide signature columns run from 200 to 800, each with an 18-high caption row
        ' and a 40-high box beneath it.
        StampaIntestazione(e, 200, 150, _Font, Brushes.DarkBlue, "C", "Richiedente", O, False)
        StampaIntestazione(e, 350, 150, _Font, Brushes.DarkBlue, "C", "Persona autorizzata", O, False)
        StampaIntestazione(e, 500, 150, _Font, Brushes.DarkBlue, "C", "Autorizzazione", O, False)
        StampaIntestazione(e, 650, 150, _Font, Brushes.DarkBlue, "C", "Data", O, False)

        e.Graphics.DrawRectangle(Pens.Gray, 200, O - 2, 150, 18)
        e.Graphics.DrawRectangle(Pens.Gray, 350, O - 2, 150, 18)
        e.Graphics.DrawRectangle(Pens.Gray, 500, O - 2, 150, 18)
        e.Graphics.DrawRectangle(Pens.Gray, 650, O - 2, 150, 18)
        O = O + 16
        e.Graphics.DrawRectangle(Pens.Gray, 200, O - 2, 150, 40)
        e.Graphics.DrawRectangle(Pens.Gray, 350, O - 2, 150, 40)
        e.Graphics.DrawRectangle(Pens.Gray, 500, O - 2, 150, 40)
        e.Graphics.DrawRectangle(Pens.Gray, 650, O - 2, 150, 40)

        ' This font has no unit argument, so it is sized in points (11 pt), unlike the World-unit
        ' fonts used elsewhere on the page.
        Dim _MyFont As New Font("Arial", 11, FontStyle.Italic)
        Dim RST As New ADODB.Recordset
        ' Fills the Richiedente box with the name of the current user, looked up by NomeUtente
        ' with quotes doubled, and with the time of printing.
        RST.Open("Select * from AA_Utenti where Codice = '" & Replace(NomeUtente, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        e.Graphics.DrawString(RST!Nome, _MyFont, _defaultBrush, 205, O)
        e.Graphics.DrawString(Format(Now(), "dd/MM/yyyy HH:mm"), _Font, _defaultBrush, 205, O + 15)
        RST.Close()

        O = 1050
        _Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString($"FIRME", _Font)
        W = TextMeasurement.Width
        ' Centers FIRME on x = 125, left of the signature columns, in the same boxed and shadowed
        ' style as the other captions.
        CurrentX = 125 - W / 2
        LL = CurrentX - 20
        e.Graphics.DrawRectangle(Pens.Gray, LL, O, W + 40, 25)
        e.Graphics.FillRectangle(Brushes.Black, LL + 10, O + 27, W + 35, 4)
        e.Graphics.FillRectangle(Brushes.Black, LL + W + 42, O + 4, 4, 27)
        e.Graphics.DrawString($"FIRME", _Font, Brushes.DarkBlue, CurrentX, O + 5)

        O = 1110
        e.Graphics.FillRectangle(System.Drawing.Brushes.Gray, 50, O, 760, 4)
        _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawString(Format(Now(), "dddd dd MMMM yyyy"), _Font, Brushes.DarkBlue, 80, 1120)
        TextMeasurement = e.Graphics.MeasureString("Report ad esclusivo uso interno", _Font)
        W = TextMeasurement.Width
        CurrentX = 455 - W / 2
        e.Graphics.DrawString("Report ad esclusivo uso interno", _Font, Brushes.DarkBlue, CurrentX, 1120)
        ' NPagina rises on every call, including pages drawn and wiped before FromPage, so the
        ' printed number counts from the start of the document; the total is appended only when
        ' UltimaPaginaDI is non-zero.
        NPagina += 1
        Dim TTestoPage = "Pagina " & NPagina
        If UltimaPaginaDI <> 0 Then TTestoPage = TTestoPage & " di " & UltimaPaginaDI
        TextMeasurement = e.Graphics.MeasureString(TTestoPage, _Font)
        W = TextMeasurement.Width
        CurrentX = 810 - W
        e.Graphics.DrawString(TTestoPage, _Font, Brushes.DarkBlue, CurrentX, 1120)
        ' With no ToPage limit, UltimaPagina follows the highest page rendered so far and Label1
        ' shows it, so after the last page it holds the page count.
        If _PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage
            Label1.Text = "Pagina 1 di " & UltimaPagina
        End If
        PaginaCorrente = 1
        ' Running out of lines ends the job on any page, even one before FromPage, and RS is
        ' closed, so it must be reopened before printing again.
        If RS.EOF = True Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
            Exit Sub
        End If
        ' A ToPage of 0 never equals _currentPage, so with no range printing continues until RS is
        ' empty.
        If _currentPage >= _PDoc.PrinterSettings.FromPage Then
            If _currentPage = _PDoc.PrinterSettings.ToPage Then
                e.HasMorePages = False
                RS.Close()
                PaginaCorrente = 1
            Else
                e.HasMorePages = True
            End If
        Else
            ' Pages before FromPage are rendered only to advance RS and the totals, then wiped;
            ' clearing and resetting the transform let the recursive call draw the next page onto
            ' the same Graphics. With FromPage 3, pages 1 and 2 are drawn and cleared, and page 3
            ' is the one kept.
            e.Graphics.Clear(Color.White)
            e.Graphics.ResetTransform()
            StampaRichiestaAutorizzazione(e)
        End If
    End Sub
End Class
