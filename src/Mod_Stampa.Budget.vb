' Builds a PDF report that compares budget and balance amounts in one of several layouts chosen by
' Tipo (1, 3, 5, 6, 13 or 1001), using the rows of the query held in ModVariabili.QryElenco.
' StampaBudget reads the rows once, drawing each one and adding its amounts into group and overall
' totals. It closes a group whenever Liv0 changes, then prints the last group and the grand totals
' after the loop. Company, dates and filters come from controls on Frm_ReportsBCo, titles are
' asked for through InputBox and kept in ModVariabili, and the finished document goes to CreaPDF.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa
    ''' <summary>
    ''' Amounts are read by field ordinal: from ordinal 5 for every Tipo except 6, and from ordinal
    ''' 7 for Tipo 6. The query's column order is therefore part of the contract, along with the
    ''' named fields Liv0, DescriLivo, DescriLiv and Descri. A group closes only when Liv0 differs
    ''' from the previous row. If a Liv0 value comes back after another one, it starts a new group
    ''' with its own total.
    ''' </summary>
    Public Sub StampaBudget(ByVal Tipo As Integer)
        '1 = Confronto budget 
        '3 = Confronto con altro exportTipo 
        '5 = confronto bilanci 
        '6 = confronto bilanci con gruppo e conto 
        Dim Totale1 As Double
        ' Revenue totals of the first two amount columns, set when a group described as RICAVI
        ' closes in Tipo 5 or 6. They stay 0 until then and serve as divisors for the
        ' share-of-revenue lines.
        Dim Totale2 As Double
        Dim Rs As New ADODB.Recordset
        Dim RsAzienda As New ADODB.Recordset
        Dim Nuovapagina As Boolean = True
        Dim Pagina As Integer
        Dim LivPrecedente0 As String
        Dim DescriLivPrecedente As String = ""
        Dim DescriLivPrecedente2 As String = ""
        Dim PrimaVolta As Boolean = True
        ' TotPrecedente sums the open group and is zeroed at each group close. TotGenerale sums
        ' every row since the start and is cleared only after the loop. totLivello2 adds each
        ' closed group's subtotal and is never reset, so it is cumulative. Amount columns use
        ' indices 1 and up; index 0 is not used.
        Dim TotPrecedente(20), TotGenerale(20), totLivello2(20), TotaleConto(20) As Double 'per le percentuali
        Dim TotaleRiga As Double
        ' TipoAppo is the number of amounts read per row outside Tipo 6: Tipo 1 reads one, Tipo 13
        ' thirteen, and Tipo 5 and 1001 share Tipo 3's three-column layout. For Tipo 6 it stays 6,
        ' which only bounds the final reset loop.
        Dim TipoAppo As Integer = Tipo
        If TipoAppo = 5 Or TipoAppo = 1001 Then TipoAppo = 3
        Dim PerCome As Double 'percentuale complessiva
        Dim NrecLivello As Integer = 0
        Dim Data1 As String = ""
        Dim Data2 As String = ""
        ' These are cleared on every call, so the InputBox prompts further down run again for each
        ' report and are then reused across its pages.
        ModVariabili.Titolo1 = ""
        ModVariabili.Titolo2 = ""
        ModVariabili.TitoloStampa = ""
        ' DoEvents processes pending window messages so the wait cursor shows before the query and
        ' drawing start.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Dim DescrCon As String = ""
        ' Despite their names, these fonts are 7-point regular, 7-point bold and 10-point bold.
        Dim Font10 As New XFont("Calibri", 7, XFontStyle.Regular)
        Dim FontB8 As New XFont("Calibri", 7, XFontStyle.Bold)
        Dim FontB12 As New XFont("Calibri", 10, XFontStyle.Bold)
        'Coordinate colonne
        Dim ColonnaStampa(100) As Double
        ' x positions in points. Index 0 is the group column and 1 the description, and amount i
        ' is drawn at ColonnaStampa(i + 1). With the default 40-point spacing, column 3 sits at
        ' 420, 13 at 820 and 14 (the row total) at 870.
        ColonnaStampa(0) = 120
        ColonnaStampa(1) = 180
        ColonnaStampa(2) = 380
        For i = 3 To 13
            ColonnaStampa(i) = ColonnaStampa(i - 1) + 40
        Next
        ColonnaStampa(14) = ColonnaStampa(13) + 50
        ' Tipo 13 shifts the columns left for the landscape page. Index 2 is at 290, so its
        ' thirteen amounts fall at 290 through 770.
        If TipoAppo = 13 Then 'Confronto Situazioni
            ColonnaStampa(0) = 30
            ColonnaStampa(1) = 90
            ColonnaStampa(2) = 290
            For i = 3 To 15
                ColonnaStampa(i) = ColonnaStampa(i - 1) + 40
            Next
            ColonnaStampa(16) = ColonnaStampa(15) + 50
        End If
        ' Tipo 5 spaces columns 3 to 10 by 42. The second amount lands at 422, the delta at 464
        ' and the percentage column 5 at 506.
        If Tipo = 5 Then
            ColonnaStampa(0) = 120
            ColonnaStampa(1) = 180
            ColonnaStampa(2) = 380
            For i = 3 To 10
                ColonnaStampa(i) = ColonnaStampa(i - 1) + 42
            Next
        End If
        'scorporo commessa
        If Tipo = 6 Then
            ' Tipo 6 adds account code and name columns. Positions run 30, 70, 170, 230, 390 and
            ' then step by 42, so the amounts sit at 390, 432 and 474 and the percentage at 516.
            ColonnaStampa(0) = 30
            ColonnaStampa(1) = ColonnaStampa(0) + 40
            ColonnaStampa(2) = ColonnaStampa(1) + 100
            ColonnaStampa(3) = ColonnaStampa(2) + 60
            ColonnaStampa(4) = ColonnaStampa(3) + 160
            For i = 5 To 10
                ColonnaStampa(i) = ColonnaStampa(i - 1) + 42
            Next
        End If
        ' Only the first three positions change here. Column 3 keeps its default 420, so the Tipo
        ' 1001 amounts sit at 360, 420 and 460, with the percentage at 500.
        If Tipo = 1001 Then
            ColonnaStampa(0) = 120
            ColonnaStampa(1) = 200
            ColonnaStampa(2) = 360
        End If

        Dim lenPipe As Integer
        Dim MaxLen As Integer
        ' lenPipe is the x where horizontal rules end, and MaxLen widens the blank band drawn
        ' after each level caption. The Tipo-specific values set below replace these
        ' TipoAppo-based ones.
        Select Case TipoAppo
            Case 1
                lenPipe = 420
                MaxLen = 40
            Case 3
                lenPipe = 540
                MaxLen = 120
            Case 13
                lenPipe = 820 'A4 = 595
                MaxLen = 40
        End Select
        If Tipo = 5 Then 'bilancio standard
            lenPipe = 550
            MaxLen = 130
        End If
        If Tipo = 6 Then 'scorporo commessa
            lenPipe = 570
            MaxLen = 130
        End If
        If Tipo = 1001 Then
            lenPipe = 550
            MaxLen = 150
        End If

        'stampa pdf
        Dim pdfDocument As New PdfDocument
        pdfDocument.Info.Title = "Confronto bilanci"
        ' Later pages are added inside the loop with the same orientation and A4 size.
        Dim pdfPage As PdfPage = pdfDocument.AddPage
        pdfPage.Orientation = PageOrientation.Portrait
        pdfPage.Size = PageSize.A4
        If TipoAppo = 13 Then
            pdfPage.Orientation = PageOrientation.Landscape
        End If


        Dim graph As XGraphics = XGraphics.FromPdfPage(pdfPage)
        Dim myPen = New XPen(XColors.Black)
        Dim myPen2 = New XPen(XColors.Blue, 0.2)
        Dim myPen3 = New XPen(XColors.Blue)
        ' yPosition is the baseline measured down from the top of the page. Each row adds 12
        ' before drawing, so on the first page the company line is drawn at 32.
        Dim yPosition As Double = 20
        Pagina = 0
        Nuovapagina = True
        LivPrecedente0 = ""
        PrimaVolta = True
        ' Line breaks and tabs become spaces, and the result is written back into the shared
        ' ModVariabili.QryElenco before it is opened.
        ModVariabili.QryElenco = ModVariabili.QryElenco.Replace(vbCrLf, " ")
        ModVariabili.QryElenco = ModVariabili.QryElenco.Replace(vbTab, " ")


        ' A static read-only cursor is opened; the rows are only read forward once.
        Rs.Open(QryElenco, ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' Each row goes through fixed steps: close the previous group if Liv0 changed, break the
        ' page if needed, draw the page header, open a group heading, then draw the row and add it
        ' to the totals. With no rows the loop never runs. No header is drawn, and the code after
        ' the loop prints zero totals on a page footed as page 0.
        Do While Not Rs.EOF
            yPosition += 12
            ' PrimaVolta blocks a close on the first row, while LivPrecedente0 is still empty. The
            ' double thin rule above the total starts further left in the landscape layout.
            If Rs.Fields("Liv0").Value <> LivPrecedente0 And Not PrimaVolta Then
                yPosition += 5
                If TipoAppo <> 13 Then 'confronto situazioni
                    If Tipo <> 6 Then
                        If Tipo = 1001 Then
                            graph.DrawLine(myPen2, 350, yPosition - 10, lenPipe, yPosition - 10)
                            graph.DrawLine(myPen2, 350, yPosition - 9, lenPipe, yPosition - 9)
                        Else
                            graph.DrawLine(myPen2, 370, yPosition - 10, lenPipe, yPosition - 10)
                            graph.DrawLine(myPen2, 370, yPosition - 9, lenPipe, yPosition - 9)
                        End If
                    Else
                        graph.DrawLine(myPen2, 380, yPosition - 10, lenPipe, yPosition - 10)
                        graph.DrawLine(myPen2, 380, yPosition - 9, lenPipe, yPosition - 9)
                    End If

                Else
                    graph.DrawLine(myPen2, 260, yPosition - 10, lenPipe, yPosition - 10)
                    graph.DrawLine(myPen2, 260, yPosition - 9, lenPipe, yPosition - 9)
                End If

                ' Tipo 1001 takes group names from fixed Liv0 codes instead of the DescriLivo
                ' field. A code outside these six keeps the previous name.
                If Tipo = 1001 Then
                    Select Case LivPrecedente0
                        Case "A01"
                            DescriLivPrecedente = "RICAVI"
                        Case "A2"
                            DescriLivPrecedente = "COSTI VARIABILI"
                        Case "B2"
                            DescriLivPrecedente = "COSTI FISSI"
                        Case "C1"
                            DescriLivPrecedente = "AMMORTAMENTI"
                        Case "C2"
                            DescriLivPrecedente = "GESTIONE FINANZIARIA"
                        Case "C3"
                            DescriLivPrecedente = "IMPOSTE"
                    End Select
                End If
                graph.DrawString("TOTALE " & DescriLivPrecedente, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
                ' When a RICAVI group closes, the revenue divisors are taken from TotGenerale, not
                ' TotPrecedente. If RICAVI is not the first group, they therefore include every
                ' earlier row as well.
                If DescriLivPrecedente = "RICAVI" Then
                    If Tipo = 5 Or Tipo = 6 Then
                        Totale1 = TotGenerale(1)
                        Totale2 = TotGenerale(2)
                    End If
                End If
                TotaleRiga = 0
                If Tipo <> 6 Then
                    ' Indices 4, 7, 10 and 13 hold percentages in the Tipo 13 layout. They are
                    ' left out of the subtotal line and of TotaleRiga here and get their own
                    ' variance figures below. Every printed subtotal is also added to totLivello2.
                    For i = 1 To TipoAppo
                        If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                            If TotPrecedente(i) >= 0 Then
                                ScriviStringa(graph, pdfPage, Format(TotPrecedente(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                            Else
                                ScriviStringa(graph, pdfPage, Format(-TotPrecedente(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                            End If
                            TotaleRiga += TotPrecedente(i)
                            totLivello2(i) += TotPrecedente(i)
                        End If
                    Next
                End If
                'percentuale complessiva
                If Tipo = 5 Or Tipo = 1001 Then
                    ' The percentage is the third amount (the delta) over the second, printed
                    ' unsigned, with a leading minus and in red when the delta is negative. For
                    ' example, 1000 and -150 print 15.0 with a minus; a zero second amount prints
                    ' 0.0.
                    If TotPrecedente(2) <> 0 Then
                        If TotPrecedente(3) >= 0 Then
                            ScriviStringa(graph, pdfPage, Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                        End If
                    Else
                        ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                    End If
                End If
                'Conto Margine contribuzione 
                If Tipo = 1001 Then
                    yPosition += 15
                    If DescriLivPrecedente = "COSTI VARIABILI" Then
                        graph.DrawString("--- MARGINE CONTRIBUZIONE ---", FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
                    End If
                    If DescriLivPrecedente = "COSTI FISSI" Then
                        graph.DrawString("--- EBITDA ---", FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
                    End If
                    If DescriLivPrecedente = "AMMORTAMENTI" Then
                        graph.DrawString("--- EBIT ---", FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
                    End If
                    If DescriLivPrecedente = "GESTIONE FINANZIARIA" Then
                        graph.DrawString("--- EBT ---", FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
                    End If
                    If DescriLivPrecedente <> "RICAVI" Then
                        For i = 1 To TipoAppo
                            If totLivello2(i) >= 0 Then
                                ScriviStringa(graph, pdfPage, Format(totLivello2(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                            Else
                                ScriviStringa(graph, pdfPage, Format(-totLivello2(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                            End If
                        Next
                        'percentuale complessiva
                        If totLivello2(3) >= 0 Then
                            ScriviStringa(graph, pdfPage, Format(Math.Abs(totLivello2(3) / totLivello2(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(totLivello2(3) / totLivello2(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                        End If
                        yPosition += 10
                    End If
                End If
                ' Tipo 6 draws its three group subtotals at columns 4 to 6 and the
                ' third-over-second percentage at column 7.
                If Tipo = 6 Then
                    For i = 1 To 3
                        If TotPrecedente(i) >= 0 Then
                            ScriviStringa(graph, pdfPage, Format(TotPrecedente(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 3), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, Format(-TotPrecedente(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 3), yPosition, 40, "D")
                        End If
                        TotaleRiga += TotPrecedente(i)
                    Next
                    'percentuale complessiva
                    If TotPrecedente(2) <> 0 Then
                        If TotPrecedente(3) >= 0 Then
                            ScriviStringa(graph, pdfPage, Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(7), yPosition, 40, "D")
                        End If
                    Else
                        ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                    End If
                End If

                ' Tipo 13 variances: for i = 4, 7, 10 and 13, the value is the change of amount i
                ' - 2 against the first amount, as an unsigned percentage. Totals of 200 and 250
                ' print 25.00, and a zero first amount prints the text 100,00 in red. For TipoAppo
                ' 1 or 3 the loop body never runs.
                If Tipo <> 6 And Tipo < 1000 Then
                    For i = 4 To TipoAppo Step 3
                        If TotPrecedente(1) <> 0 Then
                            PerCome = Math.Abs((TotPrecedente(i - 2) - TotPrecedente(1)) / TotPrecedente(1) * 100)
                            If PerCome >= 0 Then
                                ScriviStringa(graph, pdfPage, Format(PerCome, "#,##0.00"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                            Else
                                ScriviStringa(graph, pdfPage, Format(-PerCome, "(#,##0.00)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                            End If
                        Else
                            ScriviStringa(graph, pdfPage, "100,00", FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                        End If
                    Next
                End If
                ' Under the COSTI VARIABILI total, Tipo 5 and 6 show the group as a share of
                ' revenue, negated so that negative costs read as positive. For example, -400
                ' against revenue of 1000 gives 40.0%. This depends on Totale1 and Totale2 having
                ' been set by an earlier RICAVI group.
                If DescriLivPrecedente = "COSTI VARIABILI" Then
                    'Calcolo percentuale su ricavi
                    If Tipo = 5 Then
                        yPosition += 10
                        ScriviStringa(graph, pdfPage, Format(-TotPrecedente(1) / Totale1, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "D")
                        ScriviStringa(graph, pdfPage, Format(-TotPrecedente(2) / Totale2, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(3), yPosition, 40, "D")
                    End If
                    If Tipo = 6 Then
                        yPosition += 10
                        ScriviStringa(graph, pdfPage, Format(-TotPrecedente(1) / Totale1, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "D")
                        ScriviStringa(graph, pdfPage, Format(-TotPrecedente(2) / Totale2, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                    End If

                End If
                ' The group accumulator is cleared only after every use above, so the next row
                ' opens a fresh subtotal.
                For i = 1 To 13
                    TotPrecedente(i) = 0
                Next
                'stampa totale livello
                If Tipo < 1000 Then
                    yPosition += 10
                    ' The check compares the incoming row's DescriLiv with the last one, and only
                    ' at a Liv0 break. The figures printed are TotGenerale, the running sum of
                    ' every row so far, not of that DescriLiv block alone.
                    If Rs.Fields("DescriLiv").Value <> DescriLivPrecedente2 Then
                        yPosition += 5
                        If Tipo <> 5 And Tipo <> 6 And Tipo <> 1 Then
                            ' Caption width varies by layout. Tipo 3 and 13 use 200 points and
                            ' Tipo 5 uses 190. Tipo 6 stretches to 10 points before its first
                            ' amount (310 points). Tipo 1 stops 20 points before its only amount
                            ' (180 points).
                            ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, 200, "S", True, , , 0.2)
                            ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2), yPosition, 40 + MaxLen, "S", True, , , 0.2)
                        Else
                            If Tipo = 5 Then
                                ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, 190, "S", True, , , 0.2)
                                ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2) - 10, yPosition, 50 + MaxLen, "S", True, , , 0.2)
                            Else
                                If Tipo = 6 Then
                                    ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, ColonnaStampa(4) - 10 - ColonnaStampa(1), "S", True, , , 0.2)
                                    ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(4) - 10, yPosition, 50 + MaxLen, "S", True, , , 0.2)
                                Else
                                    ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, ColonnaStampa(2) - 20 - ColonnaStampa(1), "S", True, , , 0.2)
                                    ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2) - 20, yPosition, 20 + MaxLen, "S", True, , , 0.2)
                                End If

                            End If
                        End If
                        ' Tipo 6 puts the three running totals at columns 4 to 6. The other
                        ' layouts skip the percentage indices as the group line does.
                        TotaleRiga = 0
                        If Tipo <> 6 Then
                            For i = 1 To TipoAppo
                                If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                                    If TotGenerale(i) >= 0 Then
                                        ScriviStringa(graph, pdfPage, Format(TotGenerale(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                                    Else
                                        ScriviStringa(graph, pdfPage, Format(-TotGenerale(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                                    End If
                                    TotaleRiga += TotGenerale(i)
                                End If
                            Next
                        Else
                            For i = 1 To 3
                                If TotGenerale(i) >= 0 Then
                                    ScriviStringa(graph, pdfPage, Format(TotGenerale(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 3), yPosition, 40, "D")
                                Else
                                    ScriviStringa(graph, pdfPage, Format(-TotGenerale(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 3), yPosition, 40, "D")
                                End If
                                TotaleRiga += TotGenerale(i)
                            Next
                        End If
                        'aggiunta percentuale totale (Tipo 5 e 6)
                        If Tipo = 5 Then
                            ' Tipo 5 adds the running-total percentage and, one line lower, each
                            ' running total divided by the stored revenue totals, without the
                            ' negation used for variable costs.
                            If TotGenerale(2) <> 0 Then
                                If TotGenerale(3) >= 0 Then
                                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                                Else
                                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                                End If
                            Else
                                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                            End If
                            yPosition += 10
                            ScriviStringa(graph, pdfPage, Format(TotGenerale(1) / Totale1, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "D")
                            ScriviStringa(graph, pdfPage, Format(TotGenerale(2) / Totale2, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(3), yPosition, 40, "D")
                        End If
                        If Tipo = 6 Then
                            If TotGenerale(2) <> 0 Then
                                If TotGenerale(3) >= 0 Then
                                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                                Else
                                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(7), yPosition, 40, "D")
                                End If
                            Else
                                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                            End If
                            yPosition += 10
                            ScriviStringa(graph, pdfPage, Format(TotGenerale(1) / Totale1, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "D")
                            ScriviStringa(graph, pdfPage, Format(TotGenerale(2) / Totale2, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                        End If

                        ' The Tipo 13 variance of the running totals uses the same rule as the
                        ' group line. The extra 10 points separate it from the next group heading.
                        If Tipo <> 6 Then
                            For i = 4 To TipoAppo Step 3
                                If TotGenerale(1) <> 0 Then
                                    PerCome = Math.Abs((TotGenerale(i - 2) - TotGenerale(1)) / TotGenerale(1) * 100)
                                    If PerCome >= 0 Then
                                        ScriviStringa(graph, pdfPage, Format(PerCome, "#,##0.00"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                                    Else
                                        ScriviStringa(graph, pdfPage, Format(-PerCome, "(#,##0.00)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                                    End If
                                Else
                                    ScriviStringa(graph, pdfPage, "100,00", FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                                End If
                            Next
                            yPosition += 10
                        End If
                    End If
                End If
                PrimaVolta = False
            End If
            ' The check comes after the group close, so a closing total is drawn before the break
            ' and the row that triggered it moves to the new page. Forty points are kept free at
            ' the bottom. The footer with the current time and the number of the page being
            ' finished goes 10 points above the edge.
            If yPosition + 40 > pdfPage.Height And Not PrimaVolta Then
                ScriviStringa(graph, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Font10, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S")
                ScriviStringa(graph, pdfPage, "Pagina " & Pagina, Font10, XBrushes.DarkBlue, Val(pdfPage.Width.ToString) - 120, Val(pdfPage.Height.ToString) - 10, 100, "D")
                yPosition = 30
                ' graph is replaced so that later drawing targets the new page. yPosition restarts
                ' at 30 and the header block below runs again.
                pdfPage = pdfDocument.AddPage
                pdfPage.Orientation = PageOrientation.Portrait
                If TipoAppo = 13 Then
                    pdfPage.Orientation = PageOrientation.Landscape
                End If
                pdfPage.Size = PageSize.A4
                graph = XGraphics.FromPdfPage(pdfPage)
                Nuovapagina = True
            End If

            ' The header is redrawn on every page. Pagina is incremented in this block, so the
            ' first page is numbered 1.
            If Nuovapagina Then
                ' The company code is the first two characters of ComboBox1's text, with quotes
                ' doubled for the SQL literal; Substring throws if the text is shorter than two
                ' characters. RsAzienda is opened and closed again on each page.
                RsAzienda.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ScriviStringa(graph, pdfPage, RsAzienda.Fields("RagSociale").Value, Font10, XBrushes.Black, ColonnaStampa(0), yPosition, 150, "C", True, True)
                RsAzienda.Close()
                yPosition += 40
                'intestazione
                If Tipo = 1 Then
                    ScriviStringa(graph, pdfPage, "BUDGET " & Frm_ReportsBCo.ComboAnnoBudget.Text, FontB12, XBrushes.DarkBlue, ColonnaStampa(2) - 80, yPosition, 100, "C", True, True, 1)
                ElseIf Tipo = 3 Then
                    ScriviStringa(graph, pdfPage, "BUDGET " & Frm_ReportsBCo.ComboAnnoBudget.Text & " VS " & Frm_ReportsBCo.ComboDataTrim.Text, FontB12, XBrushes.DarkBlue, ColonnaStampa(2) - 150, yPosition, 200, "C", True, True, 1)
                ElseIf Tipo = 5 Or Tipo = 1001 Then
                    ' The dates are handled as dd/MM/yyyy text: characters 0 to 4 are day and
                    ' month, and 6 to 9 the year. A value starting 01/01 is shown as BDG followed
                    ' by its year.
                    Data1 = Frm_ReportsBCo.ComboData1.Text
                    If Data1.Substring(0, 5) = "01/01" Then
                        Data1 = "BDG " & Data1.Substring(6, 4)
                    End If
                    Data2 = Frm_ReportsBCo.ComboData2.Text
                    ' When the end month is not 12, Data2 is rebuilt as the last day of that month
                    ' in Data2's own year. For example, month 4 gives day 30, and month 2 gives 28
                    ' or 29.
                    If Val(Frm_ReportsBCo.ComboBoxMeseFine.Text) <> 12 Then
                        Dim Appoggio As Integer
                        Dim Mese As Integer = CInt(Val(Frm_ReportsBCo.ComboBoxMeseFine.Text))
                        Select Case Mese
                            Case 1, 3, 5, 7, 8, 10, 12
                                Appoggio = 31
                            Case 4, 6, 9, 11
                                Appoggio = 30
                            Case 2
                                Appoggio = 28
                        End Select
                        ' February gets a leap day when Data2's year, the one written below, is
                        ' divisible by 4.
                        If Val(Data2.Substring(6, 4)) Mod 4 = 0 And Mese = 2 Then Appoggio = 29
                        Data2 = Appoggio.ToString("00") & "/" & Val(Frm_ReportsBCo.ComboBoxMeseFine.Text).ToString("00") & "/" & Data2.Substring(6, 4)
                    End If
                    If Data2.Substring(0, 5) = "01/01" Then
                        Data2 = "BDG " & Data2.Substring(6, 4)
                    End If
                    ' The prompt runs on the first page only, and later pages reuse the answer.
                    ' InputBox returns an empty string on Cancel, so in that case the prompt
                    ' appears again on the next page.
                    If ModVariabili.TitoloStampa = "" Then
                        ModVariabili.TitoloStampa = InputBox("Titolo stampa (intestazione)", "Intestazione stampa", Data1 & "   VS   " & Data2)
                    End If
                    ' The title is centred by measurement: LenStringa is its width plus 20, and x
                    ' is half the page width minus half of LenStringa plus 50. On A4 portrait (595
                    ' points), a 180-point title gives LenStringa 200 and x 247.5.
                    Dim Stringa As XSize = graph.MeasureString(ModVariabili.TitoloStampa, FontB12)
                    Dim LenStringa As Double = Stringa.Width + 20
                    Dim BordoSx As Double = pdfPage.Width
                    ScriviStringa(graph, pdfPage, ModVariabili.TitoloStampa, FontB12, XBrushes.DarkBlue, BordoSx / 2 - (LenStringa / 2) + 50, yPosition, LenStringa, "C", True, True, 1)
                ElseIf Tipo = 6 Then
                    Data1 = Frm_ReportsBCo.ComboData1.Text
                    If Data1.Substring(0, 5) = "01/01" Then
                        Data1 = "BDG " & Data1.Substring(6, 4)
                    End If
                    Data2 = Frm_ReportsBCo.ComboData2.Text
                    If Val(Frm_ReportsBCo.ComboBoxMeseFine.Text) <> 12 Then
                        Dim Appoggio As Integer
                        Dim Mese As Integer = CInt(Val(Frm_ReportsBCo.ComboBoxMeseFine.Text))
                        Select Case Mese
                            Case 1, 3, 5, 7, 8, 10, 12
                                Appoggio = 31
                            Case 4, 6, 9, 11
                                Appoggio = 30
                            Case 2
                                Appoggio = 28
                        End Select
                        If Val(Data2.Substring(6, 4)) Mod 4 = 0 And Mese = 2 Then Appoggio = 29
                        Data2 = Appoggio.ToString("00") & "/" & Val(Frm_ReportsBCo.ComboBoxMeseFine.Text).ToString("00") & "/" & Data2.Substring(6, 4)
                    End If
                    If Data2.Substring(0, 5) = "01/01" Then
                        Data2 = "BDG " & Data2.Substring(6, 4)
                    End If
                    If ModVariabili.TitoloStampa = "" Then
                        ModVariabili.TitoloStampa = InputBox("Titolo stampa (intestazione)", "Intestazione stampa", Data1 & "   VS   " & Data2)
                        ' The commessa from ComboBox2 is appended only right after a prompt, so
                        ' later pages reuse the title with whatever was appended then.
                        If Frm_ReportsBCo.ComboBox2.Text <> "" Then
                            ModVariabili.TitoloStampa = ModVariabili.TitoloStampa & "  -  Commessa " & Frm_ReportsBCo.ComboBox2.Text
                        End If
                    End If
                    Dim Stringa As XSize = graph.MeasureString(ModVariabili.TitoloStampa, FontB12)
                    Dim LenStringa As Double = Stringa.Width + 20
                    Dim BordoSx As Double = pdfPage.Width
                    ScriviStringa(graph, pdfPage, ModVariabili.TitoloStampa, FontB12, XBrushes.DarkBlue, BordoSx / 2 - (LenStringa / 2) + 50, yPosition, LenStringa, "C", True, True, 1)
                Else
                    If Tipo = 13 Then
                        ScriviStringa(graph, pdfPage, "Confronto situazioni", FontB12, XBrushes.DarkBlue, ColonnaStampa(2), yPosition, 200, "C", True, True, 1)
                    End If
                End If
                Nuovapagina = False
                yPosition += 40
                Pagina += 1
                ' Every layout except Tipo 13 gets Gruppo and Descrizione plus Tipo-specific
                ' headings, underlined by a blue rule split into a left and a right segment.
                If TipoAppo <> 13 Then 'Confronto situazioni
                    If Tipo = 6 Then
                        graph.DrawLine(myPen2, 30, yPosition - 10, lenPipe, yPosition - 10)
                    Else
                        graph.DrawLine(myPen2, 120, yPosition - 10, lenPipe, yPosition - 10)
                    End If
                    graph.DrawString("Gruppo", Font10, XBrushes.Black, ColonnaStampa(0), yPosition)
                    graph.DrawString("Descrizione", Font10, XBrushes.Black, ColonnaStampa(1), yPosition)
                    If Tipo = 1 Then
                        ScriviStringa(graph, pdfPage, "Budget", Font10, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "C")
                    ElseIf Tipo = 3 Then
                        ScriviStringa(graph, pdfPage, "Budget " & Frm_ReportsBCo.ComboAnnoBudget.Text, Font10, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, Frm_ReportsBCo.ComboDataTrim.Text, Font10, XBrushes.Black, ColonnaStampa(3), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "C")
                    ElseIf Tipo = 5 Or Tipo = 1001 Then
                        ' As with TitoloStampa, each column title is asked once with Data1 or
                        ' Data2 as the default, then reused on later pages.
                        If ModVariabili.Titolo1 = "" Then
                            ModVariabili.Titolo1 = InputBox("Titolo colonna 1", "Intestazione colonne", Data1)
                        End If
                        If ModVariabili.Titolo2 = "" Then
                            ModVariabili.Titolo2 = InputBox("Titolo colonna 2", "Intestazione colonne", Data2)
                        End If
                        ScriviStringa(graph, pdfPage, ModVariabili.Titolo1, Font10, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, ModVariabili.Titolo2, Font10, XBrushes.Black, ColonnaStampa(3), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, "%", Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "C")
                    ElseIf Tipo = 6 Then
                        If ModVariabili.Titolo1 = "" Then
                            ModVariabili.Titolo1 = InputBox("Titolo colonna 1", "Intestazione colonne", Data1)
                        End If
                        If ModVariabili.Titolo2 = "" Then
                            ModVariabili.Titolo2 = InputBox("Titolo colonna 2", "Intestazione colonne", Data2)
                        End If
                        graph.DrawString("Conto", Font10, XBrushes.Black, ColonnaStampa(2), yPosition)
                        graph.DrawString("Descrizione conto", Font10, XBrushes.Black, ColonnaStampa(3), yPosition)
                        ScriviStringa(graph, pdfPage, ModVariabili.Titolo1, Font10, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, ModVariabili.Titolo2, Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(6), yPosition, 40, "C")
                        ScriviStringa(graph, pdfPage, "%", Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "C")
                    End If
                    If Tipo <> 6 Then
                        graph.DrawLine(myPen3, 120, yPosition + 8, 360, yPosition + 8)
                        graph.DrawLine(myPen3, 370, yPosition + 8, lenPipe, yPosition + 8)
                    Else
                        graph.DrawLine(myPen3, 30, yPosition + 8, 370, yPosition + 8)
                        graph.DrawLine(myPen3, 380, yPosition + 8, lenPipe, yPosition + 8)
                    End If
                Else
                    ' Amounts 1, 2, 5, 8 and 11 have titled columns. Each 80-point Delta heading
                    ' spans a difference column and the percentage column after it. The budget
                    ' year is characters 6 to 9 of ComboData1.
                    graph.DrawLine(myPen2, 30, yPosition - 10, lenPipe, yPosition - 10)

                    graph.DrawString("Gruppo", Font10, XBrushes.Black, ColonnaStampa(0), yPosition)
                    graph.DrawString("Descrizione", Font10, XBrushes.Black, ColonnaStampa(1), yPosition)
                    ScriviStringa(graph, pdfPage, Frm_ReportsBCo.ComboData1.Text, Font10, XBrushes.Black, ColonnaStampa(2), yPosition, 40, "C")
                    ScriviStringa(graph, pdfPage, Frm_ReportsBCo.ComboData2.Text, Font10, XBrushes.Black, ColonnaStampa(3), yPosition, 40, "C")
                    ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(4), yPosition, 80, "C")
                    ScriviStringa(graph, pdfPage, Frm_ReportsBCo.ComboData3.Text, Font10, XBrushes.Black, ColonnaStampa(6), yPosition, 40, "C")
                    ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 80, "C")
                    ScriviStringa(graph, pdfPage, "Budget " & Frm_ReportsBCo.ComboData1.Text.Substring(6, 4), Font10, XBrushes.Black, ColonnaStampa(9), yPosition, 40, "C")
                    ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(10), yPosition, 80, "C")
                    ScriviStringa(graph, pdfPage, "Anno prec.", Font10, XBrushes.Black, ColonnaStampa(12), yPosition, 40, "C")
                    ScriviStringa(graph, pdfPage, "Delta", Font10, XBrushes.Black, ColonnaStampa(13), yPosition, 80, "C")

                    graph.DrawLine(myPen3, 30, yPosition + 8, 270, yPosition + 8)
                    graph.DrawLine(myPen3, 290, yPosition + 8, lenPipe, yPosition + 8)
                End If
                yPosition += 20

            End If

            ' A new Liv0 gets a blue heading at the Gruppo column, drawn after any page header and
            ' before the row itself.
            If LivPrecedente0 <> Rs.Fields("Liv0").Value Then
                If Tipo = 1001 Then
                    yPosition += 10
                    Select Case Rs.Fields("Liv0").Value
                        Case "A01"
                            DescriLivPrecedente = "RICAVI"
                        Case "A2"
                            DescriLivPrecedente = "COSTI VARIABILI"
                        Case "B2"
                            DescriLivPrecedente = "COSTI FISSI"
                        Case "C1"
                            DescriLivPrecedente = "AMMORTAMENTI"
                        Case "C2"
                            DescriLivPrecedente = "GESTIONE FINANZIARIA"
                        Case "C3"
                            DescriLivPrecedente = "IMPOSTE"
                    End Select
                    graph.DrawString(DescriLivPrecedente, Font10, XBrushes.Blue, ColonnaStampa(0), yPosition)
                Else
                    yPosition += 5
                    ' Outside Tipo 1001, the heading is the DescriLivo field of the group's first
                    ' row.
                    graph.DrawString(Rs.Fields("DescriLivo").Value, Font10, XBrushes.Blue, ColonnaStampa(0), yPosition)
                    yPosition += 13
                End If

            End If

            ' Tipo 6 prints Descri only when it differs from the previous row's, so consecutive
            ' rows sharing it show it once. A page break does not reset DescrCon.
            If Tipo = 6 Then
                If Rs.Fields("Descri").Value <> DescrCon Then
                    graph.DrawString(Rs.Fields("Descri").Value, Font10, XBrushes.Black, ColonnaStampa(1), yPosition)
                End If
                graph.DrawString(Rs.Fields("Conto").Value, Font10, XBrushes.Black, ColonnaStampa(2), yPosition)
                If Not IsDBNull(Rs.Fields("DescrConto").Value) Then
                    graph.DrawString(Rs.Fields("DescrConto").Value, Font10, XBrushes.Black, ColonnaStampa(3), yPosition)
                End If
            Else
                graph.DrawString(Rs.Fields("Descri").Value, Font10, XBrushes.Black, ColonnaStampa(1), yPosition)
            End If
            ' Field i + 4 goes to column i + 1. Negative amounts print in red in parentheses
            ' without the sign, while indices 4, 7, 10 and 13 always print unsigned in black with
            ' two decimals. Every value, percentages included, goes into TotaleRiga and both
            ' accumulators.
            TotaleRiga = 0
            If Tipo <> 6 Then
                For i = 1 To TipoAppo
                    If Rs.Fields(i + 4).Value >= 0 Then
                        If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                            ScriviStringa(graph, pdfPage, Format(Rs.Fields(i + 4).Value, "#,##0"), Font10, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, Format(Math.Abs(Rs.Fields(i + 4).Value), "#,##0.00"), Font10, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                        End If
                    Else
                        If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                            ScriviStringa(graph, pdfPage, Format(-Rs.Fields(i + 4).Value, "(#,##0)"), Font10, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, Format(Math.Abs(Rs.Fields(i + 4).Value), "#,##0.00"), Font10, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                        End If
                    End If
                    TotaleRiga += Rs.Fields(i + 4).Value
                    TotPrecedente(i) += Rs.Fields(i + 4).Value
                    TotGenerale(i) += Rs.Fields(i + 4).Value
                Next
            Else
                If Tipo < 1000 Then
                    ' Tipo 6 reads its three amounts from fields 7, 8 and 9 and draws them at
                    ' columns 4 to 6.
                    For i = 1 To 3
                        If Rs.Fields(i + 6).Value >= 0 Then
                            ScriviStringa(graph, pdfPage, Format(Rs.Fields(i + 6).Value, "#,##0"), Font10, XBrushes.Black, ColonnaStampa(i + 3), yPosition, 40, "D")
                        Else
                            ScriviStringa(graph, pdfPage, Format(-Rs.Fields(i + 6).Value, "(#,##0)"), Font10, XBrushes.Red, ColonnaStampa(i + 3), yPosition, 40, "D")
                        End If
                        TotaleRiga += Rs.Fields(i + 6).Value
                        TotPrecedente(i) += Rs.Fields(i + 6).Value
                        TotGenerale(i) += Rs.Fields(i + 6).Value
                    Next
                End If
            End If
            'percentuale complessiva
            If Tipo = 5 Or Tipo = 1001 Then
                ' For each row, field 7 over field 6 is the same third-over-second percentage used
                ' on the group lines.
                If Rs.Fields(6).Value <> 0 Then
                    If Rs.Fields(7).Value >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(Math.Abs(Rs.Fields(7).Value / Rs.Fields(6).Value * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(Rs.Fields(7).Value / Rs.Fields(6).Value * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                    End If
                Else
                    ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                End If
            End If
            If Tipo = 6 Then
                ' The Tipo 6 row percentage is field 9 over field 8, drawn at column 7 with the
                ' same zero guard.
                If Rs.Fields(8).Value <> 0 Then
                    If Rs.Fields(9).Value >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(Math.Abs(Rs.Fields(9).Value / Rs.Fields(8).Value * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(Rs.Fields(9).Value / Rs.Fields(8).Value * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(7), yPosition, 40, "D")
                    End If
                Else
                    ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                End If
            End If
            ' The row total at column 14 is printed only for Tipo 3 and 5. It sums the row's three
            ' amounts, delta included.
            If Tipo <> 1 And Tipo <> 13 Then
                If Tipo <> 6 And Tipo < 1000 Then
                    If TotaleRiga >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(TotaleRiga, "#,##0"), Font10, XBrushes.Black, ColonnaStampa(14), yPosition, 50, "D")
                    Else
                        ScriviStringa(graph, pdfPage, Format(-TotaleRiga, "(#,##0)"), Font10, XBrushes.Red, ColonnaStampa(14), yPosition, 50, "D")
                    End If
                End If
            End If

            ' The previous-row values used by the next row's change checks are saved only after
            ' the row is drawn. Tipo 1001 leaves both description values untouched, because its
            ' names come from the Liv0 code map.
            LivPrecedente0 = Rs.Fields("Liv0").Value
            If Tipo < 1000 Then
                DescriLivPrecedente = Rs.Fields("DescriLivo").Value
                DescriLivPrecedente2 = Rs.Fields("DescriLiv").Value
            End If
            If Tipo = 6 Or Tipo > 1000 Then
                ' DescrCon keeps the last Descri for the Tipo 6 repeat check.
                DescrCon = Rs.Fields("Descri").Value
            End If
            PrimaVolta = False
            Rs.MoveNext()
        Loop
        ' The last group is closed here as in the loop. With no page-break check after the loop,
        ' these lines go on whatever page the last row used.
        yPosition += 15
        'stampa totale livello
        yPosition += 5
        If TipoAppo <> 13 Then 'Confronto situazioni
            If Tipo <> 6 Then
                If Tipo = 1001 Then
                    graph.DrawLine(myPen2, 350, yPosition - 10, lenPipe, yPosition - 10)
                    graph.DrawLine(myPen2, 350, yPosition - 9, lenPipe, yPosition - 9)
                Else
                    graph.DrawLine(myPen2, 370, yPosition - 10, lenPipe, yPosition - 10)
                    graph.DrawLine(myPen2, 370, yPosition - 9, lenPipe, yPosition - 9)
                End If
                graph.DrawLine(myPen2, 370, yPosition - 9, lenPipe, yPosition - 9)
            Else
                graph.DrawLine(myPen2, 380, yPosition - 10, lenPipe, yPosition - 10)
                graph.DrawLine(myPen2, 380, yPosition - 9, lenPipe, yPosition - 9)
            End If
        Else
            graph.DrawLine(myPen2, 290, yPosition - 10, lenPipe, yPosition - 10)
            graph.DrawLine(myPen2, 290, yPosition - 9, lenPipe, yPosition - 9)
        End If

        If Tipo = 1001 Then
            Select Case LivPrecedente0
                Case "A01"
                    DescriLivPrecedente = "RICAVI"
                Case "A2"
                    DescriLivPrecedente = "COSTI VARIABILI"
                Case "B2"
                    DescriLivPrecedente = "COSTI FISSI"
                Case "C1"
                    DescriLivPrecedente = "AMMORTAMENTI"
                Case "C2"
                    DescriLivPrecedente = "GESTIONE FINANZIARIA"
                Case "C3"
                    DescriLivPrecedente = "IMPOSTE"
            End Select
        End If
        ' Unlike the in-loop close, the Tipo 13 variance follows in the same block, and
        ' totLivello2 is not updated, so Tipo 1001 gets no cumulative line for its last group.
        graph.DrawString("TOTALE " & DescriLivPrecedente, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
        TotaleRiga = 0
        If Tipo <> 6 Then
            For i = 1 To TipoAppo
                If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                    If TotPrecedente(i) >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(TotPrecedente(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, Format(-TotPrecedente(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                    End If
                    TotaleRiga += TotPrecedente(i)
                End If
            Next
            For i = 4 To TipoAppo Step 3
                If TotPrecedente(1) <> 0 Then
                    PerCome = Math.Abs((TotPrecedente(i - 2) - TotPrecedente(1)) / TotPrecedente(1) * 100)
                    If PerCome >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(PerCome, "#,##0.00"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, Format(-PerCome, "(#,##0.00)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                    End If
                Else
                    ScriviStringa(graph, pdfPage, "100,00", FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                End If
            Next
            'percentuale complessiva
            If Tipo = 5 Then
                If TotPrecedente(2) <> 0 Then
                    If TotPrecedente(3) >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                    End If
                Else
                    ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                End If
            End If
        End If
        ' The Tipo 5 percentage above excludes Tipo 1001, so its last group gets its percentage
        ' here.
        If Tipo = 1001 Then
            If TotPrecedente(2) <> 0 Then
                If TotPrecedente(3) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                End If
            Else
                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
            End If
        End If
        If Tipo = 6 Then
            For i = 1 To 3
                If TotPrecedente(i) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(TotPrecedente(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 3), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, Format(-TotPrecedente(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 3), yPosition, 40, "D")
                End If
                TotaleRiga += TotPrecedente(i)
            Next
            If TotPrecedente(2) <> 0 Then
                If TotPrecedente(3) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotPrecedente(3) / TotPrecedente(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(7), yPosition, 40, "D")
                End If
            Else
                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
            End If
        End If
        ' After this, only TotGenerale feeds the grand totals below.
        For i = 1 To 13
            TotPrecedente(i) = 0
        Next

        yPosition += 15
        ' Caption positions match the in-loop ones, except that the last branch (Tipo 1, and also
        ' Tipo 1001) starts the blank band 10 points before its amount with a 10 + MaxLen width.
        If Tipo <> 5 And Tipo <> 6 And Tipo <> 1 And Tipo < 1000 Then
            ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, 200, "S", True, , , 0.2)
            ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2), yPosition, 40 + MaxLen, "S", True, , , 0.2)
        Else
            If Tipo = 5 Then
                ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, 190, "S", True, , , 0.2)
                ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2) - 10, yPosition, 50 + MaxLen, "S", True, , , 0.2)
            Else
                If Tipo = 6 Then

                    ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, ColonnaStampa(4) - 10 - ColonnaStampa(1), "S", True, , , 0.2)
                    ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(4) - 10, yPosition, 50 + MaxLen, "S", True, , , 0.2)
                Else
                    ScriviStringa(graph, pdfPage, DescriLivPrecedente2, FontB8, XBrushes.Black, ColonnaStampa(1), yPosition, ColonnaStampa(2) - 20 - ColonnaStampa(1), "S", True, , , 0.2)
                    ScriviStringa(graph, pdfPage, "   ", FontB8, XBrushes.Black, ColonnaStampa(2) - 10, yPosition, 10 + MaxLen, "S", True, , , 0.2)
                End If

            End If
        End If
        TotaleRiga = 0
        'totale generale
        TotaleRiga = 0
        ' The grand totals are TotGenerale over all rows. Tipo 1001 labels this line NET INCOME at
        ' the caption position.
        If Tipo <> 6 Then
            If Tipo = 1001 Then
                graph.DrawString("NET INCOME", FontB8, XBrushes.Black, ColonnaStampa(1), yPosition)
            End If
            For i = 1 To TipoAppo
                If i <> 4 And i <> 7 And i <> 10 And i <> 13 Then
                    If TotGenerale(i) >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(TotGenerale(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, Format(-TotGenerale(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                    End If
                    TotaleRiga += TotGenerale(i)
                End If
            Next
        Else
            For i = 1 To 3
                If TotGenerale(i) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(TotGenerale(i), "#,##0"), FontB8, XBrushes.Black, ColonnaStampa(i + 3), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, Format(-TotGenerale(i), "(#,##0)"), FontB8, XBrushes.Red, ColonnaStampa(i + 3), yPosition, 40, "D")
                End If
                TotaleRiga += TotGenerale(i)
            Next
        End If
        If Tipo <> 6 Then
            For i = 4 To TipoAppo Step 3
                If TotGenerale(1) <> 0 Then
                    PerCome = Math.Abs((TotGenerale(i - 2) - TotGenerale(1)) / TotGenerale(1) * 100)
                    If PerCome >= 0 Then
                        ScriviStringa(graph, pdfPage, Format(PerCome, "#,##0.00"), FontB8, XBrushes.Black, ColonnaStampa(i + 1), yPosition, 40, "D")
                    Else
                        ScriviStringa(graph, pdfPage, Format(-PerCome, "(#,##0.00)"), FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                    End If
                Else
                    ScriviStringa(graph, pdfPage, "100,00", FontB8, XBrushes.Red, ColonnaStampa(i + 1), yPosition, 40, "D")
                End If
            Next
        End If
        'percentuale complessiva
        If Tipo = 5 Or Tipo = 1001 Then
            ' The grand percentage uses the same third-over-second rule and zero guard for Tipo 5
            ' and 1001, and for Tipo 6 at column 7 below.
            If TotGenerale(2) <> 0 Then
                If TotGenerale(3) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(5), yPosition, 40, "D")
                End If
            Else
                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")
            End If
            yPosition += 10
        End If
        If Tipo = 6 Then
            'percentuale complessiva
            If TotGenerale(2) <> 0 Then
                If TotGenerale(3) >= 0 Then
                    ScriviStringa(graph, pdfPage, Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
                Else
                    ScriviStringa(graph, pdfPage, "-" & Format(Math.Abs(TotGenerale(3) / TotGenerale(2) * 100), "#,##0.0"), Font10, XBrushes.Red, ColonnaStampa(7), yPosition, 40, "D")
                End If
            Else
                ScriviStringa(graph, pdfPage, Format(0, "#,##0.0"), Font10, XBrushes.Black, ColonnaStampa(7), yPosition, 40, "D")
            End If
            yPosition += 10

            ' Tipo 6 ends with the grand totals as shares of revenue; Tipo 5 has no such line at
            ' the end.
            ScriviStringa(graph, pdfPage, Format(TotGenerale(1) / Totale1, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(4), yPosition, 40, "D")
            ScriviStringa(graph, pdfPage, Format(TotGenerale(2) / Totale2, "#,##0.0%"), FontB8, XBrushes.Black, ColonnaStampa(5), yPosition, 40, "D")

        End If
        ' Grand totals are added into TotaleConto and both accumulators are cleared for indices 1
        ' to TipoAppo (6 for Tipo 6).
        If Tipo < 1000 Then
            yPosition += 10
            For i = 1 To TipoAppo
                TotaleConto(i) += TotGenerale(i)
                TotGenerale(i) = 0
                TotPrecedente(i) = 0
            Next
        End If
        ' The recordset is closed before the last page's footer is written. The document then goes
        ' to CreaPDF and the default cursor is restored.
        Rs.Close()
        ScriviStringa(graph, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Font10, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S")
        ScriviStringa(graph, pdfPage, "Pagina " & Pagina, Font10, XBrushes.DarkBlue, Val(pdfPage.Width.ToString) - 120, Val(pdfPage.Height.ToString) - 10, 100, "D")
        CreaPDF(pdfDocument)

        Cursor.Current = Cursors.Default
    End Sub

End Module
