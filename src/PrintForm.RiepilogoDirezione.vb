' Draws a one-page summary of the variable costs of a job or a job group onto a print page. For
' each cost centre it shows the budget, authorisations, orders, progress, invoicing and payments,
' then a totals row. The single method first sets up coordinates in hundredths of an inch and
' draws the logo, titles and a two-row column header. It then walks RS from its current position
' until EOF, printing one line per row and running extra queries on Db for the budget and for the
' paid and to-pay amounts. Each printed figure is also added to the shared TotOrdine array, which
' the totals row reads after the loop, and the method closes RS and ends the print job after this
' page.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ADODB

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gruppo sets the scope. An empty string prints the job chosen in Frm_Operativo.ComboBox1;
    ''' otherwise it prints the group with that code, which changes the title, the budget query and
    ''' the payments query.
    ''' </summary>
    Private Sub RiepilogoFinanziarioDiCommessa_Direzione(ByVal e As PrintPageEventArgs, ByVal Gruppo As String)
        Dim H As Single, W As Single, myPrintingBrush As Brush, myPen As Pen
        Dim TB As Brush, LMar As Single, TMar As Single, BMar As Single, RMar As Single, blockHeight As Single
        Dim myMargins As MarginInfo
        ' PageToStamp is reset to 1 and the shared page counter is advanced before drawing; that
        ' counter later becomes the last-page number shown in Label1.
        PageToStamp = 1
        _currentPage += 1
        Dim ARighello As Single
        Dim Sottoscorta As String = ""
        Dim IntestazioneHeight As Single = 0
        Dim BodyHeight As Single = 0
        Dim FooterHeight As Single = 0
        Dim PageTop As Single = 0
        Dim PageBottom As Single = 0
        Dim TotalBlockHeight As Single = 0
        H = e.Graphics.DpiY
        W = e.Graphics.DpiX
        Dim RsTMP As New ADODB.Recordset
        ' The device context is held only long enough to build MarginInfo and is released in
        ' Finally, even if MarginInfo throws, because GDI+ calls on e.Graphics fail while its HDC
        ' is held.
        Dim hdc As IntPtr = e.Graphics.GetHdc()
        Try
            myMargins = New MarginInfo(hdc.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try
        ' From here on one unit is a hundredth of an inch, so every literal coordinate below, such
        ' as 1130 or 1150, is in hundredths of an inch; the translation moves the origin back by
        ' the MarginInfo left and top offsets.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01!
        e.Graphics.TranslateTransform(-myMargins.Left, -myMargins.Top)
        Dim myShadowBrush As Brush = Brushes.LightGray
        myPen = New Pen(Brushes.Black, 1)
        myPen.DashStyle = DashStyle.Dot
        myPrintingBrush = Brushes.Black
        LMar = e.MarginBounds.Left
        RMar = e.MarginBounds.Right
        ' Only the top margin has the MarginInfo offset removed; left, right and bottom are taken
        ' from MarginBounds as they are.
        TMar = e.MarginBounds.Top - myMargins.Top
        BMar = e.MarginBounds.Bottom
        TotalBlockHeight = BMar - TMar
        pageWidth = RMar - LMar
        ' GetHeight with the Graphics returns line spacing in the page units just set, so these
        ' heights are in hundredths of an inch too.
        Dim HeaderLineHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim BodyLineHeight As Single = _bodyFont.GetHeight(e.Graphics)
        Dim IntestazioneBlock As New RectangleF(LMar, TMar, pageWidth, HeaderLineHeight)
        ' The body takes the height left after removing the header line and one body line; the
        ' footer starts at the body's bottom edge and is two body lines tall.
        Dim BodyBlock As New RectangleF(LMar, IntestazioneBlock.Bottom, pageWidth, TotalBlockHeight - IntestazioneBlock.Height - BodyLineHeight)
        Dim FooterBlock As New RectangleF(LMar, BodyBlock.Bottom, pageWidth, BodyLineHeight * 2)
        Dim myLineHeight As Single = BodyLineHeight
        ' Example: a 900-unit body with 15-unit lines gives CInt(60) - 1 = 59 lines; CInt rounds
        ' half to even, so 59.5 would become 60 before the subtraction.
        Dim myLinesPerBlock As Integer = CInt(BodyBlock.Height / myLineHeight) - 1
        ' The job code is the combo text before the first " - ", e.g. "ABC-01 - Site works" gives
        ' "ABC-01". Text without that separator makes IndexOf return -1, and Mid then raises an
        ' ArgumentException for the negative length.
        Dim intPos As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")
        Dim SuffissoTab As String = Mid(Frm_Operativo.ComboBox1.Text, 1, intPos)
        ' For print type 3003 one fixed job code is swapped for another before any query uses
        ' SuffissoTab.
        If SuffissoTab = "CINIS-ATF" And TipoStampa = 3003 Then SuffissoTab = "CINIS-APP"
        ' Cme ends True only when the database name matches and CC_CME has at least one row for
        ' the job; it switches the budget column to CME figures and changes its headings.
        Cme = False
        If NDataBase = "Briririo_Net" Then
            ' Apostrophes are doubled so the value stays inside the SQL string literal; the same
            ' escaping is applied to every value joined into the queries below.
            RsTMP.Open("Select Top 1 Commessa from CC_CME where Commessa = '" & Replace(SuffissoTab, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If Not RsTMP.EOF Then Cme = True
            RsTMP.Close()
        End If
        ' World-unit fonts follow the page transform, so size 11 here means 0.11 inch, not 11
        ' points.
        _Font = New Font("Arial", 11, GraphicsUnit.World)
        If NDataBase = "Briririo_Net" Then
            ' The logo is placed at 0.5 by 0.3 inch and scaled to 1.5 by 0.8 inches; which image
            ' is used depends on the database name.
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If
        Dim Descrizione As String = ""
        If Gruppo <> "" Then
            ' The group's Description is read from the first row without an EOF check, so the
            ' group code must exist in MA_JobGroups.
            RsTMP.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Descrizione = RsTMP("Description").Value
            RsTMP.Close()
        End If
        _Font = New Font("Arial", 13, FontStyle.Bold, GraphicsUnit.World)
        If Gruppo = "" Then
            TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
            ' Right-aligns the title so it ends at x = 1130: a text 400 units wide starts at 730.
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 60)
        Else
            TextMeasurement = e.Graphics.MeasureString(Gruppo & " - " & Descrizione, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Gruppo & " - " & Descrizione, _Font, _defaultBrush, CurrentX_D, 60)
        End If
        _Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.World)
        ' The place and today's date go above the title, right-aligned to the same 1130 edge.
        TextMeasurement = e.Graphics.MeasureString("Milano, " & Format(Now(), "dd/MM/yyyy"), _Font)
        CurrentX_D = 1130 - TextMeasurement.Width
        e.Graphics.DrawString("Milano, " & Format(Now(), "dd/MM/yyyy"), _Font, _defaultBrush, CurrentX_D, 35)
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 307
        e.Graphics.DrawString("QUADRO ECONOMICO - FINANZIARIO PASSIVO DI COMMESSA", _Font, _defaultBrush, CurrentX, 90)
        Y2 = CurrentY + TextMeasurement.Height + 1
        DisegnaBordo(e, _defaultPen, 295, 88, 588, 25, 0)
        CurrentY = 150
        Y1 = 148
        'DEFINIZIONE COLONNE
        LCol(1) = 1
        LCol(2) = 155
        LCol(3) = 5
        LCol(4) = 75
        LCol(5) = 65
        LCol(6) = 1
        LCol(7) = 75
        LCol(8) = 65
        LCol(9) = 1
        LCol(10) = 55
        LCol(11) = 65
        LCol(12) = 1
        LCol(13) = 1
        LCol(14) = 55
        LCol(15) = 1
        LCol(16) = 62
        LCol(17) = 56
        LCol(18) = 61
        LCol(19) = 61
        LCol(20) = 53
        LCol(21) = 61
        LCol(22) = 65
        LCol(23) = 60
        LCol(24) = 0

        _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 50
        TextMeasurement = e.Graphics.MeasureString("OPERE", _Font)
        ' Centring example: OPERE spans slots 1 and 2, so its centre is 50 + (1 + 155) / 2 = 128
        ' and the text starts at 128 minus half its width.
        e.Graphics.DrawString("OPERE", _Font, _defaultBrush, CurrentX + (LCol(1) + LCol(2)) / 2 - TextMeasurement.Width / 2, CurrentY)
        ' LRiga tracks the right edge of the groups drawn so far, starting 5 units inside the
        ' first group's right edge.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        CurrentX += LCol(1) + LCol(2) + 2
        ' The second group's heading reads BUDGET or CME according to the Cme flag found above.
        If Cme = False Then
            TextMeasurement = e.Graphics.MeasureString("BUDGET", _Font)
            e.Graphics.DrawString("BUDGET", _Font, _defaultBrush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        Else
            TextMeasurement = e.Graphics.MeasureString("CME", _Font)
            e.Graphics.DrawString("CME", _Font, _defaultBrush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        End If
        LRiga += LCol(3) + LCol(4)
        CurrentX += LCol(3) + LCol(4) + 2
        TextMeasurement = e.Graphics.MeasureString("AUTORIZZAZIONI", _Font)
        e.Graphics.DrawString("AUTORIZZAZIONI", _Font, _defaultBrush, CurrentX + (LCol(5) + LCol(6) + LCol(7)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(5) + LCol(6) + LCol(7)
        CurrentX += LCol(5) + LCol(6) + LCol(7) + 2
        TextMeasurement = e.Graphics.MeasureString("ORDINATO", _Font)
        e.Graphics.DrawString("ORDINATO", _Font, _defaultBrush, CurrentX + (LCol(8) + LCol(9) + LCol(10)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(8) + LCol(9) + LCol(10)
        CurrentX += LCol(8) + LCol(9) + LCol(10)
        TextMeasurement = e.Graphics.MeasureString("ESEGUITO", _Font)
        ' ESEGUITO is centred over slots 11 to 14, while the next two lines move CurrentX past
        ' slots 11 to 15 plus a gap of 2.
        e.Graphics.DrawString("ESEGUITO", _Font, _defaultBrush, CurrentX + (LCol(11) + LCol(12) + LCol(13) + LCol(14)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(14) + LCol(15) + 2
        ' The invoicing heading goes to StampaIntestazione with the width of slots 16 to 21 less
        ' 8, starting 5 units left of CurrentX; its text keeps the leading spaces as given.
        StampaIntestazione(e, CurrentX - 5, LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) - 8, _Font, _defaultBrush, "C", "                   FATTURATO IMPONIBILE", CurrentY, True)
        LRiga += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21)
        CurrentX += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 2
        TextMeasurement = e.Graphics.MeasureString("PAGATO", _Font)
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX + (LCol(22) + LCol(23) + LCol(24)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(22) + LCol(23) + LCol(24)
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50
        ' Column headers take two rows. This row holds the first word for the columns that need
        ' one, and the next row, one text height lower, completes them; e.g. column 7 reads "Da"
        ' over "autorizzare".
        Stampa(e, 7, 0, _Font, _defaultBrush, "C", "Da", CurrentY)
        Stampa(e, 10, 0, _Font, _defaultBrush, "C", "Da", CurrentY)
        Stampa(e, 11, 0, _Font, _defaultBrush, "C", "SAL", CurrentY)
        Stampa(e, 14, 0, _Font, _defaultBrush, "C", "di cui", CurrentY)
        Stampa(e, 16, 0, _Font, _defaultBrush, "C", "Fatt.lordo", CurrentY)
        Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Chiusura", CurrentY)
        Stampa(e, 20, 0, _Font, _defaultBrush, "C", "Svincolo", CurrentY)
        Stampa(e, 21, 0, _Font, _defaultBrush, "C", "Fatturato", CurrentY)
        CurrentY += TextMeasurement.Height + 5
        ' The first number passed to Stampa is the column; it matches the TotOrdine index used for
        ' the same figure in the loop and in the totals row.
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione", CurrentY)
        If Cme = False Then Stampa(e, 4, 0, _Font, _defaultBrush, "C", "Attuale", CurrentY) Else Stampa(e, 4, 0, _Font, _defaultBrush, "C", "Ultima rev.", CurrentY)
        Stampa(e, 5, 0, _Font, _defaultBrush, "C", "Autorizzato", CurrentY)
        Stampa(e, 7, 0, _Font, _defaultBrush, "C", "autorizzare", CurrentY)
        Stampa(e, 8, 0, _Font, _defaultBrush, "C", "Ordinato", CurrentY)
        Stampa(e, 10, 0, _Font, _defaultBrush, "C", "ordinare", CurrentY)
        Stampa(e, 11, 0, _Font, _defaultBrush, "C", "Lordo", CurrentY)
        Stampa(e, 14, 0, _Font, _defaultBrush, "C", "TAG", CurrentY)
        Stampa(e, 16, 0, _Font, _defaultBrush, "C", "da SAL", CurrentY)
        Stampa(e, 17, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY)
        Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY)
        Stampa(e, 19, 0, _Font, _defaultBrush, "C", "TAG", CurrentY)
        Stampa(e, 20, 0, _Font, _defaultBrush, "C", "TAG", CurrentY)
        Stampa(e, 21, 0, _Font, _defaultBrush, "C", "netto", CurrentY)
        ' The two payment headings use a 9-unit bold font, smaller than the rest of the row.
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Stampa(e, 22, 0, _Font, _defaultBrush, "C", "Pagato", CurrentY)
        Stampa(e, 23, 0, _Font, _defaultBrush, "C", "Da pagare", CurrentY)
        _Font = New Font("Calibri", 10, FontStyle.Bold, GraphicsUnit.World)
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50
        LRiga = 50 + LCol(1) + LCol(2) - 5
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "COSTI VARIABILI", CurrentY, True)
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 55, 1150, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 209, Y1, 209, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 286, Y1, 286, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 427, Y1, 427, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 548, Y1, 548, Y1 + 55)
        YTesta = Y1 + 37
        _Font = New Font("Calibri", 11, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += TextMeasurement.Height + 10
        Dim PCosto As String = ""
        ' Each figure printed in this loop is also added into TotOrdine at the same column index.
        ' TotOrdine is never reset in this method, so the totals start from whatever values it
        ' holds on entry.
        Do While Not RS.EOF
            ' Each font is disposed before it is replaced, so the loop does not pile up two
            ' undisposed fonts per row.
            _Font.Dispose()
            _Font = New Font("Calibri", 9, GraphicsUnit.World)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("Descrizione").Value.ToString.ToUpper, CurrentY)
            _Font.Dispose()
            _Font = New Font("Calibri", 10, GraphicsUnit.World)
            Dim Budget As Double = 0
            ' Without CME data the budget comes straight from the row. With CME data it is looked
            ' up by cost centre code, and Budget, not the row's own field, feeds the printed value
            ' and the totals.
            If Cme = False Then
                Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(RS("Budget").Value, "#,##0;(#,##0)"), CurrentY, True)
                Budget = RS("Budget").Value
            Else
                If Gruppo = "" Then
                    ' Single job: the CME amount linked to this cost centre for the job.
                    PCosto = "Select Importo from CC_CME as A Left Join CC_CentriDiCosto as B on A.Codice = B.CME where Commessa = '" & Replace(SuffissoTab, "'", "''") & "' and B.Codice = '" & Replace(RS("Codice").Value.ToString, "'", "''") & "'"
                Else
                    ' Group: CME amounts at Livello 1 are summed over every job whose GroupCode
                    ' matches, for this cost centre, with jobs read from a fixed database name.
                    PCosto = "Select C.Codice, Sum(Importo) as Importo from DorbeVan_Net.dbo.MA_Jobs as A Left Join CC_CME as B on A.Job = B.Commessa Left Join CC_CentriDiCosto as C on B.Codice = C.CME where B.Livello = 1 and GroupCode = '" & Replace(Gruppo, "'", "''") & "' and C.Codice = '" & Replace(RS("Codice").Value.ToString, "'", "''") & "' Group By C.Codice"
                End If
                RsTMP.Open(PCosto, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ' No matching row prints 0 and leaves Budget at 0; RsTMP is closed on both
                ' branches so the next query can reopen it.
                If Not RsTMP.EOF Then
                    Budget = RsTMP("Importo").Value
                    RsTMP.Close()
                    ' For one fixed job code, and only in single-job mode, the taxable total of
                    ' another fixed job's purchase order lines is subtracted from the Strutture e
                    ' accessori budget; e.g. 50,000 less 12,000 prints 38,000.
                    If SuffissoTab = "CINIS-APP1" And RS("Descrizione").Value = "Strutture e accessori" And Gruppo = "" Then
                        PCosto = "Select Sum(TaxableAmount) as BudgetCME from Briririo_Net.dbo.MA_PurchaseOrdDetails where Job = 'CINIS-ATF'"
                        RsTMP.Open(PCosto, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                        Budget = Budget - RsTMP("BudgetCME").Value
                        RsTMP.Close()
                    End If
                    Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(Budget, "#,##0;(#,##0)"), CurrentY, True)
                Else
                    Stampa(e, 4, 0, _Font, _defaultBrush, "D", "0", CurrentY, True)
                    RsTMP.Close()
                End If
            End If

            Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(RS("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True)
            If Budget = 0 Then
                Sottoscorta = "100%"
                If Budget = 0 And RS("Autorizzazioni").Value = 0 Then
                    Sottoscorta = ""
                End If
            Else
                Dim PercCostoVariabile As Double = RS("Autorizzazioni").Value / Budget * 100
                Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
            End If
            ' Column 7 is the amount still to authorise: a budget of 1000 with 750 authorised
            ' prints 250, and 1200 authorised prints (200), because the format uses thousands
            ' separators, no decimals, and parentheses for negatives.
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(Budget - RS("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, False)

            Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(RS("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True)
            If RS("Autorizzazioni").Value = 0 Then
                Sottoscorta = "100%"
                If RS("Autorizzazioni").Value = 0 And RS("Contratti").Value = 0 Then
                    Sottoscorta = ""
                End If
            Else
                Dim PercCostoVariabile As Double = RS("Contratti").Value / RS("Autorizzazioni").Value * 100
                Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
            End If
            ' Column 10 is authorised but not yet ordered: 750 authorised and 600 ordered gives
            ' 150.
            Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS("Autorizzazioni").Value - RS("Contratti").Value, "#,##0;(#,##0)"), CurrentY, False)
            Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(RS("SAL").Value, "#,##0;(#,##0)"), CurrentY, True)
            If RS("Contratti").Value = 0 Then
                Sottoscorta = "100%"
                If RS("Contratti").Value = 0 And RS("SAL").Value = 0 Then
                    Sottoscorta = ""
                End If
            Else
                Dim PercCostoVariabile As Double = RS("SAL").Value / RS("Contratti").Value * 100
                Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
            End If
            If Budget = 0 Then
                Sottoscorta = "100%"
                If Budget = 0 And RS("SAL").Value = 0 Then
                    Sottoscorta = ""
                End If
            Else
                Dim PercCostoVariabile As Double = RS("SAL").Value / Budget * 100
                Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
            End If
            ' TAGx goes to column 14 with 2 as the second argument, where every other call passes
            ' 0.
            Stampa(e, 14, 2, _Font, _defaultBrush, "D", Format(RS("TAGx").Value, "#,##0;(#,##0)"), CurrentY, True)
            If RS("SAL").Value = 0 Then
                Sottoscorta = "100%"
                If RS("SAL").Value = 0 And RS("Fatturato").Value = 0 Then
                    Sottoscorta = ""
                End If
            Else
                Dim PercCostoVariabile As Double = (RS("Fatturato").Value + RS("Acconti").Value) / RS("SAL").Value * 100
                Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
            End If

            Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(RS("Fatturato").Value, "#,##0;(#,##0)"), CurrentY, True)
            Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(RS("Acconti").Value, "#,##0;(#,##0)"), CurrentY, True)
            Stampa(e, 18, 0, _Font, _defaultBrush, "D", Format(RS("ResoAcconti").Value, "#,##0;(#,##0)"), CurrentY, True)
            Stampa(e, 19, 0, _Font, _defaultBrush, "D", Format(RS("TAG").Value, "#,##0;(#,##0)"), CurrentY, True)
            Stampa(e, 20, 0, _Font, _defaultBrush, "D", Format(RS("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True)
            ' Column 21 is the sum of the five invoicing fields, e.g. 500 + 100 + (-100) + (-25) +
            ' 0 = 475; the same sum feeds TotOrdine(21).
            Stampa(e, 21, 0, _Font, _defaultBrush, "D", Format(RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True)

            '************RIGHELLO*******************
            Dim Sql As String
            If Gruppo = "" Then
                ' Paid and to-pay amounts for this cost centre come from a view whose name ends in
                ' SuffissoTabelle. With GROUP BY, a cost centre with no entries returns no row, so
                ' the Else branch prints zeros; ISNULL turns a null sum into 0.
                Sql = "Select ISNULL(Sum(PAGATO),0) as Pagato, ISNULL(Sum(DAPAGARE), 0) as DaPagare FROM CC_PAGATO_DAPAGARE_" & SuffissoTabelle & " where CostCenter = '" & Replace(RS("Codice").Value.ToString, "'", "''") & "' AND Job = '" & Replace(SuffissoTab, "'", "''") & "' GROUP BY CostCenter"
            Else
                ' For a group, payments are joined to the jobs with that GroupCode; without GROUP
                ' BY this aggregate query returns one row even when nothing matches, with ISNULL
                ' giving 0.
                Sql = "Select ISNULL(Sum(PAGATO),0) as Pagato, ISNULL(Sum(DAPAGARE), 0) as DaPagare from CC_PAGATO_DAPAGARE_" & SuffissoTabelle & " as A Left Join " & NDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job where CostCenter = '" & Replace(RS("Codice").Value.ToString, "'", "''") & "' AND B.GroupCode = '" & Replace(Gruppo, "'", "''") & "'"
            End If
            RsTMP.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If Not RsTMP.EOF Then
                '**************PAGATO***************
                Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(-RsTMP("Pagato").Value, "#,##0;(#,##0)"), CurrentY, True)
                TotOrdine(22) += -RsTMP("Pagato").Value
                '*******************PAGARE****************
                Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RsTMP("DaPagare").Value, "#,##0;(#,##0)"), CurrentY, True)
                TotOrdine(23) += RsTMP("DaPagare").Value
                TotOrdine(24) += RS("Fatturato").Value - RsTMP("Pagato").Value - RsTMP("DaPagare").Value
            Else
                Stampa(e, 22, 0, _Font, _defaultBrush, "D", "0", CurrentY, True)
                Stampa(e, 23, 0, _Font, _defaultBrush, "D", "0", CurrentY, True)
                TotOrdine(23) += 0
                TotOrdine(24) += RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value
            End If
            RsTMP.Close()

            '************RIGHELLO*******************
            'BudgetIniziale, Autorizzazioni, Contratti, SAL, TAGx, Fatturato, Acconti, ResoAcconti, TAG, ResoTAG

            TotOrdine(3) += RS("BudgetIniziale").Value
            TotOrdine(4) += Budget
            TotOrdine(5) += RS("Autorizzazioni").Value

            TotOrdine(7) += Budget - RS("Autorizzazioni").Value
            TotOrdine(8) += RS("Contratti").Value

            TotOrdine(10) += RS("Autorizzazioni").Value - RS("Contratti").Value
            TotOrdine(11) += RS("SAL").Value

            TotOrdine(14) += RS("TAGx").Value
            TotOrdine(16) += RS("Fatturato").Value
            TotOrdine(17) += RS("Acconti").Value
            TotOrdine(18) += RS("ResoAcconti").Value
            TotOrdine(19) += RS("TAG").Value
            TotOrdine(20) += RS("ResoTAG").Value
            TotOrdine(21) += RS("Fatturato").Value + RS("Acconti").Value + RS("ResoAcconti").Value + RS("TAG").Value + RS("ResoTAG").Value

            ' The cursor moves on before the line height is added, so every field of the current
            ' row must be read above this point.
            RS.MoveNext()

            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            ' Each body line is the measured height of "X" in the 10-unit font plus 5.
            CurrentY += TextMeasurement.Height + 5
        Loop
        Y2 += 25
        Dim Y2Tmp As Long = CurrentY
        ' A rule goes under the last cost-centre line, followed by a 35-unit gap before the totals
        ' row.
        e.Graphics.DrawLine(Pens.Black, 45, Y2Tmp, 1150, Y2Tmp)
        CurrentY += 35
        CurrentX = 50
        _Font = New Font("Calibri", 10, GraphicsUnit.World)
        e.Graphics.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, _defaultBrush, CurrentX, CurrentY)
        ' The totals row prints TotOrdine at the same column numbers as each row, so each figure
        ' is the column's sum over all rows plus any value TotOrdine held on entry.
        Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True)
        Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True)
        If TotOrdine(4) = 0 Then
            Sottoscorta = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then
                Sottoscorta = ""
            End If
        Else
            Dim PercCostoVariabile As Double = TotOrdine(5) / TotOrdine(4) * 100
            Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
        End If

        Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True)
        If TotOrdine(5) = 0 Then
            Sottoscorta = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then
                Sottoscorta = ""
            End If
        Else
            Dim PercCostoVariabile As Double = TotOrdine(8) / TotOrdine(5) * 100
            Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False)

        Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True)
        If TotOrdine(8) = 0 Then
            Sottoscorta = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then
                Sottoscorta = ""
            End If
        Else
            Dim PercCostoVariabile As Double = TotOrdine(11) / TotOrdine(8) * 100
            Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
        End If
        If TotOrdine(4) = 0 Then
            Sottoscorta = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then
                Sottoscorta = ""
            End If
        Else
            Dim PercCostoVariabile As Double = TotOrdine(11) / TotOrdine(4) * 100
            Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 14, 0, _Font, _defaultBrush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True)
        If TotOrdine(11) = 0 Then
            Sottoscorta = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then
                Sottoscorta = ""
            End If
        Else
            Dim PercCostoVariabile As Double = TotOrdine(14) / TotOrdine(11) * 100
            Sottoscorta = Format(PercCostoVariabile, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True)
        Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True)
        ' Columns 18 to 21 share the format and font, so they print in a loop; column 23 goes
        ' through a one-pass loop the same way.
        For i As Integer = 18 To 21
            Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True)
        Next
        Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True)
        For i As Integer = 23 To 23
            Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True)
        Next

        ' The table frame: top and bottom rules span 45 to 1150, with verticals at both ends and
        ' at 670 and 1025. All of them run from the header top Y1 down to 20 units below the
        ' totals row.
        Y2 = CurrentY + 20
        e.Graphics.DrawLine(Pens.Black, 45, Y2, 1150, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 1150, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, 670, Y1, 670, Y2)
        e.Graphics.DrawLine(Pens.Black, 1025, Y1, 1025, Y2)
        e.Graphics.DrawLine(Pens.Black, 1150, Y1, 1150, Y2)
        TotaliGenerali = False
        ' This method never asks for another page, so no further PrintPage event follows this one.
        e.HasMorePages = False 'False = Esce dalla stampa
        ' RS is closed here, so it must be reopened before this report can be printed again.
        RS.Close()
        PaginaCorrente = 1
        ' The page label reads "Pagina 1 di N", where N is the counter advanced at the start, e.g.
        ' 1 on a first print.
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & UltimaPagina

    End Sub

End Class
