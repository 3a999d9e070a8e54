' Builds a one-page landscape A4 PDF report with PdfSharp that lays out a project's revenues,
' variable costs, construction progress payments (SAL), fixed costs and margins, split into
' half-year columns over a range of years. Actual amounts come from the grids and text boxes of
' Frm_Progetti_SZ, and budget amounts come from PJ_ProgettiR rows of the project's master version,
' looked up by the commessa code picked in ComboBox1. Half-year percentages summed from Grd8
' spread each row's actual amount across the period columns. WrkConsuntivo starts with the revenue
' rows and then has each cost row subtracted, so every margin line prints the running result. The
' column x-positions in Ascisse are shared by the header, the rows and the closing separator
' lines, and the finished document goes to CreaPDF.
Imports Microsoft.VisualBasic.DateAndTime
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports ADODB

Partial Module Mod_Stampa
    ''' <summary>
    ''' Anno1 and Anno2 bound the report years. The header always shows at least five years (see
    ''' Wyear2), but the SAL purchase-document queries only run from Anno1 to Anno2, so any padding
    ''' years get no SAL cells.
    ''' </summary>
    Public Sub StampaProspettoRiepilogativo_SZ(Anno1 As Integer, Anno2 As Integer)
        Dim RsVoce As New ADODB.Recordset
        Dim RsConsuntivo As New ADODB.Recordset
        Dim I As Integer
        Dim NumFoglio As Integer
        Dim PRStampati As Boolean = True
        Dim Stampato As Boolean = True
        Dim indice As Integer
        Dim TestoStampa As String
        Dim WrkTotaleRicaviAnno As Double
        Dim WrkTotaleRicaviAnnoPrecedente As Double
        ' Index layout shared by the Wrk arrays: 2 = budget column, 3 = updated/actual column, 6
        ' and up = half-year pairs (even index first half, odd second half), 18 = overall period
        ' total. WrkSommaRicavi holds percentages, not amounts.
        Dim WrkSommaRicavi(20) As Double
        Dim WrkConsuntivoIniziale(20) As Double
        Dim WrkConsuntivoAggiornato(20) As Double
        ' Running margin per column: revenue rows add into it, and every cost row later subtracts
        ' from it, so the margin lines print its current value.
        Dim WrkConsuntivo(20) As Double
        Dim WrkBudgetAnnuale As Double
        Dim I_Col As Integer = 0
        Dim FontSize As Integer = 13
        ' X coordinate in points of each report column. Tracing the additions: 2=176, 3=218,
        ' 4=5=260, 6=302, 7=344, up to 15=680, then 16=17=680, 18=722, 19=764.
        Dim Ascisse(100) As Double
        Dim I1 As Integer
        Dim indice_riga As Integer
        Dim w_Stringa As String
        Dim W_TotaleSAL As Double

        ' The wait cursor is set and DoEvents is called so the cursor change shows before the long
        ' run of queries and drawing.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Dim Wyear2 As Integer

        Wyear2 = Anno2
        ' Pads the range to five years so the header fills the half-year columns 6 to 15. For
        ' example, Anno1=2020 and Anno2=2021 give Wyear2=2024.
        If Anno2 - Anno1 < 4 Then
            Wyear2 = Anno1 + 4
        End If

        ' Carattere Riga normale
        Dim font As XFont = New XFont("Calibri", 7, XFontStyle.Regular)

        ' Carattere Riga grassetto
        Dim fontG As XFont = New XFont("Calibri", 7, XFontStyle.Bold)
        Dim fontC As XFont = New XFont("Calibri", 7, XFontStyle.Italic)

        Dim font1 As XFont = New XFont("Calibri", 9, XFontStyle.Bold)
        Dim font2 As XFont = New XFont("Calibri", 5, XFontStyle.Regular)

        ' Each half-year column is 42 points wide, matching the width passed to ScriviStringa for
        ' the period cells. Indices 5, 16 and 17 repeat the previous x instead of adding a new
        ' column.
        Ascisse(0) = 5
        Ascisse(1) = 20
        Ascisse(2) = 176
        Ascisse(3) = Ascisse(2) + 42
        Ascisse(4) = Ascisse(3) + 42
        Ascisse(5) = Ascisse(4)
        For I = 6 To 15
            Ascisse(I) = Ascisse(I - 1) + 42
        Next
        Ascisse(16) = Ascisse(15)
        Ascisse(17) = Ascisse(16)
        Ascisse(18) = Ascisse(17) + 42
        Ascisse(19) = Ascisse(18) + 42

        ' NomeDataBase qualifies the purchase-document tables in the SAL queries as
        ' database.dbo.table.
        NomeDataBase = "Briririo_Net"
        ' The combo text is expected as "code -- description". Element 0 is the commessa code used
        ' in every query, and element 1 goes into the title. Text without the separator leaves no
        ' element 1, and the title line then fails.
        Dim arrParam As Object = Split(Frm_Progetti_SZ.ComboBox1.Text, " -- ")

        ' Creating a new PDF document
        Dim document As New PdfDocument
        document.Info.Title = "Stampa Prospetto Annuale"

        ' Creating new page
        Dim page As PdfPage
        page = document.AddPage()
        ' Landscape is set before the size so that the A4 page is laid out as 842 x 595 points,
        ' which the column positions up to 764+42 rely on.
        page.Orientation = PageOrientation.Landscape
        page.Size = PageSize.A4

        ' First, create the XGraphics object, which allows to draw on the page
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)

        Dim PenBlack As XPen = New XPen(XColors.Black, 0.2)
        Dim PenBlue As XPen = New XPen(XColors.Blue, 0.2)
        Dim PenBluScuro As XPen = New XPen(XColors.Blue)
        ' System.Drawing dotted pen used for the light guide lines under section totals and for
        ' the vertical column separators.
        Dim OptPen As System.Drawing.Pen = New System.Drawing.Pen(Brushes.Gray, 0.5F)

        OptPen.DashStyle =
          System.Drawing.Drawing2D.DashStyle.Dot

        Dim Y As Double = 20 ' = TopMargin
        NumFoglio = 0
        Stampato = True
        TestoStampa = ""
        PRStampati = True

        Dim RsProgetto As ADODB.Recordset

        With Frm_Progetti_SZ
            ' AGGIUNGE LE IMMAGINI DEI LOGHI
            gfx.DrawImage(.PictureBox1.Image, gfx.PageSize.Width - 30 - (.PictureBox1.Width * 0.3), Y, .PictureBox1.Width * 0.3, .PictureBox1.Height * 0.3)

            gfx.DrawImage(.PictureBox2.Image, 30, Y, .PictureBox2.Width * 0.3, .PictureBox2.Height * 0.3)
            Y = Y + (.PictureBox2.Height * 0.3)
        End With

        Y = Y + 15
        RsProgetto = New ADODB.Recordset
        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        ' Only the master version row (VersioneMaster = 1) is read.
        w_Stringa = "Select * from PJ_ProgettiH  where Commessa = '" & Replace(arrParam(0), "'", "''") & "' and VersioneMaster = 1"
        ' Cursor type 3 is the ADODB static cursor. The same recordset object is reopened and
        ' closed for every later budget query, so each Open must be paired with a Close.
        RsProgetto.Open(w_Stringa, Db, 3)

        Dim idProgetto As Integer
        If Not RsProgetto.EOF Then
            ' idProgetto stays 0 when no master version exists. Every later budget lookup tests
            ' this and then falls back to showing the actual figure in the budget column.
            idProgetto = RsProgetto.Fields("Id").Value
        End If
        RsProgetto.Close()

        If Y + 40 > page.Height And PRStampati = False Then
            ' PIE' DI PAGINA

            ScriviStringa(gfx, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), font, XBrushes.DarkBlue, 20, Val(page.Height.ToString) - 10, 200, "S")
            ScriviStringa(gfx, page, "Pagina " & NumFoglio, font, XBrushes.DarkBlue, Val(page.Width.ToString) - 120, Val(page.Height.ToString) - 10, 100, "D")
            Y = 30
            page = document.AddPage()
            page.Orientation = PageOrientation.Portrait
            page.Size = PageSize.A4
            gfx = XGraphics.FromPdfPage(page)
            Stampato = True
        End If
        If Stampato = True Then
            ' The title shows Anno2 as passed in, not the padded Wyear2.
            ScriviStringa(gfx, page, "Operazione " & arrParam(1) & " - Report economico anni " & Anno1 & "/" & Anno2, font1, XBrushes.DarkBlue, 200, Y, 400, "C", True, True, 1)
            Stampato = False
            Y = Y + 40
            NumFoglio = NumFoglio + 1

            ' Val reads the leading number of the S.L.P. text box, so empty or non-numeric text
            ' prints as 0.00.
            ScriviStringa(gfx, page, "S.L.P. = " & Format(Val(Frm_Progetti_SZ.TextBox18.Text), "#,##0.00"), font, XBrushes.Black, Ascisse(0) + 30, Y - 15, 100, "C", True, True)

            Dim PoliLine As System.Drawing.SolidBrush = New SolidBrush(Color.FromArgb(240, 240, 240))
            ' A light gray band starts under the first half-year column (x=302, y=140) and is
            ' UltimoMeseAct*35 points wide. It is drawn before any row text so the text lands on
            ' top of it.
            Dim oRect As System.Drawing.Rectangle = New Rectangle(Ascisse(6), 140, UltimoMeseAct * 35, 355)

            gfx.DrawRectangle(PoliLine, oRect)

            ScriviStringa(gfx, page, "INIZIALE del", font2, XBrushes.Black, Ascisse(2), Y, 40, "C")
            ScriviStringa(gfx, page, "AGGIORN. del", font2, XBrushes.Black, Ascisse(3), Y, 40, "C")
            ScriviStringa(gfx, page, "Periodi al", font2, XBrushes.Black, Ascisse(18), Y, 42, "C")

            With Frm_Progetti_SZ
                Y = Y + 12

                gfx.DrawString("VOCE DI CONTO ECONOMICO", font2, XBrushes.Black, Ascisse(1), Y)
                ScriviStringa(gfx, page, .ComboBox3.Text & "/" & .ComboBox2.Text, font2, XBrushes.Black, Ascisse(2), Y, 40, "C")
                ScriviStringa(gfx, page, .ComboBox5.Text & "/" & .ComboBox4.Text, font2, XBrushes.Black, Ascisse(3), Y, 40, "C")
                ScriviStringa(gfx, page, "% scost.", font2, XBrushes.Black, Ascisse(4), Y, 40, "C")
                I1 = 4
                ' Each year takes two adjacent columns, starting at I1=6. The year label sits 12
                ' points above and spans 80 points, close to the 84 points of the two 42-point
                ' columns beneath it.
                For I = Anno1 To Wyear2

                    I1 = I1 + 2
                    ScriviStringa(gfx, page, I, font2, XBrushes.Black, Ascisse(I1), Y - 12, 80, "C")
                    ScriviStringa(gfx, page, "1° sem.", font2, XBrushes.Black, Ascisse(I1), Y, 42, "C")
                    ScriviStringa(gfx, page, "2° sem.", font2, XBrushes.Black, Ascisse(I1 + 1), Y, 42, "C")
                Next
                ScriviStringa(gfx, page, "31/12/" & Anno2, font2, XBrushes.Black, Ascisse(18), Y, 42, "C")
                ScriviStringa(gfx, page, "A FINIRE", font2, XBrushes.Black, Ascisse(19), Y, 42, "C")

                gfx.DrawLine(PenBlack, 10, Y + 5, gfx.PageSize.Width - 30, Y + 5)
                Y = Y + 20
                ' First pass: index 18 gets the sum of all twelve month cells of every Grd8 row.
                ' This is the overall percentage used for the "Periodi al" column.
                For I = 1 To .Grd8.RowCount - 1
                    For indice_riga = 1 To 12
                        If .Grd8.Cell(I, indice_riga).Text <> "" Then

                            ' The cell text is converted to Double implicitly, so any non-numeric,
                            ' non-empty cell raises a conversion error here.
                            WrkSommaRicavi(18) = WrkSommaRicavi(18) + .Grd8.Cell(I, indice_riga).Text
                        End If
                    Next
                Next
                I1 = 4
                For I = 1 To .Grd8.RowCount - 1
                    I1 = I1 + 2
                    For indice_riga = 1 To 12
                        If .Grd8.Cell(I, indice_riga).Text <> "" Then
                            If indice_riga < 7 Then

                                WrkSommaRicavi(I1) = WrkSommaRicavi(I1) + .Grd8.Cell(I, indice_riga).Text
                            Else

                                WrkSommaRicavi(I1 + 1) = WrkSommaRicavi(I1 + 1) + .Grd8.Cell(I, indice_riga).Text
                            End If
                        End If
                    Next
                Next
            End With
        End If

        ' CALCOLA IL TOTALE RICAVI PER L'ANNO
        With Frm_Progetti_SZ
            WrkTotaleRicaviAnno = 0
            For I = 1 To .Grd1.RowCount - 1
                ' Actual revenue total is the sum of column 7 over all Grd1 data rows (row 0 is
                ' skipped as the header).
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd1.Cell(I, 7).Text
            Next
            If idProgetto <> 0 Then
                ' Grouping with HAVING returns one row with the type-1 (revenue) total for this
                ' project, or no row at all, which the EOF test turns into a budget of 0.
                w_Stringa = "Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR Group By Id, TipoRiga having Id = " & idProgetto & " and TipoRiga = 1"
                RsProgetto.Open(w_Stringa, Db, 3)
                If Not RsProgetto.EOF Then
                    WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                Else
                    WrkBudgetAnnuale = 0
                End If
                RsProgetto.Close()
            Else
                ' Without a project record the budget column repeats the actual total.
                WrkBudgetAnnuale = WrkTotaleRicaviAnno
            End If

            ScriviStringa(gfx, page, "RICAVI", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")

            ' This variable is reused as the "A FINIRE" remainder: it starts from the revenue
            ' total and loses each period share except column 18, which is itself the sum of the
            ' others. For example, a total of 1,000,000 with 60% and 30% prints 600,000, 300,000,
            ' 900,000 in column 18 and 100,000 remaining.
            WrkTotaleRicaviAnnoPrecedente = WrkTotaleRicaviAnno
            For I = 6 To 18
                ' Each period cell is total times percentage / 100. Columns 16 and 17 are drawn at
                ' the same x as 15, so any non-zero share there overprints it.
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100, "#,##0"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
                If I <> 18 Then
                    WrkTotaleRicaviAnnoPrecedente = WrkTotaleRicaviAnnoPrecedente - (WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100)
                End If
            Next I
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnnoPrecedente, "#,##0"), font, XBrushes.Black, Ascisse(19), Y, 42, "D")

            gfx.DrawLine(OptPen, 10, Y + 3, gfx.PageSize.Width - 30, Y + 3)

            Y = Y + 12

            For I = 1 To .Grd1.RowCount - 1
                ' From here on, WrkTotaleRicaviAnno holds one row's actual amount, not a total.
                WrkTotaleRicaviAnno = .Grd1.Cell(I, 7).Text
                If idProgetto <> 0 Then
                    ' Per-row budget matches PJ_ProgettiR on SubRiga, which is read from column 0
                    ' of the grid row. A missing match gives a budget of 0.
                    w_Stringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & idProgetto & " and TipoRiga = 1 and SubRiga = " & Val(.Grd1.Cell(I, 0).Text)
                    RsProgetto.Open(w_Stringa, Db, 3)
                    If Not RsProgetto.EOF Then
                        WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                    Else
                        WrkBudgetAnnuale = 0
                    End If
                    RsProgetto.Close()
                Else
                    WrkBudgetAnnuale = WrkTotaleRicaviAnno
                End If
                ' Revenue rows seed the running margin: index 2 collects budgets, index 3 actuals,
                ' and 6-18 the period shares.
                WrkConsuntivo(2) = WrkConsuntivo(2) + WrkBudgetAnnuale
                WrkConsuntivo(3) = WrkConsuntivo(3) + .Grd1.Cell(I, 7).Text
                ScriviStringa(gfx, page, " " & .Grd1.Cell(I, 1).Text, font, XBrushes.Black, Ascisse(1), Y, 150, "S")
                ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
                For I1 = 6 To 18
                    ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100, "#,##0"), font, XBrushes.Black, Ascisse(I1), Y, 42, "D")
                    WrkConsuntivo(I1) = WrkConsuntivo(I1) + (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)
                Next
                Y = Y + 12
            Next
            gfx.DrawLine(PenBlack, 10, Y - 5, gfx.PageSize.Width - 30, Y - 5)
            Y = Y + 5

            WrkTotaleRicaviAnno = 0
            For I = 1 To .Grd2.RowCount - 1
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd2.Cell(I, 7).Text
            Next
            For I = 1 To .Grd3.RowCount - 1
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd3.Cell(I, 7).Text
            Next
            If idProgetto <> 0 Then
                ' Budget for variable costs is the combined total of row types 2 and 3, matching
                ' the actual total built from Grd2 plus Grd3.
                w_Stringa = "Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where (TipoRiga = 2 or TipoRiga = 3) Group By Id having Id = " & idProgetto
                RsProgetto.Open(w_Stringa, Db, 3)
                If Not RsProgetto.EOF Then
                    WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                Else
                    WrkBudgetAnnuale = 0
                End If
                RsProgetto.Close()
            Else
                WrkBudgetAnnuale = WrkTotaleRicaviAnno
            End If

            ScriviStringa(gfx, page, "COSTI VARIABILI", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ' The variable-cost total (still positive) becomes the starting point for the "A
            ' FINIRE" value printed on the CONSUNTIVO COSTRUZIONE line. The SAL amounts are
            ' subtracted from it further down.
            WrkTotaleRicaviAnnoPrecedente = WrkTotaleRicaviAnno

            ' Costs are shown as negatives. The format's second section puts them in parentheses,
            ' so -1500 prints as (1,500).
            WrkTotaleRicaviAnno = WrkTotaleRicaviAnno * -1
            ScriviStringa(gfx, page, Format(WrkBudgetAnnuale * -1, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
            Next
            gfx.DrawLine(OptPen, 10, Y + 5, gfx.PageSize.Width - 30, Y + 5)
            Y = Y + 14
            ScriviStringa(gfx, page, "% SAL", fontC, XBrushes.DarkBlue, Ascisse(1), Y, 150, "C")

            ' The "% SAL" line prints the Grd8 percentages themselves, one decimal place, under
            ' each period column.
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkSommaRicavi(I), "#,##0.0"), fontC, XBrushes.DarkBlue, Ascisse(I), Y, 42, "D")
            Next
            Y = Y + 12
            For I = 1 To .Grd2.RowCount - 1
                WrkTotaleRicaviAnno = .Grd2.Cell(I, 7).Text
                If idProgetto <> 0 Then
                    w_Stringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & idProgetto & " and TipoRiga = 2 and SubRiga = " & Val(.Grd2.Cell(I, 0).Text)
                    RsProgetto.Open(w_Stringa, Db, 3)
                    If Not RsProgetto.EOF Then
                        WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                    Else
                        WrkBudgetAnnuale = 0
                    End If
                    RsProgetto.Close()
                Else
                    WrkBudgetAnnuale = WrkTotaleRicaviAnno
                End If
                ' Each variable-cost row is subtracted from the budget and actual running margins.
                ' Grd2 rows print as positive amounts even though they reduce the margin.
                WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
                WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

                WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
                WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno

                ScriviStringa(gfx, page, " " & .Grd2.Cell(I, 1).Text, font, XBrushes.Black, Ascisse(1), Y, 150, "S")
                ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
                For I1 = 6 To 18
                    ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100, "#,##0"), font, XBrushes.Black, Ascisse(I1), Y, 42, "D")
                    WrkConsuntivo(I1) = WrkConsuntivo(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)
                Next
                Y = Y + 12
            Next
            gfx.DrawLine(PenBlue, 10, Y - 7, gfx.PageSize.Width - 30, Y - 7)
            Y = Y + 2

            ' The construction actuals line is filled from purchase documents rather than from the
            ' grids. Its amounts only change the "A FINIRE" remainder and not WrkConsuntivo, so
            ' they do not reach the margins.
            ScriviStringa(gfx, page, " CONSUNTIVO COSTRUZIONE", fontC, XBrushes.DarkBlue, Ascisse(1), Y, 150, "S")

            W_TotaleSAL = 0

            indice = 4
            ' Two queries per year, one for months 1-6 and one for months 7-12. They land in
            ' columns indice and indice+1, using the same 6/7, 8/9… layout as the header.
            For I = Anno1 To Anno2
                indice = indice + 2
                ' Purchase detail lines are linked through the job to the job group whose code is
                ' the selected commessa. CostCenter is compared as text, so the filter is lexical.
                w_Stringa = "Select Sum(TaxableAmount) as TotaleSAL from 
" & NomeDataBase & ".dbo.MA_PurchaseDocDetail as A Left Join " & NomeDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job
Left Join " & NomeDataBase & ".dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode
where DocumentType = 9830400 and CostCenter < '700' and Year(DocumentDate) = " & I & " and Month(DocumentDate) < 7 
and C.GroupCode = '" & Replace(arrParam(0), "'", "''") & "'"
                RsVoce.Open(w_Stringa, Db, 3)
                ' SUM over no matching rows returns one row holding NULL, so the NULL test, not
                ' EOF, decides between printing the amount and printing "0".
                If Not IsDBNull(RsVoce.Fields("TotaleSAL").Value) Then

                    ScriviStringa(gfx, page, Format(RsVoce.Fields("TotaleSAL").Value, "#,##0"), fontC, XBrushes.DarkBlue, Ascisse(indice), Y, 40, "D")

                    WrkConsuntivoIniziale(indice) -= RsVoce.Fields("TotaleSAL").Value
                    WrkConsuntivoAggiornato(indice) = RsVoce.Fields("TotaleSAL").Value

                    ' Each half-year SAL amount reduces the variable-cost remainder and is added
                    ' to the SAL total. For example, 500,000 of variable costs with SAL amounts of
                    ' 120,000 and 80,000 gives 200,000 in column 18 and 300,000 under "A FINIRE".
                    WrkTotaleRicaviAnnoPrecedente -= RsVoce.Fields("TotaleSAL").Value
                    W_TotaleSAL += RsVoce.Fields("TotaleSAL").Value
                Else

                    ScriviStringa(gfx, page, "0", fontC, XBrushes.DarkBlue, Ascisse(indice), Y, 40, "D")
                End If
                RsVoce.Close()

                w_Stringa = "Select Sum(TaxableAmount) as TotaleSAL from 
" & NomeDataBase & ".dbo.MA_PurchaseDocDetail as A Left Join " & NomeDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job
Left Join " & NomeDataBase & ".dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode
where DocumentType = 9830400 and CostCenter < '700' and Year(DocumentDate) = " & I & " and Month(DocumentDate) > 6 
and C.GroupCode = '" & Replace(arrParam(0), "'", "''") & "'"
                RsVoce.Open(w_Stringa, Db, 3)
                If Not IsDBNull(RsVoce.Fields("TotaleSAL").Value) Then

                    ScriviStringa(gfx, page, Format(RsVoce.Fields("TotaleSAL").Value, "#,##0"), fontC, XBrushes.DarkBlue, Ascisse(indice + 1), Y, 40, "D")

                    WrkConsuntivoIniziale(indice + 1) -= RsVoce.Fields("TotaleSAL").Value
                    WrkConsuntivoAggiornato(indice + 1) = RsVoce.Fields("TotaleSAL").Value

                    WrkTotaleRicaviAnnoPrecedente -= RsVoce.Fields("TotaleSAL").Value
                    W_TotaleSAL += RsVoce.Fields("TotaleSAL").Value
                Else

                    ScriviStringa(gfx, page, "0", fontC, XBrushes.DarkBlue, Ascisse(indice + 1), Y, 40, "D")
                End If
                RsVoce.Close()
            Next
            ScriviStringa(gfx, page, Format(W_TotaleSAL, "#,##0"), fontC, XBrushes.DarkBlue, Ascisse(18), Y, 42, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnnoPrecedente, "#,##0"), font, XBrushes.Black, Ascisse(19), Y, 42, "D")

            Y = Y + 15
            gfx.DrawLine(PenBlue, 10, Y - 10, gfx.PageSize.Width - 30, Y - 10)

            ' Grd3 rows are printed after the SAL line. Like Grd2 rows, they are subtracted from
            ' the running margin in the budget, actual and period columns.
            For I = 1 To .Grd3.RowCount - 1
                WrkTotaleRicaviAnno = .Grd3.Cell(I, 7).Text
                If idProgetto <> 0 Then
                    w_Stringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & idProgetto & " and TipoRiga = 3 and SubRiga = " & Val(.Grd3.Cell(I, 0).Text)
                    RsProgetto.Open(w_Stringa, Db, 3)
                    If Not RsProgetto.EOF Then
                        WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                    Else
                        WrkBudgetAnnuale = 0
                    End If
                    RsProgetto.Close()
                Else
                    WrkBudgetAnnuale = WrkTotaleRicaviAnno
                End If
                WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
                WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

                WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
                WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno
                ScriviStringa(gfx, page, " " & .Grd3.Cell(I, 1).Text, font, XBrushes.Black, Ascisse(1), Y, 150, "S")
                ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
                For I1 = 6 To 18
                    ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100, "#,##0"), font, XBrushes.Black, Ascisse(I1), Y, 42, "D")
                    WrkConsuntivo(I1) = WrkConsuntivo(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)

                    WrkConsuntivoIniziale(I1) = WrkConsuntivoIniziale(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)
                Next
                Y = Y + 12
            Next
            gfx.DrawLine(PenBlack, 10, Y - 5, gfx.PageSize.Width - 30, Y - 5)
            Y = Y + 5
            ' Contribution margin = revenue rows minus the Grd2 and Grd3 rows, column by column,
            ' read straight from WrkConsuntivo.
            ScriviStringa(gfx, page, "MARGINE CONTRIBUZIONE", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(2), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(3), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkConsuntivo(I), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
            Next
            Y = Y + 12
            gfx.DrawLine(PenBlack, 10, Y - 5, gfx.PageSize.Width - 30, Y - 5)
            Y = Y + 6
            WrkTotaleRicaviAnno = 0
            ScriviStringa(gfx, page, "COSTI FISSI DI PRODUZIONE", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ' The fixed-cost heading total adds column 7 of Grd4, Grd5 and Grd6. Its budget
            ' counterpart sums row types 4, 5 and 6.
            For I = 1 To .Grd4.RowCount - 1
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd4.Cell(I, 7).Text
            Next
            For I = 1 To .Grd5.RowCount - 1
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd5.Cell(I, 7).Text
            Next
            For I = 1 To .Grd6.RowCount - 1
                WrkTotaleRicaviAnno = WrkTotaleRicaviAnno + .Grd6.Cell(I, 7).Text
            Next
            If idProgetto <> 0 Then
                w_Stringa = "Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where (TipoRiga = 4 or TipoRiga = 5 or TipoRiga = 6) Group By Id having Id = " & idProgetto
                RsProgetto.Open(w_Stringa, Db, 3)
                If Not RsProgetto.EOF Then
                    WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                Else
                    WrkBudgetAnnuale = 0
                End If
                RsProgetto.Close()
            Else
                WrkBudgetAnnuale = WrkTotaleRicaviAnno
            End If
            ' Both totals are negated only for display on the heading line. WrkConsuntivo is
            ' reduced later by the detail lines, not by this heading total.
            WrkTotaleRicaviAnno = WrkTotaleRicaviAnno * -1
            WrkBudgetAnnuale = WrkBudgetAnnuale * -1

            ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100, "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
            Next
            gfx.DrawLine(OptPen, 10, Y + 5, gfx.PageSize.Width - 30, Y + 5)
            Y = Y + 14
            ' An empty text box is overwritten with "0" on the form itself before parsing, so the
            ' change stays visible after printing.
            If .TextBox22.Text = "" Then
                .TextBox22.Text = "0"
            End If
            ' Decimal.Parse follows the current culture and throws on text that is not a number,
            ' so a typed value with foreign separators or letters stops the report here.
            WrkTotaleRicaviAnno = Decimal.Parse(.TextBox22.Text)

            If idProgetto <> 0 Then
                ' Land cost budget is the type-4 total for this project. The actual amount comes
                ' from TextBox22 and not from the Grd4 rows summed in the heading.
                w_Stringa = "Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where Id = " & idProgetto & " Group By TipoRiga HAVING TipoRiga = 4"
                RsProgetto.Open(w_Stringa, Db, 3)
                If Not RsProgetto.EOF Then
                    WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                Else
                    WrkBudgetAnnuale = 0
                End If
                RsProgetto.Close()
            Else
                WrkBudgetAnnuale = WrkTotaleRicaviAnno
            End If
            WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
            WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

            WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
            WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno

            ScriviStringa(gfx, page, " COSTO DEL TERRENO", font, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(I), Y, 42, "D")
                ' The single land cost is spread over the period columns with the same Grd8
                ' percentages used for revenues, then subtracted from each period's running
                ' margin.
                WrkConsuntivo(I) = WrkConsuntivo(I) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100)

                WrkConsuntivoIniziale(I) = WrkConsuntivoIniziale(I) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100)
            Next
            Y = Y + 12
            If .TextBox23.Text = "" Then
                .TextBox23.Text = "0"
            End If
            ' Municipal charges follow the same pattern as land cost, with TextBox23 as the actual
            ' amount and row type 5 as the budget.
            WrkTotaleRicaviAnno = Decimal.Parse(.TextBox23.Text)

            If idProgetto <> 0 Then
                w_Stringa = "Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where Id = " & idProgetto & " Group By TipoRiga HAVING TipoRiga = 5"
                RsProgetto.Open(w_Stringa, Db, 3)
                If Not RsProgetto.EOF Then
                    WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                Else
                    WrkBudgetAnnuale = 0
                End If
                RsProgetto.Close()
            Else
                WrkBudgetAnnuale = WrkTotaleRicaviAnno
            End If
            WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
            WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

            WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
            WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno
            ScriviStringa(gfx, page, " ONERI E TASSE COMUNALI", font, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(I), Y, 42, "D")
                WrkConsuntivo(I) = WrkConsuntivo(I) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100)

                WrkConsuntivoIniziale(I) = WrkConsuntivoIniziale(I) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I) / 100)
            Next
            Y = Y + 12
            ScriviStringa(gfx, page, " COSTI DIVERSI:", font, XBrushes.Black, Ascisse(1), Y, 150, "S")
            Y = Y + 12
            ' Grd6 detail rows are indented five spaces under "COSTI DIVERSI:". Each row looks up
            ' its own type-6 budget by SubRiga.
            For I = 1 To .Grd6.RowCount - 1
                WrkTotaleRicaviAnno = .Grd6.Cell(I, 7).Text
                If idProgetto <> 0 Then
                    w_Stringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & idProgetto & " and TipoRiga = 6 and SubRiga = " & Val(.Grd6.Cell(I, 0).Text)
                    RsProgetto.Open(w_Stringa, Db, 3)
                    If Not RsProgetto.EOF Then
                        WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                    Else
                        WrkBudgetAnnuale = 0
                    End If
                    RsProgetto.Close()
                Else
                    WrkBudgetAnnuale = WrkTotaleRicaviAnno
                End If
                WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
                WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

                WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
                WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno

                ScriviStringa(gfx, page, "     " & .Grd6.Cell(I, 1).Text, font, XBrushes.Black, Ascisse(1), Y, 150, "S")
                ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
                For I1 = 6 To 18
                    ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(I1), Y, 42, "D")
                    WrkConsuntivo(I1) = WrkConsuntivo(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)

                    WrkConsuntivoIniziale(I1) = WrkConsuntivoIniziale(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)
                Next
                Y = Y + 12
            Next
            Y = Y + 2
            gfx.DrawLine(PenBlack, 10, Y - 9, gfx.PageSize.Width - 30, Y - 9)
            ' The first gross margin is the contribution margin after land cost, municipal charges
            ' and the Grd6 rows have also been subtracted.
            ScriviStringa(gfx, page, "1° MARGINE LORDO", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(2), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(3), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkConsuntivo(I), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
            Next
            gfx.DrawLine(PenBlack, 10, Y + 5, gfx.PageSize.Width - 30, Y + 5)
            Y = Y + 14
            ' Grd7 rows (type 7) follow the first gross margin with no heading line of their own,
            ' and reduce the running margin once more.
            For I = 1 To .Grd7.RowCount - 1
                WrkTotaleRicaviAnno = .Grd7.Cell(I, 7).Text
                If idProgetto <> 0 Then
                    w_Stringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & idProgetto & " and TipoRiga = 7 and SubRiga = " & Val(.Grd7.Cell(I, 0).Text)
                    RsProgetto.Open(w_Stringa, Db, 3)
                    If Not RsProgetto.EOF Then
                        WrkBudgetAnnuale = RsProgetto.Fields("Importo").Value
                    Else
                        WrkBudgetAnnuale = 0
                    End If
                    RsProgetto.Close()
                Else
                    WrkBudgetAnnuale = WrkTotaleRicaviAnno
                End If
                WrkConsuntivo(2) = WrkConsuntivo(2) - WrkBudgetAnnuale
                WrkConsuntivo(3) = WrkConsuntivo(3) - WrkTotaleRicaviAnno

                WrkConsuntivoIniziale(2) = WrkConsuntivoIniziale(2) - WrkBudgetAnnuale
                WrkConsuntivoIniziale(3) = WrkConsuntivoIniziale(3) - WrkTotaleRicaviAnno

                ScriviStringa(gfx, page, " " & .Grd7.Cell(I, 1).Text, font, XBrushes.Black, Ascisse(1), Y, 150, "S")
                ScriviStringa(gfx, page, Format(WrkBudgetAnnuale, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(2), Y, 35, "D")
                ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(3), Y, 35, "D")
                For I1 = 6 To 18
                    ScriviStringa(gfx, page, Format(WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100, "#,##0;(#,##0)"), font, XBrushes.Black, Ascisse(I1), Y, 42, "D")
                    WrkConsuntivo(I1) = WrkConsuntivo(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)

                    WrkConsuntivoIniziale(I1) = WrkConsuntivoIniziale(I1) - (WrkTotaleRicaviAnno * WrkSommaRicavi(I1) / 100)
                Next
                Y = Y + 12
            Next
            Y = Y + 2
            gfx.DrawLine(PenBlack, 10, Y - 9, gfx.PageSize.Width - 30, Y - 9)
            ' The second gross margin is the running margin after the Grd7 rows, which makes it
            ' the last value WrkConsuntivo reaches.
            ScriviStringa(gfx, page, "2° MARGINE LORDO", fontG, XBrushes.Black, Ascisse(1), Y, 150, "S")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(2), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(2), Y, 35, "D")
            ScriviStringa(gfx, page, Format(WrkConsuntivo(3), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(3), Y, 35, "D")
            For I = 6 To 18
                ScriviStringa(gfx, page, Format(WrkConsuntivo(I), "#,##0;(#,##0)"), fontG, XBrushes.Black, Ascisse(I), Y, 42, "D")
            Next
            gfx.DrawLine(PenBlack, 10, Y + 5, gfx.PageSize.Width - 30, Y + 5)
            Y = Y + 25
            ' Vertical dotted separators run from y=140, the top of the shaded band, down to the
            ' current Y. The first three sit 7 points left of the budget, actual and variance
            ' columns.
            gfx.DrawLine(OptPen, Ascisse(2) - 7, 140, Ascisse(2) - 7, Y)
            gfx.DrawLine(OptPen, Ascisse(3) - 7, 140, Ascisse(3) - 7, Y)
            gfx.DrawLine(OptPen, Ascisse(4) - 7, 140, Ascisse(4) - 7, Y)
            For I = 6 To 21
                gfx.DrawLine(OptPen, Ascisse(I), 140, Ascisse(I), Y)
            Next
        End With

        ' PIE' DI PAGINA
        Y = Y + 20
        ' The footer text sits 10 points above the bottom edge. Val takes the leading number from
        ' the page size's text form.
        ScriviStringa(gfx, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), font, XBrushes.DarkBlue, 20, Val(page.Height.ToString) - 10, 200, "S")
        ScriviStringa(gfx, page, "Pagina " & NumFoglio, font, XBrushes.DarkBlue, Val(page.Width.ToString) - 120, Val(page.Height.ToString) - 10, 100, "D")

        ' chiusura PDF
        CreaPDF(document)
        ' The normal cursor is restored only when every step above completes, since an error
        ' earlier leaves the wait cursor showing.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Module
