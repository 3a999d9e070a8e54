' Builds a landscape A3 PDF report that shows, for each account row of the query in QryElenco,
' Budget, Actual, Delta and percentage figures for the four quarters, and hands the finished
' document to CreaPDF. The single routine reads the recordset in order and draws each row, and it
' detects changes of Liv0, DescriLiv and Commessa against the previous row's values to emit
' totals. It keeps three running arrays: level totals, per-Commessa subtotals and grand totals.
' Each new Commessa starts a new page, and so does running out of vertical space.
Imports System.Security.Cryptography.X509Certificates
Imports System.Drawing.Imaging
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Partial Module Mod_Stampa


    ''' <summary>
    ''' Draws rows in the order the recordset returns them. Group breaks only work if QryElenco
    ''' sorts by Commessa and then Liv0 and DescriLiv, so that equal keys sit next to each other.
    ''' </summary>
    Public Sub StampaActualTrimestrale(Tipo As Integer)
        Dim Rs As New ADODB.Recordset
        Dim Rs1 As New ADODB.Recordset

        Dim Primo As Boolean = True
        Dim Pagina As Integer
        Dim ForzaSalto As Boolean
        Dim Liv0 As String


        Dim DescriLivo As String = ""
        Dim DescriLiv As String = ""
        Dim Commessa As String = ""
        Dim AziendaOK As Boolean = True
        ' Running totals for the current Liv0 group, indexed by column number (2 to 17). Each
        ' quarter's three slots are cleared as soon as its percentage is printed at a group break.
        Dim ImportiTotali(20) As Double
        ' Accumulates every row of the current Commessa. It is printed under the DescriLiv label
        ' but is cleared only when Commessa changes, so each printed subtotal includes all earlier
        ' rows of the same Commessa.
        Dim SubTotaliImprese(20) As Double
        ' Grand totals, filled only by adding SubTotaliImprese whenever a Commessa ends, and
        ' printed once as TOTALE AZIENDA.
        Dim TotaliImprese(20) As Double
        Dim CSPelvito As Integer = 0
        Dim RecsPerPagina As Double = 0


        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()


        Dim fontVoce As XFont = New XFont("Calibri", 7, XFontStyle.Regular)
        Dim fontVoceBold As XFont = New XFont("Calibri", 7, XFontStyle.Bold)
        Dim fontTitolo As XFont = New XFont("Calibri", 10, XFontStyle.Bold)
        ' Column layout: 0 is the code, 1 the description, and 2 to 17 four blocks of Budget,
        ' Actual, Delta and % with 55 points each.
        Dim PosX(0 To 100) As Double
        Dim OKAzienda As Boolean

        PosX(0) = 20 ' coordinate X per colonne
        PosX(1) = 80

        PosX(2) = PosX(1) + 200
        ' Each column after the first figure column sits 55 points further right. For example
        ' PosX(3)=335, PosX(6)=500 and PosX(17)=1105, so the last 55-wide column ends near the
        ' 1162 right margin used by the rules.
        For I As Integer = 3 To 18
            PosX(I) = PosX(I - 1) + 55
        Next I
        Dim document As New PdfDocument()
        document.Info.Title = "Lista Actual+Forecast mensilizzato"

        Dim page = document.AddPage()
        page.Orientation = PdfSharp.PageOrientation.Landscape
        page.Size = PdfSharp.PageSize.A3

        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)
        Dim pen As New XPen(XColors.Black)
        Dim Pennino As New XPen(XColors.Blue, 0.2)
        Dim PenninoBlu As New XPen(XColors.Blue)

        Dim salaY1 As Double = 20
        ' Y coordinate where the current block of vertical quarter separators starts. It is reset
        ' after each header and each subtotal so the lines drawn at the next break span only the
        ' rows printed since.
        Dim PosFineLinee As Double


        Pagina = 0
        Primo = True
        Liv0 = ""
        AziendaOK = True

        Rs.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ' AziendaOK is True only before the first row is drawn. It stops the break and page-change
        ' blocks from firing on the first iteration, when the tracking variables still hold empty
        ' strings.
        Do While Not Rs.EOF
            salaY1 = salaY1 + 12
            ' Liv0, Commessa, DescriLivo and DescriLiv still hold the previous row's values here,
            ' so the total printed belongs to the group that just ended.
            If (Rs!Liv0 <> Liv0 Or Rs!Commessa <> Commessa) And Not AziendaOK Then
                salaY1 = salaY1 + 5
                gfx.DrawLine(Pennino, 280, salaY1 - 10, 1162, salaY1 - 10)
                gfx.DrawLine(Pennino, 280, salaY1 - 9, 1162, salaY1 - 9)
                gfx.DrawString("TOTALE " & DescriLivo, fontVoceBold, XBrushes.Black, PosX(1), salaY1)

                For I As Integer = 2 To 17
                    ' Columns 5, 9, 13 and 17 are percentage columns and are computed from the
                    ' block's own totals instead of summed. Each other column prints its sum, in
                    ' red with parentheses and no minus sign when negative, e.g. -1234 becomes
                    ' (1,234).
                    If I <> 5 And I <> 9 And I <> 13 And I <> 17 Then
                        If ImportiTotali(I) >= 0 Then
                            ScriviStringa(gfx, page, Format(ImportiTotali(I), "#,##0"), fontVoceBold, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                        Else
                            ScriviStringa(gfx, page, Format(-ImportiTotali(I), "(#,##0)"), fontVoceBold, XBrushes.Red, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                        End If
                    Else
                        ' Percentage is Delta over Budget (I-1 over I-3). For example, Budget 200
                        ' and Delta 50 give 25.00%. A zero Budget prints 0.00% instead of
                        ' dividing.
                        If ImportiTotali(I - 3) <> 0 Then
                            ScriviStringa(gfx, page, Format(ImportiTotali(I - 1) / ImportiTotali(I - 3), "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                        Else
                            ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                        End If
                        ' Clearing the quarter's three slots only after its percentage is printed
                        ' keeps the division using the group's values. The next group then starts
                        ' from zero.
                        ImportiTotali(I - 3) = 0
                        ImportiTotali(I - 2) = 0
                        ImportiTotali(I - 1) = 0
                    End If
                Next I

                ' Vertical separators before column 2 and before each quarter block, drawn from
                ' the totals line up to where the current block began.
                gfx.DrawLine(Pennino, 280 - 2, salaY1 + 2, 280 - 2, PosFineLinee)
                gfx.DrawLine(Pennino, PosX(6) + 2, salaY1 + 2, PosX(6) + 2, PosFineLinee)
                gfx.DrawLine(Pennino, PosX(10) + 2, salaY1 + 2, PosX(10) + 2, PosFineLinee)
                gfx.DrawLine(Pennino, PosX(14) + 2, salaY1 + 2, PosX(14) + 2, PosFineLinee)


                salaY1 = salaY1 + 10
                ' The subtotal line is skipped when the group that ended had Liv0 equal to "A".
                ' The values printed are the per-Commessa accumulations, which are not cleared
                ' here.
                If (Rs!DescriLiv <> DescriLiv Or Rs!liv0 <> Liv0 Or Rs!Commessa <> Commessa) And Liv0 <> "A" Then
                    salaY1 = salaY1 + 5
                    ScriviStringa(gfx, page, DescriLiv, fontVoceBold, XBrushes.Black, PosX(1) - 1, salaY1, 200, "S", True, False, 0, 0.2, False)
                    ScriviStringa(gfx, page, "   ", fontVoceBold, XBrushes.Black, PosX(2) - 1, salaY1, 882, "S", True, False, 0, 0.2, False)
                    For I As Integer = 2 To 17
                        If I <> 5 And I <> 9 And I <> 13 And I <> 17 Then
                            If SubTotaliImprese(I) >= 0 Then
                                ScriviStringa(gfx, page, Format(SubTotaliImprese(I), "#,##0"), fontVoceBold, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                            Else
                                ScriviStringa(gfx, page, Format(-SubTotaliImprese(I), "(#,##0)"), fontVoceBold, XBrushes.Red, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                            End If
                        Else
                            If SubTotaliImprese(I - 3) <> 0 Then
                                ScriviStringa(gfx, page, Format(SubTotaliImprese(I - 1) / SubTotaliImprese(I - 3), "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                            Else
                                ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                            End If
                        End If
                    Next I
                    salaY1 = salaY1 + 10
                End If

                PosFineLinee = salaY1

            End If

            ' This must run after the totals above are printed, because it clears the arrays they
            ' read. The finished Commessa's subtotals are folded into the grand totals first.
            If Rs!Commessa <> Commessa Then
                For I As Integer = 1 To 20
                    TotaliImprese(I) = TotaliImprese(I) + SubTotaliImprese(I)
                    SubTotaliImprese(I) = 0
                    ImportiTotali(I) = 0
                Next
            End If
            ' A new page starts when fewer than 60 points remain or when the Commessa changes, so
            ' each Commessa begins on its own page. Totals for the ended group are already drawn
            ' on the old page by this point.
            If (salaY1 + 60 > CDbl(page.Height) Or Rs!Commessa <> Commessa) And Not AziendaOK Then
                ' Separators are closed here only on overflow. On a Commessa change the subtotal
                ' block has already drawn them.
                If salaY1 + 60 > CDbl(page.Height) Then
                    gfx.DrawLine(Pennino, 280 - 2, salaY1 + 2, 280 - 2, PosFineLinee)
                    gfx.DrawLine(Pennino, PosX(6) + 2, salaY1 + 2, PosX(6) + 2, PosFineLinee)
                    gfx.DrawLine(Pennino, PosX(10) + 2, salaY1 + 2, PosX(10) + 2, PosFineLinee)
                    gfx.DrawLine(Pennino, PosX(14) + 2, salaY1 + 2, PosX(14) + 2, PosFineLinee)
                End If

                ' Footer with the print timestamp and page number, 10 points above the bottom
                ' edge. Pagina was incremented when this page's header was drawn, so it is the
                ' current page number.
                ScriviStringa(gfx, page, "Ufficio controllo gestione " &
                                                Format(Now, "dd/MM/yyyy HH:mm:ss"), fontVoce, XBrushes.DarkBlue, 20, Val(page.Height.ToString) - 10, 200, "S", False, False, 0, 1.0, False)
                ScriviStringa(gfx, page, "Pagina " & Pagina, fontVoce, XBrushes.DarkBlue, 722, Val(page.Height.ToString) - 10, 100, "D", False, False, 0, 1.0, False)


                ' The new page restarts at Y 30, and Primo forces the header and the Liv0 heading
                ' to be redrawn on it.
                salaY1 = 30
                page = document.AddPage()
                page.Orientation = PdfSharp.PageOrientation.Landscape
                page.Size = PdfSharp.PageSize.A3
                gfx = XGraphics.FromPdfPage(page)
                Primo = True
            End If
            If Primo Then


                ' The company name comes from AA_Aziende, using the first two characters of the
                ' form's combo text as the code, with single quotes doubled for the SQL literal.
                ' Fewer than two characters would make Substring throw.
                Rs1.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfx, page, Rs1!RagSociale, fontVoce, XBrushes.Black, PosX(0), salaY1, 150, "C", True, True, 0, 1, False)
                Rs1.Close()
                ' The current row's Commessa is the page title, which is correct because each
                ' Commessa starts its own page.
                ScriviStringa(gfx, page, Rs!Commessa, fontTitolo, XBrushes.Red, PosX(2) - 80, salaY1, 80, "C", True, True, 1, 0.2, False)
                ScriviStringa(gfx, page, "FORECAST YEAR TO DATE", fontTitolo, XBrushes.DarkBlue, PosX(2) + 30, salaY1, 400, "C", True, True, 1, 1, False)
                ScriviStringa(gfx, page, Frm_ReportsBCo.ComboAnnoBudget.Text, fontTitolo, XBrushes.DarkBlue, PosX(14), salaY1, 50, "C", True, True, 1, 0.2, False)

                salaY1 = salaY1 + 40
                Pagina = Pagina + 1

                gfx.DrawLine(PenninoBlu, 20, salaY1 - 10, 1162, salaY1 - 10)
                ScriviStringa(gfx, page, "Descrizioni", fontVoce, XBrushes.Blue, PosX(0), salaY1, 220, "C", False, False, 0, 1, False)
                salaY1 = salaY1 + 15
                gfx.DrawLine(Pennino, 20, salaY1 - 10, 1162, salaY1 - 10)
                ' Quarter headings, each centred over its block starting at columns 2, 6, 10 and
                ' 14.
                ScriviStringa(gfx, page, "31 Marzo", fontVoce, XBrushes.Black, PosX(2), salaY1, 220, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "30 Giugno", fontVoce, XBrushes.Black, PosX(6), salaY1, 220, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "30 Settembre", fontVoce, XBrushes.Black, PosX(10), salaY1, 220, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, page, "31 Dicembre", fontVoce, XBrushes.Black, PosX(14), salaY1, 220, "C", False, False, 0, 1, False)
                salaY1 = salaY1 + 15
                gfx.DrawString("Codice", fontVoce, XBrushes.Black, PosX(0), salaY1)
                gfx.DrawString("Conto/Gruppo", fontVoce, XBrushes.Black, PosX(1), salaY1)
                For I As Integer = 1 To 16 Step 4
                    ScriviStringa(gfx, page, "Budget", fontVoce, XBrushes.Black, PosX(I + 1), salaY1, 55, "C", False, False, 0, 1, False)
                    ScriviStringa(gfx, page, "Actual", fontVoce, XBrushes.Black, PosX(I + 2), salaY1, 55, "C", False, False, 0, 1, False)
                    ScriviStringa(gfx, page, "Delta", fontVoce, XBrushes.Black, PosX(I + 3), salaY1, 55, "C", False, False, 0, 1, False)
                    ScriviStringa(gfx, page, "%", fontVoce, XBrushes.Black, PosX(I + 4), salaY1, 55, "C", False, False, 0, 1, False)
                Next I

                gfx.DrawLine(PenninoBlu, 20, salaY1 + 8, 280 - 40, salaY1 + 8)
                gfx.DrawLine(PenninoBlu, 280, salaY1 + 8, 1162, salaY1 + 8)

                salaY1 = salaY1 + 20
                ' Vertical separators on this page start just below the column headings.
                PosFineLinee = salaY1
            End If

            ' Prints the Liv0 description on a change of Liv0 and also at the top of each page, so
            ' a group continued across pages is labelled again.
            If Liv0 <> Rs!Liv0 Or Primo Then
                salaY1 = salaY1 + 5
                gfx.DrawString(Rs!DescriLivo, fontVoce, XBrushes.Blue, PosX(0), salaY1)
                salaY1 = salaY1 + 13
            End If

            gfx.DrawString(Rs!Pdc, fontVoce, XBrushes.Black, PosX(0), salaY1)
            If Not IsDBNull(Rs!Description.Value) Then gfx.DrawString(Rs!Description, fontVoce, XBrushes.Black, PosX(1), salaY1)

            ' For quarter I, Budget is recordset field 8+I (fields 9 to 12) and Actual is field
            ' 4+I (fields 5 to 8). They go to columns 4I-2 and 4I-1, Delta to 4I and % to 4I+1.
            ' For example, I=2 fills columns 6 to 9.
            For I As Integer = 1 To 4
                If Rs(9 + I - 1).Value >= 0 Then
                    ScriviStringa(gfx, page, Format(Rs(9 + I - 1).Value, "#,##0"), fontVoce, XBrushes.Black, PosX(I * 4 - 2), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, Format(-Rs(9 + I - 1).Value, "(#,##0)"), fontVoce, XBrushes.Red, PosX(I * 4 - 2), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
                ' Each value is added to both the level totals and the Commessa subtotals. Only
                ' the percentage columns are left out, since those are derived.
                ImportiTotali(I * 4 - 2) = ImportiTotali(I * 4 - 2) + Rs(9 + I - 1).Value
                SubTotaliImprese(I * 4 - 2) = SubTotaliImprese(I * 4 - 2) + Rs(9 + I - 1).Value

                If Rs(5 + I - 1).Value >= 0 Then
                    ScriviStringa(gfx, page, Format(Rs(5 + I - 1).Value, "#,##0"), fontVoce, XBrushes.Black, PosX(I * 4 - 1), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, Format(-Rs(5 + I - 1).Value, "(#,##0)"), fontVoce, XBrushes.Red, PosX(I * 4 - 1), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
                ImportiTotali(I * 4 - 1) = ImportiTotali(I * 4 - 1) + Rs(5 + I - 1).Value
                SubTotaliImprese(I * 4 - 1) = SubTotaliImprese(I * 4 - 1) + Rs(5 + I - 1).Value
                ' Delta is Actual minus Budget. For example, Actual 250 and Budget 200 give 50,
                ' and then 25.00% below.
                Dim ScostamentoActbud As Double = Rs(5 + I - 1).Value - Rs(9 + I - 1).Value

                If ScostamentoActbud >= 0 Then
                    ScriviStringa(gfx, page, Format(ScostamentoActbud, "#,##0"), fontVoce, XBrushes.Black, PosX(I * 4), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, Format(-ScostamentoActbud, "(#,##0)"), fontVoce, XBrushes.Red, PosX(I * 4), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
                ImportiTotali(I * 4) = ImportiTotali(I * 4) + ScostamentoActbud
                SubTotaliImprese(I * 4) = SubTotaliImprese(I * 4) + ScostamentoActbud
                ' A zero Budget would make the ratio undefined, so 0.00% is printed instead.
                If Rs(9 + I - 1).Value <> 0 Then
                    ScriviStringa(gfx, page, Format(ScostamentoActbud / Rs(9 + I - 1).Value, "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I * 4 + 1), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I * 4 + 1), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If

            Next
            ' These assignments must come after all drawing for the row, because the next
            ' iteration compares against them to detect breaks.
            Primo = False
            Liv0 = Rs!Liv0
            DescriLivo = Rs!DescriLivo
            DescriLiv = Rs!DescriLiv
            Commessa = Rs!Commessa
            AziendaOK = False

            Rs.MoveNext()


        Loop
        Rs.Close()

        ' After the last row, the group, Commessa and grand totals are always printed. If the
        ' recordset is empty, no header is drawn and the totals print as zeros with empty labels
        ' on the first page.
        salaY1 = salaY1 + 15
        salaY1 = salaY1 + 5
        gfx.DrawLine(Pennino, 280, salaY1 - 10, 1162, salaY1 - 10)
        gfx.DrawLine(Pennino, 280, salaY1 - 9, 1162, salaY1 - 9)

        gfx.DrawString("TOTALE " & DescriLivo, fontVoceBold, XBrushes.Black, PosX(1), salaY1)

        ' Same total logic as at an in-loop level break, using the last group's values. The slots
        ' are not cleared here because they are zeroed in full just below.
        For I As Integer = 2 To 17
            If I <> 5 And I <> 9 And I <> 13 And I <> 17 Then
                If ImportiTotali(I) >= 0 Then
                    ScriviStringa(gfx, page, Format(ImportiTotali(I), "#,##0"), fontVoceBold, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, Format(-ImportiTotali(I), "(#,##0)"), fontVoceBold, XBrushes.Red, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
            Else
                If ImportiTotali(I - 3) <> 0 Then
                    ScriviStringa(gfx, page, Format(ImportiTotali(I - 1) / ImportiTotali(I - 3), "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)

                Else
                    ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
            End If
        Next I

        gfx.DrawLine(Pennino, 280 - 2, salaY1 + 2, 280 - 2, PosFineLinee)
        gfx.DrawLine(Pennino, PosX(6) + 2, salaY1 + 2, PosX(6) + 2, PosFineLinee)
        gfx.DrawLine(Pennino, PosX(10) + 2, salaY1 + 2, PosX(10) + 2, PosFineLinee)
        gfx.DrawLine(Pennino, PosX(14) + 2, salaY1 + 2, PosX(14) + 2, PosFineLinee)
        salaY1 = salaY1 + 15
        ' Unlike the in-loop break, this final subtotal is printed regardless of the last Liv0
        ' value.
        ScriviStringa(gfx, page, DescriLiv, fontVoceBold, XBrushes.Black, PosX(1) - 1, salaY1, 200, "S", True, False, 0, 0.2, False)
        ScriviStringa(gfx, page, "   ", fontVoceBold, XBrushes.Black, PosX(2) - 1, salaY1, 882, "S", True, False, 0, 0.2, False)
        For I As Integer = 2 To 17
            If I <> 5 And I <> 9 And I <> 13 And I <> 17 Then
                If SubTotaliImprese(I) >= 0 Then
                    ScriviStringa(gfx, page, Format(SubTotaliImprese(I), "#,##0"), fontVoceBold, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, Format(-SubTotaliImprese(I), "(#,##0)"), fontVoceBold, XBrushes.Red, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
            Else
                If SubTotaliImprese(I - 3) <> 0 Then
                    ScriviStringa(gfx, page, Format(SubTotaliImprese(I - 1) / SubTotaliImprese(I - 3), "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                Else
                    ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", False, False, 0, 1.0, False)
                End If
            End If
        Next I

        ' Folds the last Commessa into the grand totals before they are printed, otherwise its
        ' figures would be missing from TOTALE AZIENDA.
        For I As Integer = 1 To 20
            TotaliImprese(I) = TotaliImprese(I) + SubTotaliImprese(I)
            SubTotaliImprese(I) = 0
            ImportiTotali(I) = 0
        Next

        salaY1 = salaY1 + 20

        ScriviStringa(gfx, page, "TOTALE AZIENDA", fontVoceBold, XBrushes.Black, PosX(1) - 1, salaY1, 200, "S", True, False, 0, 0.2, False)
        ScriviStringa(gfx, page, "   ", fontVoceBold, XBrushes.Black, PosX(2) - 1, salaY1, 882, "S", True, False, 0, 0.2, False)

        For I As Integer = 2 To 17
            If I <> 5 And I <> 9 And I <> 13 And I <> 17 Then
                If TotaliImprese(I) >= 0 Then
                    ' Grand totals use the same sign and percentage rules. Percentages are taken
                    ' from the summed Delta over the summed Budget, not as an average of the group
                    ' percentages.
                    ScriviStringa(gfx, page, Format(TotaliImprese(I), "#,##0"), fontVoceBold, XBrushes.Black, PosX(I), salaY1, 55, "D", True, False, 2, 0.2, False)
                Else
                    ScriviStringa(gfx, page, Format(-TotaliImprese(I), "(#,##0)"), fontVoceBold, XBrushes.Red, PosX(I), salaY1, 55, "D", True, False, 2, 0.2, False)
                End If
            Else
                If TotaliImprese(I - 3) <> 0 Then
                    ScriviStringa(gfx, page, Format(TotaliImprese(I - 1) / TotaliImprese(I - 3), "#,##0.00%"), fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", True, False, 2, 0.2, False)
                Else
                    ScriviStringa(gfx, page, "0.00%", fontVoce, XBrushes.Black, PosX(I), salaY1, 55, "D", True, False, 2, 0.2, False)
                End If
            End If
        Next I

        salaY1 = salaY1 + 10
        ' The final page footer puts the page number at X 1062, further right than the 722 used on
        ' earlier pages.
        ScriviStringa(gfx, page, "Ufficio controllo gestione " &
                                    Format(Now, "dd/MM/yyyy HH:mm:ss"), fontVoce, XBrushes.DarkBlue, 20, Val(page.Height.ToString) - 10, 200, "S", False, False, 0, 1.0, False)
        ScriviStringa(gfx, page, "Pagina " & Pagina, fontVoce, XBrushes.DarkBlue, 1062, Val(page.Height.ToString) - 10, 100, "D", False, False, 0, 1.0, False)


        ' CreaPDF receives the whole document only after every page is drawn. The wait cursor set
        ' at the start is restored afterwards.
        CreaPDF(document)
        Cursor.Current = Cursors.Default


    End Sub


End Module
