' Builds a PDF report that compares two CEE-classified balance columns read from the query in
' ModVariabili.QryElenco, then hands the document to CreaPDF. StampaConfrontoBilanciCEE walks the
' recordset once. For each row it prints the code, the description, both amounts and their
' difference. It adds a subtotal whenever Riclassifica changes and a group total whenever
' DescriLiv changes. Header texts come from Frm_ReportsBCo and from InputBox prompts kept in
' ModVariabili, so the first page asks the user and later pages reuse the answers.
Imports MstGrid.MstGrid
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa

    ''' <summary>
    ''' Totals are detected by comparing each row with the previous one, so the query must return
    ''' rows with the same Riclassifica, and the same DescriLiv, next to each other; otherwise a
    ''' code is split into several subtotals.
    ''' </summary>
    Sub StampaConfrontoBilanciCEE()

        Dim RsStampa As New ADODB.Recordset
        Dim RsAzienda As New ADODB.Recordset

        ' True whenever the page header still has to be drawn; it is set again on every new page.
        Dim iPrimaVolta As Boolean = True
        Dim LineaBiancaGrigia As Integer
        Dim Selezione As String
        Dim DescriLiv As String = ""

        ' True until the first row is processed. It keeps an empty recordset from running the loop
        ' at all, and it stops a total from being printed before any row exists.
        Dim DestroinConto As Boolean = True
        ' Running totals of the current Riclassifica for the first and second amount column. Only
        ' slots 0 and 1 are touched, because the column index is reset to 0 on every pass.
        Dim TotVoce(40) As Double

        ' DoEvents lets the wait cursor appear before the query and drawing block the UI thread.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim FontTesto As New XFont("Calibri", 8, XFontStyle.Regular)
        Dim FontTestoBold As New XFont("Calibri", 8, XFontStyle.Bold)
        Dim FontTitolo As New XFont("Calibri", 12, XFontStyle.Bold)
        Dim FontDescrizioneVoci As New XFont("Calibri", 10)
        Dim YRecord As Double

        ' ************************************************************************
        ' Creazione documento PDF:
        ' ************************************************************************

        Dim Documento As New PdfDocument
        Documento.Info.Title = "Forecast YTD"
        Dim PAGINA As PdfPage = Documento.AddPage()
        PAGINA.Orientation = PageOrientation.Portrait
        PAGINA.Size = PageSize.A4
        Dim gfx As XGraphics = XGraphics.FromPdfPage(PAGINA)

        Dim Pen As New XPen(XColors.Black)
        Dim PenColore As New XPen(XColors.Blue)
        Dim brush As New SolidBrush(Color.FromArgb(240, 240, 245))
        ' Running totals of the current DescriLiv group, fed from TotVoce each time an item total
        ' is printed.
        Dim TotGruppo(40) As Double
        Dim InizioY As Integer = 10
        Dim OrientamentoPagina As Integer = 1
        LineaBiancaGrigia = 0

        Dim PenNere As XPen
        PenNere = New XPen(XColors.Black, 0.2)

        ' Clearing the titles makes the header prompts appear again on each run. Within a run,
        ' only the first page asks, unless the user leaves a prompt empty.
        ModVariabili.Titolo1 = ""
        ModVariabili.Titolo2 = ""
        ModVariabili.TitoloStampa = ""

        RsStampa.Open(ModVariabili.QryElenco, ModVariabili.Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly) 'Stampa dettaglio

        ' ******************************************************************************************
        ' Stampa la testata all'inizio di ogni pagina.
        ' In fondo all'ultima pagina stampa ufficio controllo gestione con orario:
        ' ******************************************************************************************

        YRecord = 10
        iPrimaVolta = True
        Selezione = ""
        DestroinConto = True

        Dim IndiceColonnaDati As Integer
        Dim AltezzaMassima As Long = 1148
        Dim ColonneX(4) As Integer
        ColonneX(0) = 50
        ColonneX(1) = 80
        ColonneX(2) = 345
        ColonneX(3) = 415
        ColonneX(4) = 485

        ' After the last row, EOF is true but DestroinConto is False, so the loop makes one extra
        ' pass that prints the final item and group totals and then exits from inside.
        Do Until DestroinConto And RsStampa.EOF
            ' Starts a new page when under 130 points remain, enough for an item total, a group
            ' total, a new heading and a row in one pass. Added pages are landscape while the
            ' first is portrait, and each reprints the header.
            If (YRecord + 130) > CDbl(PAGINA.Height) Then
                ' This value is short-lived: the header branch below always runs after a page
                ' break and resets it to 50.
                YRecord = 30
                PAGINA = Documento.AddPage()
                PAGINA.Orientation = PageOrientation.Landscape
                PAGINA.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(PAGINA)
                iPrimaVolta = True
            End If
            Dim CodCEE, DescCEE3 As String
            If iPrimaVolta Then
                YRecord = 50
                Dim LarghezzaPagina As Integer = CInt(PAGINA.Width)
                Dim Fonttitolo0 As New XFont("Calibri", 12, XFontStyle.Bold)
                ' The company code is the first two characters of the combo text, with quotes
                ' doubled for the SQL literal. The recordset is reopened and closed for every page
                ' header.
                RsAzienda.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", ModVariabili.Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfx, PAGINA, RsAzienda.Fields("RagSociale").Value, Fonttitolo0, XBrushes.Black, 30, YRecord - 20, gfx.PageSize.Width - 60, "C", True, True, 0, 0.2, False)
                RsAzienda.Close()
                YRecord = YRecord - 10
                gfx.DrawLine(PenColore, 30, YRecord, gfx.PageSize.Width - 30, YRecord)
                YRecord = YRecord + 50
                ' InputBox returns an empty string on cancel, so an empty answer leaves the title
                ' blank and the prompt reappears on the next page.
                If ModVariabili.TitoloStampa = "" Then ModVariabili.TitoloStampa = InputBox("Titolo stampa (intestazione)", "Intestazione stampa", "CONFRONTO BILANCI CEE")
                Dim Misura As XSize = gfx.MeasureString(ModVariabili.TitoloStampa, Fonttitolo0)
                Dim larghezza As Double = Misura.Width + 20
                ScriviStringa(gfx, PAGINA, ModVariabili.TitoloStampa, Fonttitolo0, XBrushes.DarkBlue, (LarghezzaPagina / 2 - larghezza / 2), YRecord - 20, larghezza, "C", True, True, 1, 1.0, False)
                YRecord = YRecord - 10
                gfx.DrawLine(PenColore, 30, YRecord, gfx.PageSize.Width - 30, YRecord)
                iPrimaVolta = False
                YRecord = YRecord + 40
                Dim DataQuadratura As String = Frm_ReportsBCo.ComboData1.Text
                ' The text is read as dd/MM/yyyy and must be at least ten characters. A day-month
                ' other than 31/12 or 01/01 becomes "Forecast " plus the four year characters,
                ' 01/01 becomes "Budget " plus the year, and 31/12 keeps the full text as the
                ' default column title.
                If DataQuadratura.Substring(0, 5) <> "31/12" And DataQuadratura.Substring(0, 5) <> "01/01" Then
                    DataQuadratura = "Forecast " + DataQuadratura.Substring(6, 4)
                End If
                If DataQuadratura.Substring(0, 5) = "01/01" Then
                    DataQuadratura = "Budget " + DataQuadratura.Substring(6, 4)
                End If
                If ModVariabili.Titolo1 = "" Then
                    ModVariabili.Titolo1 = InputBox("Titolo colonna 1", "Intestazione colonne", DataQuadratura)
                End If
                ScriviStringa(gfx, PAGINA, ModVariabili.Titolo1, FontTesto, XBrushes.Black, ColonneX(2), YRecord - 20, 80, "D", False, False, 0, 1.0, False)
                ' The second column heading is derived by the same rules from ComboData2.
                DataQuadratura = Frm_ReportsBCo.ComboData2.Text
                If DataQuadratura.Substring(0, 5) <> "31/12" And DataQuadratura.Substring(0, 5) <> "01/01" Then
                    DataQuadratura = "Forecast " + DataQuadratura.Substring(6, 4)
                End If
                If DataQuadratura.Substring(0, 5) = "01/01" Then
                    DataQuadratura = "Budget " + DataQuadratura.Substring(6, 4)
                End If
                If ModVariabili.Titolo2 = "" Then
                    ModVariabili.Titolo2 = InputBox("Titolo colonna 2", "Intestazione colonne", DataQuadratura)
                End If
                ScriviStringa(gfx, PAGINA, ModVariabili.Titolo2, FontTesto, XBrushes.Black, ColonneX(3), YRecord - 20, 80, "D", False, False, 0, 1.0, False)
                ScriviStringa(gfx, PAGINA, "Delta", FontTesto, XBrushes.Black, ColonneX(4), YRecord - 20, 80, "D", False, False, 0, 1.0, False)
            End If
            ' The index stays 0, so the item and group totals always use slots 0 and 1.
            IndiceColonnaDati = 0
            ' On the extra pass after the last row, blank keys make CodCEE differ from Selezione,
            ' which forces the closing totals.
            If RsStampa.EOF Then
                CodCEE = ""
                DescCEE3 = ""
            Else
                CodCEE = RsStampa.Fields("Riclassifica").Value
                DescCEE3 = RsStampa.Fields("DescriLiv").Value
            End If
            If CodCEE <> Selezione Then
                ' This is skipped on the first row, where there is no previous item to total.
                If DestroinConto = False Then
                    YRecord = YRecord + 14
                    ScriviStringa(gfx, PAGINA, "Totale", FontTestoBold, XBrushes.Black, ColonneX(1), YRecord, ColonneX(2) - ColonneX(1), "D", False, False, 0, 1.0, False)
                    ' Negative amounts are printed as their absolute value inside parentheses in
                    ' red. For example, a total of -20 appears as (20).
                    If TotVoce(IndiceColonnaDati) >= 0 Then
                        ScriviStringa(gfx, PAGINA, Format(TotVoce(IndiceColonnaDati), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
                    Else
                        ScriviStringa(gfx, PAGINA, Format(-TotVoce(IndiceColonnaDati), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
                    End If
                    If TotVoce(IndiceColonnaDati + 1) >= 0 Then
                        ScriviStringa(gfx, PAGINA, Format(TotVoce(IndiceColonnaDati + 1), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
                    Else
                        ScriviStringa(gfx, PAGINA, Format(-TotVoce(IndiceColonnaDati + 1), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
                    End If
                    TotGruppo(IndiceColonnaDati) = TotGruppo(IndiceColonnaDati) + TotVoce(IndiceColonnaDati)
                    TotGruppo(IndiceColonnaDati + 1) = TotGruppo(IndiceColonnaDati + 1) + TotVoce(IndiceColonnaDati + 1)
                    ' The delta is column 1 minus column 2. Item rows of 100 and 50 against 80 and
                    ' 90 give totals of 150 and 170 and a red (20).
                    If TotVoce(IndiceColonnaDati) - TotVoce(IndiceColonnaDati + 1) >= 0 Then
                        ScriviStringa(gfx, PAGINA, Format(TotVoce(IndiceColonnaDati) - TotVoce(IndiceColonnaDati + 1), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
                    Else
                        ScriviStringa(gfx, PAGINA, Format(-(TotVoce(IndiceColonnaDati) - TotVoce(IndiceColonnaDati + 1)), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
                    End If
                    ' Reset the totals so the next Riclassifica starts from zero. Their values
                    ' have already been added to TotGruppo above.
                    TotVoce(IndiceColonnaDati) = 0
                    TotVoce(IndiceColonnaDati + 1) = 0
                    YRecord = YRecord + 20
                    ' A group total is printed only when DescriLiv changes. On the extra pass
                    ' DescCEE3 is blank, so the last group gets its total as well.
                    If DescriLiv <> DescCEE3 Then
                        YRecord = YRecord + 15
                        gfx.DrawLine(PenNere, 30, YRecord - 12, gfx.PageSize.Width - 30, YRecord - 12)
                        ScriviStringa(gfx, PAGINA, DescriLiv, FontDescrizioneVoci, XBrushes.Black, ColonneX(1), YRecord, ColonneX(2) - ColonneX(1), "D", False, False, 0, 1.0, False)
                        If TotGruppo(IndiceColonnaDati) >= 0 Then
                            ScriviStringa(gfx, PAGINA, Format(TotGruppo(IndiceColonnaDati), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
                        Else
                            ScriviStringa(gfx, PAGINA, Format(-TotGruppo(IndiceColonnaDati), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
                        End If
                        If TotGruppo(IndiceColonnaDati + 1) >= 0 Then
                            ScriviStringa(gfx, PAGINA, Format(TotGruppo(IndiceColonnaDati + 1), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
                        Else
                            ScriviStringa(gfx, PAGINA, Format(-TotGruppo(IndiceColonnaDati + 1), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
                        End If
                        If TotGruppo(IndiceColonnaDati) - TotGruppo(IndiceColonnaDati + 1) >= 0 Then
                            ScriviStringa(gfx, PAGINA, Format(TotGruppo(IndiceColonnaDati) - TotGruppo(IndiceColonnaDati + 1), "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
                        Else
                            ScriviStringa(gfx, PAGINA, Format(-(TotGruppo(IndiceColonnaDati) - TotGruppo(IndiceColonnaDati + 1)), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
                        End If
                        YRecord = YRecord + 15
                        gfx.DrawLine(PenNere, 30, YRecord - 12, gfx.PageSize.Width - 30, YRecord - 12)
                    Else
                        ' This undoes the 20-point gap added after the item total, so consecutive
                        ' items in one group sit closer together.
                        YRecord = YRecord - 20
                    End If
                    ' Exits once the closing totals of the last item and group are drawn, so the
                    ' row fields are never read at EOF.
                    If RsStampa.EOF Then Exit Do
                End If
                ' Adds space before the new Riclassifica heading, except on the very first row,
                ' which goes straight under the column titles.
                If DestroinConto = False Then YRecord = YRecord + 15
                ScriviStringa(gfx, PAGINA, CodCEE, FontDescrizioneVoci, XBrushes.Black, 60, YRecord, 200, "S", False, False, 0, 1.0, False)
            End If
            YRecord = YRecord + 15
            ScriviStringa(gfx, PAGINA, RsStampa.Fields("Cod").Value, FontTesto, XBrushes.Black, ColonneX(0), YRecord, ColonneX(1) - ColonneX(0), "S", False, False, 0, 1.0, False)
            ScriviStringa(gfx, PAGINA, RsStampa.Fields("Descri_1").Value, FontTesto, XBrushes.Black, ColonneX(1), YRecord, ColonneX(2) - ColonneX(1), "S", False, False, 0, 1.0, False)
            ' The row's two amounts and their difference use the same sign rule as the totals:
            ' black for zero or positive, red in parentheses for negative.
            If RsStampa.Fields("CEE1").Value >= 0 Then
                ScriviStringa(gfx, PAGINA, Format(RsStampa.Fields("CEE1").Value, "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
            Else
                ScriviStringa(gfx, PAGINA, Format(-RsStampa.Fields("CEE1").Value, "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(2), YRecord, 80, "D", False, False, 0, 1.0, False)
            End If
            If RsStampa.Fields("CEE2").Value >= 0 Then
                ScriviStringa(gfx, PAGINA, Format(RsStampa.Fields("CEE2").Value, "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
            Else
                ScriviStringa(gfx, PAGINA, Format(-RsStampa.Fields("CEE2").Value, "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(3), YRecord, 80, "D", False, False, 0, 1.0, False)
            End If
            ' Each row is added to the running item totals after it is printed. The next break
            ' writes these totals out.
            TotVoce(IndiceColonnaDati) += RsStampa.Fields("CEE1").Value
            TotVoce(IndiceColonnaDati + 1) += RsStampa.Fields("CEE2").Value
            If RsStampa.Fields("CEE1").Value - RsStampa.Fields("CEE2").Value >= 0 Then
                ScriviStringa(gfx, PAGINA, Format(RsStampa.Fields("CEE1").Value - RsStampa.Fields("CEE2").Value, "#,##0"), FontTestoBold, XBrushes.Black, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
            Else
                ScriviStringa(gfx, PAGINA, Format(-(RsStampa.Fields("CEE1").Value - RsStampa.Fields("CEE2").Value), "(#,##0)"), FontTestoBold, XBrushes.Red, ColonneX(4), YRecord, 80, "D", False, False, 0, 1.0, False)
            End If

            ' Remember this row's keys so the next pass can detect a change of Riclassifica or
            ' DescriLiv.
            Selezione = RsStampa.Fields("Riclassifica").Value
            DescriLiv = RsStampa.Fields("DescriLiv").Value

            DestroinConto = False
            ' After the last row this reaches EOF, but the loop condition still allows the closing
            ' pass.
            RsStampa.MoveNext()

        Loop

        ' The footer with the timestamp is drawn only once, on whichever page is current after the
        ' loop, which is the last page.
        ScriviStringa(gfx, PAGINA, "Ufficio controllo gestione", FontTesto, XBrushes.Black, 30, gfx.PageSize.Height - 20, 150, "S", False, False, 0, 1.0, False)
        ScriviStringa(gfx, PAGINA, Format(Now, "dd/MM/yyyy HH:mm:ss"), FontTesto, XBrushes.Black, gfx.PageSize.Width - 140, gfx.PageSize.Height - 20, 120, "D", False, False, 0, 1.0, False)
        RsStampa.Close()

        ' The finished document is passed to CreaPDF, and the wait cursor is cleared once that
        ' call returns.
        CreaPDF(Documento)
        Cursor.Current = Cursors.Default

    End Sub

End Module
