' Renders a supplier open-items report to a PDF with PdfSharp, reading rows through the query text
' and connection held in ModVariabili and taking filter values from Frm_SituazionePartite.
' ListaPartiteFornitori walks the recordset and groups consecutive rows by supplier code, printing
' a subtotal per supplier and a grand total at the end, then hands the finished document to
' CreaPDF. Each cell is drawn through ScriviStringa, which right-aligns, centres or frames text.
' Supplier names go through StampaMultilinea, which word-wraps them and returns the baseline of
' the last line, so the rest of the row can be drawn level with it. The whole report is built
' twice so that each header can show the total page count.
Partial Module Mod_Stampa

    ''' <summary>
    ''' Builds the report in two passes. The first runs with TotalePagine at 0 only to count pages
    ''' in Contapagine, then jumps back to GeneraDocumento and builds a new document whose headers
    ''' read "Pagina n di total"; only that second document reaches CreaPDF. Rows must arrive sorted
    ''' by CustSupp, because a subtotal is printed whenever the code differs from the previous row.
    ''' </summary>
    Public Sub ListaPartiteFornitori()

        Dim Rs As New ADODB.Recordset
        Dim RsAz As New ADODB.Recordset

        Dim PrimaVolta As Boolean = True
        Dim Contapagine As Integer
        Dim Fornitore As String = ""
        Dim PrimoGiroSpazio As Boolean = True

        ' Indexes 0 and 1 hold the running paid and unpaid amounts for the current supplier; 2 and
        ' 3 accumulate the grand totals for the whole report.
        Dim Totale(3) As Double
        Dim TotalePagine As Integer = 0

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim MyFont As New PdfSharp.Drawing.XFont("Calibri", 9, PdfSharp.Drawing.XFontStyle.Regular)

        Dim Col(100) As Double
        ' Left edges, in points, of the printed columns; Col(5) and Col(6) are the 60-point-wide
        ' right-aligned amount columns.
        Col(0) = 30 : Col(1) = 210 : Col(2) = 260 : Col(3) = 310 : Col(4) = 370 : Col(5) = 430 : Col(6) = 500

        Dim rigaY As Double
        Dim pdfdoc As PdfSharp.Pdf.PdfDocument

