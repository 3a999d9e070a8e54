' Prints a one-page financial summary for a job, or for a job group, from the already-open RS
' recordset, which holds one row per cost center. The page is built in order. It draws the logo
' and right-aligned titles, then band headings underlined over groups of columns, then per-column
' captions. Next comes one row per record, enriched by extra ADODB queries for the CME amount and
' the paid/to-pay figures. Last come a totals row and an outer frame. It shares class-level state
' with Stampa: the LCol column widths, CurrentX/CurrentY, LRiga, Y1/Y2 and the TotOrdine
' accumulators. TotOrdine is only added to here, so it must be zeroed before the call. RS is
' closed at the end, so it must be reopened before another print.
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.ComponentModel


Partial Public Class PrintForm
    Inherits Form

#Region " RIEPILOGO FINANZIARIO DI COMMESSA "

    ''' <summary>
    ''' PrintPage handler body for the job summary. It always ends with HasMorePages = False, so
    ''' every record in RS has to fit on one page.
    ''' </summary>
    Private Sub RiepilogoFinanziarioDiCommessa(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Counts this page. UltimaPagina is copied from _currentPage at the end and shown in
        ' Label1.
        _currentPage += 1

        Dim HeaderText As String = "Intestazione"
        Dim X1 As Single = 0.0!, X2 As Single = 0.0!, TopY As Single = 0.0!, BottomY As Single = 0.0!, height As Single = 0.0!
        Dim LineHeight As Single
        ' Get margin information via the COMMAPI
        Dim hdc As System.IntPtr = e.Graphics.GetHdc
        Dim RSAux As New ADODB.Recordset
        Dim commessa1 As String
        Dim SL As String
        Dim xx As Long
        Dim perc As String
        Dim num As Double

        Dim v As MarginInfo
        Try
            ' Get margin information via the COMMAPI
            v = New MarginInfo(hdc.ToInt32)
        Finally
            ' Runs even if MarginInfo throws, so later Graphics calls don't fail on a locked HDC.
            e.Graphics.ReleaseHdc(hdc)
        End Try

        ' With Inch units and a 0.01 scale, every coordinate and World-unit font size below is in
        ' hundredths of an inch. For example, x = 1630 is 16.3 inches from the origin.
        e.Graphics.PageUnit = Drawing.GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01

        ' TOLGO MARGINI STAMPANTE
        e.Graphics.TranslateTransform(-v.Left, -v.Top)

        ' Initialize brushes and pens
        Dim headerBrush As Brush = Brushes.LightGray
        Dim borderPen As New Pen(Brushes.Black, 1.0!)
        borderPen.DashStyle = Drawing2D.DashStyle.Dot

        Dim textBrush As Brush = Brushes.Black

        ' Convert margin info
        X1 = e.MarginBounds.Left
        X2 = e.MarginBounds.Right
        ' The top edge is moved up by v.Top to match the origin shift applied by
        ' TranslateTransform above.
        TopY = e.MarginBounds.Top - v.Top
        BottomY = e.MarginBounds.Bottom
        height = BottomY - TopY
        ' Stored in the class field, not a local, so it stays available after this method returns.
        Me.pageWidth = X2 - X1

        ' Get standard text heights
        Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)

        ' Setup rectangles
        Dim headerRect As New RectangleF(X1, TopY, pageWidth, headerHeight)
        Dim footerRect As New RectangleF(X1, headerRect.Bottom, pageWidth, height - headerRect.Height - bodyHeight)
        Dim addressRect As New RectangleF(X1, footerRect.Bottom, pageWidth, bodyHeight * 2)

        ' Save line height
        LineHeight = bodyHeight
        ' Disegno il numero di linee stampabili dentro il report
        Dim iNumRowsOnPage As Integer = Convert.ToInt32(footerRect.Height / LineHeight) - 1

        ' GraphicsUnit.World makes the size follow the page units, so size 10 here means 0.10 inch
        ' tall text, not 10 points.
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        ' The logo is chosen by the active database name. One name uses PictureBox4; every other
        ' database uses PictureBox8. Both are drawn in the same 150x80 box at (50,30).
        If NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(Me.PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(Me.PictureBox8.Image, 50, 30, 150, 80)
        End If

        ' Scrivo gruppo commessa
        Dim DescrizioneGruppo As String = ""
        ' The group description is looked up only in group mode. The code reads Fields straight
        ' away, so the group code is expected to exist in MA_JobGroups; an empty result would fail
        ' on Fields.
        If Gruppo <> "" Then
            RSAux.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            DescrizioneGruppo = RSAux.Fields("Description").Value
            RSAux.Close()
        End If

        ' Scrivo commessa
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        ' Titles are right-aligned by subtracting the measured width from a fixed right edge. For
        ' example, a 300-wide string starts at 1130 - 300 = 830 and ends at 1130.
        If Gruppo = "" Then
            TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 50)
        Else
            TextMeasurement = e.Graphics.MeasureString(Gruppo & " - " & DescrizioneGruppo, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Gruppo & " - " & DescrizioneGruppo, _Font, _defaultBrush, CurrentX_D, 50)
        End If

        ' The job text is always printed, right-aligned to 1625, even in group mode. CurrentX_D
        ' keeps this start x for the optional subtitle below.
        TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
        CurrentX_D = 1625 - TextMeasurement.Width
        e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 50)

        ' Takes the job code before the first " - ". For "C123 - Lavori", L is 4 and Mid(text, 1,
        ' 4) gives "C123". The combo text is expected to contain " - ".
        Dim L As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")
        Dim Commessax As String = Mid(Frm_Operativo.ComboBox1.Text, 1, L)

        ' CME is True only for the specific database checked below and only when CC_CME has at
        ' least one row for this job. It switches both the column 4 caption and the column 4 data
        ' source.
        CME = False
        If NDataBase = "Briririo_Net" Then
            RSAux.Open("Select Top 1 Commessa from CC_CME where Commessa = '" & Replace(Commessax, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If Not RSAux.EOF Then
                CME = True
            End If
            RSAux.Close()
        End If


        ' The subtitle sits 15 units below the job title, starting at the same x as that title.
        If TipoCC = 1 Then
            e.Graphics.DrawString("(Centri di costo 2018)", _Font, _defaultBrush, CurrentX_D, 65)
        End If

        ' Stampo titolo bene separato
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 500

        e.Graphics.DrawString("QUADRO ECONOMICO - FINANZIARIO DI COMMESSA", _Font, _defaultBrush, CurrentX, 80)
        ' Y2 is the y of the band underlines drawn under the heading captions. It is derived from
        ' CurrentY before CurrentY is reset to 150 below.
        Y2 = CurrentY + TextMeasurement.Height + 1
        ' Frames the main title with a box 688 wide and 25 high, starting just left of the title
        ' text.
        DisegnaBordo(e, _defaultPen, 395, 78, 688, 25, 0)

        _Font = New Font("Arial", 10, GraphicsUnit.World)
        e.Graphics.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss") & "", _Font, Brushes.DarkBlue, 50, 1100)

        _Font = New Font("Arial", 8, GraphicsUnit.World)

        ' Headings start at y = 150. Y1 = 148 is the top edge of the outer frame drawn after the
        ' totals.
        CurrentY = 150
        Y1 = 148

        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

        ' Widths of columns 1 to 23, in page units. Bands are centered over the sum of their
        ' columns, and Stampa is passed the matching column numbers.
        LCol(1) = 60
        LCol(2) = 185
        LCol(3) = 5
        LCol(4) = 70
        LCol(5) = 75
        LCol(6) = 55
        LCol(7) = 80
        LCol(8) = 80
        LCol(9) = 50
        LCol(10) = 60
        LCol(11) = 80
        LCol(12) = 50
        LCol(13) = 50
        LCol(14) = 80
        LCol(15) = 55
        LCol(16) = 80
        LCol(17) = 65
        LCol(18) = 60
        LCol(19) = 60
        LCol(20) = 60
        LCol(21) = 70
        LCol(22) = 75
        LCol(23) = 70

        CurrentX = 50
        TextMeasurement = e.Graphics.MeasureString("OPERE", _Font)
        ' Band text is centered over its columns: CurrentX + (sum of widths)/2 - text width/2. For
        ' OPERE this is 50 + 245/2 = 172.5, minus half the measured width.
        e.Graphics.DrawString("OPERE", _Font, _defaultBrush, CurrentX + ((LCol(1) + LCol(2)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, 50, Y2, LRiga, Y2)
        ' LRiga tracks the right end of the previous band; after OPERE it is 50 + 60 + 185 - 5 =
        ' 290. Each later underline runs from LRiga + 5 to LRiga + band width - 5, which leaves a
        ' 10-unit gap between adjacent bands.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        ' CurrentX moves by the band width plus 2 and is used only to center the next band's text.
        CurrentX += LCol(1) + LCol(2) + 2

        If CME = False Then
            TextMeasurement = e.Graphics.MeasureString("BUDGET", _Font)
            e.Graphics.DrawString("BUDGET", _Font, _defaultBrush, CurrentX + ((LCol(3) + LCol(4)) / 2) - TextMeasurement.Width / 2, CurrentY)
        Else
            TextMeasurement = e.Graphics.MeasureString("CME", _Font)
            e.Graphics.DrawString("CME", _Font, _defaultBrush, CurrentX + ((LCol(3) + LCol(4)) / 2) - TextMeasurement.Width / 2, CurrentY)
        End If

        ' For the BUDGET/CME band this runs from 295 to 290 + 5 + 70 - 5 = 360.
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(3) + LCol(4) - 5, Y2)
        LRiga += (LCol(3) + LCol(4))
        CurrentX += (LCol(3) + LCol(4) + 2)

        TextMeasurement = e.Graphics.MeasureString("AUTORIZZAZIONI", _Font)
        e.Graphics.DrawString("AUTORIZZAZIONI", _Font, _defaultBrush, CurrentX + ((LCol(5) + LCol(6) + LCol(7)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(5) + LCol(6) + LCol(7) - 5, Y2)
        LRiga += (LCol(5) + LCol(6) + LCol(7))
        CurrentX += (LCol(5) + LCol(6) + LCol(7) + 2)

        TextMeasurement = e.Graphics.MeasureString("ORDINATO", _Font)
        e.Graphics.DrawString("ORDINATO", _Font, _defaultBrush, CurrentX + ((LCol(8) + LCol(9) + LCol(10)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(8) + LCol(9) + LCol(10) - 5, Y2)
        LRiga += (LCol(8) + LCol(9) + LCol(10))
        CurrentX += (LCol(8) + LCol(9) + LCol(10) + 2)

        TextMeasurement = e.Graphics.MeasureString("ESEGUITO / SAL", _Font)
        e.Graphics.DrawString("ESEGUITA / SAL", _Font, _defaultBrush, CurrentX + ((LCol(11) + LCol(12) + LCol(13)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(11) + LCol(12) + LCol(13) - 5, Y2)
        LRiga += (LCol(11) + LCol(12) + LCol(13))
        CurrentX += (LCol(11) + LCol(12) + LCol(13) + 2)

        TextMeasurement = e.Graphics.MeasureString("FATTURATO NETTO", _Font)
        e.Graphics.DrawString("FATTURATO NETTO", _Font, _defaultBrush, CurrentX + ((LCol(14) + LCol(15)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(14) + LCol(15) - 5, Y2)
        LRiga += (LCol(14) + LCol(15))
        CurrentX += (LCol(14) + LCol(15) + 2)

        TextMeasurement = e.Graphics.MeasureString("FATTURATO IMPONIBILE", _Font)
        e.Graphics.DrawString("FATTURATO IMPONIBILE", _Font, _defaultBrush, CurrentX + ((LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) - 5, Y2)
        LRiga += (LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21))
        CurrentX += (LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 2)

        TextMeasurement = e.Graphics.MeasureString("PAGATO", _Font)
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX + ((LCol(22) + LCol(23) + LCol(24)) / 2) - TextMeasurement.Width / 2, CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(22) + LCol(23) - 5, Y2)
        LRiga += (LCol(22) + LCol(23))

        ' Moves down past the band row: the last measured text height plus 10.
        CurrentY += TextMeasurement.Height + 10

        CurrentX = 50

        ' Column captions all use the same CurrentY, so they form a single row. Only the caption
        ' of column 4 depends on the CME flag.
        Stampa(e, 1, 0, _Font, _defaultBrush, "S", "Codice", CurrentY, False, Nothing, False)
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione", CurrentY, False, Nothing, False)
        If CME = False Then
            Stampa(e, 4, 2, _Font, _defaultBrush, "C", "Attuale", CurrentY, False, Nothing, False)
        Else
            Stampa(e, 4, 2, _Font, _defaultBrush, "C", "Ultima rev.", CurrentY, False, Nothing, False)
        End If
        Stampa(e, 5, 5, _Font, _defaultBrush, "D", "Autorizzato", CurrentY, False, Nothing, False)
        Stampa(e, 6, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", "Da autorizz.", CurrentY, False, Nothing, False)
        Stampa(e, 8, 5, _Font, _defaultBrush, "D", "Ordinato", CurrentY, False, Nothing, False)
        Stampa(e, 9, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", "Da ordinare", CurrentY, False, Nothing, False)
        Stampa(e, 11, 5, _Font, _defaultBrush, "D", "Eseguito", CurrentY, False, Nothing, False)
        Stampa(e, 12, 0, _Font, _defaultBrush, "D", "Ord", CurrentY, False, Nothing, False)
        Stampa(e, 13, 0, _Font, _defaultBrush, "D", "Bdg", CurrentY, False, Nothing, False)
        Stampa(e, 14, 5, _Font, _defaultBrush, "D", "Fatturato", CurrentY, False, Nothing, False)
        Stampa(e, 15, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 16, 5, _Font, _defaultBrush, "D", "Fatt. da SAL", CurrentY, False, Nothing, False)
        Stampa(e, 17, 2, _Font, _defaultBrush, "D", "Acconto", CurrentY, False, Nothing, False)
        Stampa(e, 18, 0, _Font, _defaultBrush, "D", "Ch.Acc.to", CurrentY, False, Nothing, False)
        Stampa(e, 19, 0, _Font, _defaultBrush, "D", "TAG", CurrentY, False, Nothing, False)
        Stampa(e, 20, 0, _Font, _defaultBrush, "D", "Svinc.TAG", CurrentY, False, Nothing, False)
        Stampa(e, 21, 0, _Font, _defaultBrush, "D", "Fatt.netto", CurrentY, False, Nothing, False)
        ' The two last captions use a 9-size bold font so they fit their 70 and 75 widths. The
        ' same font is then used for the section label.
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Stampa(e, 22, 0, _Font, _defaultBrush, "D", "Pagato", CurrentY, False, Nothing, False)
        Stampa(e, 23, 0, _Font, _defaultBrush, "D", "Da pagare", CurrentY, False, Nothing, False)

        CurrentY += TextMeasurement.Height + 10

        ' Stampa costi variabili
        CurrentX = 50
        ' Restores LRiga to the end of the OPERE band before the data section.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "COSTI VARIABILI", CurrentY, True, Nothing, False)
        ' The rule under the captions sits at Y1 + 37 = 185. YTesta keeps that y for the class.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 37, 1630, Y1 + 37)
        YTesta = Y1 + 37

        _Font = New Font("Arial", 10, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += TextMeasurement.Height + 10

        ' One printed line per RS record. Each row prints its values and then adds them into
        ' TotOrdine, which feeds the totals line after the loop.
        Do Until RS.EOF
            _Font = New Font("Calibri", 9, GraphicsUnit.World)
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", RS("Codice").Value, CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("Descrizione").Value.ToString.ToUpper, CurrentY, False, Nothing, False)

            Dim TotRiga As Double = 0

            ' TotRiga is the row's reference amount for percentages and for "da autorizzare". It
            ' is the budget, or the CME amount when CME is set.
            If CME = False Then
                ' Stampo budget
                Stampa(e, 4, 5, _Font, _defaultBrush, "D", Format(RS("Budget").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                TotRiga = RS("Budget").Value
            Else
                Dim s As String
                ' For a single job, the CME amount is looked up for this job and cost center. In
                ' group mode it is summed over all jobs of the group, limited to level-1 CME rows,
                ' and grouped by cost center.
                If Gruppo = "" Then
                    s = "Select Importo from CC_CME as A Left Join CC_CentriDiCosto as B on A.Codice = B.CME where Commessa = '" & Replace(Commessax, "'", "''") & "' and B.Codice = '" & Replace(CStr(RS("Codice").Value), "'", "''") & "'"
                Else
                    s = "Select C.Codice, Sum(Importo) as Importo " &
                        "from DorbeVan_Net.dbo.MA_Jobs as A " &
                        "Left Join CC_CME as B on A.Job = B.Commessa " &
                        "Left Join CC_CentriDiCosto as C on B.Codice = C.CME " &
                        "where B.Livello = 1 and GroupCode = '" & Replace(Gruppo, "'", "''") & "' and C.Codice = '" & Replace(CStr(RS("Codice").Value), "'", "''") & "' " &
                        "Group By C.Codice"
                End If
                ' Stampo CME
                RSAux.Open(s, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ' With no CME row the column shows "0" and TotRiga stays 0. That makes the
                ' percentages below fall into their zero-denominator branch.
                If Not RSAux.EOF Then
                    Stampa(e, 4, 5, _Font, _defaultBrush, "D", Format(RSAux.Fields("Importo").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                    TotRiga = RSAux.Fields("Importo").Value
                Else
                    Stampa(e, 4, 5, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                End If
                RSAux.Close()
            End If

            ' Stampo autorizzato
            Stampa(e, 5, 10, _Font, _defaultBrush, "D", Format(RS("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Stampo %
            If TotRiga = 0 Then
                perc = "100%"
                If TotRiga = 0 And RS("Autorizzazioni").Value = 0 Then
                    perc = ""
                End If
            Else
                num = ((RS("Autorizzazioni").Value / TotRiga) * 100)
                perc = Format(num, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 6, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

            ' Stampo da autorizzare
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(TotRiga - RS("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)

            ' Stampo ordinato
            Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(RS("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' This compares ordered (Contratti) against authorized.
            If RS("Autorizzazioni").Value = 0 Then
                perc = "100%"
                If RS("Autorizzazioni").Value = 0 And RS("Contratti").Value = 0 Then
                    perc = ""
                End If
            Else
                num = ((RS("Contratti").Value / RS("Autorizzazioni").Value) * 100)
                perc = Format(num, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 9, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

            ' Stampo da ordinare
            Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS("Autorizzazioni").Value - RS("Contratti").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)

            ' Stampo SAL
            Stampa(e, 11, 10, _Font, _defaultBrush, "D", Format(RS("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' This compares executed (SAL) against ordered.
            If RS("Contratti").Value = 0 Then
                perc = "100%"
                If RS("Contratti").Value = 0 And RS("SAL").Value = 0 Then
                    perc = ""
                End If
            Else
                num = ((RS("SAL").Value / RS("Contratti").Value) * 100)
                perc = Format(num, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 12, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

            ' This compares SAL against the row's reference amount, either budget or CME.
            If TotRiga = 0 Then
                perc = "100%"
                If TotRiga = 0 And RS("SAL").Value = 0 Then
                    perc = ""
                End If
            Else
                num = ((RS("SAL").Value / TotRiga) * 100)
                perc = Format(num, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 13, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

            ' Stampo fatturato
            Stampa(e, 14, 10, _Font, _defaultBrush, "D", Format(RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' The invoiced percentage uses only the Fatturato field against SAL, not the
            ' five-field sum printed in column 14.
            If RS("SAL").Value = 0 Then
                perc = "100%"
                If RS("SAL").Value = 0 And RS("Fatturato").Value = 0 Then
                    perc = ""
                End If
            Else
                num = ((RS("Fatturato").Value / RS("SAL").Value) * 100)
                perc = Format(num, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 15, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

            ' Stampo fatturato da SAL
            Stampa(e, 16, 10, _Font, _defaultBrush, "D", Format(RS("Fatturato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Stampo acconti
            Stampa(e, 17, 5, _Font, _defaultBrush, "D", Format(RS("Acconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Stampo chiusure acconti
            Stampa(e, 18, 0, _Font, _defaultBrush, "D", Format(RS("ResoAcconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Stampo TAG
            Stampa(e, 19, 0, _Font, _defaultBrush, "D", Format(RS("TAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Stampo svincolo TAG
            Stampa(e, 20, 0, _Font, _defaultBrush, "D", Format(RS("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Stampo fatturato netto
            Stampa(e, 21, 0, _Font, _defaultBrush, "D", Format(RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Quotes in the job code are doubled so it can sit inside the SQL string literal.
            commessa1 = Replace(Commessax, "'", "''")
            If Gruppo <> "" Then
                ' In group mode the first and last characters of GruppoX are dropped, and the
                ' remainder is placed between the quotes of the IN list.
                commessa1 = GruppoX.Substring(1, GruppoX.Length - 2)
            End If
            ' The table name is completed with SuffissoTabelle. Paid and to-pay amounts are summed
            ' for this cost center across the selected jobs.
            SL = "Select Sum(PAGATO) as Pagato, Sum(DAPAGARE) as DaPagare " & _
                 "FROM CC_PAGATO_DAPAGARE_" & SuffissoTabelle & " where CostCenter = '" & Replace(CStr(RS("Codice").Value), "'", "''") & "' AND Job in ('" & commessa1 & "') " & _
                 "GROUP BY CostCenter"
            RSAux.Open(SL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If Not RSAux.EOF Then
                ' Pagato is negated for display and for the total.
                Stampa(e, 22, 5, _Font, _defaultBrush, "D", Format(-RSAux.Fields("Pagato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RSAux.Fields("DaPagare").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                ' Stampo totali
                TotOrdine(22) += -RSAux.Fields("Pagato").Value
                TotOrdine(23) += RSAux.Fields("DaPagare").Value
                TotOrdine(24) += (RS("Fatturato").Value - RSAux.Fields("Pagato").Value - RSAux.Fields("DaPagare").Value)
            Else
                ' With no paid/to-pay row, paid shows "0" and to-pay falls back to the ordered
                ' amount (Contratti), which also goes into TotOrdine(23).
                Stampa(e, 22, 5, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                ' Stampo totali
                TotOrdine(23) += RS("Contratti").Value
                TotOrdine(24) += (RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value)
            End If
            RSAux.Close()

            ' Totals are keyed by column number, so TotOrdine(n) is the sum printed in column n on
            ' the totals line.
            TotOrdine(3) += RS("BudgetIniziale").Value
            TotOrdine(4) += TotRiga
            TotOrdine(5) += RS("Autorizzazioni").Value
            TotOrdine(7) += TotRiga - RS("Autorizzazioni").Value
            TotOrdine(8) += RS("Contratti").Value
            TotOrdine(10) += RS("Autorizzazioni").Value - RS("Contratti").Value
            TotOrdine(11) += RS("SAL").Value
            TotOrdine(14) += RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value
            TotOrdine(16) += RS("Fatturato").Value
            TotOrdine(17) += RS("Acconti").Value
            TotOrdine(18) += RS("ResoAcconti").Value
            TotOrdine(19) += RS("TAG").Value
            TotOrdine(20) += RS("ResoTAG").Value
            TotOrdine(21) += RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value

            ' The cursor has to advance before the loop test, or the Do Until would never reach
            ' EOF.
            RS.MoveNext()
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            ' Row pitch is the height of "X" in the current row font plus 5.
            CurrentY += TextMeasurement.Height + 5
        Loop

        Y2 += 25
        ' The Long assignment rounds CurrentY, and the rule under the last data row is drawn at
        ' that y.
        xx = CurrentY
        e.Graphics.DrawLine(Pens.Black, 45, xx, 1630, xx)
        ' Leaves 35 units between the last row and the totals line.
        CurrentY += 35

        CurrentX = 50

        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, _defaultBrush, CurrentX, CurrentY)
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' Stampo totali
        Stampa(e, 4, 5, _Font, _defaultBrush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 5, 10, _Font, _defaultBrush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' Stampo %
        If TotOrdine(4) = 0 Then
            perc = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then
                perc = ""
            End If
        Else
            num = ((TotOrdine(5) / TotOrdine(4)) * 100)
            perc = Format(num, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 6, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(5) = 0 Then
            perc = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then
                perc = ""
            End If
        Else
            num = ((TotOrdine(8) / TotOrdine(5)) * 100)
            perc = Format(num, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 9, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 11, 10, _Font, _defaultBrush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(8) = 0 Then
            perc = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then
                perc = ""
            End If
        Else
            num = ((TotOrdine(11) / TotOrdine(8)) * 100)
            perc = Format(num, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 12, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

        ' Totals SAL against the total reference amount in column 4, matching the per-row column
        ' 13.
        If TotOrdine(4) = 0 Then
            perc = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then
                perc = ""
            End If
        Else
            num = ((TotOrdine(11) / TotOrdine(4)) * 100)
            perc = Format(num, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 13, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)
        Stampa(e, 14, 10, _Font, _defaultBrush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(11) = 0 Then
            perc = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then
                perc = ""
            End If
        Else
            num = ((TotOrdine(14) / TotOrdine(11)) * 100)
            perc = Format(num, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 15, 0, _Font, _defaultBrush, "D", perc, CurrentY, False, Nothing, False)

        Stampa(e, 16, 10, _Font, _defaultBrush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 17, 5, _Font, _defaultBrush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' Prints the totals of columns 18 to 21 in one loop. It uses the class-level counter i,
        ' and each pass passes 0 as the fourth argument.
        i = 18
        Do
            Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            i = i + 1
        Loop While i <= 21

        Stampa(e, 22, 5, _Font, _defaultBrush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 23, 5, _Font, _defaultBrush, "D", Format(TotOrdine(23), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        ' Closes the table 20 units below the totals line. The frame then joins this bottom rule
        ' to the top at Y1 with verticals at x = 45 and x = 1630.
        Y2 = CurrentY + 20
        e.Graphics.DrawLine(Pens.Black, 45, Y2, 1630, Y2)

        e.Graphics.DrawLine(Pens.Black, 45, Y1, 1630, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, 1630, Y1, 1630, Y2)

        TotaliGenerali = False

        ' The report is always a single page, however many rows RS contained.
        e.HasMorePages = False

        ' RS is closed here, so a preview refresh or a reprint needs it opened again first.
        RS.Close()
        PaginaCorrente = 1
        ' The label shows page 1 of the count accumulated in _currentPage.
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & UltimaPagina

    End Sub

#End Region


End Class
