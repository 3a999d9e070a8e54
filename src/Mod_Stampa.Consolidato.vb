' Renders the consolidated year-to-date report as one A3 landscape PDF page with PdfSharp. Rows
' come from an ADODB recordset, every label is drawn through ScriviStringa, and the finished
' document goes to CreaPDF. StampaConsolidato first settles the two sub-column headings from the
' selected dates and from user input. It then walks the rows in query order: the first row
' triggers the page header, and each change of DescriLivo closes the previous group with subtotals
' and running results. Each row prints its eight value pairs plus a row total, and a closing block
' prints the net result, its variance and its share of revenues.
Imports ADODB
Imports ChilkatDotNet4
Imports System.Net.Mail
Imports System.DirectoryServices
Imports QRCoder
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Ini.NET
Imports PdfSharp.Drawing

Partial Module Mod_Stampa
#Region "BUDGET_CO"
    ''' <summary>
    ''' Reads the two date combos on Frm_ReportsBCo, the logo on Frm_BCo, the shared connection Db
    ''' and the query text QryElenco, so those must be ready before the call; nothing is returned,
    ''' the PDF is the only output.
    ''' </summary>
    Public Sub StampaConsolidato()
        Dim rs As Recordset = New Recordset
        Dim rs1 As Recordset = New Recordset
        Dim AggiungiTitolo As Boolean = True
        Dim Intestazione As Integer
        Dim DescriLivoPrec As String
        Dim Primo As Boolean = True
        ' Per-group accumulators: indices 1..16 hold the eight column pairs (odd index first
        ' sub-column, even index second), 17 and 18 the row-total column; they are zeroed each
        ' time a group is closed.
        Dim TotRicavi(40) As Double
        ' The wait cursor plus DoEvents lets the cursor change show before the long drawing work
        ' blocks the UI thread.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        '#####################################################################################################################################################
        'Procedo Alla stampa del reporting predefinito
        '##################################################################################################################################################
        Dim fontStd As XFont = New XFont("Calibri", 8, XFontStyle.Regular)
        Dim fontBold As XFont = New XFont("Calibri", 8, XFontStyle.Bold)
        Dim YStart As Double
        ' Everything is drawn on this one page; the code adds no further pages however many rows
        ' arrive, YStart simply keeps growing.
        Dim document As New PdfSharp.Pdf.PdfDocument
        document.Info.Title = "Consolidato"
        Dim Page As PdfSharp.Pdf.PdfPage = document.AddPage
        Page.Orientation = PdfSharp.PageOrientation.Landscape
        Page.Size = PdfSharp.PageSize.A3
        Dim gfx As XGraphics = XGraphics.FromPdfPage(Page)
        Dim xRect As PdfSharp.Drawing.XPen
        Dim xRectBlue As PdfSharp.Drawing.XPen
        xRect = New XPen(XColors.Black)
        xRectBlue = New XPen(XColors.Blue)
        Dim BrushesG As SolidBrush
        BrushesG = New SolidBrush(Color.FromArgb(240, 240, 245))
        ' Running sum of every group closed so far, with the same index layout as TotRicavi; it is
        ' never cleared between groups, so a result box shows the cumulative figure from the first
        ' group down to the current one.
        Dim TotaleTipoRett(40) As Double
        Dim NumTitRicavi As Integer
        ' Column geometry used throughout: column n starts at x = 170 + (n - 1) * 110 and is 100
        ' wide, so column 1 is at 170 and column 9 (the row total) at 1050.
        NumTitRicavi = 8
        Dim CorrV As Integer
        Dim CorrH As Integer
        CorrV = 1
        Intestazione = 0
        Dim NomeAnno As String
        Dim NomeAnnoPrec As String
        Dim NomeAnnoCF As String
        Dim NomeAnnoCFPrec As String
        Dim Titolo1 As String
        Dim Titolo2 As String
        Titolo1 = "Forecast"
        Titolo2 = "Actual"
        ' Only the first five characters of each combo text are kept, e.g. "31/12..." becomes
        ' "31/12"; a text shorter than five characters makes Substring throw.
        NomeAnno = Frm_ReportsBCo.ComboData1.Text
        NomeAnnoCF = Frm_ReportsBCo.ComboData2.Text
        NomeAnno = NomeAnno.Substring(0, 5)
        NomeAnnoCF = NomeAnnoCF.Substring(0, 5)
        ' Defaults when neither date is a year boundary are overwritten below; the boundary rules
        ' give, for example, "31/12" with "01/01" → "Actual" and "Budget", and "01/01" with
        ' "31/12" → "Budget" and "Actual".
        NomeAnnoPrec = "Forecast"
        NomeAnnoCFPrec = "Budget"
        If NomeAnno = "01/01" Then
            NomeAnnoPrec = "Budget"
            NomeAnnoCFPrec = "Forecast"
        End If
        If NomeAnno = "31/12" Then
            NomeAnnoPrec = "Actual"
            NomeAnnoCFPrec = "Forecast"
            If NomeAnnoCF = "01/01" Then NomeAnnoCFPrec = "Budget"
        End If
        If NomeAnnoCF = "31/12" Then
            NomeAnnoPrec = "Forecast"
            NomeAnnoCFPrec = "Actual"
            If NomeAnno = "01/01" Then NomeAnnoPrec = "Budget"
        End If
        ' Neither date is "01/01" or "31/12", so both headings are built from the dates, e.g.
        ' "30/06" and "30/09" give "Fcs 30/06" and "Fcs 30/09".
        If (NomeAnno <> "01/01" And NomeAnnoCF <> "01/01" And NomeAnno <> "31/12" And NomeAnnoCF <> "31/12") Then
            NomeAnnoPrec = "Fcs " & NomeAnno
            NomeAnnoCFPrec = "Fcs " & NomeAnnoCF
        End If
        ' The derived headings are only proposals; whatever the user types is used verbatim, and
        ' cancelling an InputBox leaves that heading blank.
        NomeAnnoPrec = InputBox("Titolo colonna 1", "Intestazione colonne", NomeAnnoPrec)
        NomeAnnoCFPrec = InputBox("Titolo colonna 2", "Intestazione colonne", NomeAnnoCFPrec)
        ' Static read-only cursor; the grouping below compares each row only with the previous
        ' one, so rows of one DescriLivo must arrive consecutively or the group is split and
        ' subtotalled more than once.
        rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        YStart = 10
        Primo = True
        DescriLivoPrec = ""
        AggiungiTitolo = True
        Dim asp As Integer
        Dim Anno1 As Double
        Dim Anno2 As Double
        Dim Val1 As Long
        Dim CorrPrec As Integer
        Dim TotRicaviAnno(40) As Double
        Dim Fatt1 As Double
        ' Width of each half-column; the second sub-column of every column is drawn at the
        ' column's x plus this offset, so both halves fit inside the 100-point box.
        CorrPrec = 50
        ' With no rows the loop never runs: no header is drawn, Val1 stays 0, and the closing
        ' block still prints at the top with an empty group label and zero totals.
        Do Until rs.EOF
            ' The page header is drawn once, just before the first data row, so it reflects the
            ' state after the headings were chosen.
            If Primo = True Then
                ' The logo is drawn at 90 % of its size but YStart advances by the full height;
                ' the title is then placed 20 points above the new YStart, inside that gap.
                gfx.DrawImage(Frm_BCo.PictureBox2.Image, 30, YStart, Frm_BCo.PictureBox2.Width * 0.9, Frm_BCo.PictureBox2.Height * 0.9)
                YStart = YStart + Frm_BCo.PictureBox2.Height
                Dim fontIntestaz As XFont = New XFont("Calibri", 12, XFontStyle.Bold)
                ScriviStringa(gfx, Page, "REPORT CONSOLIDATO GRUPPO DORBEVAN YTD", fontIntestaz, XBrushes.DarkBlue, 172, YStart - 20, 350, "C", True, True, 1, 1, False)
                'disegno il riquadro con intestazione per anni
                gfx.DrawRectangle(xRectBlue, BrushesG, 20, YStart, 140, 40)
                ' Draws the eight header boxes; after the loop Val1 holds the right edge of the
                ' eighth box, 170 + 7 * 110 + 100 = 1040, which later positions the footer date.
                For CorrH = 1 To NumTitRicavi
                    gfx.DrawRectangle(xRectBlue, BrushesG, 170 + ((CorrH - 1) * 110), YStart, 100, 40)
                    gfx.DrawLine(xRectBlue, 170 + ((CorrH - 1) * 110), YStart + 25, 170 + ((CorrH - 1) * 110) + 100, YStart + 25)
                    Val1 = 170 + ((CorrH - 1) * 110) + 100
                Next
                ScriviStringa(gfx, Page, "TIPOLOGIA", fontStd, XBrushes.DarkBlue, 120, YStart + 15, 100, "L", False, False, 0, 1, False)
                ScriviStringa(gfx, Page, "DESCRIZIONE", fontStd, XBrushes.DarkBlue, 30, YStart + 35, 100, "L", False, False, 0, 1, False)
                'Intestazione tipologie aggregato
                CorrH = 1
                ' Adjustment types are listed in TipoRettifica order; CorrH is raised before
                ' drawing, so the first type lands in column 2 (x = 280) and column 1 stays for
                ' AGGREGATO. Headings are tied to data columns only by position.
                rs1.Open("Select * From BCO_TipiRettifica order By TipoRettifica", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Do Until rs1.EOF
                    CorrH = CorrH + 1
                    ScriviStringa(gfx, Page, rs1.Fields("DescrRettifica").Value, fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110), YStart + 15, 92, "C", False, False, 0, 1, False)
                    ScriviStringa(gfx, Page, NomeAnnoPrec, fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110), YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                    ScriviStringa(gfx, Page, NomeAnnoCFPrec, fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110) + CorrPrec, YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                    rs1.MoveNext()
                Loop
                rs1.Close()
                ScriviStringa(gfx, Page, "AGGREGATO", fontStd, XBrushes.DarkBlue, 170, YStart + 15, 92, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, Page, NomeAnnoPrec, fontStd, XBrushes.DarkBlue, 170, YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, Page, NomeAnnoCFPrec, fontStd, XBrushes.DarkBlue, 170 + CorrPrec, YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                'aggiunta totale su stampa consolidata
                Intestazione = Intestazione + 1
                ' The TOTALE box lands one column after the last adjustment type, so its position
                ' depends on the row count of BCO_TipiRettifica: with seven types CorrH becomes 9
                ' and the box sits at x = 1050, the same column where the row totals are printed.
                CorrH = CorrH + 1
                gfx.DrawRectangle(xRectBlue, BrushesG, 170 + ((CorrH - 1) * 110), YStart, 100, 40)
                gfx.DrawLine(xRectBlue, 170 + ((CorrH - 1) * 110), YStart + 25, 170 + ((CorrH - 1) * 110) + 100, YStart + 25)
                ScriviStringa(gfx, Page, "TOTALE", fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110), YStart + 15, 92, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, Page, NomeAnnoPrec, fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110), YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                ScriviStringa(gfx, Page, NomeAnnoCFPrec, fontStd, XBrushes.DarkBlue, 170 + ((CorrH - 1) * 110) + CorrPrec, YStart + 35, CorrPrec, "C", False, False, 0, 1, False)
                Primo = False
                YStart = YStart + 40
            End If
            ' The group-closing code counts CorrH up from 0, so the header's leftover value must
            ' be cleared here.
            CorrH = 0
            'Aggiornamento dati - se cambio voce bilancio o aggegato
            If rs.Fields("DescriLivo").Value <> DescriLivoPrec Then
                'Stampo il totale della fascia Bilancio
                If Not AggiungiTitolo Then
                    ' The separator lines sit 8 points above the subtotal baseline so they fall
                    ' between the last detail row and the subtotal.
                    YStart = YStart + 8 + 4
                    For CorrV = 1 To NumTitRicavi + 1
                        gfx.DrawLine(xRectBlue, 170 + ((CorrV - 1) * 110), YStart - 3 - 5, 170 + ((CorrV - 1) * 110) + 100, YStart - 3 - 5)
                    Next
                    ScriviStringa(gfx, Page, DescriLivoPrec, fontBold, XBrushes.Black, 25, YStart, 130, "D", False, False, 0, 1, False)
                    ' Nine columns, two accumulators each, so CorrH walks 1..18; e.g. column 3
                    ' prints TotRicavi(5) and TotRicavi(6), and column 9 prints the row-total
                    ' accumulators 17 and 18.
                    For CorrV = 1 To NumTitRicavi + 1
                        CorrH = CorrH + 1
                        ' Negatives are printed as their absolute value in red inside parentheses,
                        ' e.g. -1234.6 → "(1,235)"; the format rounds to whole units.
                        If TotRicavi(CorrH) >= 0 Then
                            ScriviStringa(gfx, Page, Format(TotRicavi(CorrH), "#,##0"), fontBold, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfx, Page, Format(-TotRicavi(CorrH), "(#,##0)"), fontBold, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
                        End If
                        ' The RICAVI subtotal is saved as the revenue base for the "% RICAVI"
                        ' lines; groups closed before RICAVI find a zero base there and show 0 %.
                        If DescriLivoPrec = "RICAVI" Then TotRicaviAnno(CorrH) = TotRicavi(CorrH)
                        ' The subtotal is folded into the running total and the accumulator is
                        ' cleared, so the next group starts from zero while TotaleTipoRett keeps
                        ' growing.
                        TotaleTipoRett(CorrH) = TotaleTipoRett(CorrH) + TotRicavi(CorrH)
                        TotRicavi(CorrH) = 0
                        'seconda colonna
                        CorrH = CorrH + 1
                        If TotRicavi(CorrH) >= 0 Then
                            ScriviStringa(gfx, Page, Format(TotRicavi(CorrH), "#,##0"), fontBold, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfx, Page, Format(-TotRicavi(CorrH), "(#,##0)"), fontBold, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
                        End If
                        If DescriLivoPrec = "RICAVI" Then TotRicaviAnno(CorrH) = TotRicavi(CorrH)
                        TotaleTipoRett(CorrH) = TotaleTipoRett(CorrH) + TotRicavi(CorrH)
                        TotRicavi(CorrH) = 0
                    Next
                    ' RICAVI gets no result box; every other group gets a row of 35-point yellow
                    ' boxes under its subtotal, which the three result lines below are written
                    ' into.
                    If Not DescriLivoPrec = "RICAVI" Then
                        YStart = YStart + 5
                        CorrV = 9
                        'disegno i riquadri dei risultati di fascia
                        For CorrV = 1 To NumTitRicavi + 1
                            gfx.DrawRectangle(xRectBlue, XBrushes.LightYellow, 170 + ((CorrV - 1) * 110), YStart, 100, 35)
                        Next
                        YStart = YStart + 35
                    End If
                    'DISEGNO DEL RIQUADRO CON TOTALI E SCOSTAMENTO
                    If DescriLivoPrec = "COSTI VARIABILI" Then ScriviStringa(gfx, Page, "GROSS OPERATING PROFIT", fontBold, XBrushes.Black, 25, YStart - 25, 130, "D", False, False, 0, 1, False)
                    If DescriLivoPrec = "COSTI FISSI" Then ScriviStringa(gfx, Page, "EBITDA", fontBold, XBrushes.Black, 25, YStart - 25, 130, "D", False, False, 0, 1, False)
                    If DescriLivoPrec = "AMMORTAMENTI" Then ScriviStringa(gfx, Page, "EBIT", fontBold, XBrushes.Black, 25, YStart - 25, 130, "D", False, False, 0, 1, False)
                    If DescriLivoPrec = "GESTIONE FINANZIARIA" Then ScriviStringa(gfx, Page, "EBT", fontBold, XBrushes.Black, 25, YStart - 25, 130, "D", False, False, 0, 1, False)
                    If Not DescriLivoPrec = "RICAVI" Then
                        'scostamento risultato fascia di spesa rispetto alla precedente
                        If Not Intestazione = 3 Then
                            ScriviStringa(gfx, Page, "SCOSTAMENTO", fontBold, XBrushes.Black, 25, YStart - 15, 130, "D", False, False, 0, 1, False)
                            ScriviStringa(gfx, Page, "% RICAVI", fontBold, XBrushes.Black, 25, YStart - 5, 130, "D", False, False, 0, 1, False)
                        End If
                        CorrH = 0
                        asp = 1
                        If Intestazione = 3 Then
                            asp = 5
                            NumTitRicavi = 5
                        End If
                        ' For each column the result box shows the running total of each
                        ' sub-column on the top line (YStart - 25), the variance on the middle
                        ' line and the share of revenues on the bottom line (YStart - 5).
                        For CorrV = asp To NumTitRicavi + 1
                            CorrH = CorrH + 1
                            If TotaleTipoRett(CorrH) >= 0 Then
                                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
                            End If
                            'costi ammonta scostemento
                            If TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1) >= 0 Then
                                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH) + TotaleTipoRett(CorrH + 1), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
                            End If
                            'Ammontare % scostemento
                            If Not TotaleTipoRett(CorrH) = 0 Then
                                Fatt1 = (TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1)) / TotaleTipoRett(CorrH)
                            Else
                                Fatt1 = 0
                            End If
                            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
                            '% sui ricavi forecast
                            If Not TotRicaviAnno(CorrH) = 0 Then
                                Fatt1 = TotaleTipoRett(CorrH) / TotRicaviAnno(CorrH)
                            Else
                                Fatt1 = 0
                            End If
                            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 5, CorrPrec, "D", False, False, 0, 1, False)
                            CorrH = CorrH + 1
                            If TotaleTipoRett(CorrH) >= 0 Then
                                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
                            End If
                            '% sui ricavi actual
                            If Not TotRicaviAnno(CorrH) = 0 Then
                                Fatt1 = TotaleTipoRett(CorrH) / TotRicaviAnno(CorrH)
                            Else
                                Fatt1 = 0
                            End If
                            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 5, CorrPrec, "D", False, False, 0, 1, False)
                        Next
                    End If
                End If
                ' After the previous group is closed, the new group's title is written 10 points
                ' lower, before its first detail row.
                YStart = YStart + 10
                If Not Intestazione = 3 Then
                    ScriviStringa(gfx, Page, (rs.Fields("DescriLivo").Value), fontStd, XBrushes.DarkBlue, 25, YStart, 60, "S", False, False, 0, 1, False)
                End If
            End If
            YStart = YStart + 8
            ScriviStringa(gfx, Page, (rs.Fields("Descri").Value), fontStd, XBrushes.Black, 35, YStart, 110, "S", False, False, 0, 1, False)
            ' Value fields start at index 6, so CorrH starts at 5 and is raised before each read;
            ' asp = 5 maps field index to accumulator index, field 6 → TotRicavi(1) and field 21 →
            ' TotRicavi(16).
            CorrH = 5
            asp = 5
            For CorrV = 1 To NumTitRicavi
                CorrH = CorrH + 1
                If rs.Fields(CorrH).Value >= 0 Then
                    ScriviStringa(gfx, Page, Format(rs.Fields(CorrH).Value, "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, Page, Format(-rs.Fields(CorrH).Value, "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
                End If
                'imposto incremento totale per stampa finale
                TotRicavi(CorrH - asp) = TotRicavi(CorrH - asp) + rs.Fields(CorrH).Value
                CorrH = CorrH + 1
                If rs.Fields(CorrH).Value >= 0 Then
                    ScriviStringa(gfx, Page, Format(rs.Fields(CorrH).Value, "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, Page, Format(-rs.Fields(CorrH).Value, "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
                End If
                'imposto incremento totale per stampa finale
                TotRicavi(CorrH - asp) = TotRicavi(CorrH - asp) + rs.Fields(CorrH).Value
            Next
            'totale anno progressivo
            Anno1 = 0
            Anno2 = 0
            ' The row total sums every even-indexed field from 6 into Anno1 and every odd-indexed
            ' one into Anno2, e.g. with 22 fields Anno1 = fields 6 + 8 + … + 20. Each step reads
            ' CorrH + 1, so the field count must be even.
            For CorrH = 6 To rs.Fields.Count - 1 Step 2
                Anno1 = Anno1 + rs.Fields(CorrH).Value
                Anno2 = Anno2 + rs.Fields(CorrH + 1).Value
            Next
            ' Column 9 (x = 1050) holds the row total, under the TOTALE heading when that heading
            ' also falls in the ninth column.
            CorrV = 9
            If Anno1 >= 0 Then
                ScriviStringa(gfx, Page, Format(Anno1, "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, Page, Format(-Anno1, "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
            End If
            TotRicavi(17) = TotRicavi(17) + Anno1
            CorrH = CorrH + 1
            If Anno2 >= 0 Then
                ScriviStringa(gfx, Page, Format(Anno2, "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, Page, Format(-Anno2, "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
            End If
            'imposto incremento totale per stampa finale
            TotRicavi(18) = TotRicavi(18) + Anno2
            'fine totale anno progressivo
            DescriLivoPrec = rs.Fields("DescriLivo").Value
            AggiungiTitolo = False
            rs.MoveNext()
        Loop
        ' The last group is closed here; unlike the in-loop close, only its row-total column
        ' (accumulators 17 and 18) is printed, under the group's name.
        YStart = YStart + 12
        'inserimento totale rettifiche
        For CorrV = 1 To NumTitRicavi + 1
            gfx.DrawLine(xRectBlue, 170 + ((CorrV - 1) * 110), YStart - 3 - 5, 170 + ((CorrV - 1) * 110) + 100, YStart - 3 - 5)
        Next
        CorrH = 0
        ScriviStringa(gfx, Page, DescriLivoPrec, fontBold, XBrushes.Black, 25, YStart, 130, "D", False, False, 0, 1, False)
        CorrV = 9
        If TotRicavi(17) >= 0 Then
            ScriviStringa(gfx, Page, Format(TotRicavi(17), "#,##0"), fontBold, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfx, Page, Format(-TotRicavi(17), "(#,##0)"), fontBold, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart, CorrPrec, "D", False, False, 0, 1, False)
        End If
        TotaleTipoRett(17) = TotaleTipoRett(17) + TotRicavi(17)
        TotRicavi(17) = 0
        If TotRicavi(18) >= 0 Then
            ScriviStringa(gfx, Page, Format(TotRicavi(18), "#,##0"), fontBold, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfx, Page, Format(-TotRicavi(18), "(#,##0)"), fontBold, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart, CorrPrec, "D", False, False, 0, 1, False)
        End If
        TotaleTipoRett(18) = TotaleTipoRett(18) + TotRicavi(18)
        TotRicavi(18) = 0
        ' The last group's per-column subtotals are folded into the running totals without being
        ' printed, covering indices 1..16 (NumTitRicavi * 2).
        For CorrH = 1 To NumTitRicavi * 2
            TotaleTipoRett(CorrH) = TotaleTipoRett(CorrH) + TotRicavi(CorrH)
            TotRicavi(CorrH) = 0
        Next
        'fine totale
        Dim CorrH1 As Integer
        '*************************************************************************************************************************************************************
        'Disegno del riquadro con totali e scostamento tra 2 anni
        '*************************************************************************************************************************************************************
        CorrH1 = NumTitRicavi + 1
        ' One yellow result box per column, nine in all including the row-total column, 5 points
        ' below the final subtotal line.
        For CorrV = 1 To CorrH1
            gfx.DrawRectangle(xRectBlue, XBrushes.LightYellow, 170 + ((CorrV - 1) * 110), YStart + 5, 100, 35)
        Next
        YStart = YStart + 40
        '*************************************************************************************************************************************************************
        'Disegno del riquadro con con scostamento 
        '*************************************************************************************************************************************************************
        ScriviStringa(gfx, Page, "NET INCOME", fontBold, XBrushes.Black, 25, YStart - 25, 130, "D", False, False, 0, 1, False)
        'scostamento risultato fascia di spesa rispetto alla precedente
        ScriviStringa(gfx, Page, "SCOSTAMENTO", fontBold, XBrushes.Black, 25, YStart - 15, 130, "D", False, False, 0, 1, False)
        ScriviStringa(gfx, Page, "% RICAVI", fontBold, XBrushes.Black, 25, YStart - 5, 130, "D", False, False, 0, 1, False)
        If Not DescriLivoPrec = "RICAVI" Then
        End If
        CorrH = 0
        asp = 1
        ' asp = 1 restarts at the first column, so all nine columns get the net result, variance
        ' and share-of-revenue lines.
        For CorrV = asp To NumTitRicavi + 1
            CorrH = CorrH + 1
            If TotaleTipoRett(CorrH) >= 0 Then
                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
            End If
            'costi ammonta scostemento
            If TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1) >= 0 Then
                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH) + TotaleTipoRett(CorrH + 1), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110), YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
            End If
            'Ammontare % scostemento
            If Not TotaleTipoRett(CorrH) = 0 Then
                Fatt1 = (TotaleTipoRett(CorrH) - TotaleTipoRett(CorrH + 1)) / TotaleTipoRett(CorrH)
            Else
                Fatt1 = 0
            End If
            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 15, CorrPrec, "D", False, False, 0, 1, False)
            '% sui ricavi forecast
            If Not TotRicaviAnno(CorrH) = 0 Then
                Fatt1 = TotaleTipoRett(CorrH) / TotRicaviAnno(CorrH)
            Else
                Fatt1 = 0
            End If
            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110), YStart - 5, CorrPrec, "D", False, False, 0, 1, False)
            CorrH = CorrH + 1
            If TotaleTipoRett(CorrH) >= 0 Then
                ScriviStringa(gfx, Page, Format(TotaleTipoRett(CorrH), "#,##0"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, Page, Format(-TotaleTipoRett(CorrH), "(#,##0)"), fontStd, XBrushes.Red, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 25, CorrPrec, "D", False, False, 0, 1, False)
            End If
            '% sui ricavi actual
            If Not TotRicaviAnno(CorrH) = 0 Then
                Fatt1 = TotaleTipoRett(CorrH) / TotRicaviAnno(CorrH)
            Else
                Fatt1 = 0
            End If
            ScriviStringa(gfx, Page, Format(Fatt1, "#,##0%"), fontStd, XBrushes.Black, 170 + ((CorrV - 1) * 110) + CorrPrec, YStart - 5, CorrPrec, "D", False, False, 0, 1, False)
        Next
        'FINE STAMPA TOTALE
        For CorrV = 1 To 20
            TotRicavi(CorrV) = 0
            TotRicaviAnno(CorrV) = 0
            TotaleTipoRett(CorrV) = 0
        Next
        ' The footer goes 15 points below the last result box; the date is drawn at x = Val1, 1040
        ' after a normal header.
        ScriviStringa(gfx, Page, "Ufficio controllo gestione", fontStd, XBrushes.Black, 172, YStart + 15, 150, "S", False, False, 0, 1, False)
        ScriviStringa(gfx, Page, Format(Now, "dd/MM/yyyy"), fontStd, XBrushes.Black, Val1, YStart + 15, 110, "D", False, False, 0, 1, False)
        ' There is no exception handling, so an error before this point ends the method with the
        ' recordset still open and the wait cursor still shown.
        rs.Close()
        ' The finished document is handed to CreaPDF; the cursor is restored only after that call
        ' returns.
        CreaPDF(document)
        Cursor.Current = Cursors.Default
    End Sub


#End Region

End Module