' Target of the second pass; the resets below are needed because the same variables are reused for
' the rebuilt document.
GeneraDocumento:
        pdfdoc = New PdfSharp.Pdf.PdfDocument
        pdfdoc.Info.Title = "Lista Partite Fornitori"
        Dim pagina As PdfSharp.Pdf.PdfPage = pdfdoc.AddPage()
        pagina.Orientation = PdfSharp.PageOrientation.Portrait
        pagina.Size = PdfSharp.PageSize.A4
        Dim gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pagina)
        Dim pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black)

        rigaY = 20
        Contapagine = 0
        PrimaVolta = True
        Fornitore = ""
        PrimoGiroSpazio = True

        ' Reopened on each pass; Rs was closed at the end of the previous pass, so the second pass
        ' reads the query again from the first row.
        Rs.Open(ModVariabili.QryElenco, ModVariabili.Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF

            rigaY = rigaY + 10

            ' A change of supplier closes the previous group: its subtotal is printed and the
            ' group accumulators are cleared. PrimoGiroSpazio suppresses this on the first row,
            ' where Fornitore is still empty.
            If Rs.Fields("CustSupp").Value <> Fornitore And PrimoGiroSpazio = False Then
                rigaY = rigaY + 5
                ScriviStringa(gfx, pagina, Format(Totale(0), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(5), rigaY, 60, "D", True, False, 0, 1, False)
                ScriviStringa(gfx, pagina, Format(Totale(1), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(6), rigaY, 60, "D", True, False, 0, 1, False)
                Totale(0) = 0
                Totale(1) = 0
                rigaY = rigaY + 10
            End If

            ' Starts a new page when fewer than 100 points remain below the current line; the
            ' subtotal above is drawn before this check, so it stays on the page of its own group.
            If rigaY + 100 > pagina.Height Then
                rigaY = 30
                pagina = pdfdoc.AddPage()
                pagina.Orientation = PdfSharp.PageOrientation.Portrait
                pagina.Size = PdfSharp.PageSize.A4
                gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(pagina)
                PrimaVolta = True
            End If

            ' Runs at the top of every page to print the company name, title, page counter and
            ' column headings.
            If PrimaVolta Then

                ' The company code is the first two characters of the combo box text, with quotes
                ' doubled; a text shorter than two characters makes Substring throw before the
                ' query runs.
                RsAz.Open("Select * From AA_Aziende where Codice = '" & Frm_SituazionePartite.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", ModVariabili.Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                ScriviStringa(gfx, pagina, RsAz.Fields("RagSociale").Value, MyFont, PdfSharp.Drawing.XBrushes.Black, Col(0), rigaY, 200, "C", True, True, 0, 1, False)

                RsAz.Close()

                PrimaVolta = False
                rigaY = rigaY + 40
                Contapagine = Contapagine + 1


                gfx.DrawString("Lista partite fornitori (IVA inclusa) dal " & Format(Frm_SituazionePartite.DateTimePicker1.Value, "dd/MM/yyyy") & " al " & Format(Frm_SituazionePartite.DateTimePicker2.Value, "dd/MM/yyyy"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(0), rigaY)
                ' On the first pass TotalePagine is still 0, so this reads "di 0", but that
                ' document is discarded.
                gfx.DrawString("Pagina " & Contapagine & " di " & TotalePagine, MyFont, PdfSharp.Drawing.XBrushes.Black, 500, rigaY)
                rigaY = rigaY + 15

                gfx.DrawString("Fornitore", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(0), rigaY)
                gfx.DrawString("Codice", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(1), rigaY)
                gfx.DrawString("Commessa", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(2), rigaY)
                gfx.DrawString("N.Doc.", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(3), rigaY)
                gfx.DrawString("Data doc.", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(4), rigaY)
                ScriviStringa(gfx, pagina, "Pagato", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(5), rigaY, 60, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, pagina, "Da pagare", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(6), rigaY, 60, "D", False, False, 0, 1, False)

                ' Frames the heading row; DrawString places text on its baseline, so the box
                ' starts 10 points above rigaY to enclose the labels.
                gfx.DrawRectangle(pen, 27, rigaY - 10, 540, 13)
                rigaY = rigaY + 13
            End If
            ' Name and code are printed only on a group's first row, so a group continued onto a
            ' new page does not repeat them.
            If Rs.Fields("CustSupp").Value <> Fornitore Then
                rigaY = rigaY + 5
                ' The wrapped name may take several lines; rigaY becomes the baseline of its last
                ' line, and the code and the row's remaining cells are drawn on that baseline.
                rigaY = StampaMultilinea(gfx, pagina, Rs.Fields("CompanyName").Value, MyFont, Col(0), rigaY, 180, False, False)
                gfx.DrawString(Rs.Fields("CustSupp").Value, MyFont, PdfSharp.Drawing.XBrushes.Black, Col(1), rigaY)
            End If
            gfx.DrawString(Rs.Fields("Commessa").Value, MyFont, PdfSharp.Drawing.XBrushes.Black, Col(2), rigaY)
            ' When no protocol number is set, the document number is shown instead, prefixed with
            ' "***".
            If Rs.Fields("Protocollo").Value <> "" Then
                ScriviStringa(gfx, pagina, Rs.Fields("Protocollo").Value, MyFont, PdfSharp.Drawing.XBrushes.Black, Col(3), rigaY, 500, "S", False, False, 0, 1, False)
            Else
                ScriviStringa(gfx, pagina, "***" & Rs.Fields("DocNo").Value, MyFont, PdfSharp.Drawing.XBrushes.Black, Col(3), rigaY, 500, "S", False, False, 0, 1, False)
            End If
            ScriviStringa(gfx, pagina, Format(Rs.Fields("DocumentDate").Value, "dd/MM/yyyy"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(4), rigaY, 500, "S", False, False, 0, 1, False)
            ScriviStringa(gfx, pagina, Format(Rs.Fields("PAGATO").Value, "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(5), rigaY, 60, "D", False, False, 0, 1, False)
            ScriviStringa(gfx, pagina, Format(Rs.Fields("DAPAGARE").Value, "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(6), rigaY, 60, "D", False, False, 0, 1, False)

            Fornitore = Rs.Fields("CustSupp").Value
            Totale(0) += Rs.Fields("PAGATO").Value
            Totale(1) += Rs.Fields("DAPAGARE").Value
            Totale(2) += Rs.Fields("PAGATO").Value
            Totale(3) += Rs.Fields("DAPAGARE").Value

            PrimoGiroSpazio = False
            Rs.MoveNext()
        Loop


        Rs.Close()

        ' After the loop the last supplier's subtotal is still pending, since no further change of
        ' code triggered it.
        rigaY = rigaY + 15

        ScriviStringa(gfx, pagina, Format(Totale(0), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(5), rigaY, 60, "D", True, False, 0, 1, False)
        ScriviStringa(gfx, pagina, Format(Totale(1), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(6), rigaY, 60, "D", True, False, 0, 1, False)
        Totale(0) = 0
        Totale(1) = 0

        rigaY = rigaY + 25

        ScriviStringa(gfx, pagina, "T O T A L E   G E N E R A L E", MyFont, PdfSharp.Drawing.XBrushes.Black, Col(0), rigaY, 200, "S", False, False, 0, 1, False)

        ScriviStringa(gfx, pagina, Format(Totale(2), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(5), rigaY, 60, "D", True, False, 0, 1, False)
        ScriviStringa(gfx, pagina, Format(Totale(3), "#,##0.00"), MyFont, PdfSharp.Drawing.XBrushes.Black, Col(6), rigaY, 60, "D", True, False, 0, 1, False)

        ' Zeroing these and the group totals is required before the second pass; otherwise every
        ' total would be doubled.
        Totale(2) = 0
        Totale(3) = 0

        ' With no rows Contapagine stays 0, so no second pass runs and the single page holds only
        ' zero totals, without a header.
        If TotalePagine = 0 And Contapagine > 0 Then
            TotalePagine = Contapagine
            GoTo GeneraDocumento
        End If


        CreaPDF(pdfdoc)

        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Draws one text cell on baseline Y inside a box L points wide. Allineamento "D" right-aligns
    ''' and "C" centres; any other value, such as "S", starts the text at X. An empty Testo draws
    ''' nothing, not even the frame.
    ''' </summary>
    Public Sub ScriviStringa(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal Pagina As PdfSharp.Pdf.PdfPage, ByVal Testo As String, ByVal Carattere As PdfSharp.Drawing.XFont, ByVal XdefaultBrush As PdfSharp.Drawing.XBrush, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Allineamento As String, Optional ByVal StampaCornice As Boolean = False, Optional ByVal ombreggiato As Boolean = False, Optional ByVal Colore As Integer = 0, Optional ByVal SpessorePenna As Double = 1, Optional ByVal Tratteggio As Boolean = False)

        Dim sizee As PdfSharp.Drawing.XSize

        If Testo = "" Then Exit Sub

        Dim pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, SpessorePenna)
        If Tratteggio = True Then
            pen.DashStyle = PdfSharp.Drawing.XDashStyle.Dot
        End If

        ' Yold equals Y here, so the cell height below is always one text height plus 2 points.
        Dim Yold As Double = Y

        ' The frame spans from one text height above the baseline to 2 points below it. Colore 1,
        ' 2 or 3 first fills a rectangle shifted 2 points lower with light yellow, pale grey-blue
        ' or light green; any other value leaves the frame unfilled.
        If StampaCornice Then
            Dim altezzacella As Double
            sizee = gfx.MeasureString("X", Carattere)
            altezzacella = Y - Yold + sizee.Height + 2

            If Colore = 1 Then
                gfx.DrawRectangle(pen, PdfSharp.Drawing.XBrushes.LightYellow, X - 2, Yold - sizee.Height + 2, L + 2, altezzacella)
            ElseIf Colore = 2 Then
                Dim Light As New SolidBrush(Color.FromArgb(240, 240, 245))
                gfx.DrawRectangle(pen, Light, X - 2, Yold - sizee.Height + 2, L + 2, altezzacella)
            ElseIf Colore = 3 Then
                Dim Light As New SolidBrush(Color.LightGreen)
                gfx.DrawRectangle(pen, Light, X - 2, Yold - sizee.Height + 2, L + 2, altezzacella)
            End If

            gfx.DrawRectangle(pen, X - 2, Yold - sizee.Height, L + 2, altezzacella)

            If ombreggiato Then
                gfx.DrawLine(pen, X, Y + 3, X + L + 1, Y + 3)
                gfx.DrawLine(pen, X + L + 1, Yold - sizee.Height + 2, X + L + 1, Y + 3)
            End If
        End If

        sizee = gfx.MeasureString(Testo, Carattere)
        ' Example: with L = 60 and text 30 points wide, right alignment starts the text at X + 27,
        ' leaving 3 points before the right edge, and centring starts it at X + 13.
        If Allineamento = "D" Then X = X + L - sizee.Width - 3
        If Allineamento = "C" Then X = X + (L / 2) - (sizee.Width / 2) - 2

        gfx.DrawString(Testo, Carattere, XdefaultBrush, X, Y)


    End Sub


    ''' <summary>
    ''' Draws Testo within width L starting on baseline Y, and returns the baseline of the last line
    ''' drawn so callers can continue the row on it.
    ''' </summary>
    Public Function StampaMultilinea(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal Pagina As PdfSharp.Pdf.PdfPage, ByVal Testo As String, ByVal Carattere As PdfSharp.Drawing.XFont, ByVal X As Double, ByVal Y As Double, ByVal L As Double, Optional ByVal StampaCornice As Boolean = False, Optional ByVal ombreggiato As Boolean = False) As Double

        Dim Yold As Double
        Dim PrimaRiga As Boolean = True

        Dim y1 As Integer
        Dim sizee As PdfSharp.Drawing.XSize

        Dim pen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black)

        ' An empty text becomes one space, which is drawn as a single line, so Y comes back
        ' unchanged.
        If Testo = "" Then Testo = " "

        ' Lines are split on line feed only; empty pieces are skipped and add no vertical space.
        Dim Righe As Object = Testo.Split(Chr(10))
        Yold = Y
        For y1 = 0 To UBound(Righe)
            Testo = Righe(y1)
            If Testo.Length <> 0 Then
                sizee = gfx.MeasureString(Testo, Carattere)
                If sizee.Width < L Then

                    ' Y advances by one text height before each drawn line except the first, so
                    ' the first line sits on the caller's baseline.
                    If PrimaRiga = False Then
                        Y = Y + sizee.Height
                    End If
                    PrimaRiga = False
                    gfx.DrawString(Testo, Carattere, PdfSharp.Drawing.XBrushes.Black, X, Y)

                Else
                    Dim a1 As Integer
                    ' A line wider than L is wrapped at spaces. Example: if "w1 w2 " fits but
                    ' adding "w3" does not, "w1 w2 " is drawn at Y, Y grows by one text height,
                    ' and "w3 " is drawn at the new Y after the loop.
                    Dim Parole As Object = Testo.Split(Chr(32))
                    Dim RigaCorrente As String = ""
                    For a1 = 0 To UBound(Parole)
                        sizee = gfx.MeasureString(RigaCorrente & Parole(a1), Carattere)

                        If sizee.Width < L Then

                            RigaCorrente = RigaCorrente & Parole(a1) & " "

                        Else
                            If RigaCorrente <> Nothing Then
                                gfx.DrawString(RigaCorrente, Carattere, PdfSharp.Drawing.XBrushes.Black, X, Y)
                                Y = Y + sizee.Height
                                RigaCorrente = Parole(a1) & " "
                            End If
                        End If

                    Next a1
                    ' Draws the remainder of a wrapped line; each kept word carries a trailing
                    ' space.
                    If RigaCorrente <> "" Then
                        If PrimaRiga = False Then
                            Y = Y + sizee.Height
                        End If
                        PrimaRiga = False
                        gfx.DrawString(RigaCorrente, Carattere, PdfSharp.Drawing.XBrushes.Black, X, Y)
                    End If
                End If
            End If
        Next y1

        ' The optional frame covers every drawn line: its height is the distance from the first to
        ' the last baseline plus one text height and 2 points.
        If StampaCornice Then
            Dim altezzacella As Double
            sizee = gfx.MeasureString("X", Carattere)
            altezzacella = Y - Yold + sizee.Height + 2

            gfx.DrawRectangle(pen, X - 2, Yold - sizee.Height + 2, L + 2, altezzacella)

            If ombreggiato Then
                gfx.DrawLine(pen, X, Y + 5, X + L + 1, Y + 5)
                gfx.DrawLine(pen, X + L + 1, Yold - sizee.Height + 4, X + L + 1, Y + 5)
            End If
        End If

        Return Y

    End Function


End Module
