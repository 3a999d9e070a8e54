' Builds a one-year economic report for the project chosen on Frm_Progetti_SZ as a PDF, with one
' column per month plus columns for the initial budget, the updated budget, prior years, the year
' total and the remainder. StampaProspettoAnnuale_SZ reads almost everything from the form: the
' project code and name from ComboBox1, line items from Grd1 to Grd7 (column 0 sub-row, column 1
' description, column 7 amount) and planned monthly percentages from Grd8. It adds initial-budget
' figures from PJ_ProgettiR and sums of TaxableAmount from sales and purchase document details
' through the shared Db connection. Each monthly cell is a row's updated amount times that month's
' percentage, and running arrays carry subtotals down through the revenue, variable cost, fixed
' cost and margin blocks. Before each item row it calls ControllaFineProspetto, which may swap the
' page and graphics through ByRef arguments, so every later draw must use the variables it
' updates.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa


    ''' <summary>
    ''' Mese is the last month with actual figures: it sets the width of the shaded band, how many
    ''' months get actual-cost queries and how many months the closing actual and revised rows fill.
    ''' Anno picks the Grd8 percentage row and the year in every date filter. Amounts are divided by
    ''' 1000 when printed, so cells show thousands.
    ''' </summary>
    Public Sub StampaProspettoAnnuale_SZ(ByVal Mese As Integer, ByVal Anno As Integer)
        Dim RsComplementoProgramma As New ADODB.Recordset
        Dim RsCommessa As New ADODB.Recordset
        Dim PrimaPagina As Boolean = True
        Dim Riga As Integer
        Dim Stringa As String
        Dim NuovaPagina As Boolean = True
        ' Arrays indexed by report column, with the same numbers as ColPos: 2 initial budget, 3
        ' updated budget, 5 prior years, 6 to 17 January to December, 18 year total, 19 remainder.
        ' Totali carries the planned margin chain; its entries 2 and 3 stay in full units and are
        ' divided at print time, while entries 6 to 18 are accumulated already in thousands.
        Dim Totali(20) As Double
        ' TotaliPrev builds the revised margin for the months: it takes actual purchase costs in
        ' place of the Grd2 monthly shares and, at the end, revenue recomputed from actual
        ' progress. Its month entries are in thousands.
        Dim TotaliPrev(20) As Double
        ' Perc holds percentages by column, filled from Grd8: 5 is the sum of earlier years, 6 to
        ' 17 the months of Anno, 18 their total, 19 the sum of later years. Near the end, months
        ' up to Mese are overwritten with actual progress.
        Dim Perc(20) As Double
        ' Actual holds each month's actual purchase cost up to Mese, in thousands, at index month
        ' + 5; later months stay 0.
        Dim Actual(20) As Double
        Dim ColIni As Integer = 0
        Dim ColFin As Integer = 13

        ' DoEvents lets the window repaint with the wait cursor before the long run of queries and
        ' drawing starts.
        Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Dim MyFont As New XFont("Calibri", 8, XFontStyle.Regular)
        Dim MyFontBold As New XFont("Calibri", 8, XFontStyle.Bold)
        Dim MyFontItalic As New XFont("Calibri", 8, XFontStyle.Italic)
        Dim MyFontBold10 As New XFont("Calibri", 10, XFontStyle.Bold)
        Dim MyFontsmall As New XFont("Calibri", 6, XFontStyle.Regular)
        Dim MyPen As XPen
        Dim MyBrush As XBrushes


        Dim ColPos() As Double
        ReDim ColPos(100)


        Dim DataBlue As String
        Dim TotaleSal As Double

        ' Left edges, in points, of each column: 0 and 1 for labels, 2 and 3 for the budgets, 4
        ' for the deviation header, 5 for prior years, then 6 to 19 spaced 35 apart. Traced:
        ' ColPos(4) = 260, ColPos(5) = 291, ColPos(6) = 326, ColPos(18) = 746, ColPos(19) = 781,
        ' so the last 35-wide cell ends at 816 points, which needs the landscape page width.
        ColPos(0) = 5
        ColPos(1) = 20
        ColPos(2) = 180
        ColPos(3) = ColPos(2) + 40
        ColPos(4) = ColPos(3) + 40
        ColPos(5) = ColPos(4) + 31
        Dim Top As Double
        For X = 6 To 19
            ColPos(X) = ColPos(X - 1) + 35
        Next
        Dim J As Integer
        Dim Importo As Double

        Dim Commessa As Object


        ' The combo text is expected as code -- name: element 0 filters every query and element 1
        ' goes into the title. Without the separator Split returns a single element and reading
        ' Commessa(1) raises an index error.
        Commessa = Split(Frm_Progetti_SZ.ComboBox1.Text, " -- ")

        Dim MyPDF As PdfDocument = New PdfDocument
        MyPDF.Info.Title = "Stampa Prospetto Annuale"
        ' The first page is landscape A4, the same settings ControllaFineProspetto gives every
        ' page it adds.
        Dim PDFPage As PdfPage = MyPDF.AddPage
        PDFPage.Orientation = PageOrientation.Landscape
        PDFPage.Size = PageSize.A4
        Dim MyGraphics As XGraphics = XGraphics.FromPdfPage(PDFPage)
        ' Thin pens, 0.2 wide: MyBrushBlack draws black rules and MyBrushLightBlack blue ones,
        ' despite its name.
        Dim MyBrushBlack As XPen = New XPen(XColors.Black, 0.2)
        Dim MyBrushLightBlack As XPen = New XPen(XColors.Blue, 0.2)
        Dim MybrushBlu As XPen = New XPen(XColors.Blue)

        ' Gray dotted pen for the light rules under section totals and for the vertical separators
        ' beside the budget columns.
        Dim penna As New Pen(Brushes.Gray, 0.5)
        penna.DashStyle = Drawing2D.DashStyle.Dot

        Dim X0 As Integer
        Riga = Mese
        Top = 20 '- che differenza c'è tra top e righe .... ormai è talmente incasinato che non mi ci raccapezzo più....
        Dim Rs As ADODB.Recordset
        Dim i As Integer
        Dim Stringa1 As String
        Dim Provvisorio As Double
        Dim Prev As Double
        Dim IdProgetto As Integer
        Dim Totale As Double

        Riga = 0
        PrimaPagina = True
        Stringa = ""
        NuovaPagina = True

        'LOGO
        With Frm_Progetti_SZ
            ' The right logo sits 30 points in from the right edge and the left one 30 in from the
            ' left, both scaled to 30% of their on-screen size; Top then moves down by the left
            ' logo's scaled height only.
            MyGraphics.DrawImage(.PictureBox1.Image, MyGraphics.PageSize.Width - 30 - .PictureBox1.Width * 0.3, Top, .PictureBox1.Width * 0.3, .PictureBox1.Height * 0.3)
            MyGraphics.DrawImage(.PictureBox2.Image, 30, Top, .PictureBox2.Width * 0.3, .PictureBox2.Height * 0.3)
            Top += .PictureBox2.Height * 0.3
        End With
        Top += 15

        Rs = New ADODB.Recordset
        ' Looks up the project header flagged VersioneMaster = 1; its Id links the initial-budget
        ' rows in PJ_ProgettiR. Single quotes in the code are doubled so the value stays inside
        ' the SQL string literal.
        Stringa1 = "Select * from PJ_ProgettiH  where Commessa = '" & Replace(Commessa(0), "'", "''") & "' and VersioneMaster = 1"
        Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' With no match IdProgetto stays 0 and every initial-budget figure below falls back to the
        ' updated amount, so columns 2 and 3 then print the same values. With several matches the
        ' first row's Id is used.
        If Rs.EOF = False Then
            IdProgetto = Rs("Id").Value
        End If
        Rs.Close()

        If Top + 40 > PDFPage.Height And NuovaPagina = False Then

            ScriviStringa(MyGraphics, PDFPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), MyFont, XBrushes.DarkBlue, 20, Val(PDFPage.Height.ToString) - 10, 200, "S")
            ScriviStringa(MyGraphics, PDFPage, "Pagina " & Riga, MyFont, XBrushes.DarkBlue, Val(PDFPage.Width.ToString) - 120, Val(PDFPage.Height.ToString) - 10, 100, "D")
            Top = 30

            PDFPage = MyPDF.AddPage
            PDFPage.Orientation = PageOrientation.Portrait
            PDFPage.Size = PageSize.A4
            MyGraphics = XGraphics.FromPdfPage(PDFPage)
            PrimaPagina = True
        End If

        '---------------------Intestazione pagina
        If PrimaPagina = True Then
            ScriviStringa(MyGraphics, PDFPage, "Operazione " & Commessa(1) & " - Report economico anno " & Anno, MyFontBold10, XBrushes.DarkBlue, 200, Top, 400, "C", True, True, 1)
            ' Clearing the flag makes the header block run once per report.
            PrimaPagina = False
            Top += 40
            Riga += 1
            ' Val reads the text with a period as decimal point, stops at the first character it
            ' cannot use and gives 0 for empty text; the value is printed just above the column
            ' headers.
            ScriviStringa(MyGraphics, PDFPage, "S.L.P. = " & Format(Val(Frm_Progetti_SZ.TextBox18.Text), "#,##0.00"), MyFont, XBrushes.Black, ColPos(0) + 30, Top - 15, 100, "C", True, True)

            Dim MyNewBrush As New SolidBrush(Color.FromArgb(240, 240, 240))
            Dim stepX As Integer
            Dim stepY As Integer
            stepY = 355
            ' The shaded band covers the months already elapsed: each month column is 35 wide, so
            ' Mese = 3 gives width 105, from ColPos(6) = 326 to 431, over GEN, FEB and MAR. Its
            ' top at y 140 and height 355 are fixed and do not follow Top or the number of rows.
            stepX = Mese * 35

            Dim myRectangle As New Rectangle(ColPos(6), 140, stepX, stepY)
            MyGraphics.DrawRectangle(MyNewBrush, myRectangle)

            ScriviStringa(MyGraphics, PDFPage, "INIZIALE del", MyFontsmall, XBrushes.Black, ColPos(2), Top, 40, "C")
            ScriviStringa(MyGraphics, PDFPage, "AGGIORN. del", MyFontsmall, XBrushes.Black, ColPos(3), Top, 40, "C")
            ScriviStringa(MyGraphics, PDFPage, "CONS.ANNO", MyFontsmall, XBrushes.Black, ColPos(5), Top, 40, "C")
            ScriviStringa(MyGraphics, PDFPage, "Periodi al", MyFontsmall, XBrushes.Black, ColPos(18), Top, 40, "C")

            With Frm_Progetti_SZ


                Top += 12
                MyGraphics.DrawString("VOCE DI CONTO ECONOMICO", MyFontsmall, XBrushes.Black, ColPos(1), Top)
                ' The initial and updated budget headers show the periods chosen in
                ' ComboBox3/ComboBox2 and ComboBox5/ComboBox4, printed as first/second.
                ScriviStringa(MyGraphics, PDFPage, .ComboBox3.Text & "/" & .ComboBox2.Text, MyFontsmall, XBrushes.Black, ColPos(2), Top, 40, "C")

                ScriviStringa(MyGraphics, PDFPage, .ComboBox5.Text & "/" & .ComboBox4.Text, MyFontsmall, XBrushes.Black, ColPos(3), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "% scost.", MyFontsmall, XBrushes.Black, ColPos(4), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "PREC.", MyFontsmall, XBrushes.Black, ColPos(5), Top, 40, "C")


                ScriviStringa(MyGraphics, PDFPage, "GEN", MyFontsmall, XBrushes.Black, ColPos(6), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "FEB", MyFontsmall, XBrushes.Black, ColPos(7), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "MAR", MyFontsmall, XBrushes.Black, ColPos(8), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "APR", MyFontsmall, XBrushes.Black, ColPos(9), Top, 40, "C")


                ScriviStringa(MyGraphics, PDFPage, "MAG", MyFontsmall, XBrushes.Black, ColPos(10), Top, 40, "C")


                ScriviStringa(MyGraphics, PDFPage, "GIU", MyFontsmall, XBrushes.Black, ColPos(11), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "LUG", MyFontsmall, XBrushes.Black, ColPos(12), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "AGO", MyFontsmall, XBrushes.Black, ColPos(13), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "SET", MyFontsmall, XBrushes.Black, ColPos(14), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "OTT", MyFontsmall, XBrushes.Black, ColPos(15), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "NOV", MyFontsmall, XBrushes.Black, ColPos(16), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "DIC", MyFontsmall, XBrushes.Black, ColPos(17), Top, 40, "C")
                ScriviStringa(MyGraphics, PDFPage, "31/12/" & Anno, MyFontsmall, XBrushes.Black, ColPos(18), Top, 40, "C")


                ScriviStringa(MyGraphics, PDFPage, "A FINIRE", MyFontsmall, XBrushes.Black, ColPos(19), Top, 40, "C")

                ' Rule under the headers; item rows start 20 points below the second header line.
                MyGraphics.DrawLine(MyBrushBlack, 10, Top + 5, MyGraphics.PageSize.Width - 30, Top + 5)
                Top += 20


                ' Grd8 row 0 is a header; column 0 of each later row holds a year and columns 1 to
                ' 12 the monthly percentages. X0 is the row for Anno and stays 0 when none
                ' matches, which leaves every Perc at 0 and all monthly cells at 0.
                For J = 1 To .Grd8.RowCount - 1
                    If .Grd8.Cell(J, 0).Text = Anno Then
                        X0 = J
                        Exit For
                    End If
                Next
                ' An Integer used as a condition is True when nonzero, so this runs only when Anno
                ' was found. Periods become commas before the implicit conversion to Double, which
                ' reads the text with the current culture's decimal separator.
                If X0 Then
                    ' Traced: rows 2023 summing 40, 2024 = Anno with GEN 5 and FEB 10, and 2025
                    ' summing 45 give Perc(5) = 40, Perc(6) = 5, Perc(7) = 10, Perc(18) = 15 and
                    ' Perc(19) = 45.
                    For J = 1 To X0 - 1
                        For i = 1 To 12
                            If .Grd8.Cell(J, i).Text <> "" Then
                                Perc(5) += .Grd8.Cell(J, i).Text.Replace(".", ",")
                            End If
                        Next
                    Next

                    For i = 1 To 12
                        If .Grd8.Cell(X0, i).Text <> "" Then
                            Perc(i + 5) += .Grd8.Cell(X0, i).Text.Replace(".", ",")
                            Perc(18) += .Grd8.Cell(X0, i).Text.Replace(".", ",")

                        End If

                    Next
                    ' Rows after the year of Anno add into Perc(19); the test skips the loop when
                    ' Anno is the last row.
                    If X0 < .Grd8.RowCount - 1 Then
                        For J = X0 + 1 To .Grd8.RowCount - 1
                            For i = 1 To 12
                                If .Grd8.Cell(J, i).Text <> "" Then
                                    Perc(19) += .Grd8.Cell(J, i).Text.Replace(".", ",")
                                End If

                            Next
                        Next
                    End If


                End If
            End With
        End If

        ' The sections below must keep this order, because Totali, TotaliPrev, Resto and Perc
        ' carry values from one section into the next.
        With Frm_Progetti_SZ
            '-----------------------------------------------------------------------------
            '--------'TOTALE RICAVI
            '-----------------------------------------------------------------------------
            Provvisorio = 0
            ' Updated revenue is the sum of Grd1 column 7. Each cell converts implicitly to
            ' Double, so an empty or non-numeric cell raises a conversion error and stops the
            ' report.
            For i = 1 To .Grd1.RowCount - 1
                Provvisorio += .Grd1.Cell(i, 7).Text
            Next

            If IdProgetto <> 0 Then
                ' Initial revenue is the sum of quantity times unit price over the master
                ' project's rows with TipoRiga 1; the grouped query returns no row when none
                ' exist, so EOF yields 0.
                Rs.Open("Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR Group By Id, TipoRiga having Id = " & IdProgetto & " and TipoRiga = 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If Rs.EOF = False Then Prev = Rs("Importo").Value Else Prev = 0
                Rs.Close()
            Else
                Prev = Provvisorio
            End If
            ScriviStringa(MyGraphics, PDFPage, "RICAVI", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Format rounds to whole thousands: 1,234,567 prints as 1,235, with the culture's
            ' group separator.
            ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")
            Dim Resto As Double
            ' Resto becomes the remaining revenue for the A FINIRE column: updated revenue less
            ' prior-year documents and less each month's planned share.
            Resto = Provvisorio

            ' Taxable amount of the project's documents dated before Anno, matched to Commessa(0)
            ' through job and job group; it fills the prior-years column of the revenue total.
            Stringa1 = "Select Sum(TaxableAmount) as TotaleSAL from " & vbCrLf _
            & "DorbeVan_Net.dbo.MA_SaleDocDetail as A Left Join DorbeVan_Net.dbo.MA_Jobs as B on A.Job = B.Job" & vbCrLf _
            & "Left Join DorbeVan_Net.dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode" & vbCrLf _
            & "where DocumentType = 3407873 and OffSet = 'CA0102010010' and Year(DocumentDate) < " & Anno & "  " & vbCrLf _
            & "and C.GroupCode = '" & Replace(Commessa(0), "'", "''") & "' "

            RsComplementoProgramma.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ' SUM without GROUP BY always returns one row, whose value is NULL when no document
            ' matches; TotaleSal then stays 0.
            If IsDBNull(RsComplementoProgramma("TotaleSAL").Value) = False Then TotaleSal = RsComplementoProgramma("TotaleSAL").Value
            Resto = Resto - TotaleSal
            RsComplementoProgramma.Close()

            ScriviStringa(MyGraphics, PDFPage, Format(TotaleSal / 1000, "#,##0"), MyFontItalic, XBrushes.DarkBlue, ColPos(5), Top, 35, "D")
            ' Monthly revenue is the updated total times each column's percentage. Column 18 is
            ' left out of Resto because it already sums the months. Traced: revenue 1,000,000,
            ' TotaleSal 300,000, Perc(6) = 5 and Perc(7) = 10 print 50 and 100 and leave Resto =
            ' 550,000, shown as 550.
            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
                If X <> 18 Then
                    Resto = Resto - ((Provvisorio * Perc(X) / 100))
                End If

            Next
            ScriviStringa(MyGraphics, PDFPage, Format(Resto / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(19), Top, 35, "D")


            MyGraphics.DrawLine(penna, 10, Top + 3, MyGraphics.PageSize.Width - 30, Top + 3)

            Top += 12
            '-----------------------------------------------------------------------------
            '-----------'RICAVI PROVVISORI

            For J = 1 To .Grd1.RowCount - 1
                ' Called before each item row so a full page is closed and a new one begun;
                ' PDFPage, MyGraphics, Top and Riga may all be reassigned.
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)
                Provvisorio = .Grd1.Cell(J, 7).Text
                If IdProgetto <> 0 Then
                    ' Initial amount of the matching sub-row: Val of column 0 gives the SubRiga
                    ' number, 0 for non-numeric text. When no row matches, the initial column
                    ' prints 0.
                    Stringa1 = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 1 and SubRiga = " & Val(.Grd1.Cell(J, 0).Text)
                    Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If

                    Rs.Close()

                Else
                    Prev = Provvisorio
                End If


                ' Revenue starts the planned margin chain: Totali(2) and Totali(3) in full units,
                ' Totali(6 to 18) with each month's share in thousands. TotaliPrev takes no
                ' revenue here; revised revenue is added near the end.
                Totali(2) += Prev
                Totali(3) += .Grd1.Cell(J, 7).Text

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd1.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")

                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) += (Provvisorio * Perc(X) / 100) / 1000
                Next
                Top += 12

            Next

            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 5, MyGraphics.PageSize.Width - 30, Top - 5)
            Top += 5

            ' Variable costs are Grd2 plus Grd3, with initial figures from TipoRiga 2 and 3.
            Provvisorio = 0
            For i = 1 To .Grd2.RowCount - 1
                Provvisorio += .Grd2.Cell(i, 7).Text
            Next
            For i = 1 To .Grd3.RowCount - 1
                Provvisorio += .Grd3.Cell(i, 7).Text
            Next

            If IdProgetto <> 0 Then
                Rs.Open("Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where (TipoRiga = 2 or TipoRiga = 3) Group By Id having Id = " & IdProgetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If Rs.EOF = False Then Prev = Rs("Importo").Value Else Prev = 0
                Rs.Close()
            Else
                Prev = Provvisorio
            End If
            ScriviStringa(MyGraphics, PDFPage, "COSTI VARIABILI", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Resto restarts as the total variable cost; the actual purchases queried below reduce
            ' it for the A FINIRE cell of the construction actuals row.
            Resto = Provvisorio


            ' Costs print negative in the section total; the format's second section puts
            ' negatives in parentheses, so -250,000 shows as (250).
            Provvisorio *= -1
            ScriviStringa(MyGraphics, PDFPage, Format(-Prev / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")


            For X = 6 To 18
                ' With Provvisorio negated, each month's share is negative too: -800,000 at 5%
                ' prints (40).
                ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")

            Next


            MyGraphics.DrawLine(penna, 10, Top + 5, MyGraphics.PageSize.Width - 30, Top + 5)
            Top += 14

            ' Prints the planned percentages Perc(6 to 18) with one decimal under the variable
            ' cost total.
            ScriviStringa(MyGraphics, PDFPage, "% SAL", MyFontItalic, XBrushes.DarkBlue, ColPos(1), Top, 150, "C")


            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format(Perc(X), "#,##0.0"), MyFontItalic, XBrushes.DarkBlue, ColPos(X), Top, 35, "D")
            Next
            Top += 12

            '-----------------------------------------------------------------------------
            '-----------'COSTI VARIABILI PROVVISORI
            For J = 1 To .Grd2.RowCount - 1
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)
                Provvisorio = .Grd2.Cell(J, 7).Text
                If IdProgetto <> 0 Then
                    Rs.Open("Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 2 and SubRiga = " & Val(.Grd2.Cell(J, 0).Text), Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                ' Each Grd2 row lowers the planned margin by its initial and updated amounts and
                ' by its monthly shares. TotaliPrev loses only columns 2 and 3 here, because for
                ' the months the revised margin takes actual purchase costs from the queries
                ' below.
                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd2.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ' Item rows print their cost as a positive number beneath the negative section
                ' total.
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= (Provvisorio * Perc(X) / 100) / 1000

                Next
                Top += 12
            Next

            MyGraphics.DrawLine(MyBrushLightBlack, 10, Top - 7, MyGraphics.PageSize.Width - 30, Top - 7)
            Top += 2

            ScriviStringa(MyGraphics, PDFPage, " CONSUNTIVO COSTRUZIONE", MyFontItalic, XBrushes.DarkBlue, ColPos(1), Top, 150, "S")

            ' Purchase documents of the project, through the same job and job group join, dated
            ' before Anno and restricted by document type and cost center; the total fills the
            ' prior-years column and is taken off TotaliPrev(5) and Resto.
            Stringa1 = "Select Sum(TaxableAmount) as TotaleSAL from " & vbCrLf _
    & NomeDataBase & ".dbo.MA_PurchaseDocDetail as A Left Join " & NomeDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job" & vbCrLf _
    & "Left Join " & NomeDataBase & ".dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode" & vbCrLf _
    & "where DocumentType = 9830400 and CostCenter < '700' and Year(DocumentDate) < " & Anno & " " & vbCrLf _
    & "and C.GroupCode = '" & Replace(Commessa(0), "'", "''") & "'"


            RsComplementoProgramma.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ' A NULL sum means no matching document, and a literal 0 is printed.
            If IsDBNull(RsComplementoProgramma("TotaleSAL").Value) = False Then
                ScriviStringa(MyGraphics, PDFPage, Format(RsComplementoProgramma("TotaleSAL").Value / 1000, "#,##0"), MyFontItalic, XBrushes.DarkBlue, ColPos(5), Top, 35, "D")


                TotaliPrev(5) -= RsComplementoProgramma("TotaleSAL").Value / 1000
                Resto -= RsComplementoProgramma("TotaleSAL").Value

            Else
                ScriviStringa(MyGraphics, PDFPage, "0", MyFontItalic, XBrushes.DarkBlue, ColPos(5), Top, 35, "D")
            End If
            RsComplementoProgramma.Close()

            ' One query per month from January to Mese; later months get no actual value and stay
            ' blank. Each month's total is printed, stored in Actual in thousands and subtracted
            ' from TotaliPrev and from Resto.
            For i = 1 To Mese
                Stringa1 = "Select Sum(TaxableAmount) as TotaleSAL from " & vbCrLf _
& NomeDataBase & ".dbo.MA_PurchaseDocDetail as A Left Join " & NomeDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job" & vbCrLf _
& "Left Join " & NomeDataBase & ".dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode" & vbCrLf _
& "where DocumentType = 9830400 and CostCenter < '700' and Year(DocumentDate) = " & Anno & " and Month(DocumentDate) = " & i & " " & vbCrLf _
& "and C.GroupCode = '" & Replace(Commessa(0), "'", "''") & "'"
                RsComplementoProgramma.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If IsDBNull(RsComplementoProgramma("TotaleSAL").Value) = False Then
                    ScriviStringa(MyGraphics, PDFPage, Format(RsComplementoProgramma("TotaleSAL").Value / 1000, "#,##0"), MyFontItalic, XBrushes.DarkBlue, ColPos(i + 5), Top, 35, "D")
                    TotaliPrev(i + 5) -= RsComplementoProgramma("TotaleSAL").Value / 1000
                    Actual(i + 5) = RsComplementoProgramma("TotaleSAL").Value / 1000
                    Resto -= RsComplementoProgramma("TotaleSAL").Value
                Else
                    ScriviStringa(MyGraphics, PDFPage, "0", MyFontItalic, XBrushes.DarkBlue, ColPos(i + 5), Top, 35, "D")
                End If
                RsComplementoProgramma.Close()
            Next
            ' Year-to-date actual through Mese for the year-total column; it lowers TotaliPrev(18)
            ' but not Resto, which already lost each month above.
            Stringa1 = "Select Sum(TaxableAmount) as TotaleSAL from " & vbCrLf _
& NomeDataBase & ".dbo.MA_PurchaseDocDetail as A Left Join " & NomeDataBase & ".dbo.MA_Jobs as B on A.Job = B.Job" & vbCrLf _
& "Left Join " & NomeDataBase & ".dbo.MA_JobGroups as C on B.GroupCode = C.GroupCode" & vbCrLf _
& "where DocumentType = 9830400 and CostCenter < '700' and Year(DocumentDate) = " & Anno & " and Month(DocumentDate) <= " & Mese & " " & vbCrLf _
& "and C.GroupCode = '" & Replace(Commessa(0), "'", "''") & "'"

            RsComplementoProgramma.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If IsDBNull(RsComplementoProgramma("TotaleSAL").Value) = False Then

                ScriviStringa(MyGraphics, PDFPage, Format(RsComplementoProgramma("TotaleSAL").Value / 1000, "#,##0"), MyFontItalic, XBrushes.DarkBlue, ColPos(18), Top, 35, "D")

                TotaliPrev(18) -= RsComplementoProgramma("TotaleSAL").Value / 1000
            Else
                ScriviStringa(MyGraphics, PDFPage, "0", MyFontItalic, XBrushes.DarkBlue, ColPos(18), Top, 35, "D")
            End If
            RsComplementoProgramma.Close()


            ' Remaining variable cost, traced: total 800,000, prior years 200,000, January 30,000
            ' and February 20,000 leave Resto = 550,000, shown as 550.
            ScriviStringa(MyGraphics, PDFPage, Format(Resto / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(19), Top, 35, "D")
            Top += 15
            MyGraphics.DrawLine(MyBrushLightBlack, 10, Top - 10, MyGraphics.PageSize.Width - 30, Top - 10)
            ' Grd3 rows lower both Totali and TotaliPrev by their planned monthly shares, because
            ' no actual cost is queried for them.
            For J = 1 To .Grd3.RowCount - 1
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)
                Provvisorio = .Grd3.Cell(J, 7).Text

                If IdProgetto <> 0 Then
                    Rs.Open("Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 3 and SubRiga = " & Val(.Grd3.Cell(J, 0).Text), Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd3.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= ((Provvisorio * Perc(X) / 100) / 1000)
                    TotaliPrev(X) -= (Provvisorio * Perc(X) / 100) / 1000

                Next
                Top += 12
            Next
            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 5, MyGraphics.PageSize.Width - 30, Top - 5)
            Top += 5


            '---------------------------------------------------------------------------------------------------

            '--------'Margine contribuzione
            '-----------------------------------------------------------------------------

            ScriviStringa(MyGraphics, PDFPage, "MARGINE CONTRIBUZIONE", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Contribution margin is revenue less variable costs; Totali(2) and Totali(3) are
            ' divided here, while Totali(6 to 18) already hold thousands.
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(2) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(3) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")

            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format(Totali(X), "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next
            Top += 12


            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 5, MyGraphics.PageSize.Width - 30, Top - 5)
            Top += 6

            '-----------------------------------------------------------------------------
            '--------'Costi fissi di produzione
            '-----------------------------------------------------------------------------
            Provvisorio = 0
            ScriviStringa(MyGraphics, PDFPage, "COSTI FISSI DI PRODUZIONE", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Fixed production costs are Grd4, Grd5 and Grd6 together, with initial figures from
            ' TipoRiga 4, 5 and 6. Both totals are negated for display only and do not enter
            ' Totali.
            For i = 1 To .Grd4.RowCount - 1
                Provvisorio += .Grd4.Cell(i, 7).Text
            Next
            For i = 1 To .Grd5.RowCount - 1
                Provvisorio += .Grd5.Cell(i, 7).Text
            Next
            For i = 1 To .Grd6.RowCount - 1
                Provvisorio += .Grd6.Cell(i, 7).Text
            Next

            If IdProgetto <> 0 Then
                Rs.Open("Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where (TipoRiga = 4 or TipoRiga = 5 or TipoRiga = 6) Group By Id having Id = " & IdProgetto, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If Rs.EOF = False Then Prev = Rs("Importo").Value Else Prev = 0
                Rs.Close()
            Else
                Prev = Provvisorio
            End If
            Provvisorio *= -1
            Prev *= -1

            ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")

            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next

            MyGraphics.DrawLine(penna, 10, Top + 5, MyGraphics.PageSize.Width - 30, Top + 5)
            Top += 14


            '-----------------------------------------------------------------------------
            '--------'Costi fissi di produzione Da grid Fissi
            '-----------------------------------------------------------------------------
            For J = 1 To .Grd4.RowCount - 1
                ' Grd4, Grd5 and Grd6 rows share one pattern: initial amount from their own
                ' TipoRiga and sub-row, and both margin chains lowered by the amounts and the
                ' monthly shares.
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)
                Provvisorio = .Grd4.Cell(J, 7).Text

                If IdProgetto <> 0 Then
                    Stringa1 = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 4 and SubRiga = " & Val(.Grd4.Cell(J, 0).Text)
                    Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio
                ScriviStringa(MyGraphics, PDFPage, " " & .Grd4.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= ((Provvisorio * Perc(X) / 100) / 1000)
                    TotaliPrev(X) -= (Provvisorio * Perc(X) / 100) / 1000
                Next
                Top += 12
            Next

            For J = 1 To .Grd5.RowCount - 1
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)

                Provvisorio = .Grd5.Cell(J, 7).Text
                If IdProgetto <> 0 Then
                    Stringa1 = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 5 and SubRiga = " & Val(.Grd5.Cell(J, 0).Text)
                    Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd5.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= ((Provvisorio * Perc(X) / 100) / 1000)
                    TotaliPrev(X) -= (Provvisorio * Perc(X) / 100) / 1000
                Next
                Top += 12
            Next
            For J = 1 To .Grd6.RowCount - 1
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)

                Provvisorio = .Grd6.Cell(J, 7).Text
                If IdProgetto <> 0 Then
                    Stringa1 = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 6 and SubRiga = " & Val(.Grd6.Cell(J, 0).Text)
                    Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd6.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= ((Provvisorio * Perc(X) / 100) / 1000)
                    TotaliPrev(X) -= (Provvisorio * Perc(X) / 100) / 1000
                Next
                Top += 12
            Next

            Top += 2
            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 9, MyGraphics.PageSize.Width - 30, Top - 9)
            ' First gross margin is the contribution margin less the fixed production cost rows.
            ScriviStringa(MyGraphics, PDFPage, "1° MARGINE LORDO", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(2) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(3) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")
            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format(Totali(X), "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next

            MyGraphics.DrawLine(MyBrushBlack, 10, Top + 5, MyGraphics.PageSize.Width - 30, Top + 5)
            Top += 14

            ' Grd7 rows, TipoRiga 7, have no section total of their own and are subtracted from
            ' both chains before the second gross margin.
            For J = 1 To .Grd7.RowCount - 1
                ControllaFineProspetto(MyPDF, PDFPage, MyGraphics, Top, Riga, MyFont)

                Provvisorio = .Grd7.Cell(J, 7).Text
                If IdProgetto <> 0 Then
                    Stringa1 = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 7 and SubRiga = " & Val(.Grd7.Cell(J, 0).Text)
                    Rs.Open(Stringa1, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Rs.EOF = False Then
                        Prev = Rs("Importo").Value
                    Else
                        Prev = 0
                    End If
                    Rs.Close()
                Else
                    Prev = Provvisorio
                End If

                Totali(2) -= Prev
                Totali(3) -= Provvisorio

                TotaliPrev(2) -= Prev
                TotaliPrev(3) -= Provvisorio

                ScriviStringa(MyGraphics, PDFPage, " " & .Grd7.Cell(J, 1).Text, MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
                ScriviStringa(MyGraphics, PDFPage, Format(Prev / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(2), Top, 35, "D")
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(3), Top, 35, "D")

                For X = 6 To 18
                    ScriviStringa(MyGraphics, PDFPage, Format((Provvisorio * Perc(X) / 100) / 1000, "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
                    Totali(X) -= ((Provvisorio * Perc(X) / 100) / 1000)
                    TotaliPrev(X) -= (Provvisorio * Perc(X) / 100) / 1000
                Next
                Top += 12
            Next

            Top += 2
            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 9, MyGraphics.PageSize.Width - 30, Top - 9)
            ' Second gross margin is the first one less the Grd7 rows; this is the planned figure
            ' the final Delta row compares against.
            ScriviStringa(MyGraphics, PDFPage, "2° MARGINE LORDO", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(2) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(2), Top, 35, "D")
            ScriviStringa(MyGraphics, PDFPage, Format(Totali(3) / 1000, "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(3), Top, 35, "D")
            For X = 6 To 18
                ScriviStringa(MyGraphics, PDFPage, Format(Totali(X), "#,##0;(#,##0)"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next
            MyGraphics.DrawLine(MyBrushBlack, 10, Top + 5, MyGraphics.PageSize.Width - 30, Top + 5)
            Top += 25

            Provvisorio = 0
            ' Total variable cost from Grd2, in thousands to match the units of Actual.
            For J = 1 To .Grd2.RowCount - 1
                Provvisorio += .Grd2.Cell(J, 7).Text / 1000
            Next

            ScriviStringa(MyGraphics, PDFPage, "% SAL consuntivo (su contratto appalto)", MyFontBold, XBrushes.DarkBlue, ColPos(1), Top, 150, "S")

            ' Actual progress per month is actual cost over the Grd2 total, as a percentage, and
            ' it overwrites Perc for months up to Mese. Traced: Actual(6) = 30 with a Grd2 total
            ' of 600 gives 5.000. If Grd2 sums to 0 the Double division yields infinity or NaN
            ' instead of raising an error.
            For X = 6 To Mese + 5
                ScriviStringa(MyGraphics, PDFPage, Format((Actual(X) / Provvisorio) * 100, "#,##0.000;(#,##0.000)"), MyFontItalic, XBrushes.DarkBlue, ColPos(X), Top, 35, "D")

                Perc(X) = (Actual(X) / Provvisorio) * 100
            Next

            Top += 15
            Provvisorio = 0

            ScriviStringa(MyGraphics, PDFPage, "Ricavi (revised)", MyFontBold, XBrushes.Black, ColPos(1), Top, 150, "S")
            For J = 1 To .Grd1.RowCount - 1
                Provvisorio += .Grd1.Cell(J, 7).Text
            Next

            ' Revised revenue applies the actual progress to the updated revenue total: 1,000,000
            ' at 5% gives 50. Adding it leaves TotaliPrev as revised revenue less actual variable
            ' cost less the planned shares of Grd3 to Grd7.
            For X = 6 To Mese + 5
                ScriviStringa(MyGraphics, PDFPage, Format(Provvisorio * Perc(X) / 100 / 1000, "#,##0"), MyFontBold, XBrushes.Black, ColPos(X), Top, 35, "D")
                TotaliPrev(X) += Provvisorio * Perc(X) / 100 / 1000
            Next

            Top += 15
            ScriviStringa(MyGraphics, PDFPage, "COSTI ACTUAL", MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
            For X = 6 To Mese + 5
                ScriviStringa(MyGraphics, PDFPage, Format(Actual(X), "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next
            MyGraphics.DrawLine(MyBrushBlack, 10, Top + 3, MyGraphics.PageSize.Width - 30, Top + 3)
            Top += 15
            ScriviStringa(MyGraphics, PDFPage, "Margine", MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Revised margin, printed for the elapsed months only.
            For X = 6 To Mese + 5
                ScriviStringa(MyGraphics, PDFPage, Format(TotaliPrev(X), "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next
            Top += 15
            MyGraphics.DrawLine(MyBrushBlack, 10, Top - 9, MyGraphics.PageSize.Width - 30, Top - 9)
            ScriviStringa(MyGraphics, PDFPage, "Delta", MyFont, XBrushes.Black, ColPos(1), Top, 150, "S")
            ' Delta is the revised margin less the planned second gross margin, both in thousands:
            ' 20 against 15 prints 5.
            For X = 6 To Mese + 5
                ScriviStringa(MyGraphics, PDFPage, Format(TotaliPrev(X) - Totali(X), "#,##0;(#,##0)"), MyFont, XBrushes.Black, ColPos(X), Top, 35, "D")
            Next
            ' Vertical separators run from y 140, the top of the shaded band, down to the last
            ' row, on whichever page is current at this point.
            MyGraphics.DrawLine(MyBrushBlack, ColPos(6), 140, ColPos(6), Top)
            MyGraphics.DrawLine(penna, ColPos(2) - 3, 140, ColPos(2) - 3, Top)
            MyGraphics.DrawLine(penna, ColPos(3) - 3, 140, ColPos(3) - 3, Top)
            MyGraphics.DrawLine(penna, ColPos(4), 140, ColPos(4), Top)
            MyGraphics.DrawLine(penna, ColPos(5), 140, ColPos(5), Top)

            MyGraphics.DrawLine(MyBrushBlack, ColPos(18), 140, ColPos(18), Top)


        End With

        Top += 20
        ' Footer for the last page, with the print time on the left and the page number on the
        ' right.
        ScriviStringa(MyGraphics, PDFPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), MyFont, XBrushes.DarkBlue, 20, Val(PDFPage.Height.ToString) - 10, 200, "S")
        ' Riga is 1 after the header and grows by one with each new page, so the footer numbers
        ' the last page.
        ScriviStringa(MyGraphics, PDFPage, "Pagina " & Riga, MyFont, XBrushes.DarkBlue, Val(PDFPage.Width.ToString) - 120, Val(PDFPage.Height.ToString) - 10, 100, "D")


        ' The assembled document is handed to CreaPDF, and the normal cursor comes back once that
        ' call returns.
        CreaPDF(MyPDF)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' A row that would not fit goes on a new landscape A4 page: the old page gets its footer
    ''' and page number, and Top starts again at the top of the new one.
    ''' </summary>
    Private Sub ControllaFineProspetto(ByVal MyPDF As PdfDocument, ByRef PDFPage As PdfPage, ByRef MyGraphics As XGraphics, ByRef Top As Double, ByRef Riga As Integer, ByVal MyFont As XFont)
        ' Leaves 40 points for the next row and the footer; the test reads the page's own Height,
        ' so it follows the size the page actually has.
        If Top + 40 > PDFPage.Height Then
            ' The footer uses Riga before it is incremented, so it numbers the page being closed.
            ScriviStringa(MyGraphics, PDFPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), MyFont, XBrushes.DarkBlue, 20, Val(PDFPage.Height.ToString) - 10, 200, "S")
            ScriviStringa(MyGraphics, PDFPage, "Pagina " & Riga, MyFont, XBrushes.DarkBlue, Val(PDFPage.Width.ToString) - 120, Val(PDFPage.Height.ToString) - 10, 100, "D")
            ' Because these parameters are ByRef, the caller continues on the new page and its
            ' graphics; any copy the caller kept elsewhere would still point at the old page.
            PDFPage = MyPDF.AddPage
            PDFPage.Orientation = PageOrientation.Landscape
            PDFPage.Size = PageSize.A4
            MyGraphics = XGraphics.FromPdfPage(PDFPage)
            ' New pages get no logos or column headers; rows resume at y 30.
            Top = 30
            Riga += 1
        End If
    End Sub

End Module
