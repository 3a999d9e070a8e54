' Prints one page of a monthly cost-progress summary per cost centre, grouped by job, from rows
' read one at a time from RS. Each call sets up a hundredths-of-inch coordinate system and draws a
' header and column titles. It then prints rows until the page is full or RS runs out. Job
' subtotals, revenue and profit totals persist across pages in shared arrays (TotCommessa,
' TotOrdine, TotFornitore), so each page call depends on the totals left by the page before it.
' The GoTo loop redraws into the same page event to skip pages before the requested FromPage.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports ADODB

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region
    Private Sub RiepilogoAvanzamentoLavori(e As System.Drawing.Printing.PrintPageEventArgs)
        Dim fields As MarginInfo
        Dim mihdc As IntPtr
' Target of the GoTo used to skip pages before FromPage; every pass counts a new page and rebuilds
' the whole layout from scratch.
PrintPage:
        'Conta le pagine 
        _currentPage += 1

        Dim a As String = "Intestazione"
        Dim left As Single = 0
        Dim right As Single = 0
        Dim top As Single = 0
        Dim Yusable As Single = 0
        Dim Height As Single = 0
        ' The device context must be released before the Graphics object is used again; the
        ' Finally releases it even when the MarginInfo constructor throws.
        mihdc = e.Graphics.GetHdc

        Try
            fields = New MarginInfo(mihdc.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(mihdc)
        End Try

        ' Inch with a scale of 0.01 makes one unit a hundredth of an inch, the same unit as
        ' MarginBounds, so fixed coordinates such as 1150 mean 11.5 inches.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01

        e.Graphics.TranslateTransform(-fields.Left, -fields.Top)


        ' Set coordinates
        Dim oBackColor As Brush = Brushes.LightGray
        Dim oPen As New Pen(Brushes.Black, 1)
        oPen.DashStyle = DashStyle.Dot

        ' Bordo linea
        Dim defaultBrush As Brush = Brushes.Black


        Dim NCommessa As String = ""

        left = e.MarginBounds.Left
        right = e.MarginBounds.Right
        ' The top is measured from the printable area after removing fields.Top, matching the
        ' translated origin set just above.
        top = e.MarginBounds.Top - fields.Top
        Yusable = e.MarginBounds.Bottom
        Height = Yusable - top
        'Set margini - Stampante 
        pageWidth = right - left

        Dim DimC As Single
        Dim DimT As Single

        DimC = _headerFont.GetHeight(e.Graphics)
        DimT = _bodyFont.GetHeight(e.Graphics)

        Dim weeksHeaderBounds As New RectangleF(left, top, pageWidth, DimC)

        'area pagina
        Dim bodyBounds As New RectangleF(left, weeksHeaderBounds.Bottom, pageWidth, Height - weeksHeaderBounds.Height - DimT)
        Dim PeriodoBounds As New RectangleF(left, bodyBounds.Bottom, pageWidth, DimT * 2)

        Dim inc As Single = DimT
        ' Number of body lines that fit, less one; for example a body 900 units high with a
        ' 15-unit line gives 900/15 = 60, so 59.
        Dim LineeMax As Integer = Convert.ToInt32(bodyBounds.Height / inc) - 1

        'Stampa Logo 
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        ' The logo image depends on which database is selected.
        If NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If


        Dim RsGruppo As New ADODB.Recordset 'apertura RS su tabella 
        Dim Gruppo As String = ""



        If ModVariabili.Gruppo <> "" Then
            With RsGruppo
                ' Single quotes in the group code are doubled so the value stays inside the SQL
                ' string literal.
                .Open("Select * from " & NDataBase &
                      ".dbo.MA_JobGroups where GroupCode = '" & Replace(ModVariabili.Gruppo, "'", "''") & "'",
                      Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Gruppo = .Fields("Description").Value
                .Close()
            End With
        End If

        ' _Font is replaced many times below; each old font is disposed first so its GDI handle is
        ' not kept until collection.
        _Font.Dispose()
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)

        If ModVariabili.Gruppo = "" Then
            ' The text is right-aligned so it ends at x = 1125 (1130 for the group line) whatever
            ' its measured width.
            TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
            CurrentX_D = 1125 - TextMeasurement.Width

            e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, Brushes.Red, CurrentX_D, 50)
        Else
            TextMeasurement = e.Graphics.MeasureString(ModVariabili.Gruppo & " - " & Gruppo, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width

            e.Graphics.DrawString(ModVariabili.Gruppo & " - " & Gruppo, _Font, _defaultBrush, CurrentX_D, 50)

        End If


        _Font.Dispose()
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 500
        e.Graphics.DrawString("RIEPILOGO AVANZAMENTO LAVORI", _Font, Brushes.Red, CurrentX, 80)

        Y2 = CurrentY + TextMeasurement.Height + 1

        DisegnaBordo(e, _defaultPen, 395, 78, 500, 25, 0)

        _Font.Dispose()
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        ' Footer with the print time, drawn at a fixed 8 inches down.
        e.Graphics.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 800)

        _Font.Dispose()
        _Font = New Font("Arial", 8, GraphicsUnit.World)

        ' Table rows start at y 150; Y1 is set two units above, where the top border is drawn near
        ' the end of the method.
        CurrentY = 150
        Y1 = 148

        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

        If TipoStampa = 1006 Then

            ' Widths in hundredths of an inch for columns 1 to 15; this layout has no
            ' previous-year column, so column 15 is the total.
            LCol(1) = 75
            LCol(2) = 140
            LCol(3) = 67
            LCol(4) = 67
            LCol(5) = 67
            LCol(6) = 67
            LCol(7) = 67
            LCol(8) = 67
            LCol(9) = 67
            LCol(10) = 67
            LCol(11) = 67
            LCol(12) = 67
            LCol(13) = 67
            LCol(14) = 67
            LCol(15) = 80

            ' Start of column 5: 50 + 75 + 140 + 2 + 67 + 67 + 2 = 403; the title is centred over
            ' columns 5 to 10, 402 wide, so its centre sits at 604.
            CurrentX = 50
            CurrentX += LCol(1) + LCol(2) + 2
            CurrentX += LCol(3) + LCol(4) + 2

            TextMeasurement = e.Graphics.MeasureString("RIPARTIZIONE MENSILE ESEGUITO/SAL", _Font)
            e.Graphics.DrawString("RIPARTIZIONE MENSILE ESEGUITO/SAL", _Font, _defaultBrush, CurrentX + (LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10)) / 2 - TextMeasurement.Width / 2, CurrentY)

            LRiga += (LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10))
        Else

            ' Sixteen columns here: the extra 62-wide column holds the previous year and column 16
            ' is the total.
            LCol(1) = 75
            LCol(2) = 140
            LCol(3) = 62
            LCol(4) = 62
            LCol(5) = 62
            LCol(6) = 62
            LCol(7) = 62
            LCol(8) = 62
            LCol(9) = 62
            LCol(10) = 62
            LCol(11) = 62
            LCol(12) = 62
            LCol(13) = 62
            LCol(14) = 62
            LCol(15) = 62
            LCol(16) = 78

            ' Start of column 6: 50 + 75 + 140 + 2 + 62 + 62 + 62 + 2 = 455; centred over columns
            ' 6 to 11, 372 wide, the title's centre is at 641.
            CurrentX = 50
            CurrentX += LCol(1) + LCol(2) + 2
            CurrentX += LCol(3)
            CurrentX += LCol(4) + LCol(5) + 2

            TextMeasurement = e.Graphics.MeasureString("RIPARTIZIONE PROGRESSIVA MENSILE ESEGUITO/SAL", _Font)
            e.Graphics.DrawString("RIPARTIZIONE PROGRESSIVA MENSILE ESEGUITO/SAL", _Font, _defaultBrush, CurrentX + (LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) + LCol(11)) / 2 - TextMeasurement.Width / 2, CurrentY)

            LRiga += (LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) + LCol(11))
        End If


        StampaIntestazione(e, 50, 200, _Font, Brushes.Red, "S", "ANNO " & Frm_Operativo.ComboBox3.Text, CurrentY, False, Nothing, False)

        ' Iniz stops the first row of each page from closing a job, since NCommessa starts empty
        ' on every call.
        Iniz = True

        Dim k As Double

        ' k is the revenue multiplier applied to job costs; with a comma the text goes through the
        ' culture-aware String-to-Double conversion, otherwise Val reads it, so "10" gives k =
        ' 1.10.
        If Frm_Operativo.TextBox1.Text.Contains(",") = True Then k = 1 + (Frm_Operativo.TextBox1.Text) / 100 Else k = 1 + Val(Frm_Operativo.TextBox1.Text) / 100

        _Font.Dispose()
        _Font = New Font("Arial", 9, GraphicsUnit.World)

        CurrentY += (TextMeasurement.Height + 10)
        CurrentX = 50
        Dim ColonnaExtra As Integer
        Dim Div As Integer
        ColonnaExtra = 0
        Div = 1
        ' TipoStampa 1006 prints months only, at full value. Any other value adds the "Anno -1"
        ' column at 3, shifts months and total one column right (ColonnaExtra = 1) and shows amounts in
        ' thousands (Div = 1000).
        If TipoStampa = 1006 Then
        Else
            ColonnaExtra = 1
            Stampa(e, 3, 0, _Font, _defaultBrush, "D", "Anno -1", CurrentY, False, Nothing, False)
            Div = 1000
        End If

        Stampa(e, 1, 0, _Font, _defaultBrush, "S", "Centro", CurrentY, False, Nothing, False)
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione Centro", CurrentY, False, Nothing, False)
        Stampa(e, 3 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Gennaio", CurrentY, False, Nothing, False)
        Stampa(e, 4 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Febbraio", CurrentY, False, Nothing, False)
        Stampa(e, 5 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Marzo", CurrentY, False, Nothing, False)
        Stampa(e, 6 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Aprile", CurrentY, False, Nothing, False)
        Stampa(e, 7 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Maggio", CurrentY, False, Nothing, False)
        Stampa(e, 8 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Giugno", CurrentY, False, Nothing, False)
        Stampa(e, 9 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Luglio", CurrentY, False, Nothing, False)
        Stampa(e, 10 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Agosto", CurrentY, False, Nothing, False)
        Stampa(e, 11 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Settembre", CurrentY, False, Nothing, False)
        Stampa(e, 12 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Ottobre", CurrentY, False, Nothing, False)
        Stampa(e, 13 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Novembre", CurrentY, False, Nothing, False)
        Stampa(e, 14 + ColonnaExtra, 0, _Font, _defaultBrush, "D", "Dicembre", CurrentY, False, Nothing, False)
        ' The total column title uses different arguments from the month titles, the same ones
        ' used later for the total cells of the revenue and profit rows.
        Stampa(e, 15 + ColonnaExtra, 10, _Font, _defaultBrush, "D", "TOTALE", CurrentY, True, Nothing, False)

        ' Rule under the column titles; YTesta keeps its y position.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 40, 1150, Y1 + 40)
        YTesta = Y1 + 40


        _Font.Dispose()
        _Font = New Font("Arial", 10, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)

        CurrentY += (TextMeasurement.Height + 10)

        Dim Totale As Double = 0
        ' Rows print until y reaches fields.PageH less 150 or RS is exhausted, whichever comes
        ' first.
        While CurrentY < (fields.PageH - 150) And RS.EOF = False

            ' A change of job closes the previous one: its subtotal is printed, each column is
            ' multiplied by k into TotFornitore and then reset. For example, a 1,000 cost with k =
            ' 1.10 adds 1,100.
            If RS.Fields("Job").Value <> NCommessa And Iniz = False Then

                CurrentY += 10
                CurrentX = 50
                If TipoStampa = 1006 Then
                Else

                    ' Column 3 holds the previous year only in this layout, so it is handled apart
                    ' from the month loop below.
                    Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format(TotCommessa(3) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                    TotFornitore(3) = TotFornitore(3) + TotCommessa(3) * k
                    TotCommessa(3) = 0
                End If
                StampaIntestazione(e, 50, 200, _Font, _defaultBrush, "S", "TOT.COSTI COMMESSA " & NCommessa, CurrentY, False, Nothing, False)
                For i = 3 + ColonnaExtra To 15 + ColonnaExtra
                    Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotCommessa(i) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                    TotFornitore(i) = TotFornitore(i) + TotCommessa(i) * k
                    TotCommessa(i) = 0
                Next

                Dim yPosY As Long = CurrentY + 15
                e.Graphics.DrawLine(Pens.Black, 45, yPosY, 1150, yPosY)
                CurrentY = CurrentY + 25
            End If


            Iniz = False

            Stampa(e, 1, 0, _Font, _defaultBrush, "S", RS.Fields("CostCenter").Value, CurrentY, False, Nothing, False)

            If IsDBNull(RS.Fields("Description").Value) = True Then
                ' A missing description only raises a message; the row still prints and its
                ' amounts are still added.
                MsgBox("Attenzione! Manca un Centro di Costo")
            Else
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS.Fields("Description").Value, CurrentY, False, Nothing, False)
            End If

            Totale = 0
            If TipoStampa = 1006 Then
            Else
                ' Field 15 is the previous-year amount; it also goes into Totale, so the row total
                ' includes it.
                Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format(RS.Fields(15).Value / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                TotOrdine(3) += RS.Fields(15).Value
                TotCommessa(3) += RS.Fields(15).Value
                Totale += RS.Fields(15).Value
            End If

            ' Fields 2 to 13 are January to December. They map to columns 3 to 14, or to 4 to 15
            ' when ColonnaExtra = 1.
            For i = 2 To 13
                ' Amounts are divided by Div before formatting; with Div = 1000 a value of
                ' 1,234,567 shows as 1,234.57, and a negative one appears in parentheses, so -500
                ' shows as (0.50).
                Stampa(e, i + 1 + ColonnaExtra, 0, _Font, _defaultBrush, "D", Format(RS.Fields(i).Value / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                ' TotOrdine collects the plain costs that are later subtracted from revenue;
                ' TotCommessa collects the same values for the current job only.
                TotOrdine(i + 1 + ColonnaExtra) += RS.Fields(i).Value
                TotCommessa(i + 1 + ColonnaExtra) += RS.Fields(i).Value
                Totale += RS.Fields(i).Value
            Next
            Stampa(e, 15 + ColonnaExtra, 0, _Font, _defaultBrush, "D", Format(Totale / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
            TotCommessa(15 + ColonnaExtra) += Totale
            TotOrdine(15 + ColonnaExtra) += Totale

            ' NCommessa remembers the job of the row just printed, so the next row can tell
            ' whether the job changed.
            NCommessa = RS.Fields("Job").Value
            RS.MoveNext()

            TextMeasurement = e.Graphics.MeasureString("X", _Font)

            CurrentY += (TextMeasurement.Height + 5)

        End While

        ' At the end of the data the last job is closed, then the grand revenue and profit rows
        ' are printed.
        If RS.EOF = True Then

            CurrentY += 10
            CurrentX = 50
            StampaIntestazione(e, 50, 200, _Font, _defaultBrush, "S", "TOT.COSTI COMMESSA " & NCommessa, CurrentY, False, Nothing, False)
            If TipoStampa = 1006 Then
            Else

                Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format(TotCommessa(3) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                TotFornitore(3) = TotFornitore(3) + TotCommessa(3) * k
                TotCommessa(3) = 0
            End If

            For i = 3 + ColonnaExtra To 15 + ColonnaExtra
                Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotCommessa(i) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                TotFornitore(i) = TotFornitore(i) + TotCommessa(i) * k
                TotCommessa(i) = 0
            Next
            Dim yPosY As Long = CurrentY + 15
            e.Graphics.DrawLine(Pens.Black, 45, yPosY, 1150, yPosY)
            Y2 += 25


            yPosY = CurrentY

            CurrentY += 30
            StampaIntestazione(e, 50, 200, _Font, _defaultBrush, "S", "RICAVO CANTIERI COMMERCIALI", CurrentY, False, Nothing, False)
            If TipoStampa = 1006 Then
            Else

                ' Revenue for each column is the sum of the job costs times k, collected in
                ' TotFornitore.
                Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format(TotFornitore(3) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightYellow, False)
            End If

            For i = 3 + ColonnaExtra To 14 + ColonnaExtra
                Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotFornitore(i) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightYellow, False)
            Next
            Stampa(e, 15 + ColonnaExtra, 10, _Font, _defaultBrush, "D", Format(TotFornitore(15 + ColonnaExtra) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightYellow, False)

            CurrentY += 20

            _Font.Dispose()
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            Stampa(e, 1, 0, _Font, _defaultBrush, "S", "U T I L E", CurrentY, False, Nothing, False)
            If TipoStampa = 1006 Then
            Else

                ' Profit per column is revenue less cost; with k = 1.10 and a cost of 1,000 that
                ' is 1,100 - 1,000 = 100.
                Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format((TotFornitore(3) - TotOrdine(3)) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightGreen, False)
            End If

            For i = 3 + ColonnaExtra To 14 + ColonnaExtra
                Stampa(e, i, 0, _Font, _defaultBrush, "D", Format((TotFornitore(i) - TotOrdine(i)) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightGreen, False)
            Next
            Stampa(e, 15 + ColonnaExtra, 10, _Font, _defaultBrush, "D", Format((TotFornitore(15 + ColonnaExtra) - TotOrdine(15 + ColonnaExtra)) / Div, "#,##0.00;(#,##0.00)"), CurrentY, True, Color.LightGreen, False)

        Else
            ' The page is full but rows remain. The job is closed here only when the next row
            ' starts a new one. Otherwise its totals stay in TotCommessa and carry on to the next
            ' page.
            If RS.Fields("Job").Value <> NCommessa Then
                CurrentY += 10
                CurrentX = 50
                StampaIntestazione(e, 50, 200, _Font, _defaultBrush, "S", "TOT.COSTI COMMESSA " & NCommessa, CurrentY, False, Nothing, False)
                If TipoStampa = 1006 Then
                Else

                    Stampa(e, 3, 0, _Font, _defaultBrush, "D", Format(TotCommessa(3) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                    TotFornitore(3) = TotFornitore(3) + TotCommessa(3) * k
                    TotCommessa(3) = 0
                End If

                For i = 3 + ColonnaExtra To 15 + ColonnaExtra
                    Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotCommessa(i) / Div, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                    TotFornitore(i) = TotFornitore(i) + TotCommessa(i) * k
                    TotCommessa(i) = 0
                Next
                Dim yPosY As Long = CurrentY + 15
                e.Graphics.DrawLine(Pens.Black, 45, yPosY, 1150, yPosY)
                Y2 += 25
            End If
        End If


        ' Bottom of the table frame, 15 units under the last printed row.
        Y2 = CurrentY + 15

        e.Graphics.DrawLine(Pens.Black, 45, Y2, 1150, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 1150, Y1)

        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, 1150, Y1, 1150, Y2)
        ' p walks across the column widths to place the dotted separators, starting after columns
        ' 1 and 2 at 50 + 75 + 140 = 265.
        Dim p As Long
        p = 50
        p = p + LCol(1)
        p = p + LCol(2)
        e.Graphics.DrawLine(oPen, p, Y1, p, Y2)

        If TipoStampa = 1006 Then
            ' Twelve 67-wide month columns give 265 + 804 = 1069, the left edge of the total
            ' column.
            p = p + (LCol(3) + LCol(4) + LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) + LCol(11) + LCol(12) + LCol(13) + LCol(14))
        Else
            ' Thirteen 62-wide columns (previous year plus months) give 265 + 806 = 1071, the left
            ' edge of the total column.
            p = p + (LCol(3) + LCol(4) + LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) + LCol(11) + LCol(12) + LCol(13) + LCol(14) + LCol(15))
        End If
        e.Graphics.DrawLine(oPen, p, Y1, p, Y2)
        oPen.Dispose()

        ' FINE CICLO RIGHE

        If _PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage
            Label1.Text = "Pagina 1 di " & UltimaPagina
        End If


        PaginaCorrente = 1

        If RS.EOF = True Then
            GoTo termina
        Else
            ' Pages before FromPage are wiped and the transform is reset before jumping back, so
            ' the next page is drawn on a clean surface within the same event.
            If _currentPage < _PDoc.PrinterSettings.FromPage Then 'stampa solo le pagine richieste dall'operatore 
                e.Graphics.Clear(Color.White)
                e.Graphics.ResetTransform()
                GoTo PrintPage
            End If
        End If

        ' Printing stops when the requested last page is reached, even if RS still has rows; RS is
        ' closed either way.
        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
            Return
        Else
            e.HasMorePages = True
            Return
        End If

termina:
        ' At the end of the data no more pages are requested and RS is closed, skipping the
        ' page-range checks above.
        e.HasMorePages = False
        RS.Close()

    End Sub

End Class
