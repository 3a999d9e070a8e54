' Builds an A3 landscape PDF that compares budget with actual amounts for each company and for the
' group as a whole. The rows come from the QryElenco recordset, and the finished document is
' passed to CreaPDF. StampaBudgetVSforecast reads the same recordset three times, rewinding with
' MoveFirst. The first pass fills page one with companies of SequenzaReport 1 to 10, the second
' fills page two with the later companies plus an AGGREGATO header, and the third draws over page
' two to fill the aggregate columns. ValB holds group subtotals, ValCorr holds running totals
' across groups, and ValPrec holds the RICAVI subtotals used as the revenue base.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa
    
    ''' <summary>
    ''' Reads Db, QryElenco and controls on Frm_BCo and Frm_ReportsBCo, so all of these must be
    ''' ready before the call. Rows are grouped by changes in DescriLivo, which means each group's
    ''' rows must be adjacent in the query's order.
    ''' </summary>
    Public Sub StampaBudgetVSforecast()
        Dim posizionePaginaCorrente As Long
        Dim rs2 As New ADODB.Recordset
        Dim rs3 As New ADODB.Recordset
        Dim Prima As Boolean = True
        Dim TipoStampa As Integer
        Dim OldDescrili As String
        Dim PrimaVolta As Boolean = True
        ' Indexes 1 to 20 hold budget/actual pairs per company column (odd index is budget, even
        ' is actual). Indexes 39 and 40 hold the third pass's aggregate budget and actual for the
        ' current group.
        Dim ValB(40) As Double
        ' Running totals added to at each group close and never reset within a pass, so after each
        ' group they give the cumulative margin printed in the yellow boxes.
        Dim ValCorr(40) As Double
        Dim Delta As Double
        Dim Col As Integer
        Dim Campo As Integer

        ' DoEvents lets the wait cursor appear before the long drawing and querying work blocks
        ' the UI thread.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Dim Font8 As XFont = New XFont("Calibri", 8, XFontStyle.Regular)
        Dim Font8B As XFont = New XFont("Calibri", 8, XFontStyle.Bold)
        Dim PosizioneY As Double
        Dim document As PdfSharp.Pdf.PdfDocument = New PdfSharp.Pdf.PdfDocument()
        Dim page As PdfSharp.Pdf.PdfPage
        Dim gfx As XGraphics
        Dim PenNero As XPen = New XPen(XColors.Black)
        Dim PenBlu As XPen = New XPen(XColors.Blue)
        Dim NumColonne As Integer
        Dim TotColonne As Integer
        Dim TotColonneS As Integer
        Dim Brush As System.Drawing.SolidBrush
        ' Light grey-blue fill for the header boxes.
        Brush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(240, 240, 245))

        document.Info.Title = "Budget VS Forecast"
        page = document.AddPage
        page.Orientation = PageOrientation.Landscape

        page.Size = PageSize.A3
        gfx = XGraphics.FromPdfPage(page)
        ' Page one shows ten company columns. Later passes overwrite this count at the end of each
        ' pass.
        TotColonne = 10

        NumColonne = 1
        TipoStampa = 0

        ' A static cursor is needed because each later pass rewinds the recordset with MoveFirst.
        rs2.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' One iteration per pass. TipoStampa is 1, 2 and then 3 while the rows of each pass are
        ' drawn, and the pass ending with TipoStampa 3 leaves through Exit Do.
        Do

            PosizioneY = 10
            Prima = True
            OldDescrili = ""
            PrimaVolta = True
            ' Declared inside the loop, so each pass gets a fresh zeroed array of revenue bases.
            Dim ValPrec(40) As Double


            rs3.Open("Select Count(*) as NSoc From AA_Aziende where SequenzaReport >= 1", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' Companies beyond the first nine. For example, 14 companies give 5: page two then
            ' shows columns 1 to 4 for companies and column 5 for the aggregate block, which
            ' matches when SequenzaReport 1 to 10 cover ten companies.
            TotColonneS = (rs3.Fields("NSoc").Value - 9)
            rs3.Close()



            Do While Not rs2.EOF
                If Prima = True Then


                    ' Logo drawn at 90% size. The text cursor still advances by the full picture
                    ' height, and the title sits 20 points above the header boxes.
                    gfx.DrawImage(Frm_BCo.PictureBox2.Image, 30, PosizioneY, Frm_BCo.PictureBox2.Width * 0.9, Frm_BCo.PictureBox2.Height * 0.9)

                    PosizioneY += Frm_BCo.PictureBox2.Height

                    Dim FontGr As XFont
                    FontGr = New XFont("Calibri", 12, XFontStyle.Bold)

                    ScriviStringa(gfx, page, "BUDGET vs CONSUNTIVO GRUPPO DORBEVAN YTD", FontGr, XBrushes.DarkBlue, 172, PosizioneY - 20, 350, "C", True, True, 1)
                    Dim Stringa As String
                    Stringa = ""
                    ' The combo text is compared against integers 1 to 12, so "3" yields "Marzo".
                    ' Any other text leaves the month blank.
                    Select Case Frm_ReportsBCo.ComboBoxMeseFine.Text
                        Case 1 : Stringa = "Gennaio"
                        Case 2 : Stringa = "Febbraio"
                        Case 3 : Stringa = "Marzo"
                        Case 4 : Stringa = "Aprile"
                        Case 5 : Stringa = "Maggio"
                        Case 6 : Stringa = "Giugno"
                        Case 7 : Stringa = "Luglio"
                        Case 8 : Stringa = "Agosto"
                        Case 9 : Stringa = "Settembre"
                        Case 10 : Stringa = "Ottobre"
                        Case 11 : Stringa = "Novembre"
                        Case 12 : Stringa = "Dicembre"
                    End Select

                    ScriviStringa(gfx, page, Stringa, FontGr, XBrushes.DarkBlue, 530, PosizioneY - 20, 60, "C", True, True, 1)
                    ScriviStringa(gfx, page, Frm_ReportsBCo.ComboAnnoBudget.Text, FontGr, XBrushes.DarkBlue, 600, PosizioneY - 20, 40, "C", True, True, 1)

                    ' Column Col starts at x = 170 + (Col - 1) * 100 with a 90-wide box. For
                    ' example, column 3 spans 370 to 460: budget in the left 45, actual in the
                    ' right 45.
                    gfx.DrawRectangle(PenBlu, Brush, 20, PosizioneY, 140, 40)
                    For Col = 1 To TotColonne
                        gfx.DrawRectangle(PenBlu, Brush, 170 + ((Col - 1) * 100), PosizioneY, 90, 40)
                        gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100), PosizioneY + 25, 170 + ((Col - 1) * 100) + 90, PosizioneY + 25)
                        ' Right edge of the last header box. The footer date is placed relative to
                        ' it.
                        posizionePaginaCorrente = 170 + ((Col - 1) * 100) + 90
                    Next

                    ScriviStringa(gfx, page, "SOCIETA'", Font8, XBrushes.DarkBlue, 120, PosizioneY + 15, 90, "L")
                    ScriviStringa(gfx, page, "DESCRIZIONE", Font8, XBrushes.DarkBlue, 30, PosizioneY + 35, 90, "L")
                    Col = 0

                    ' Page one takes SequenzaReport 1 to 10, every other pass takes those above
                    ' 10. Column order follows SequenzaReport, and this order must match the order
                    ' of the budget/actual field pairs in the recordset.
                    If TipoStampa = 0 Then
                        rs3.Open("Select * From AA_Aziende where SequenzaReport < 11 and SequenzaReport >= 1 order By SequenzaReport", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    Else
                        rs3.Open("Select * From AA_Aziende where SequenzaReport > 10 order By SequenzaReport", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    End If


                    Do While Not rs3.EOF
                        Col += 1
                        ScriviStringa(gfx, page, rs3.Fields("RagSociale").Value, Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100), PosizioneY + 15, 92, "C")
                        ScriviStringa(gfx, page, "BUDGET", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100), PosizioneY + 35, 45, "C")

                        ScriviStringa(gfx, page, "ACTUAL", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100) + 45, PosizioneY + 35, 45, "C")
                        rs3.MoveNext()
                    Loop

                    rs3.Close()

                    ' Incremented once per pass, because the header is drawn only on the first row
                    ' of each pass. This number is what the rest of the code uses to tell the
                    ' passes apart.
                    TipoStampa += 1

                    ' Only in pass two: after the company loop, Col moves one column further to
                    ' hold the 205-wide aggregate block, split into BUDGET, ACTUAL, DELTA and %
                    ' cells 50 wide.
                    If TipoStampa = 2 Then
                        Col += 1
                        gfx.DrawRectangle(PenBlu, Brush, 170 + ((Col - 1) * 100) - 5, PosizioneY, 205, 40)
                        gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100) - 5, PosizioneY + 25, 170 + ((Col - 1) * 100) + 200, PosizioneY + 25)
                        ScriviStringa(gfx, page, "AGGREGATO", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100), PosizioneY + 15, 200, "C")
                        ScriviStringa(gfx, page, "BUDGET", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100), PosizioneY + 35, 50, "C")

                        ScriviStringa(gfx, page, "ACTUAL", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100) + 50, PosizioneY + 35, 50, "C")
                        ScriviStringa(gfx, page, "DELTA", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100) + 100, PosizioneY + 35, 50, "C")
                        ScriviStringa(gfx, page, "%", Font8, XBrushes.DarkBlue, 170 + ((Col - 1) * 100) + 150, PosizioneY + 35, 50, "C")
                    End If
                    Prima = False
                    PosizioneY += 40
                End If
                Campo = 0

                ' A DescriLivo change closes the previous group. On the first row PrimaVolta
                ' suppresses this because there is nothing to close yet.
                If rs2.Fields("DescriLivo").Value <> OldDescrili Then
                    If Not PrimaVolta Then
                        PosizioneY += 12
                        For Col = 1 To TotColonne
                            gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100), PosizioneY - 8, 170 + ((Col - 1) * 100) + 90, PosizioneY - 8)
                        Next
                        ' After the For loop Col is TotColonne + 1, so in pass two this underlines
                        ' the aggregate block.
                        If TipoStampa = 2 Then gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100), PosizioneY - 8, 170 + ((Col - 1) * 100) + 200, PosizioneY - 8)

                        ' In pass three only the aggregate column is printed, using the group
                        ' totals collected in ValB(39) and ValB(40).
                        If TipoStampa = 3 Then
                            Col = TotColonneS
                            If ValB(39) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValB(39), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValB(39), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                            End If
                            ' The RICAVI subtotal becomes the denominator of the later "% RICAVI"
                            ' figures. Until the RICAVI group has closed, ValPrec is zero and
                            ' those ratios print 0%.
                            If OldDescrili = "RICAVI" Then ValPrec(1) = ValB(39)
                            ValCorr(1) += ValB(39)

                            If ValB(40) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValB(40), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValB(40), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                            End If
                            If OldDescrili = "RICAVI" Then ValPrec(2) = ValB(40)
                            ValCorr(2) += ValB(40)

                            If ValB(40) - ValB(39) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValB(40) - ValB(39), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                                ' Percentage change against budget, guarded against zero. For
                                ' example, budget 1000 and actual 1100 give 0.1, shown as 10.0%.
                                ScriviStringa(gfx, page, Format(If(ValB(39) <> 0, (ValB(40) - ValB(39)) / ValB(39), 0), "#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValB(40) + ValB(39), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                                ' For a shortfall, the absolute ratio is printed with a literal
                                ' minus in the format. For example, budget 1000 and actual 800
                                ' show -20.0%.
                                ScriviStringa(gfx, page, Format(If(ValB(39) <> 0, Math.Abs((ValB(40) - ValB(39)) / ValB(39)), 0), "-#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                            End If

                            ' Cleared so the next group's totals start at zero.
                            ValB(39) = 0
                            ValB(40) = 0
                        Else
                            ScriviStringa(gfx, page, OldDescrili, Font8B, XBrushes.Black, 25, PosizioneY, 130, "D")


                            ' Prints each column's budget and actual subtotal, adds it to the
                            ' running totals ValCorr, and then clears ValB for the next group.
                            For Col = 1 To TotColonne
                                Campo += 1
                                If ValB(Campo) >= 0 Then
                                    ScriviStringa(gfx, page, Format(ValB(Campo), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, Format(-ValB(Campo), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                                End If
                                If OldDescrili = "RICAVI" Then ValPrec(Campo) = ValB(Campo)
                                ValCorr(Campo) += ValB(Campo)
                                ValB(Campo) = 0

                                Campo += 1
                                If ValB(Campo) >= 0 Then
                                    ScriviStringa(gfx, page, Format(ValB(Campo), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, Format(-ValB(Campo), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                                End If
                                If OldDescrili = "RICAVI" Then ValPrec(Campo) = ValB(Campo)
                                ValCorr(Campo) += ValB(Campo)
                                ValB(Campo) = 0
                            Next
                        End If

                        ' No cumulative block follows the RICAVI group. For later groups a yellow
                        ' box 35 high is drawn, and the three lines below are written inside it at
                        ' -25, -15 and -5.
                        If OldDescrili <> "RICAVI" Then
                            PosizioneY += 5
                            If TipoStampa = 3 Then
                                Col = TotColonneS
                                gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + ((Col - 1) * 100) - 7, PosizioneY, 206, 35)
                            Else
                                For Col = 1 To TotColonne
                                    gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + ((Col - 1) * 100) - 7, PosizioneY, 96, 35)
                                Next
                            End If
                            PosizioneY += 35
                        End If


                        ' Names the cumulative margin after the group that was just closed. Pass
                        ' three skips this because pass two already drew these labels.
                        If TipoStampa <> 3 Then
                            Select Case OldDescrili
                                Case "COSTI VARIABILI" : ScriviStringa(gfx, page, "GROSS OPERATING PROFIT", Font8B, XBrushes.Black, 25, PosizioneY - 25, 130, "D")
                                Case "COSTI FISSI" : ScriviStringa(gfx, page, "EBITDA", Font8B, XBrushes.Black, 25, PosizioneY - 25, 130, "D")
                                Case "AMMORTAMENTI" : ScriviStringa(gfx, page, "EBIT", Font8B, XBrushes.Black, 25, PosizioneY - 25, 130, "D")
                                Case "GESTIONE FINANZIARIA" : ScriviStringa(gfx, page, "EBT", Font8B, XBrushes.Black, 25, PosizioneY - 25, 130, "D")
                            End Select
                        End If

                        If OldDescrili <> "RICAVI" Then

                            If TipoStampa <> 3 Then
                                ScriviStringa(gfx, page, "SCOSTAMENTO", Font8B, XBrushes.Black, 25, PosizioneY - 15, 130, "D")
                                ScriviStringa(gfx, page, "% RICAVI", Font8B, XBrushes.Black, 25, PosizioneY - 5, 130, "D")
                            End If
                            Campo = 0

                            ' In pass three the range runs from TotColonneS to TotColonneS - 1, so
                            ' the loop runs no times and leaves Col = TotColonneS. The block after
                            ' the loop then prints the aggregate from ValCorr(1) and ValCorr(2).
                            Dim PrimaColonna As Integer = 1

                            If TipoStampa = 3 Then
                                PrimaColonna = TotColonneS
                                TotColonne = TotColonneS
                            End If

                            Dim XX As Integer = 0
                            If TipoStampa = 3 Then XX = 1

                            For Col = PrimaColonna To TotColonne - XX
                                Campo += 1
                                If ValCorr(Campo) >= 0 Then
                                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 25, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 25, 45, "D")
                                End If

                                ' SCOSTAMENTO is cumulative actual minus cumulative budget. For
                                ' example, budget 600 and actual 660 print 60, and the next cell
                                ' prints 60/600 = 10%.
                                If ValCorr(Campo + 1) - ValCorr(Campo) >= 0 Then
                                    ScriviStringa(gfx, page, Format(ValCorr(Campo + 1) - ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 15, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, Format(-ValCorr(Campo + 1) + ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 15, 45, "D")
                                End If


                                If ValCorr(Campo) <> 0 Then
                                    Delta = (ValCorr(Campo + 1) - ValCorr(Campo)) / ValCorr(Campo)
                                Else
                                    Delta = 0
                                End If

                                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 15, 45, "D")

                                ' % RICAVI is the cumulative figure over the revenue subtotal. For
                                ' example, RICAVI budget 1000 followed by COSTI VARIABILI budget
                                ' -400 gives ValCorr(1) = 600 and prints 60%.
                                If ValPrec(Campo) <> 0 Then
                                    Delta = ValCorr(Campo) / ValPrec(Campo)
                                Else
                                    Delta = 0
                                End If

                                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 5, 45, "D")

                                Campo += 1
                                If ValCorr(Campo) >= 0 Then
                                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 25, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 45, PosizioneY - 25, 45, "D")
                                End If

                                If ValPrec(Campo) <> 0 Then
                                    Delta = (ValCorr(Campo) / ValPrec(Campo))
                                Else
                                    Delta = 0
                                End If
                                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 5, 45, "D")
                            Next

                            ' After the loop, Col and Campo point one past the last company pair.
                            ' This block fills the four-cell aggregate layout, which holds the
                            ' data in pass three.
                            Campo += 1
                            If ValCorr(Campo) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 25, 50, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 25, 50, "D")
                            End If
                            If ValCorr(Campo) <> 0 Then
                                Delta = (ValCorr(Campo + 1) - ValCorr(Campo)) / ValCorr(Campo)
                            Else
                                Delta = 0
                            End If
                            If ValCorr(Campo + 1) - ValCorr(Campo) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValCorr(Campo + 1) - ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 100, PosizioneY - 25, 50, "D")


                                ScriviStringa(gfx, page, Format(Delta, "#,##0.0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY - 25, 45, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValCorr(Campo + 1) + ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 100, PosizioneY - 25, 50, "D")
                                ScriviStringa(gfx, page, Format(Math.Abs(Delta), "-#,##0.0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY - 25, 45, "D")
                            End If
                            If ValPrec(Campo) <> 0 Then
                                Delta = (ValCorr(Campo) / ValPrec(Campo))
                            Else
                                Delta = 0
                            End If


                            ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 5, 50, "D")

                            Campo += 1
                            If ValCorr(Campo) >= 0 Then
                                ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY - 25, 50, "D")
                            Else
                                ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 50, PosizioneY - 25, 50, "D")
                            End If
                            If ValPrec(Campo) <> 0 Then

                                Delta = ValCorr(Campo) / ValPrec(Campo)
                            Else
                                Delta = 0
                            End If
                            ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 5, 50, "D")
                        End If
                    End If
                    PosizioneY += 8
                    ' Heading for the new group. Pass three omits it since pass two already
                    ' printed it at the same spot.
                    If TipoStampa <> 3 Then ScriviStringa(gfx, page, rs2.Fields("DescriLivo").Value, Font8, XBrushes.DarkBlue, 25, PosizioneY, 60, "S")
                End If
                ' Every vertical step depends only on the rows, not on TipoStampa, so pass three
                ' lands exactly on pass two's lines.
                PosizioneY += 9
                If TipoStampa <> 3 Then
                    ScriviStringa(gfx, page, rs2.Fields("Descri").Value, Font8, XBrushes.Black, 35, PosizioneY, 100, "S")
                    ' The budget/actual pairs start at field 4. Page one reads fields 4 to 23 into
                    ' ValB(1) to ValB(20). Page two starts at field 24 and maps it back to ValB(1)
                    ' by subtracting CampoComparazione.
                    Campo = 3
                    Dim CampoComparazione As Integer = 3
                    If TipoStampa = 2 Then
                        Campo = 23
                        CampoComparazione = 23
                    End If
                    For Col = 1 To TotColonne

                        Campo += 1
                        ' Negatives are shown in red as the absolute value in parentheses. For
                        ' example, -1500 prints as (1,500), with separators following the current
                        ' culture.
                        If rs2.Fields(Campo).Value >= 0 Then
                            ScriviStringa(gfx, page, Format(rs2.Fields(Campo).Value, "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-rs2.Fields(Campo).Value, "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                        End If
                        ValB(Campo - CampoComparazione) += rs2.Fields(Campo).Value

                        Campo += 1
                        If rs2.Fields(Campo).Value >= 0 Then
                            ScriviStringa(gfx, page, Format(rs2.Fields(Campo).Value, "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-rs2.Fields(Campo).Value, "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                        End If
                        ValB(Campo - CampoComparazione) += rs2.Fields(Campo).Value

                    Next
                Else

                    Dim TotB As Double = 0
                    Dim TotA As Double = 0

                    ' Pass three sums every pair from field 4 to the end: even-offset fields into
                    ' TotB, the following fields into TotA. For example, 100, 90, 50, 60 give TotB
                    ' 150 and TotA 150.
                    For Campo = 4 To rs2.Fields.Count - 1 Step 2
                        TotB += rs2.Fields(Campo).Value
                        TotA += rs2.Fields(Campo + 1).Value
                    Next
                    Col = TotColonneS

                    If TotB >= 0 Then
                        ScriviStringa(gfx, page, Format(TotB, "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                    Else
                        ScriviStringa(gfx, page, Format(-TotB, "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                    End If
                    ValB(39) += TotB
                    Campo = Campo + 1
                    If TotA >= 0 Then
                        ScriviStringa(gfx, page, Format(TotA, "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                    Else
                        ScriviStringa(gfx, page, Format(-TotA, "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                    End If
                    ValB(40) += TotA
                    ' The delta is actual minus budget. The percentage cell is left empty when the
                    ' budget is zero, because there is nothing to divide by.
                    If TotA - TotB >= 0 Then
                        ScriviStringa(gfx, page, Format(TotA - TotB, "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                        If TotB <> 0 Then
                            ScriviStringa(gfx, page, Format((Math.Abs((TotA - TotB) / TotB)), "#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                        End If
                    Else
                        ScriviStringa(gfx, page, Format(-TotA + TotB, "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                        If TotB <> 0 Then
                            ScriviStringa(gfx, page, Format(((-TotA + TotB) / TotB), "-#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                        End If
                    End If
                End If
                ' Remembered so the next row can detect a group change and label the subtotal it
                ' closes.
                OldDescrili = rs2.Fields("DescriLivo").Value
                PrimaVolta = False
                rs2.MoveNext()
            Loop

            ' The last group is never followed by a DescriLivo change, so its subtotal and the net
            ' income block are printed here after the rows run out.
            PosizioneY += 12
            For Col = 1 To TotColonne
                gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100), PosizioneY - 8, 170 + ((Col - 1) * 100) + 90, PosizioneY - 8)
            Next
            If TipoStampa = 2 Then gfx.DrawLine(PenBlu, 170 + ((Col - 1) * 100), PosizioneY - 8, 170 + ((Col - 1) * 100) + 200, PosizioneY - 8)

            Campo = 0
            ScriviStringa(gfx, page, OldDescrili, Font8B, XBrushes.Black, 25, PosizioneY, 130, "D")
            If TipoStampa = 3 Then
                Col = TotColonneS
                If ValB(39) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValB(39), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValB(39), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 50, "D")
                End If
                ValCorr(1) += ValB(39)

                If ValB(40) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValB(40), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValB(40), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 50, PosizioneY, 50, "D")
                End If
                ValCorr(2) += ValB(40)

                If ValB(40) - ValB(39) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValB(40) - ValB(39), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                    ScriviStringa(gfx, page, Format(If(ValB(39) <> 0, (ValB(40) - ValB(39)) / ValB(39), 0), "#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValB(40) + ValB(39), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 100, PosizioneY, 50, "D")
                    ScriviStringa(gfx, page, Format(If(ValB(39) <> 0, Math.Abs((ValB(40) - ValB(39)) / ValB(39)), 0), "-#,##0.0%"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY, 50, "D")
                End If

                ValB(39) = 0
                ValB(40) = 0
            Else
                For Col = 1 To TotColonne
                    Campo += 1
                    If ValB(Campo) >= 0 Then
                        ScriviStringa(gfx, page, Format(ValB(Campo), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                    Else
                        ScriviStringa(gfx, page, Format(-ValB(Campo), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY, 45, "D")
                    End If
                    ValCorr(Campo) += ValB(Campo)
                    ValB(Campo) = 0

                    Campo += 1
                    If ValB(Campo) >= 0 Then
                        ScriviStringa(gfx, page, Format(ValB(Campo), "#,##0"), Font8B, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                    Else
                        ScriviStringa(gfx, page, Format(-ValB(Campo), "(#,##0)"), Font8B, XBrushes.Red, 170 + ((Col - 1) * 100) + 45, PosizioneY, 45, "D")
                    End If
                    ValCorr(Campo) += ValB(Campo)
                    ValB(Campo) = 0
                    ' In the first two passes a yellow box is drawn under every company column for
                    ' the final cumulative lines.
                    gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + ((Col - 1) * 100) - 7, PosizioneY + 5, 96, 35)
                Next
            End If

            'stampa rettangolo evidenziato su per il terzo e solo se forecast vs actual
            If TipoStampa = 2 Then
                ' After the company loop Col is one past the last company, which is the aggregate
                ' column in pass two.
                gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + ((Col - 1) * 100) - 7, PosizioneY + 5, 206, 35)
            End If
            PosizioneY += 40
            ' The final cumulative totals are labelled net income, followed by the variance and
            ' revenue-ratio lines.
            ScriviStringa(gfx, page, "NET INCOME", Font8B, XBrushes.Black, 25, PosizioneY - 25, 130, "D")
            ScriviStringa(gfx, page, "SCOSTAMENTO", Font8B, XBrushes.Black, 25, PosizioneY - 15, 130, "D")
            ScriviStringa(gfx, page, "% RICAVI", Font8B, XBrushes.Black, 25, PosizioneY - 5, 130, "D")

            'stampa net income
            Campo = 0

            Dim PrimaColonnaTotali As Integer = 1

            If TipoStampa = 3 Then
                PrimaColonnaTotali = TotColonneS
                TotColonne = TotColonneS
            End If

            Dim XX2 As Integer = 0
            If TipoStampa = 3 Then XX2 = 1

            ' The same cumulative layout as for the inner groups. In pass three the range is again
            ' empty, so only the block after the loop prints.
            For Col = PrimaColonnaTotali To TotColonne - XX2
                Campo += 1
                If ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 25, 45, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 25, 45, "D")
                End If

                If ValCorr(Campo + 1) - ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo + 1) - ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 15, 45, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo + 1) + ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 15, 45, "D")
                End If


                If ValCorr(Campo) <> 0 Then
                    Delta = (ValCorr(Campo + 1) - ValCorr(Campo)) / ValCorr(Campo)
                Else
                    Delta = 0
                End If

                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 15, 45, "D")

                If ValPrec(Campo) <> 0 Then
                    Delta = ValCorr(Campo) / ValPrec(Campo)
                Else
                    Delta = 0
                End If

                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 5, 45, "D")

                Campo += 1
                If ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 25, 45, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 45, PosizioneY - 25, 45, "D")
                End If

                If ValPrec(Campo) <> 0 Then
                    Delta = (ValCorr(Campo) / ValPrec(Campo))
                Else
                    Delta = 0
                End If
                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 45, PosizioneY - 5, 45, "D")
            Next

            ' Only the third pass fills the aggregate cells. Cumulative budget and actual come
            ' from ValCorr(1) and ValCorr(2), and their revenue base from ValPrec(1) and
            ' ValPrec(2).
            If TipoStampa = 3 Then
                Campo += 1
                If ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 25, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100), PosizioneY - 25, 50, "D")
                End If
                If ValCorr(Campo) <> 0 Then
                    Delta = (ValCorr(Campo + 1) - ValCorr(Campo)) / ValCorr(Campo)
                Else
                    Delta = 0
                End If
                If ValCorr(Campo + 1) - ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo + 1) - ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 100, PosizioneY - 25, 50, "D")


                    ScriviStringa(gfx, page, Format(Delta, "#,##0.0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY - 25, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo + 1) + ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 100, PosizioneY - 25, 50, "D")
                    ScriviStringa(gfx, page, Format(Math.Abs(Delta), "-#,##0.0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 150, PosizioneY - 25, 50, "D")
                End If
                If ValPrec(Campo) <> 0 Then
                    Delta = (ValCorr(Campo) / ValPrec(Campo))
                Else
                    Delta = 0
                End If

                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100), PosizioneY - 5, 45, "D")
                Campo += 1
                If ValCorr(Campo) >= 0 Then
                    ScriviStringa(gfx, page, Format(ValCorr(Campo), "#,##0"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY - 25, 50, "D")
                Else
                    ScriviStringa(gfx, page, Format(-ValCorr(Campo), "(#,##0)"), Font8, XBrushes.Red, 170 + ((Col - 1) * 100) + 50, PosizioneY - 25, 50, "D")
                End If

                If ValPrec(Campo) <> 0 Then
                    Delta = ValCorr(Campo) / ValPrec(Campo)
                Else
                    Delta = 0
                End If
                ScriviStringa(gfx, page, Format(Delta, "#,##0%"), Font8, XBrushes.Black, 170 + ((Col - 1) * 100) + 50, PosizioneY - 5, 50, "D")
            End If

            ' Clears the company-pair slots so the next pass's subtotals and running totals start
            ' from zero.
            For Col = 1 To 20
                ValB(Col) = 0
                ValPrec(Col) = 0
                ValCorr(Col) = 0
            Next

            ScriviStringa(gfx, page, "Ufficio controllo gestione", Font8, XBrushes.Black, 172, PosizioneY + 15, 150, "S")
            ' Moves to the next pass. Pass one ends its page and opens page two. Pass two stays on
            ' page two so that pass three can draw over it. Pass three ends the loop.
            Select Case TipoStampa
                Case 1
                    ScriviStringa(gfx, page, Format(Now, "dd/MM/yyyy"), Font8, XBrushes.Black, posizionePaginaCorrente - 100, PosizioneY + 15, 100, "D")
                    PosizioneY = 30
                    page = document.AddPage
                    page.Orientation = PageOrientation.Landscape
                    page.Size = PageSize.A3
                    gfx = XGraphics.FromPdfPage(page)
                    Prima = True
                    ' Page two's company columns are all counted companies except the first nine,
                    ' minus the column taken by the aggregate block.
                    TotColonne = TotColonneS - 1
                    NumColonne = 11
                    rs2.MoveFirst()
                Case 2


                    ' The date is pushed right by one column so it lines up under the aggregate
                    ' block instead of the last company column.
                    ScriviStringa(gfx, page, Format(Now, "dd/MM/yyyy"), Font8, XBrushes.Black, posizionePaginaCorrente + 90, PosizioneY + 15, 120, "D")

                    PosizioneY = 30
                    Prima = True
                    ' With one column, pass three's header and per-column loops touch only the
                    ' first box, leaving pass two's company figures as they are.
                    TotColonne = 1
                    NumColonne = TotColonneS + 11
                    rs2.MoveFirst()
                Case Else
                    Exit Do
            End Select

        Loop

        ' All three passes are done. The recordset is released and the finished document goes to
        ' CreaPDF.
        rs2.Close()
        CreaPDF(document)

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Module
