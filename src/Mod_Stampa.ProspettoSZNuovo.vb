' Builds a landscape A4 PDF economic report for one operation and one year, reading both the open
' Frm_Progetti_SZ_New form and the database through ADODB. The procedure first draws logos, title
' and column headers, then turns the yearly percentage grids Grd8 (revenue side) and Grd9 (cost
' side) into percentages for prior years, each month of Anno, the whole year and later years.
' Those percentages are applied to the row amounts in Grd1 and Grd2 to print revenue, variable
' cost, personnel cost and margin rows in thousands, with running sums kept in Totale and Totale1.
' Rows are drawn through ScriviStringa with ControllaFineProspetto called before each block, and
' the finished document is passed to CreaPDF.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Imports ADODB


Module Mod_Stampa
    ''' <summary>
    ''' Mese is the last month of Anno to report: months 1 to Mese are shaded and printed in the
    ''' personnel and margin rows. The parameter itself is reused later as the personnel start
    ''' month, so its value is copied to MeseRiferimento first. Anno picks the matching year row in
    ''' Grd8 and Grd9 and appears in the title and in the 31/12 column header.
    ''' </summary>
    Public Sub StampaProspettoAnnuale_SZ_New(ByVal Mese As Integer, ByVal Anno As Integer)
        Dim rs As New ADODB.Recordset
        Dim SAL As New ADODB.Recordset
        Dim i As Integer
        Dim ImpTot As Double
        Dim TotFinito As Double
        Dim Primavolta As Boolean = True
        Dim NumPagina As Integer
        Dim Stringa As String
        Dim PrimoGiro As Boolean = True
        ' Running sums per column in thousands, indexed like grandezzex: 5 is the PREC. column, 6
        ' to 17 are January to December, 18 is the year total. Totale feeds each section's margin
        ' row and is cleared between sections.
        Dim Totale(20) As Double
        ' Totale1 collects the commessa margin: revenue shares, negated variable cost shares and
        ' personnel cost, all in thousands, read back by the MARGINE DI COMMESSA row.
        Dim Totale1(20) As Double
        ' Percentages from Grd8 (revenue side) and, in TotSalAvanzareCDC, from Grd9 (cost side):
        ' index 5 sums all years before Anno, 6 to 17 hold each month of Anno, 18 their sum and 19
        ' the sum of all later years.
        Dim TotSalAvanzareIE(20) As Double
        Dim TotSalAvanzareCDC(20) As Double
        Dim TotSal(20) As Double
        Dim Conta As Integer = 0
        Dim NumRighePerPage As Integer = 13
        Dim ImportoOre As Double
        Dim ImportoRT As Double
        Dim Y As Integer
        Dim Periodi As Integer
        Dim MeseRiferimento As Integer
        Dim indice1 As Integer
        Dim OpArray As Object
        Dim FontVoce As XFont
        Dim FontDescrizione As XFont
        Dim FontDescrizione1 As XFont
        Dim FontTotal As XFont
        Dim FontVoci1 As XFont
        Dim document As PdfDocument
        Dim pdfPage As PdfPage
        Dim gfx As XGraphics
        Dim pen As XPen
        Dim pen1 As XPen
        Dim pen2 As XPen
        Dim PenLinea As Pen
        Dim RigaPage As Double

        ' The wait cursor is set and DoEvents lets the form repaint it before the long build
        ' starts.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        FontVoce = New XFont("Calibri", 8, XFontStyle.Regular)
        FontDescrizione = New XFont("Calibri", 8, XFontStyle.Bold)
        FontDescrizione1 = New XFont("Calibri", 8, XFontStyle.Italic)
        FontTotal = New XFont("Calibri", 10, XFontStyle.Bold)
        FontVoci1 = New XFont("Calibri", 6, XFontStyle.Regular)

        ' X positions in points of each column; only indexes 0 to 19 are set, the rest of the
        ' array stays zero.
        Dim grandezzex(100) As Double

        ' Fixed positions up to PREC. (180, 220, 260, 291), then every column steps by 35, so
        ' January (6) starts at 326, December (17) at 711, the year total (18) at 746 and A FINIRE
        ' (19) at 781.
        grandezzex(0) = 5
        grandezzex(1) = 20
        grandezzex(2) = 180
        grandezzex(3) = grandezzex(2) + 40
        grandezzex(4) = grandezzex(3) + 40
        grandezzex(5) = grandezzex(4) + 31
        For i = 6 To 19
            grandezzex(i) = grandezzex(i - 1) + 35
        Next

        ' The combo text is expected as code and description joined by " - ": OpArray(0) is the
        ' Commessa used in the lookup and OpArray(1) the name shown in the title.
        OpArray = Split(Frm_Progetti_SZ_New.ComboBox1.Text, " - ")

        document = New PdfDocument
        document.Info.Title = "Stampa Prospetto Annuale"
        pdfPage = document.AddPage
        pdfPage.Orientation = PdfSharp.PageOrientation.Landscape
        pdfPage.Size = PdfSharp.PageSize.A4
        gfx = XGraphics.FromPdfPage(pdfPage)
        ' pen draws the thin black rules and pen1 the blue lines around summary rows; PenLinea is
        ' a System.Drawing pen made dotted gray for the column guides and the underline of total
        ' rows.
        pen = New XPen(XColors.Black, 0.2)
        pen1 = New XPen(XColors.Blue, 0.2)
        pen2 = New XPen(XColors.Blue)
        PenLinea = New Pen(Brushes.Gray, 0.5)
        PenLinea.DashStyle = Drawing2D.DashStyle.Dot

        ' Kept because Mese is overwritten at the personnel step; MeseRiferimento stays the
        ' caller's month for the shading and for every month loop.
        MeseRiferimento = Mese

        ' RigaPage is the current vertical position in points; each block draws at it and then
        ' advances it.
        RigaPage = 20
        NumPagina = 0
        Primavolta = True
        Stringa = ""
        PrimoGiro = True

        With Frm_Progetti_SZ_New
            ' Both images are scaled to 30% of their on-form size: PictureBox1 is placed so its
            ' right edge sits 30 points from the page edge, PictureBox2 at x 30, both on the top
            ' row.
            gfx.DrawImage(.PictureBox1.Image, gfx.PageSize.Width - 30 - (.PictureBox1.Width * 0.3), RigaPage, .PictureBox1.Width * 0.3, .PictureBox1.Height * 0.3)
            gfx.DrawImage(.PictureBox2.Image, CDbl(30), RigaPage, .PictureBox2.Width * 0.3, .PictureBox2.Height * 0.3)

            ' Only PictureBox2's scaled height advances the position.
            RigaPage = RigaPage + (.PictureBox2.Height * 0.3)
        End With
        ' -----------------------------------------------------------------------------------------------------------------------------------------------------------
        RigaPage = RigaPage + 15

        ' The same Recordset object is opened and closed for every query below, so each Open has
        ' to be paired with a Close before the next one.
        Dim rsProgettoS As New ADODB.Recordset

        Dim IdProgetto As Integer
        Dim StStringa As String

        ' Looks up the master version of the project by Commessa; single quotes are doubled so the
        ' code stays one SQL literal. When no row matches, IdProgetto keeps its default 0, which
        ' later makes every INIZIALE value fall back to the grid amount.
        StStringa = "Select * from PJ_ProgettiH  where Commessa = '" & CStr(OpArray(0)).Replace("'", "''") & "' and VersioneMaster = 1"
        rsProgettoS.Open(StStringa, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If rsProgettoS.EOF = False Then
            IdProgetto = rsProgettoS.Fields("Id").Value
        End If
        rsProgettoS.Close()

        If RigaPage + 40 > pdfPage.Height And PrimoGiro = False Then
            ScriviStringa(gfx, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontVoce, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, "Pagina " & CStr(NumPagina), FontVoce, XBrushes.DarkBlue, Val(pdfPage.Width.ToString) - 120, Val(pdfPage.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)

            RigaPage = 30
            pdfPage = document.AddPage
            pdfPage.Orientation = PdfSharp.PageOrientation.Portrait
            pdfPage.Size = PdfSharp.PageSize.A4
            gfx = XGraphics.FromPdfPage(pdfPage)

            Primavolta = True

        End If


        ' Primavolta is True on entry, so title, header rows and the SAL percentages are always
        ' built here, once per call.
        If Primavolta = True Then
            ScriviStringa(gfx, pdfPage, "Operazione " & OpArray(1) & " - Report economico anno " & Anno, FontTotal, XBrushes.DarkBlue, 200, RigaPage, 400, "C", True, True, 1, 1, False)
            Primavolta = False

            RigaPage = RigaPage + 40

            ' The first page becomes page 1 for the footer.
            NumPagina = NumPagina + 1

            Dim brushGHD As System.Drawing.SolidBrush
            Dim RettangoloGHD As System.Drawing.Rectangle

            brushGHD = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(240, 240, 240))

            ' Light gray band behind the months already covered: it starts at the January column,
            ' at the fixed y 140 where the vertical rules also start, and is 35 points per month
            ' wide; with Mese 4 it is 140 wide and covers January to April.
            RettangoloGHD = New System.Drawing.Rectangle(CInt(grandezzex(6)), 140, MeseRiferimento * 35, 355)

            gfx.DrawRectangle(brushGHD, RettangoloGHD)


            ' First header line of the captions; the second line, 12 points lower, completes them
            ' with the version values, month names and 31/12 of Anno, and the black rule 5 points
            ' below it closes the header.
            ScriviStringa(gfx, pdfPage, "INIZIALE del", FontVoci1, XBrushes.Black, grandezzex(2), RigaPage, 40, "C", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, "AGGIORN. del", FontVoci1, XBrushes.Black, grandezzex(3), RigaPage, 40, "C", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, "CONS.ANNO", FontVoci1, XBrushes.Black, grandezzex(5), RigaPage, 40, "C", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, "Periodi al", FontVoci1, XBrushes.Black, grandezzex(18), RigaPage, 40, "C", False, False, 0, 1, False)

            With Frm_Progetti_SZ_New

                RigaPage = RigaPage + 12

                gfx.DrawString("VOCE DI CONTO ECONOMICO", FontVoci1, XBrushes.Black, grandezzex(1), RigaPage)

                ' The INIZIALE and AGGIORN. captions are completed with the values picked in
                ' ComboBox3/ComboBox2 and ComboBox5/ComboBox4, each pair joined by a slash.
                ScriviStringa(gfx, pdfPage, .ComboBox3.Text & "/" & .ComboBox2.Text, FontVoci1, XBrushes.Black, grandezzex(2), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, .ComboBox5.Text & "/" & .ComboBox4.Text, FontVoci1, XBrushes.Black, grandezzex(3), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "% scost.", FontVoci1, XBrushes.Black, grandezzex(4), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "PREC.", FontVoci1, XBrushes.Black, grandezzex(5), RigaPage, 40, "C", False, False, 0, 1, False)

                ScriviStringa(gfx, pdfPage, "GEN", FontVoci1, XBrushes.Black, grandezzex(6), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "FEB", FontVoci1, XBrushes.Black, grandezzex(7), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "MAR", FontVoci1, XBrushes.Black, grandezzex(8), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "APR", FontVoci1, XBrushes.Black, grandezzex(9), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "MAG", FontVoci1, XBrushes.Black, grandezzex(10), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "GIU", FontVoci1, XBrushes.Black, grandezzex(11), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "LUG", FontVoci1, XBrushes.Black, grandezzex(12), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "AGO", FontVoci1, XBrushes.Black, grandezzex(13), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "SET", FontVoci1, XBrushes.Black, grandezzex(14), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "OTT", FontVoci1, XBrushes.Black, grandezzex(15), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "NOV", FontVoci1, XBrushes.Black, grandezzex(16), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "DIC", FontVoci1, XBrushes.Black, grandezzex(17), RigaPage, 40, "C", False, False, 0, 1, False)

                ScriviStringa(gfx, pdfPage, "31/12/" & Anno, FontVoci1, XBrushes.Black, grandezzex(18), RigaPage, 40, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, "A FINIRE", FontVoci1, XBrushes.Black, grandezzex(19), RigaPage, 40, "C", False, False, 0, 1, False)


                gfx.DrawLine(pen, 10, RigaPage + 5, gfx.PageSize.Width - 30, RigaPage + 5)
                RigaPage = RigaPage + 20


                ' Row 0 is skipped; the first Grd8 row whose column 0 equals Anno becomes indice1.
                ' If none matches, indice1 stays 0 and the block below is skipped, so every SAL
                ' percentage stays 0 and all percentage-based amounts print as 0.
                For i = 1 To .Grd8.RowCount - 1
                    If .Grd8.Cell(i, 0).Text = Anno Then
                        indice1 = i
                        Exit For
                    End If
                Next


                If indice1 <> 0 Then

                    ' Every month of earlier rows is pooled into index 5 (PREC.). Grd9 is read
                    ' with the same row indexes as Grd8, so both grids have to list the same years
                    ' in the same order.
                    For i = 1 To indice1 - 1
                        For Y = 1 To 12
                            If .Grd8.Cell(i, Y).Text <> "" Then
                                ' Dots are turned into commas before CDbl, so a grid value such as
                                ' 12.5 is read correctly under a culture whose decimal separator
                                ' is the comma; empty cells are skipped and count as 0.
                                TotSalAvanzareIE(5) = TotSalAvanzareIE(5) + CDbl(.Grd8.Cell(i, Y).Text.Replace(".", ","))
                            End If
                            If .Grd9.Cell(i, Y).Text <> "" Then
                                TotSalAvanzareCDC(5) = TotSalAvanzareCDC(5) + CDbl(.Grd9.Cell(i, Y).Text.Replace(".", ","))
                            End If
                        Next
                    Next

                    ' Months of Anno go to indices 6 to 17 and are also summed into 18; e.g. 10 in
                    ' January and 5 in February give TotSalAvanzareIE(6) = 10, (7) = 5 and (18) =
                    ' 15.
                    For Y = 1 To 12
                        If .Grd8.Cell(indice1, Y).Text <> "" Then
                            TotSalAvanzareIE(Y + 5) = TotSalAvanzareIE(Y + 5) + CDbl(.Grd8.Cell(indice1, Y).Text.Replace(".", ","))
                            TotSalAvanzareIE(18) = TotSalAvanzareIE(18) + CDbl(.Grd8.Cell(indice1, Y).Text.Replace(".", ","))
                        End If
                        If .Grd9.Cell(indice1, Y).Text <> "" Then
                            TotSalAvanzareCDC(Y + 5) = TotSalAvanzareCDC(Y + 5) + CDbl(.Grd9.Cell(indice1, Y).Text.Replace(".", ","))
                            TotSalAvanzareCDC(18) = TotSalAvanzareCDC(18) + CDbl(.Grd9.Cell(indice1, Y).Text.Replace(".", ","))
                        End If
                    Next


                    ' Rows after Anno are pooled into index 19; when Anno is the last row this is
                    ' skipped and 19 stays 0.
                    If indice1 < .Grd8.RowCount - 1 Then
                        For i = indice1 + 1 To .Grd8.RowCount - 1
                            For Y = 1 To 12
                                If .Grd8.Cell(i, Y).Text <> "" Then
                                    TotSalAvanzareIE(19) = TotSalAvanzareIE(19) + CDbl(.Grd8.Cell(i, Y).Text.Replace(".", ","))
                                End If
                                If .Grd9.Cell(i, Y).Text <> "" Then
                                    TotSalAvanzareCDC(19) = TotSalAvanzareCDC(19) + CDbl(.Grd9.Cell(i, Y).Text.Replace(".", ","))
                                End If
                            Next
                        Next
                    End If

                End If

            End With

        End If

        'Progetti

        With Frm_Progetti_SZ_New


            ' RICAVI

            TotFinito = 0
            ' Sum of column 7 over all Grd1 rows is the updated amount; each cell must hold
            ' numeric text or CDbl throws.
            For i = 1 To .Grd1.RowCount - 1
                TotFinito = TotFinito + CDbl(.Grd1.Cell(i, 7).Text)
            Next

            ' With a project id, the initial amount is the database sum of Qta * PzzoUnitario over
            ' its TipoRiga 1 rows, and no matching row gives 0. Without an id, the grid total is
            ' used for both the INIZIALE and AGGIORN. columns.
            If IdProgetto <> 0 Then
                rsProgettoS.Open("Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where TipoRiga = 1 Group By Id having Id = " & IdProgetto, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If rsProgettoS.EOF = False Then
                    ImportoRT = rsProgettoS.Fields("Importo").Value
                Else
                    ImportoRT = 0
                End If
                rsProgettoS.Close()
            Else
                ImportoRT = TotFinito
            End If

            ' The RICAVI summary row prints INIZIALE (ImportoRT) and AGGIORN. (TotFinito) in
            ' thousands, then the share already reached in prior years and in each month.
            ScriviStringa(gfx, pdfPage, "RICAVI", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, Format(ImportoRT / 1000, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(2), RigaPage, 35, "D", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, Format(TotFinito / 1000, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(3), RigaPage, 35, "D", False, False, 0, 1, False)

            ImpTot = TotFinito
            ImpTot = 0
            ' Each value is amount times percentage, in thousands: 200000 with 10% gives 200000 *
            ' 10 / 100 / 1000 = 20. Totale1 receives the same figures for the commessa margin.
            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareIE(5) / 100 / 1000, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = TotFinito * TotSalAvanzareIE(5) / 100
            Totale1(5) = Totale1(5) + TotFinito * TotSalAvanzareIE(5) / 100 / 1000
            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareIE(Y) / 100 / 1000, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                ImpTot = ImpTot + (TotFinito * TotSalAvanzareIE(Y) / 100)
                Totale1(Y) = Totale1(Y) + TotFinito * TotSalAvanzareIE(Y) / 100 / 1000
            Next

            ' Column 18 is cumulative because ImpTot started with the prior years' share. E.g.
            ' 500000 with PREC. 40% and 30% over this year's months gives 350000, printed as 350,
            ' and A FINIRE prints (500000 - 350000) / 1000 as 150.
            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            gfx.DrawLine(PenLinea, 10, RigaPage + 3, gfx.PageSize.Width - 30, RigaPage + 3)
            ScriviStringa(gfx, pdfPage, Format((TotFinito - ImpTot) / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(19), RigaPage, 35, "D", False, False, 0, 1, False)
            gfx.DrawLine(PenLinea, 10, RigaPage + 3, gfx.PageSize.Width - 30, RigaPage + 3)


            RigaPage = RigaPage + 14

            ' The percentages themselves are printed under the amounts: PREC. without decimals,
            ' the months and column 18 with one decimal.
            ScriviStringa(gfx, pdfPage, "% SAL attivi", FontDescrizione1, XBrushes.DarkBlue, grandezzex(1), RigaPage, 150, "C", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, Format(TotSalAvanzareIE(5), "#,##0"), FontDescrizione1, XBrushes.DarkBlue, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)

            For i = 6 To 18


                ScriviStringa(gfx, pdfPage, Format(CDbl(TotSalAvanzareIE(i)), "#,##0.0"), FontDescrizione1, XBrushes.DarkBlue, grandezzex(i), RigaPage, 35, "D", False, False, 0, 1, False)

            Next

            RigaPage = RigaPage + 12

            ' #########################

            For i = 1 To .Grd1.RowCount - 1
                ' Before each detail row ControllaFineProspetto receives the document, page,
                ' graphics, position and page number; the drawing calls after it use whatever
                ' pdfPage, gfx and RigaPage then hold.
                ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)

                TotFinito = CDbl(.Grd1.Cell(i, 7).Text)

                If IdProgetto <> 0 Then

                    ' The initial amount of one row is matched by SubRiga, the numeric value of
                    ' the row's column 0; a missing row gives 0.
                    StStringa = "Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 1 and SubRiga = " & Val(.Grd1.Cell(i, 0).Text)

                    rsProgettoS.Open(StStringa, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                    If rsProgettoS.EOF = False Then
                        ImportoRT = rsProgettoS.Fields("Importo").Value
                    Else
                        ImportoRT = 0
                    End If
                    rsProgettoS.Close()

                Else

                    ImportoRT = TotFinito

                End If


                Totale(2) = Totale(2) + ImportoRT
                Totale(3) = Totale(3) + CDbl(.Grd1.Cell(i, 7).Text)

                ' Detail rows indent the description by one space and use the regular font; their
                ' month columns apply the same revenue percentages as the summary row, and each
                ' row takes 12 points.
                ScriviStringa(gfx, pdfPage, " " & .Grd1.Cell(i, 1).Text, FontVoce, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, Format(ImportoRT / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(2), RigaPage, 35, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, pdfPage, Format(TotFinito / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(3), RigaPage, 35, "D", False, False, 0, 1, False)

                ImpTot = 0

                For Y = 6 To 17
                    ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareIE(Y) / 100 / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                    Totale(Y) = Totale(Y) + TotFinito * TotSalAvanzareIE(Y) / 100 / 1000
                Next


                RigaPage = RigaPage + 12


            Next

            ' Black rule just under the last revenue detail row.
            gfx.DrawLine(pen, 10, RigaPage - 5, gfx.PageSize.Width - 30, RigaPage - 5)

            RigaPage = RigaPage + 25

            ' MATERIE PRIME

            TotFinito = 0
            ' The variable cost total comes from column 7 of Grd2, summed the same way as revenue.
            For i = 1 To .Grd2.RowCount - 1
                TotFinito = TotFinito + CDbl(.Grd2.Cell(i, 7).Text)
            Next


            If IdProgetto <> 0 Then

                ' The initial cost sums the project's rows with TipoRiga 2 or 3.
                rsProgettoS.Open("Select Sum(Qta * PzzoUnitario) as Importo from PJ_ProgettiR where (TipoRiga = 2 or TipoRiga = 3) Group By Id having Id = " & IdProgetto, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If rsProgettoS.EOF = False Then
                    ImportoRT = rsProgettoS.Fields("Importo").Value
                Else
                    ImportoRT = 0
                End If
                rsProgettoS.Close()

            Else
                ImportoRT = TotFinito
            End If


            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, "COSTI VARIABILI", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
            ImpTot = TotFinito
            ' Costs are negated so the figures below are negative and the format section after the
            ' semicolon shows them in parentheses, e.g. -12345 / 1000 prints as (12).
            TotFinito = TotFinito * -1


            ' ImportoRT is still positive, so it is negated explicitly here.
            ScriviStringa(gfx, pdfPage, Format(-ImportoRT / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(2), RigaPage, 35, "D", False, False, 0, 1, False)

            ScriviStringa(gfx, pdfPage, Format(TotFinito / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(3), RigaPage, 35, "D", False, False, 0, 1, False)

            ' Cost shares use TotSalAvanzareCDC, the Grd9 percentages, and enter Totale1 as
            ' negative values so the commessa margin subtracts them.
            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(5) / 100 / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = TotFinito * TotSalAvanzareCDC(5) / 100
            Totale1(5) = Totale1(5) + TotFinito * TotSalAvanzareCDC(5) / 100 / 1000
            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                Totale1(Y) = Totale1(Y) + TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000
                ImpTot = ImpTot + (TotFinito * TotSalAvanzareCDC(Y) / 100)
            Next


            gfx.DrawLine(PenLinea, 10, RigaPage + 5, gfx.PageSize.Width - 30, RigaPage + 5)
            ' TotFinito and ImpTot are both negative here, so column 18 is the cost reached so far
            ' and A FINIRE the cost still to come, both in parentheses.
            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0;(#,##0)"), FontVoce, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            gfx.DrawLine(PenLinea, 10, RigaPage + 3, gfx.PageSize.Width - 30, RigaPage + 3)
            ScriviStringa(gfx, pdfPage, Format((TotFinito - ImpTot) / 1000, "#,##0;(#,##0)"), FontVoce, XBrushes.Black, grandezzex(19), RigaPage, 35, "D", False, False, 0, 1, False)
            gfx.DrawLine(PenLinea, 10, RigaPage + 3, gfx.PageSize.Width - 30, RigaPage + 3)


            RigaPage = RigaPage + 14

            ' Unlike the revenue row, the cost percentages stop at December and column 18 is left
            ' blank.
            ScriviStringa(gfx, pdfPage, "% SAL passivi", FontDescrizione1, XBrushes.DarkBlue, grandezzex(1), RigaPage, 150, "C", False, False, 0, 1, False)
            ScriviStringa(gfx, pdfPage, Format(TotSalAvanzareCDC(5), "#,##0"), FontDescrizione1, XBrushes.DarkBlue, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)

            For i = 6 To 17


                ScriviStringa(gfx, pdfPage, Format(CDbl(TotSalAvanzareCDC(i)), "#,##0.0"), FontDescrizione1, XBrushes.DarkBlue, grandezzex(i), RigaPage, 35, "D", False, False, 0, 1, False)

            Next

            RigaPage = RigaPage + 12

            ' #########################

            For i = 1 To .Grd2.RowCount - 1
                ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)

                TotFinito = CDbl(.Grd2.Cell(i, 7).Text)


                If IdProgetto <> 0 Then

                    ' Detail rows are matched by SubRiga with TipoRiga 2.
                    rsProgettoS.Open("Select Qta * PzzoUnitario as Importo from PJ_ProgettiR where Id = " & IdProgetto & " and TipoRiga = 2 and SubRiga = " & Val(.Grd2.Cell(i, 0).Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                    If rsProgettoS.EOF = False Then
                        ImportoRT = rsProgettoS.Fields("Importo").Value
                    Else
                        ImportoRT = 0
                    End If
                    rsProgettoS.Close()

                Else

                    ImportoRT = TotFinito

                End If

                ' Each cost row subtracts its amounts from the column 2 and 3 sums in Totale and
                ' Totale1.
                Totale(2) = Totale(2) - ImportoRT
                Totale(3) = Totale(3) - TotFinito
                Totale1(2) = Totale1(2) - ImportoRT
                Totale1(3) = Totale1(3) - TotFinito

                ScriviStringa(gfx, pdfPage, " " & .Grd2.Cell(i, 1).Text, FontVoce, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

                ' Detail month values are printed from the positive grid amount with the plain
                ' format, while Totale receives them negated.
                For Y = 6 To 17
                    ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                    Totale(Y) = Totale(Y) - TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000
                Next

                RigaPage = RigaPage + 12

            Next

            ' The yearly personnel cost in TextBox6 is spread evenly over 12 months: 120000 gives
            ' 10000 a month, printed as (10.0). TextBox6 must hold a number and TextBox2 a date,
            ' or the conversions throw.
            ImportoOre = CDbl(Frm_Progetti_SZ_New.TextBox6.Text) / 12

            ' Mese now becomes the first month charged this year: the month of the TextBox2 date
            ' when it falls in Anno, otherwise January.
            If Anno = Year(CDate(Frm_Progetti_SZ_New.TextBox2.Text)) Then
                Mese = Month(CDate(Frm_Progetti_SZ_New.TextBox2.Text))
            Else
                Mese = 1
            End If

            'Personale

            ImpTot = 0

            ' Blue rule above the summary row; the matching one below is drawn after the 15-point
            ' advance.
            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " COSTI OPERATIVI CC", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ' Periodi counts month boundaries from the TextBox2 date to 1 January of Anno:
            ' 15/03/2022 with Anno 2023 gives 10 months, charged in PREC.; a start date inside
            ' Anno after January gives a negative count.
            Periodi = DateDiff("m", Frm_Progetti_SZ_New.TextBox2.Text, "01/01/" & Anno.ToString)

            ScriviStringa(gfx, pdfPage, Format(-ImportoOre * Periodi / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot - (ImportoOre * Periodi)

            Totale1(5) = Totale1(5) - (ImportoOre * Periodi / 1000)

            ' Only months up to MeseRiferimento are filled; months before the start month print
            ' 0.0 and cost nothing, later ones take one month of ImportoOre. E.g. start month 3
            ' with MeseRiferimento 5 charges March, April and May.
            For i = 1 To MeseRiferimento

                If i >= Mese Then

                    ScriviStringa(gfx, pdfPage, Format(-ImportoOre / 1000, "#,##0.0;(#,##0.0)"), FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                    Totale1(i + 5) = Totale1(i + 5) - (ImportoOre / 1000)
                    ImpTot = ImpTot - ImportoOre
                Else
                    ScriviStringa(gfx, pdfPage, "0.0", FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                End If

            Next

            ' Column 18 adds the PREC. personnel cost to the months charged this year.
            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)

            'MARGINE ECONOMICO

            ImpTot = 0

            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " MARGINE DI COMMESSA", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
            ' Totale1 already holds thousands, so it is printed without dividing; months after
            ' MeseRiferimento are left blank and excluded from column 18.
            ScriviStringa(gfx, pdfPage, Format(Totale1(5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot + Totale1(5)

            For i = 1 To MeseRiferimento
                ScriviStringa(gfx, pdfPage, Format(Totale1(i + 5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                ImpTot = ImpTot + Totale1(i + 5)
            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)

            ' Totale is cleared so the CC section margin starts from zero.
            For i = 1 To 20
                Totale(i) = 0
            Next

            '****************


            RigaPage = RigaPage + 20


            ImpTot = 0


            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " RICAVI CC", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ' The CC section restarts from the Grd2 cost total.
            TotFinito = 0
            For i = 1 To .Grd2.RowCount - 1
                TotFinito = TotFinito + CDbl(.Grd2.Cell(i, 7).Text)
            Next

            ' CC revenue is the cost share marked up by 20%: 100000 with 10% gives 100000 * 10 /
            ' 100 / 1000 * 1.2 = 12. Totale was just cleared, so assigning gives the same result
            ' as adding.
            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            Totale(5) = TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2
            ImpTot = ImpTot + TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2

            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                Totale(Y) = TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2
                ImpTot = ImpTot + (TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2)
            Next

            ' ImpTot was accumulated in thousands here, so it is printed without dividing, unlike
            ' the cost row below where ImpTot stays in units.
            ScriviStringa(gfx, pdfPage, Format(ImpTot, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            'COSTI VARIABILI

            ImpTot = 0

            RigaPage = RigaPage + 10

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, "COSTI VARIABILI", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
            ' The same costs negated; with the example above the CC margin gets 12 - 10 = 2 before
            ' personnel.
            TotFinito = TotFinito * -1
            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(5) / 100 / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            Totale(5) = Totale(5) + TotFinito * TotSalAvanzareCDC(5) / 100 / 1000
            ImpTot = ImpTot + TotFinito * TotSalAvanzareCDC(5) / 100

            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                Totale(Y) = Totale(Y) + TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000
                ImpTot = ImpTot + TotFinito * TotSalAvanzareCDC(Y) / 100
            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            'Personale

            RigaPage = RigaPage + 10

            ImpTot = 0

            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " COSTI OPERATIVI CC", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ' Personnel figures repeat those of the commessa block, reusing Periodi and Mese, and
            ' are subtracted into Totale.
            ScriviStringa(gfx, pdfPage, Format(-ImportoOre * Periodi / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot - (ImportoOre * Periodi)
            Totale(5) = Totale(5) - (ImportoOre * Periodi / 1000)


            For i = 1 To MeseRiferimento


                If i >= Mese Then

                    ScriviStringa(gfx, pdfPage, Format(-ImportoOre / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                    Totale(i + 5) = Totale(i + 5) - (ImportoOre / 1000)
                    ImpTot = ImpTot - (ImportoOre)
                Else

                    ScriviStringa(gfx, pdfPage, "0.0", FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)

                End If

            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)


            ImpTot = 0

            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " MARGINE CC", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ' MARGINE CC sums the CC revenue, variable cost and personnel entries of Totale for
            ' PREC. and each month up to MeseRiferimento.
            ScriviStringa(gfx, pdfPage, Format(Totale(5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot + Totale(5)

            For i = 1 To MeseRiferimento
                ScriviStringa(gfx, pdfPage, Format(Totale(i + 5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                ImpTot = ImpTot + Totale(i + 5)
            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)

            ' Cleared again before the IE section.
            For i = 1 To 20
                Totale(i) = 0
            Next


            ' ########################################
            ' ########################################

            RigaPage = RigaPage + 20


            ' The revenue total is recomputed because TotFinito was reused by the cost sections.
            TotFinito = 0
            For i = 1 To .Grd1.RowCount - 1
                TotFinito = TotFinito + CDbl(.Grd1.Cell(i, 7).Text)
            Next

            ImpTot = 0

            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, " RICAVI IE", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)
            ' IE revenue is revenue times the Grd8 percentages, without markup.
            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareIE(5) / 100 / 1000, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot + (TotFinito * TotSalAvanzareIE(5) / 100)
            Totale(5) = Totale(5) + (TotFinito * TotSalAvanzareIE(5) / 100 / 1000)

            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareIE(Y) / 100 / 1000, "#,##0"), FontDescrizione, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)

                If Y <> 18 Then
                    ImpTot = ImpTot + TotFinito * TotSalAvanzareIE(Y) / 100
                    ' Totale was just cleared, so assignment equals adding here.
                    Totale(Y) = TotFinito * TotSalAvanzareIE(Y) / 100 / 1000
                End If


            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot / 1000, "#,##0"), FontVoce, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            ' ######################
            ' ######################

            ImpTot = 0
            TotFinito = 0

            For i = 1 To .Grd2.RowCount - 1
                TotFinito = TotFinito + CDbl(.Grd2.Cell(i, 7).Text)
            Next

            RigaPage = RigaPage + 10

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ScriviStringa(gfx, pdfPage, "RICAVI DI CC", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ' The marked-up CC revenue is subtracted in the IE margin, so the cost total is
            ' negated and multiplied by 1.2.
            TotFinito = TotFinito * -1

            ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2, "#,##0;(#,##0)"), FontVoce, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            Totale(5) = Totale(5) + TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2
            ImpTot = ImpTot + TotFinito * TotSalAvanzareCDC(5) / 100 / 1000 * 1.2

            For Y = 6 To 17
                ScriviStringa(gfx, pdfPage, Format(TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2, "#,##0;(#,##0)"), FontVoce, XBrushes.Black, grandezzex(Y), RigaPage, 35, "D", False, False, 0, 1, False)
                Totale(Y) = Totale(Y) + TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2
                ImpTot = ImpTot + (TotFinito * TotSalAvanzareCDC(Y) / 100 / 1000 * 1.2)
            Next

            ' ImpTot is already in thousands, so it is printed as is.
            ScriviStringa(gfx, pdfPage, Format(ImpTot, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)

            ImpTot = 0

            gfx.DrawLine(pen1, 10, RigaPage - 7, gfx.PageSize.Width - 30, RigaPage - 7)
            RigaPage = RigaPage + 2

            ControllaFineProspetto(document, pdfPage, gfx, RigaPage, NumPagina, FontVoce)
            ' MARGINE IE is IE revenue minus CC revenue per column: revenue 200000 and costs
            ' 100000, both at 10%, give 20 - 12 = 8 in that month.
            ScriviStringa(gfx, pdfPage, "MARGINE IE", FontDescrizione, XBrushes.Black, grandezzex(1), RigaPage, 150, "S", False, False, 0, 1, False)

            ScriviStringa(gfx, pdfPage, Format(Totale(5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(5), RigaPage, 35, "D", False, False, 0, 1, False)
            ImpTot = ImpTot + Totale(5)

            For i = 1 To MeseRiferimento
                ScriviStringa(gfx, pdfPage, Format(Totale(i + 5), "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(i + 5), RigaPage, 35, "D", False, False, 0, 1, False)
                ImpTot = ImpTot + Totale(i + 5)
            Next

            ScriviStringa(gfx, pdfPage, Format(ImpTot, "#,##0;(#,##0)"), FontDescrizione, XBrushes.Black, grandezzex(18), RigaPage, 35, "D", False, False, 0, 1, False)

            RigaPage = RigaPage + 15

            gfx.DrawLine(pen1, 10, RigaPage - 10, gfx.PageSize.Width - 30, RigaPage - 10)


            ' Vertical rules run from y 140, the top of the shaded band, down to the last row:
            ' solid black before January and before column 18, dotted before INIZIALE, AGGIORN., %
            ' scost. and PREC.
            gfx.DrawLine(pen, grandezzex(6), 140, grandezzex(6), RigaPage)
            gfx.DrawLine(PenLinea, grandezzex(2) - 3, 140, grandezzex(2) - 3, RigaPage)
            gfx.DrawLine(PenLinea, grandezzex(3) - 3, 140, grandezzex(3) - 3, RigaPage)
            gfx.DrawLine(PenLinea, grandezzex(4), 140, grandezzex(4), RigaPage)
            gfx.DrawLine(PenLinea, grandezzex(5), 140, grandezzex(5), RigaPage)
            gfx.DrawLine(pen, grandezzex(18), 140, grandezzex(18), RigaPage)

        End With

        RigaPage = RigaPage + 20


        ' Footer: timestamp at the left and page number at the right, both 10 points above the
        ' bottom edge; Val reads the leading number of the height and width text.
        ScriviStringa(gfx, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontVoce, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
        ScriviStringa(gfx, pdfPage, "Pagina " & CStr(NumPagina), FontVoce, XBrushes.DarkBlue, Val(pdfPage.Width.ToString) - 120, Val(pdfPage.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)

        ' The finished document is handed to CreaPDF, and the normal cursor is restored after it
        ' returns.
        CreaPDF(document)
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub


End Module
