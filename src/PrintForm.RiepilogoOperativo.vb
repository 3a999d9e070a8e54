' Draws one page of a per-job cost report each time PrintPage is raised, with one row per cost
' centre and a totals row at the end. The job code comes from the text of Frm_Operativo.ComboBox1
' and the rows come from the shared recordset RS. For each row, two further queries on Db fetch
' the level-1 CME budget and the paid and unpaid sums. Row values are added into the shared
' TotOrdine array, which nothing here clears. When the next row would start below y=700, the page
' frame is closed, HasMorePages is set and the method returns with RS still on that row. The final
' call prints the totals, closes RS and records the page count in UltimaPagina and Label1.
Imports System.Net.Mail
Imports ADODB

Partial Public Class PrintForm
    Inherits Form

    Private Sub RiepilogoFinanziarioDiCommessa_A4(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Each call draws exactly one page, so _currentPage counts the pages emitted so far; its
        ' value after the last call becomes UltimaPagina.
        _currentPage += 1
        '**************************************************************************************************************************************
        'INTESTAZIONE
        '**************************************************************************************************************************************
        Dim Intestazione As String = "Intestazione"

        Dim Left As Single = 0
        Dim Right As Single = 0
        Dim Top As Single = 0
        Dim Bottom As Single = 0
        Dim Height As Single = 0

        ' The device context is only needed to build MarginInfo, and the Finally block releases it
        ' at once, because Graphics drawing calls fail while an HDC taken from it is still held.
        Dim hDC As IntPtr = e.Graphics.GetHdc

        Dim Rs1 As ADODB.Recordset
        Rs1 = New Recordset
        Dim Rs2 As ADODB.Recordset
        Rs2 = New Recordset

        ' Get the display context device, make the following calculations,
        ' then release the display context.
        Dim mi As MarginInfo
        Try
            mi = New MarginInfo(hDC.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hDC)
        End Try

        ' From here on every coordinate, and every font created with GraphicsUnit.World, is in
        ' hundredths of an inch, so x=1150 lies 11.5 inches from the origin and a 10-unit font has
        ' an em size of 0.1 inch.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 1 / 100

        ' The MarginBounds are relative to the window pane and not the actual device coordinates.
        ' Therefore, translate the device coordinates to the window pane coordinates.
        e.Graphics.TranslateTransform(-mi.Left, -mi.Top)

        ' Define some commonly used safe brushes and pens.
        Dim GhostBrush As Brush = Brushes.LightGray
        Dim AcuteAnglePen As Pen = New Pen(Brushes.Black, 1.0F)
        AcuteAnglePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Dim BodyBrush As Brush = Brushes.Black

        ' Top subtracts mi.Top on top of the translation above; everything drawn below is placed
        ' at fixed coordinates rather than from these margins.
        Left = e.MarginBounds.Left
        Right = e.MarginBounds.Right
        Top = e.MarginBounds.Top - mi.Top
        Bottom = e.MarginBounds.Bottom

        ' Entire printing height for the report.
        Height = Bottom - Top
        ' Entire printing width for the report.
        pageWidth = Right - Left

        'Modificando il margine di stampa la posizione si sposta.
        '*************************************************************************************************************************************
        'FINE INTESTAZIONE
        '*************************************************************************************************************************************

        ' Define the header, body and footer area.
        Dim headerRectangle As RectangleF
        Dim bodyRectangle As RectangleF
        Dim footerRectangle As RectangleF

        ' Get the font height for page header and footer.
        Dim headerFontHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyFontHeight As Single = _bodyFont.GetHeight(e.Graphics)

        ' The header rectangle span the entire page width.
        headerRectangle = New RectangleF(Left, Top, pageWidth, headerFontHeight)

        ' The format rectangle span the entire page width.
        bodyRectangle = New RectangleF(Left, headerRectangle.Bottom, pageWidth, Height - headerRectangle.Height - bodyFontHeight)

        ' The footer rectangle span the entire page width. 
        footerRectangle = New RectangleF(Left, bodyRectangle.Bottom, pageWidth, bodyFontHeight * 2)

        ' The line length before wrapping.
        Dim lineLength As Single = bodyFontHeight

        ' The entire lines in the body area.
        Dim lineCount As Integer = Convert.ToInt32((bodyRectangle.Height / lineLength)) - 1

        '***************************RIQUADRO INTESTAZIONE AZIENDA ALTO SINISTRA***************************
        _Font = New Font("Arial", 10, GraphicsUnit.World)
        ' The logo depends on which database the program is connected to, and both variants are
        ' drawn in the same 150 by 80 box at (50, 30).
        If NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If

        '***************************INTESTAZIONE COMMESSA ALTA DESTRA***************************
        _Font.Dispose()
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        ' The job title is measured so it can be right-aligned: it starts at 1150 minus its width,
        ' so it ends on the same x=1150 line as the frame's right rule.
        TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
        CurrentX_D = 1150 - TextMeasurement.Width
        e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 50)
        ' The job code is everything before the first " - " in the combo text: "C123 - North site"
        ' gives IndexOf = 4 and Mid(text, 1, 4) = "C123". The text must contain " - ", because an
        ' index of -1 makes Mid fail with a negative length.
        Dim IndexCommessa As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")
        Dim CodiceCommessa As String = Mid(Frm_Operativo.ComboBox1.Text, 1, IndexCommessa)

        '***************************TITOLO DOCUMENTO CENTRATO***************************
        _Font.Dispose()
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 300
        e.Graphics.DrawString("QUADRO ECONOMICO - OPERATIVO DI COMMESSA", _Font, _defaultBrush, CurrentX, 80)

        ''***************************RIQUADRO AL CENTRO***************************
        DisegnaBordo(e, _defaultPen, 245, 78, 588, 25, 0)

        _Font.Dispose()
        _Font = New Font("Arial", 10, GraphicsUnit.World)
        ' The footer stamp uses the time at which this page is drawn, so pages of one run can show
        ' different seconds.
        e.Graphics.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 790)

        ''***************************RIQUADRI COMMESSE ALTA***************************
        _Font.Dispose()
        _Font = New Font("Arial", 8, GraphicsUnit.World)
        ' CurrentY and Y1 are reset on every call, so a continuation page repeats the whole
        ' heading block and its frame starts again at y=148.
        CurrentY = 150
        Y1 = 148

        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

        ' Widths are in hundredths of an inch. Columns 1 to 17 add up to 1090, so, starting from
        ' x=50, the headed columns end at 1140, inside the frame's right rule at 1150.
        LCol(1) = 60 'Codice
        LCol(2) = 130 'Descrizione
        LCol(3) = 60 'CME
        LCol(4) = 75 'CME
        LCol(5) = 75 'Autorizz.
        LCol(6) = 40 '%
        LCol(7) = 70 'Da autorizzare
        LCol(8) = 75 'Contratti subappalti
        LCol(9) = 35 '%
        LCol(10) = 70 'Da ordinare
        LCol(11) = 75 'Eseguita
        LCol(12) = 35 '%
        LCol(13) = 35 '%
        LCol(14) = 80 'Fatturato
        LCol(15) = 35 '%
        LCol(16) = 70 'Pagato
        LCol(17) = 70 'Da pagare
        LCol(18) = 60 'Davalutare
        LCol(19) = 60 'Totale perdite probabile e potenziale
        LCol(20) = 60 'Incidenza costi da ricavare
        LCol(21) = 70 'Stima perdite rese e riserve
        LCol(22) = 70 'Stima perdite complessiva
        LCol(23) = 55 'Differenza di aritenza margine complessivo
        LCol(24) = 55 'Margine su autorizzazioni
        CurrentX = 50


        ' Each group heading is centred over the summed width of its columns. OPERE spans 60 + 130
        ' = 190, so its centre is at 50 + 95 = 145, and its underline runs from 50 to 235, 5 short
        ' of the group's right edge.
        TextMeasurement = e.Graphics.MeasureString("OPERE", _Font)
        Y2 = CurrentY + TextMeasurement.Height + 1
        e.Graphics.DrawString("OPERE", _Font, _defaultBrush, CurrentX + ((LCol(1) + LCol(2)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, 50, Y2, 50 + LCol(1) + LCol(2) - 5, Y2)

        ' LRiga tracks where the previous group ends less 5. Each later underline starts 5 past it
        ' and stops 5 short of its own group's width, so adjacent underlines stay separated, e.g.
        ' the second runs from 240 to 365 and the third starts at 375.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        CurrentX += LCol(1) + LCol(2) + 2

        TextMeasurement = e.Graphics.MeasureString("CME", _Font)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(3) + LCol(4) - 5, Y2)
        LRiga += LCol(3) + LCol(4)
        CurrentX += LCol(3) + LCol(4) + 2
        TextMeasurement = e.Graphics.MeasureString("AUTORIZZAZIONI", _Font)
        e.Graphics.DrawString("AUTORIZZAZIONI", _Font, _defaultBrush, CurrentX + ((LCol(5) + LCol(6) + LCol(7)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(5) + LCol(6) + LCol(7) - 5, Y2)
        LRiga += LCol(5) + LCol(6) + LCol(7)
        CurrentX += LCol(5) + LCol(6) + LCol(7) + 2
        TextMeasurement = e.Graphics.MeasureString("ORDINATO", _Font)
        e.Graphics.DrawString("ORDINATO", _Font, _defaultBrush, CurrentX + ((LCol(8) + LCol(9) + LCol(10)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(8) + LCol(9) + LCol(10) - 5, Y2)
        LRiga += LCol(8) + LCol(9) + LCol(10)
        CurrentX += LCol(8) + LCol(9) + LCol(10) + 2
        TextMeasurement = e.Graphics.MeasureString("ESEGUITO / SAL", _Font)
        e.Graphics.DrawString("ESEGUITA / SAL", _Font, _defaultBrush, CurrentX + ((LCol(11) + LCol(12) + LCol(13)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(11) + LCol(12) + LCol(13) - 5, Y2)
        LRiga += LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(11) + LCol(12) + LCol(13) + 2
        TextMeasurement = e.Graphics.MeasureString("FATT.NETTO", _Font)
        e.Graphics.DrawString("FATT.NETTO", _Font, _defaultBrush, CurrentX + ((LCol(14) + LCol(15)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(14) + LCol(15) - 5, Y2)
        LRiga += LCol(14) + LCol(15)
        CurrentX += LCol(14) + LCol(15) + 2
        TextMeasurement = e.Graphics.MeasureString("PAGATO", _Font)
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX + ((LCol(16) + LCol(17)) / 2) - (TextMeasurement.Width / 2), CurrentY)
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(16) + LCol(17) - 5, Y2)
        LRiga += LCol(16) + LCol(17)
        ' All group headings share one font, so advancing by the PAGATO measurement puts the
        ' column captions on a single line below them.
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50


        Stampa(e, 1, 0, _Font, _defaultBrush, "S", "Codice", CurrentY, False, Nothing, False)
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione", CurrentY, False, Nothing, False)
        Stampa(e, 4, 10, _Font, _defaultBrush, "D", "CME", CurrentY, False, Nothing, False)
        Stampa(e, 5, 20, _Font, _defaultBrush, "D", "Autorizzato", CurrentY, False, Nothing, False)
        Stampa(e, 6, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", "Da autorizz.", CurrentY, False, Nothing, False)
        Stampa(e, 8, 20, _Font, _defaultBrush, "D", "Ordinato", CurrentY, False, Nothing, False)
        Stampa(e, 9, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", "Da ordinare", CurrentY, False, Nothing, False)
        Stampa(e, 11, 20, _Font, _defaultBrush, "D", "Eseguito", CurrentY, False, Nothing, False)
        Stampa(e, 12, 0, _Font, _defaultBrush, "D", "Ord", CurrentY, False, Nothing, False)
        Stampa(e, 13, 0, _Font, _defaultBrush, "D", "Bdg", CurrentY, False, Nothing, False)
        Stampa(e, 14, 20, _Font, _defaultBrush, "D", "Fatturato", CurrentY, False, Nothing, False)
        Stampa(e, 15, 0, _Font, _defaultBrush, "C", "%", CurrentY, False, Nothing, False)
        Stampa(e, 16, 20, _Font, _defaultBrush, "D", "Pagato", CurrentY, False, Nothing, False)
        Stampa(e, 17, 20, _Font, _defaultBrush, "D", "Da pagare", CurrentY, False, Nothing, False)


        ' TextMeasurement still holds the 10-unit bold PAGATO measurement, so this step and the
        ' one below advance by that height even though the note uses a 7-unit font.
        CurrentY += TextMeasurement.Height + 5
        CurrentX = 50
        _Font.Dispose()
        _Font = New Font("Arial", 7, FontStyle.Bold, GraphicsUnit.World)
        ' The small note sits under column 17's caption, because the still-to-pay figure below is
        ' computed from Autorizzazioni rather than from orders.
        Stampa(e, 17, 20, _Font, _defaultBrush, "D", "(su autorizzato)", CurrentY, False, Nothing, False)

        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50

        LRiga = 50 + LCol(1) + LCol(2) - 5

        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "COSTI VARIABILI", CurrentY, True, Nothing, False)

        ' The rule under the heading is drawn at the fixed Y1 + 37 = 185, and YTesta keeps that
        ' position.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 37, 1150, Y1 + 37)
        YTesta = Y1 + 37
        ''***************************FINE STAMPA RIQUADRI COMMESSE***************************
        ''***************************FINE STAMPA PARTE ALTA***************************

        _Font.Dispose()
        _Font = New Font("Calibri", 10, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        ' Rows are spaced by the height of "X" in 10-unit Calibri plus 5, and the first row starts
        ' a further 10 below the section label.
        CurrentY += TextMeasurement.Height + 10
        Dim PercAutorizzazioni As String
        Dim VarAutorizzazioni As Double
        Dim PercContratti As String
        Dim VarContratti As Double
        Dim PercSAL As String
        Dim VarSAL As Double
        Dim PercFatt As String
        Dim VarFatt As Double
        ' RS must already be open on the cost centres and positioned on the first row; it is read
        ' to the end here, over as many pages as it takes, and closed at the bottom, so it has to
        ' be reopened before this report prints again.
        Do While Not RS.EOF
            ' A cost centre that would start past 700 leaves no room for the totals above the
            ' footer, so it goes on a new page once this page's frame is closed; the totals keep
            ' adding up.
            If CurrentY > 700 Then
                Y2 = CurrentY
                e.Graphics.DrawLine(Pens.Black, 45, Y2, 1150, Y2)
                e.Graphics.DrawLine(Pens.Black, 45, Y1, 1150, Y1)
                e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
                e.Graphics.DrawLine(Pens.Black, 1150, Y1, 1150, Y2)
                ' HasMorePages makes the print engine raise PrintPage again, and since RS was not
                ' moved, the row that did not fit is the first one printed on the next page.
                e.HasMorePages = True
                Exit Sub
            End If

            Stampa(e, 1, 0, _Font, _defaultBrush, "S", RS.Fields("Codice").Value, CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("Descrizione").Value.ToString.ToUpper, CurrentY, False, Nothing, False)

            ' The budget is taken from the CME entry that this cost centre points to, restricted
            ' to Livello 1 and this job; single quotes in both values are doubled so they stay
            ' inside the SQL string literals.
            Dim QCME As String = "Select Importo as Budget from CC_CME as A left Join CC_CentriDiCosto as B on A.Codice = B.CME where B.Codice = '" & Replace(Convert.ToString(RS.Fields("Codice").Value), "'", "''") & "' and Livello = 1 and Commessa = '" & Replace(CodiceCommessa, "'", "''") & "'"
            ' Rs2 and Rs1 are reused for every row, so each must be closed before the next Open
            ' (Rs1 after the paid figures, Rs2 at the end of the row), since ADO raises an error
            ' when Open is called on an open recordset.
            Rs2.Open(QCME, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Stampa(e, 4, 10, _Font, _defaultBrush, "D", Format(Rs2.Fields("Budget").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Stampa(e, 5, 10, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' A ratio with a zero base prints 100%, or nothing when the numerator is zero too.
            ' Otherwise it is rounded to a whole percent with negatives in parentheses: 45,000
            ' authorised on a 60,000 budget gives 75%, and -3,000 on 60,000 gives (5)%.
            If Rs2.Fields("Budget").Value = 0 Then
                PercAutorizzazioni = "100%"
                If Rs2.Fields("Budget").Value = 0 And RS.Fields("Autorizzazioni").Value = 0 Then PercAutorizzazioni = ""
            Else
                VarAutorizzazioni = (((RS.Fields("Autorizzazioni").Value) / Rs2.Fields("Budget").Value) * 100)
                PercAutorizzazioni = Format(VarAutorizzazioni, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 6, 0, _Font, _defaultBrush, "D", PercAutorizzazioni, CurrentY, False, Nothing, False)
            ' The amount still to authorise is budget minus authorised, e.g. 60,000 - 45,000 =
            ' 15,000; authorising more than the budget prints the excess in parentheses.
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(Rs2.Fields("Budget").Value - RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
            Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Each stage is measured against the one before it: ordered against authorised here,
            ' and executed against ordered next.
            If RS.Fields("Autorizzazioni").Value = 0 Then
                PercContratti = "100%"
                If RS.Fields("Autorizzazioni").Value = 0 And RS.Fields("Contratti").Value = 0 Then PercContratti = ""
            Else
                VarContratti = (((RS.Fields("Contratti").Value) / RS.Fields("Autorizzazioni").Value) * 100)
                PercContratti = Format(VarContratti, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 9, 0, _Font, _defaultBrush, "D", PercContratti, CurrentY, False, Nothing, False)
            Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value - RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
            Stampa(e, 11, 10, _Font, _defaultBrush, "D", Format(RS.Fields("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            If RS.Fields("Contratti").Value = 0 Then
                PercSAL = "100%"
                If RS.Fields("Contratti").Value = 0 And RS.Fields("SAL").Value = 0 Then PercSAL = ""
            Else
                VarSAL = ((RS.Fields("SAL").Value) / RS.Fields("Contratti").Value) * 100
                PercSAL = Format(VarSAL, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 12, 0, _Font, _defaultBrush, "D", PercSAL, CurrentY, False, Nothing, False)
            ' Column 13 shows the executed figure as a share of the CME budget rather than of the
            ' orders, reusing PercSAL after column 12 has already been printed.
            If Rs2.Fields("Budget").Value = 0 Then
                PercSAL = "100%"
                If Rs2.Fields("Budget").Value = 0 And RS.Fields("SAL").Value = 0 Then PercSAL = ""
            Else
                VarSAL = (((RS.Fields("SAL").Value) / Rs2.Fields("Budget").Value) * 100)
                PercSAL = Format(VarSAL, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 13, 0, _Font, _defaultBrush, "D", PercSAL, CurrentY, False, Nothing, False)
            ' The same five-field sum is printed, compared with SAL and added into TotOrdine(14),
            ' so all three stay consistent.
            Dim Fatturato As Double = RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
            Stampa(e, 14, 2, _Font, _defaultBrush, "D", Format(Fatturato, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Invoiced is measured against executed, e.g. 30,000 invoiced on 40,000 executed gives
            ' 75%.
            If RS.Fields("SAL").Value = 0 Then
                PercFatt = "100%"
                If RS.Fields("SAL").Value = 0 And Fatturato = 0 Then PercFatt = ""
            Else
                VarFatt = ((Fatturato) / RS.Fields("SAL").Value) * 100
                PercFatt = Format(VarFatt, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 15, 0, _Font, _defaultBrush, "D", PercFatt, CurrentY, False, Nothing, False)
            ' The paid figures come from a table whose name ends in SuffissoTabelle; with both the
            ' cost centre and the job fixed, GROUP BY CostCenter yields at most one row.
            Dim QPagato As String = "Select Sum(PAGATO) as Pagato, Sum(DAPAGARE) as DaPagare FROM CC_PAGATO_DAPAGARE_" & SuffissoTabelle & " where CostCenter = '" & Replace(Convert.ToString(RS.Fields("Codice").Value), "'", "''") & "' AND Job = '" & Replace(CodiceCommessa, "'", "''") & "' GROUP BY CostCenter"
            Rs1.Open(QPagato, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If Not Rs1.EOF Then
                ' The paid sum is negated for display, so a stored -40,000 prints as 40,000, while
                ' the still-to-pay column adds the raw sum to Autorizzazioni: 100,000 + (-40,000)
                ' = 60,000.
                Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(-Rs1.Fields("Pagato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value + (Rs1.Fields("Pagato").Value), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                TotOrdine(16) += -Rs1.Fields("Pagato").Value
                TotOrdine(17) += RS.Fields("Autorizzazioni").Value + (Rs1.Fields("Pagato").Value)
            Else
                ' With no paid rows, the paid column shows 0, the whole authorised amount counts
                ' as still to pay, and TotOrdine(16) is left unchanged.
                Stampa(e, 16, 0, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                TotOrdine(17) += RS.Fields("Autorizzazioni").Value
            End If
            Rs1.Close()

            ' Totals build up in TotOrdine, indexed by column number; on a continuation page they
            ' still include the rows of earlier pages.
            TotOrdine(3) += RS.Fields("BudgetIniziale").Value
            TotOrdine(4) += Rs2.Fields("Budget").Value
            TotOrdine(5) += RS.Fields("Autorizzazioni").Value
            TotOrdine(7) += Rs2.Fields("Budget").Value - RS.Fields("Autorizzazioni").Value
            TotOrdine(8) += RS.Fields("Contratti").Value
            TotOrdine(10) += RS.Fields("Autorizzazioni").Value - RS.Fields("Contratti").Value
            TotOrdine(11) += RS.Fields("SAL").Value
            TotOrdine(14) += Fatturato
            Rs2.Close()
            ' RS advances only after the row is fully printed and added, so the page-break check
            ' at the top of the loop never skips or repeats a row.
            RS.MoveNext()
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            CurrentY += TextMeasurement.Height + 5
        Loop
        Y2 += 25
        ' The closing rule goes where the next row would have started, and the totals row sits 35
        ' below it.
        Dim Y As Long = CurrentY
        e.Graphics.DrawLine(Pens.Black, 45, Y, 1150, Y)
        CurrentY += 35

        ''***************************TOTALE IN BASSO***************************
        CurrentX = 50
        _Font.Dispose()
        _Font = New Font("Calibri", 10, FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, _defaultBrush, CurrentX, CurrentY)


        ' Total percentages are recomputed from the summed amounts, not averaged from the rows:
        ' rows of 50 on 100 and 30 on 200 give 80 on 300, printed as 27%, not the mean of 50% and
        ' 15%.
        Stampa(e, 4, 10, _Font, _defaultBrush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 5, 10, _Font, _defaultBrush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(4) = 0 Then
            PercAutorizzazioni = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then PercAutorizzazioni = ""
        Else
            VarAutorizzazioni = ((TotOrdine(5)) / TotOrdine(4)) * 100
            PercAutorizzazioni = Format(VarAutorizzazioni, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 6, 0, _Font, _defaultBrush, "D", PercAutorizzazioni, CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(5) = 0 Then
            PercContratti = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then PercContratti = ""
        Else
            VarContratti = ((TotOrdine(8)) / TotOrdine(5)) * 100
            PercContratti = Format(VarContratti, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 9, 0, _Font, _defaultBrush, "D", PercContratti, CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 11, 10, _Font, _defaultBrush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(8) = 0 Then
            PercSAL = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then PercSAL = ""
        Else
            VarSAL = ((TotOrdine(11)) / TotOrdine(8)) * 100
            PercSAL = Format(VarSAL, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 12, 0, _Font, _defaultBrush, "D", PercSAL, CurrentY, False, Nothing, False)
        ' As in the rows, column 13 divides the executed total by the budget total instead of the
        ' orders total.
        If TotOrdine(4) = 0 Then
            PercSAL = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then PercSAL = ""
        Else
            VarSAL = ((TotOrdine(11)) / TotOrdine(4)) * 100
            PercSAL = Format(VarSAL, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 13, 0, _Font, _defaultBrush, "D", PercSAL, CurrentY, False, Nothing, False)
        Stampa(e, 14, 10, _Font, _defaultBrush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(11) = 0 Then
            PercFatt = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then PercFatt = ""
        Else
            VarFatt = ((TotOrdine(14)) / TotOrdine(11)) * 100
            PercFatt = Format(VarFatt, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 15, 0, _Font, _defaultBrush, "D", PercFatt, CurrentY, False, Nothing, False)
        Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' The frame's bottom rule sits 20 below the totals row, and the top and side rules then
        ' close the frame from Y1 down to it, as the page-break branch does at CurrentY.
        Y2 = CurrentY + 20
        e.Graphics.DrawLine(Pens.Black, 45, Y2, 1150, Y2)


        '+++++++++++++++++++++++++ FILI CORNICE SOTTOTITOLO VERTICALI
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 1150, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, 1150, Y1, 1150, Y2)
        TotaliGenerali = False
        ' This is the last page: every cost centre has been printed.
        e.HasMorePages = False
        RS.Close()

        ' After a full run the page display returns to the first page. UltimaPagina takes the
        ' _currentPage value reached by this last call, e.g. 3 after three calls if the counter
        ' started from 0.
        PaginaCorrente = 1

        UltimaPagina = _currentPage

        ' The label is built from those two values, e.g. "Pagina 1 di 3".
        Label1.Text = "Pagina 1 di " & UltimaPagina

    End Sub

End Class
