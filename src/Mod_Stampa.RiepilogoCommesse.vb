' Renders a grouped numeric summary from a DataTable into a landscape A4 PDF with PdfSharp, then
' hands the finished document to CreaPDF. The first four columns are never printed as values.
' Every column from index 4 onward is printed as a number in its own slot, followed by a row
' total. Rows are expected to be sorted by Liv0: a subtotal is emitted each time that key changes,
' and a level line follows when DescriLiv also changes. Page breaks, headers and footers are
' driven by the running vertical position Riga and the flags Stampo and FineTabella.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Partial Module Mod_Stampa

    ''' <summary>
    ''' Walks Dt once, top to bottom. Each row draws its description and values, adds them into the
    ''' running totals, and then remembers its Liv0, DescriLivo and DescriLiv so the next row can
    ''' detect a group change.
    ''' </summary>
    Public Sub StampaRiepilogoCommesse(ByVal Dt As DataTable)
        Dim Stampo As Boolean = True
        Dim Pg As Integer
        Dim rigaPrecedente As String
        Dim titolo As String = ""
        Dim DescrLiv As String = ""
        Dim DescrLiv1 As String = ""
        Dim DescrLiv2 As String = ""
        Dim lungColonne As Long
        Dim FineTabella As Boolean = True

        ' Accumulators indexed by DataTable column index, so the loops fill slots from 4 upward.
        ' TotCol holds the current Liv0 group. TotColLiv is added to but not cleared inside the
        ' loop, so its level lines show sums since the start of the table.
        Dim TotCol(12) As Double
        Dim TotColLiv(12) As Double
        Dim TotGenCol(12) As Double
        Dim TotPerc(12) As Double
        Dim IdCom As Integer = 0
        Dim X As Double
        Dim Valore As Double = 0
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()


        Dim Fnt As New XFont("Calibri", 7, XFontStyle.Regular)
        Dim Fnt1 As New XFont("Calibri", 7, XFontStyle.Bold)
        Dim FntTitolo As New XFont("Calibri", 10, XFontStyle.Bold)
        Dim FntVal As New XFont("Calibri", 6, XFontStyle.Regular)


        Dim ColX(100) As Double
        Dim Riga As Double

        Dim i As Integer
        ColX(0) = 20
        ColX(1) = 80
        ColX(2) = 280
        ' Value column k is drawn at ColX(k - 2), so column 4 lands at 280 and each later one sits
        ' 60 points further right. For example, column 7 is drawn at ColX(5) = 280 + 3*60 = 460.
        For i = 3 To 13
            ColX(i) = ColX(i - 1) + 60
        Next
        ColX(14) = ColX(13) + 50

        Dim pdf As PdfDocument = New PdfDocument()
        pdf.Info.Title = "Lista Actual+Forecast mensilizzato"

        Dim pagina As PdfPage = pdf.AddPage()
        pagina.Orientation = PageOrientation.Landscape
        pagina.Size = PageSize.A4
        Dim gfx As XGraphics = XGraphics.FromPdfPage(pagina)
        Dim PenNero As New XPen(XColors.Black)
        Dim PenGrigio As New XPen(XColors.Blue, 0.2)
        Dim PenBlu As New XPen(XColors.Blue)


        Riga = 25
        Pg = 0
        Stampo = True
        rigaPrecedente = ""
        FineTabella = True
        ' Width of the ruled area starting at x=280: one 60-point slot per value column plus one
        ' for the total. With 13 columns that is 9*60 + 60 = 600, so the lines end at 880.
        lungColonne = (Dt.Columns.Count - 4) * 60 + 60

        Dim IndiceRiga As Integer = 0
        While IndiceRiga < Dt.Rows.Count

            ' FineTabella turns False only after the first row is drawn, so the very first row
            ' never closes a group. From then on, a change of Liv0 closes the previous group with
            ' a TOTALE line.
            If Dt.Rows.Item(IndiceRiga).Item("Liv0").ToString <> rigaPrecedente And Not FineTabella Then
                Riga = Riga + 5

                gfx.DrawLine(PenGrigio, 280, Riga - 10, 280 + lungColonne, Riga - 10)
                gfx.DrawLine(PenGrigio, 280, Riga - 9, 280 + lungColonne, Riga - 9)


                gfx.DrawString("TOTALE " & titolo, Fnt1, XBrushes.Black, ColX(1), Riga)
                X = 0
                For i = 4 To Dt.Columns.Count - 1
                    ' Negatives are printed as their absolute value in parentheses and in red. For
                    ' example, -1234.6 becomes "(1,235)".
                    If TotCol(i) >= 0 Then
                        ScriviStringa(gfx, pagina, Format(TotCol(i), "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, pagina, Format(-TotCol(i), "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                    End If
                    X = X + TotCol(i)
                    ' Clearing here starts the next Liv0 group from zero, while TotColLiv keeps
                    ' accumulating.
                    TotCol(i) = 0
                Next
                ' After the For loop, i equals Dt.Columns.Count, so ColX(i - 2) is the slot just
                ' past the last value column, where the row total goes.
                If X >= 0 Then
                    ScriviStringa(gfx, pagina, Format(X, "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, pagina, Format(-X, "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
                End If
                Riga = Riga + 10
                ' Compares the new row's DescriLiv with the one saved from the previous row. The
                ' level line therefore appears only when Liv0 and DescriLiv change on the same
                ' row.
                If Dt.Rows.Item(IndiceRiga).Item("DescriLiv").ToString <> DescrLiv Then
                    Riga = Riga + 5
                    ScriviStringa(gfx, pagina, DescrLiv, Fnt1, XBrushes.Black, ColX(1), Riga, 200, "S", True, False, 0, 0.2, False)
                    ScriviStringa(gfx, pagina, "   ", Fnt1, XBrushes.Black, ColX(2), Riga, lungColonne, "S", True, False, 0, 0.2, False)
                    X = 0
                    For i = 4 To Dt.Columns.Count - 1
                        If TotColLiv(i) >= 0 Then
                            ScriviStringa(gfx, pagina, Format(TotColLiv(i), "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfx, pagina, Format(-TotColLiv(i), "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                        End If
                        X = X + TotColLiv(i)
                    Next
                    If X >= 0 Then
                        ScriviStringa(gfx, pagina, Format(X, "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, pagina, Format(-X, "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
                    End If
                    Riga = Riga + 10
                End If
            End If
            ' Checked after any subtotal lines, so those stay on the old page. When fewer than 60
            ' points remain, the footer with timestamp and page number is written and drawing
            ' moves to a fresh page whose gfx replaces the old one.
            If Riga + 60 > pagina.Height And Not FineTabella Then
                ScriviStringa(gfx, pagina, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Fnt, XBrushes.DarkBlue, 20, Val(pagina.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
                ScriviStringa(gfx, pagina, "Pagina " & Pg, Fnt, XBrushes.DarkBlue, Val(pagina.Width.ToString) - 120, Val(pagina.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)
                Riga = 30
                pagina = pdf.AddPage()
                pagina.Orientation = PageOrientation.Landscape
                pagina.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(pagina)
                Stampo = True
            End If
            ' Stampo is True for the first page and after every page break, so the company name
            ' and column headings repeat at the top of each page. Pg is counted here, so the
            ' footer shows the number of the page it closes.
            If Stampo Then
                Dim DtAzi As DataTable
                ' The company code is the first two characters of the combo box text, with
                ' apostrophes doubled inside the SQL literal. The name is read from the first
                ' returned row.
                DtAzi = CreaDataTable("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'")

                ScriviStringa(gfx, pagina, DtAzi.Rows(0).Item("RagSociale").ToString, Fnt, XBrushes.Black, ColX(0), Riga, 150, "C", True, True, 0, 1, False)
                DtAzi.Dispose()
                Stampo = False
                Riga = Riga + 20
                Pg = Pg + 1
                gfx.DrawLine(PenBlu, 20, Riga - 10, 280 + lungColonne, Riga - 10)
                ScriviStringa(gfx, pagina, "Descrizioni", Fnt, XBrushes.Blue, ColX(0), Riga, 220, "C", False, False, 0, 1, False)

                Riga = Riga + 15
                gfx.DrawLine(PenGrigio, 20, Riga - 10, 280 + lungColonne, Riga - 10)
                gfx.DrawString("Descrizione", Fnt, XBrushes.Black, ColX(0), Riga)
                For i = 4 To Dt.Columns.Count - 1
                    ScriviStringa(gfx, pagina, Dt.Columns(i).ColumnName, FntVal, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                Next
                ScriviStringa(gfx, pagina, "Totale", FntVal, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)

                ScriviStringa(gfx, pagina, "TOTALE", Fnt, XBrushes.Black, ColX(14), Riga, 50, "C", True, False, 1, 0.2, False)
                gfx.DrawLine(PenBlu, 20, Riga + 8, 240, Riga + 8)
                gfx.DrawLine(PenBlu, 280, Riga + 8, 280 + lungColonne, Riga + 8)

                Riga = Riga + 20
            End If
            ' A blue heading from DescriLivo opens each new Liv0 group. On the first row
            ' rigaPrecedente is empty, so the heading prints unless Liv0 itself is empty.
            If rigaPrecedente <> Dt.Rows.Item(IndiceRiga).Item("Liv0").ToString Then
                Riga = Riga + 5
                gfx.DrawString(Dt.Rows.Item(IndiceRiga).Item("DescriLivo").ToString, Fnt, XBrushes.Blue, ColX(0), Riga)
                Riga = Riga + 13
            End If
            gfx.DrawString(Dt.Rows.Item(IndiceRiga).Item("Descri").ToString, Fnt, XBrushes.Black, ColX(1), Riga)
            X = 0
            For i = 4 To Dt.Columns.Count - 1
                ' A null cell counts as 0. Other cells are parsed from their string form using the
                ' current culture.
                If Dt.Rows.Item(IndiceRiga).IsNull(i) = False Then
                    Valore = Double.Parse(Dt.Rows.Item(IndiceRiga).Item(i).ToString)
                Else
                    Valore = 0
                End If
                If Valore >= 0 Then
                    ScriviStringa(gfx, pagina, Format(Valore, "#,##0"), Fnt, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, pagina, Format(-Valore, "(#,##0)"), Fnt, XBrushes.Red, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
                End If
                ' X becomes the row total shown in the last slot, and the same value feeds the
                ' group, level and percentage accumulators.
                X = X + Valore
                TotCol(i) = TotCol(i) + Valore
                TotColLiv(i) = TotColLiv(i) + Valore   'Totale Colonna per livello descrizione
                TotPerc(i) = TotPerc(i) + Valore       'Totale Colonna Per la percentuale
            Next
            If X >= 0 Then
                ScriviStringa(gfx, pagina, Format(X, "#,##0"), Fnt, XBrushes.Black, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, pagina, Format(-X, "(#,##0)"), Fnt, XBrushes.Red, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
            End If
            Riga = Riga + 12
            ' Saved after drawing so the next iteration compares its keys against this row. The
            ' pending subtotal is then labelled with this row's titles.
            rigaPrecedente = Dt.Rows.Item(IndiceRiga).Item("Liv0").ToString
            titolo = Dt.Rows.Item(IndiceRiga).Item("DescriLivo").ToString
            DescrLiv = Dt.Rows.Item(IndiceRiga).Item("DescriLiv").ToString

            FineTabella = False
            IndiceRiga = IndiceRiga + 1
        End While
        ' Closes the last group and level after the loop, mirroring the in-loop subtotal code,
        ' because no following row exists to trigger them.
        Riga = Riga + 15
        Riga = Riga + 5

        gfx.DrawLine(PenGrigio, 280, Riga - 10, 280 + lungColonne, Riga - 10)
        gfx.DrawLine(PenGrigio, 280, Riga - 9, 280 + lungColonne, Riga - 9)

        gfx.DrawString("TOTALE " & titolo, Fnt1, XBrushes.Black, ColX(1), Riga)
        X = 0
        For i = 4 To Dt.Columns.Count - 1
            If TotCol(i) >= 0 Then
                ScriviStringa(gfx, pagina, Format(TotCol(i), "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, pagina, Format(-TotCol(i), "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
            End If
            X = X + TotCol(i)
            TotCol(i) = 0
        Next
        If X >= 0 Then
            ScriviStringa(gfx, pagina, Format(X, "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfx, pagina, Format(-X, "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
        End If
        Riga = Riga + 15
        ScriviStringa(gfx, pagina, DescrLiv, Fnt1, XBrushes.Black, ColX(1), Riga, 200, "S", True, False, 0, 0.2, False)
        ScriviStringa(gfx, pagina, "   ", Fnt1, XBrushes.Black, ColX(2), Riga, lungColonne, "S", True, False, 0, 0.2, False)
        X = 0
        For i = 4 To Dt.Columns.Count - 1
            If TotColLiv(i) >= 0 Then
                ScriviStringa(gfx, pagina, Format(TotColLiv(i), "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, pagina, Format(-TotColLiv(i), "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 40, "D", False, False, 0, 1, False)
            End If
            X = X + TotColLiv(i)
        Next
        If X >= 0 Then
            ScriviStringa(gfx, pagina, Format(X, "#,##0"), Fnt1, XBrushes.Black, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfx, pagina, Format(-X, "(#,##0)"), Fnt1, XBrushes.Red, ColX(i - 2), Riga, 50, "D", False, False, 0, 1, False)
        End If
        Riga = Riga + 10

        ' Folds the level totals into TotGenCol and clears slots 1 to 12 of both the level and
        ' group accumulators.
        For i = 1 To 12
            TotGenCol(i) = TotGenCol(i) + TotColLiv(i)
            TotColLiv(i) = 0
            TotCol(i) = 0
        Next
        Riga = Riga + 10

        ' The last page gets its footer here, because the in-loop footer is written only when a
        ' page overflows.
        ScriviStringa(gfx, pagina, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Fnt, XBrushes.DarkBlue, 20, Val(pagina.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
        ScriviStringa(gfx, pagina, "Pagina " & Pg, Fnt, XBrushes.DarkBlue, Val(pagina.Width.ToString) - 120, Val(pagina.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)
        ' The finished document is passed to CreaPDF, and the wait cursor set at the start is then
        ' restored.
        CreaPDF(pdf)
        Cursor.Current = Cursors.Default
    End Sub

End Module
