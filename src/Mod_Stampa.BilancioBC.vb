' Builds a cost-accounting trial balance as an A4 portrait PDF from the rows of the shared query
' in ModVariabili.QryElenco, read once, in order, through an ADODB recordset. Rows are grouped by
' Liv0, and each change of Liv0 closes the previous group with a bold total. A change of DescriLiv
' also prints the running total since the first row. Each page gets a header (company name from
' AA_Aziende, an optional title, column headings) and a footer (timestamp, page number), and pages
' break by comparing the vertical position RigaAna with the page height. Percentages divide by the
' running total captured when the RICAVI group closes.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa

    Public Sub StampaBilancioBC(Tipo As Integer)
        Dim Rs_Report As New ADODB.Recordset
        Dim Rs_Decimali As New ADODB.Recordset
        Dim PrimoGiro As Boolean = True
        Dim Pagina As Integer
        Dim Liv0 As String
        Dim PrecDescrizione As String = ""
        Dim PrecDescrizioneLivo1 As String = ""
        Dim Primo As Boolean = True
        ' Amount accumulators with 21 slots each, of which the row loop only fills index 2.
        ' DatiStampaMese holds the current Liv0 group and is cleared at each group change.
        ' DatiStampaMeseAP keeps the running total of every row so far until the end of the
        ' report. DatiStampaMeseBU receives the AP values at the end.
        Dim DatiStampaMese(20) As Double
        Dim DatiStampaMeseAP(20) As Double
        Dim DatiStampaMeseBU(20) As Double
        Dim MeseSel As Integer
        Dim Tot As Double
        Dim Ind As Integer = 0

        Dim TipoAnalisi As Integer = Tipo
        ' Tipo 5 is laid out like Tipo 3 for TipoAnalisi. The original Tipo still decides the
        ' title (6 or 7) and the extra footer text (7).
        If TipoAnalisi = 5 Then TipoAnalisi = 3
        Dim ImportoTot As Double
        Dim ImportoTotAP As Double
        Dim Titolo As String = ""
        Dim SottoTit As String = ""
        Dim CcRec As String
        ModVariabili.Titolo1 = ""
        ModVariabili.Titolo2 = ""
        ModVariabili.TitoloStampa = ""

        ' DoEvents lets the wait cursor appear before the long query and drawing start. The cursor
        ' is set back to the default only at the very end.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()


        Dim RigaAna As Double

        Dim Importo As Double

        Dim Descri As String = ""

        Dim FontNo As New XFont("Calibri", 7, XFontStyle.Regular)
        Dim FontNoB As New XFont("Calibri", 7, XFontStyle.Bold)
        Dim FontTitoli As New XFont("Calibri", 10, XFontStyle.Bold)
        Dim Ipp(100) As Double


        Dim RigaRic As Double

        Dim InizioImporto As Double
        Dim TotAna As Double

        Dim Inc As Double

        Ipp(0) = 120
        Ipp(1) = 180
        Ipp(2) = 380
        For X = 3 To 13
            Ipp(X) = Ipp(X - 1) + 40
        Next
        Ipp(14) = Ipp(13) + 50

        ' Ipp holds the x positions of the columns. After this block, Ipp(0..5) are 30, 70, 170,
        ' 230, 390 and 432, and each later slot up to Ipp(10) is 42 further. Amounts are drawn at
        ' Ipp(X + 3) with X = 2, so they land in the 432 column.
        Ipp(0) = 30
        Ipp(1) = Ipp(0) + 40
        Ipp(2) = Ipp(1) + 100
        Ipp(3) = Ipp(2) + 60
        Ipp(4) = Ipp(3) + 160
        For X = 5 To 10
            Ipp(X) = Ipp(X - 1) + 42
        Next

        Dim ImportoFinale As Integer
        Dim InizioAnalitico As Integer
        Select Case TipoAnalisi
            Case 1
                ImportoFinale = 420
                InizioAnalitico = 40
            Case 3
                ImportoFinale = 540
                InizioAnalitico = 120
            Case 13
                ImportoFinale = 820
                InizioAnalitico = 40
        End Select
        ' Whichever case ran above, from here on the rules end at x 570 and InizioAnalitico is
        ' 130. The underline drawn at Ipp(4) - 10 with width InizioAnalitico + 50 therefore spans
        ' 380 to 560.
        ImportoFinale = 570
        InizioAnalitico = 130

        'carico il dataset
        Dim document As New PdfDocument
        document.Info.Title = "Confronto bilanci"

        Dim page As PdfPage = document.AddPage()
        page.Orientation = PageOrientation.Portrait
        page.Size = PageSize.A4

        Dim gfxBis As XGraphics = XGraphics.FromPdfPage(page)

        Dim LineaNera As New XPen(XColors.Black)
        Dim LineaNeraSottile As New XPen(XColors.Blue, 0.2)
        Dim LineaBlu As New XPen(XColors.Blue)

        RigaAna = 20

        Pagina = 0
        PrimoGiro = True
        Liv0 = ""
        Primo = True

        ' Line breaks and tabs in the shared query text are turned into spaces before it is
        ' opened. The cleaned text is written back to ModVariabili.QryElenco, so later users see
        ' it too.
        ModVariabili.QryElenco = ModVariabili.QryElenco.Replace(vbCrLf, " ")
        ModVariabili.QryElenco = ModVariabili.QryElenco.Replace(vbTab, " ")


        Rs_Report.Open(ModVariabili.QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)


        Do Until Rs_Report.EOF

            ' RigaAna is the y position in points and grows downward. Every row, including the
            ' first, first moves it 12 points lower.
            RigaAna = RigaAna + 12

            ' A group is closed only when Liv0 differs from the previous row's value. Primo keeps
            ' the first row from closing an empty group, because Liv0 starts as "".
            If Rs_Report.Fields("Liv0").Value <> Liv0 And Not Primo Then
                ' The level totals take up to 40 points, so the page is broken first if they do
                ' not fit.
                If RigaAna + 80 > page.Height Then
                    ScriviStringa(gfxBis, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontNo, XBrushes.DarkBlue, 20, Val(page.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
                    ScriviStringa(gfxBis, page, "Pagina " & Pagina, FontNo, XBrushes.DarkBlue, Val(page.Width.ToString()) - 120, Val(page.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)
                    RigaAna = 30
                    page = document.AddPage()
                    page.Orientation = PageOrientation.Portrait
                    page.Size = PageSize.A4
                    gfxBis = XGraphics.FromPdfPage(page)
                    PrimoGiro = True
                End If
                'totale 
                RigaAna = RigaAna + 5

                gfxBis.DrawLine(LineaNeraSottile, 380, RigaAna - 10, ImportoFinale, RigaAna - 10)
                gfxBis.DrawLine(LineaNeraSottile, 380, RigaAna - 9, ImportoFinale, RigaAna - 9)

                ' PrecDescrizione is the DescriLivo of the previous row, so the label names the
                ' group being closed, not the one starting.
                gfxBis.DrawString("TOTALE " & PrecDescrizione, FontNoB, XBrushes.Black, Ipp(1), RigaAna)

                ' DatiStampaMeseAP(2) is the running total from the first row, so InizioImporto
                ' becomes the cumulative amount up to the end of the RICAVI group. It stays 0
                ' while no RICAVI group has been closed.
                If PrecDescrizione = "RICAVI" Then         'x la % sul calcolo costi industriale
                    TotAna = DatiStampaMeseAP(1)
                    InizioImporto = DatiStampaMeseAP(2)

                End If
                Tot = 0
                For X = 2 To 2
                    If DatiStampaMese(X) >= 0 Then
                        ScriviStringa(gfxBis, page, Format(DatiStampaMese(X), "#,##0"), FontNoB, XBrushes.Black, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfxBis, page, Format(-DatiStampaMese(X), "(#,##0)"), FontNoB, XBrushes.Red, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                    End If
                    Tot = Tot + DatiStampaMese(X)
                Next


                If PrecDescrizione = "COSTI VARIABILI" Then
                    RigaAna = RigaAna + 10
                    ' The sign is flipped so that a negative cost total against positive revenues
                    ' shows as a positive share. For example, revenues of 1,000 and variable costs
                    ' of -600 give -(-600) / 1,000 = 60.0%. With no revenue base, "//" is printed
                    ' instead of dividing by zero.
                    If InizioImporto <> 0 Then
                        ScriviStringa(gfxBis, page, Format(-DatiStampaMese(2) / InizioImporto, "#,##0.0%"), FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfxBis, page, "//", FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
                    End If
                End If

                ' Only the group accumulator is cleared here. DatiStampaMeseAP keeps growing,
                ' which is what the cumulative line below relies on.
                For X = 1 To 13
                    DatiStampaMese(X) = 0
                Next
                RigaAna = RigaAna + 10
                ' When the higher level DescriLiv also changes, the running total of all rows so
                ' far is printed under a rule, with its ratio to InizioImporto and no sign flip.
                ' Continuing the example, 1,000 - 600 = 400 gives 40.0%.
                If Rs_Report.Fields("DescriLiv").Value <> PrecDescrizioneLivo1 Then
                    'spazio prima del nuovo livello2
                    RigaAna = RigaAna + 5
                    ScriviStringa(gfxBis, page, "   ", FontNoB, XBrushes.Black, Ipp(4) - 10, RigaAna, InizioAnalitico + 50, "S", True, False, 0, 0.2, False) 'linea sotto conto
                    Tot = 0

                    For X = 2 To 2
                        If DatiStampaMeseAP(X) >= 0 Then
                            ScriviStringa(gfxBis, page, Format(DatiStampaMeseAP(X), "#,##0"), FontNoB, XBrushes.Black, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfxBis, page, Format(-DatiStampaMeseAP(X), "(#,##0)"), FontNoB, XBrushes.Red, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                        End If
                        Tot = Tot + DatiStampaMeseAP(X)
                    Next

                    RigaAna = RigaAna + 10
                    If InizioImporto <> 0 Then
                        ScriviStringa(gfxBis, page, Format(DatiStampaMeseAP(2) / InizioImporto, "#,##0.0%"), FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfxBis, page, "//", FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
                    End If

                End If

            End If
            ' This is the general page-break check for the row about to be printed. On an A4 page
            ' about 842 points high, it breaks once RigaAna passes roughly 802.
            If RigaAna + 40 > page.Height And Not Primo Then

                ScriviStringa(gfxBis, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontNo, XBrushes.DarkBlue, 20, Val(page.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
                ScriviStringa(gfxBis, page, "Pagina " & Pagina, FontNo, XBrushes.DarkBlue, Val(page.Width.ToString()) - 120, Val(page.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)

                RigaAna = 30
                page = document.AddPage()
                page.Orientation = PageOrientation.Portrait
                page.Size = PageSize.A4

                gfxBis = XGraphics.FromPdfPage(page)
                PrimoGiro = True
            End If


            ' PrimoGiro is true for the first page and after every break, so the header block
            ' below is drawn once per page.
            If PrimoGiro Then
                ' The company code is the first two characters of ComboBox1 with quotes doubled.
                ' The text must be at least two characters long, or Substring throws. The
                ' recordset is opened and closed for each page header.
                Rs_Decimali.Open("Select * From AA_Aziende where Codice = '" & WindowsApplication1.Frm_ReportsBC.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfxBis, page, Rs_Decimali.Fields("RagSociale").Value, FontNo, XBrushes.Black, Ipp(0), RigaAna, 150, "C", True, True, 0, 1, False)

                Rs_Decimali.Close()
                RigaAna = RigaAna + 40
                If Tipo = 6 Or Tipo = 7 Then
                    ModVariabili.TitoloStampa = "Bilancio verifica contabilità industriale "
                    If WindowsApplication1.Frm_ReportsBC.ComboBox2.Text = "" Then
                    Else
                        ModVariabili.TitoloStampa = ModVariabili.TitoloStampa & "  -  Centro di costo " & WindowsApplication1.Frm_ReportsBC.ComboBox2.Text
                    End If

                    Dim SizeTit As XSize
                    SizeTit = gfxBis.MeasureString(ModVariabili.TitoloStampa, FontTitoli)
                    Dim WidthTit As Double
                    Dim Ipp1 As Double
                    ' The title is centred on the page and then shifted 50 points right. For
                    ' example, a title measuring 200 points on a 595-point page gets WidthTit 220
                    ' and starts at 297.5 - 110 + 50 = 237.5.
                    WidthTit = (SizeTit.Width + 20)
                    Ipp1 = page.Width

                    ScriviStringa(gfxBis, page, ModVariabili.TitoloStampa, FontTitoli, XBrushes.DarkBlue, (Ipp1 / 2) - (WidthTit / 2) + 50, RigaAna, WidthTit, "C", True, True, 1, 1, False)
                End If
                PrimoGiro = False

                RigaAna = RigaAna + 40

                ' The page number is increased at each header, so the footer written before a
                ' break shows the number of the page it sits on.
                Pagina = Pagina + 1

                gfxBis.DrawLine(LineaNeraSottile, 30, RigaAna - 10, ImportoFinale, RigaAna - 10)

                ModVariabili.Titolo2 = "Saldo"
                gfxBis.DrawString("Conto", FontNo, XBrushes.Black, Ipp(2), RigaAna)
                gfxBis.DrawString("Descrizione conto", FontNo, XBrushes.Black, Ipp(3), RigaAna)

                ScriviStringa(gfxBis, page, ModVariabili.Titolo2, FontNo, XBrushes.Black, Ipp(5), RigaAna, 40, "C", False, False, 0, 1, False)

                gfxBis.DrawLine(LineaBlu, 30, RigaAna + 8, 400, RigaAna + 8)
                gfxBis.DrawLine(LineaBlu, 410, RigaAna + 8, ImportoFinale, RigaAna + 8)


                RigaAna = RigaAna + 20
            End If

            ' A new Liv0 gets its DescriLivo heading in blue, 18 points of space in all, before
            ' its first account row.
            If Liv0 <> Rs_Report.Fields("Liv0").Value Then
                RigaAna = RigaAna + 5
                gfxBis.DrawString(Rs_Report.Fields("DescriLivo").Value, FontNo, XBrushes.Blue, Ipp(0), RigaAna)
                RigaAna = RigaAna + 13
            End If

            ' Descri is remembered only for Tipo 6 and 7. For other types the comparison is always
            ' against "", so the description is printed on every row that has one.
            If Rs_Report.Fields("Descri").Value <> Descri Then gfxBis.DrawString(Rs_Report.Fields("Descri").Value, FontNo, XBrushes.Black, Ipp(1), RigaAna)
            gfxBis.DrawString(Rs_Report.Fields("Conto").Value, FontNo, XBrushes.Black, Ipp(2), RigaAna)

            If IsDBNull(Rs_Report.Fields("DescrConto").Value) = False Then
                gfxBis.DrawString(Rs_Report.Fields("DescrConto").Value, FontNo, XBrushes.Black, Ipp(3), RigaAna)
            End If

            Tot = 0
            For X = 2 To 2
                ' The amount is field index 8 (X + 6 with X = 2). Negatives are printed in red
                ' with the sign removed and in parentheses; for example, -1234 prints as (1,234).
                If Rs_Report.Fields(X + 6).Value >= 0 Then
                    ScriviStringa(gfxBis, page, Format(Rs_Report.Fields(X + 6).Value, "#,##0"), FontNo, XBrushes.Black, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfxBis, page, Format(-Rs_Report.Fields(X + 6).Value, "(#,##0)"), FontNo, XBrushes.Red, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
                End If
                Tot = Tot + Rs_Report.Fields(X + 6).Value
                ' The same amount feeds both the group total and the report-wide running total.
                DatiStampaMese(X) = DatiStampaMese(X) + Rs_Report.Fields(X + 6).Value
                DatiStampaMeseAP(X) = DatiStampaMeseAP(X) + Rs_Report.Fields(X + 6).Value

            Next


            ' These values of the current row are what the next row compares against to detect
            ' group changes and to label totals.
            Liv0 = Rs_Report.Fields("Liv0").Value
            PrecDescrizione = Rs_Report.Fields("DescriLivo").Value
            PrecDescrizioneLivo1 = Rs_Report.Fields("DescriLiv").Value

            ' Keeping Descri only for Tipo 6 and 7 is what suppresses repeated descriptions in
            ' those layouts.
            If Tipo = 6 Or Tipo = 7 Then
                Descri = Rs_Report.Fields("Descri").Value
            End If

            Primo = False

            Rs_Report.MoveNext()
        Loop

        ' After the last row, the final group total and the cumulative total need up to 105
        ' points. A new page started here has no header, so its number is increased directly.
        If RigaAna + 105 > page.Height Then
            ScriviStringa(gfxBis, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontNo, XBrushes.DarkBlue, 20, Val(page.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
            ScriviStringa(gfxBis, page, "Pagina " & Pagina, FontNo, XBrushes.DarkBlue, Val(page.Width.ToString()) - 120, Val(page.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)
            RigaAna = 30
            page = document.AddPage()
            page.Orientation = PageOrientation.Portrait
            page.Size = PageSize.A4
            gfxBis = XGraphics.FromPdfPage(page)
            Pagina = Pagina + 1
        End If
        RigaAna = RigaAna + 15


        RigaAna = RigaAna + 5

        gfxBis.DrawLine(LineaNeraSottile, 380, RigaAna - 10, ImportoFinale, RigaAna - 10)
        gfxBis.DrawLine(LineaNeraSottile, 380, RigaAna - 9, ImportoFinale, RigaAna - 9)

        gfxBis.DrawString("TOTALE " & PrecDescrizione, FontNoB, XBrushes.Black, Ipp(1), RigaAna)

        Tot = 0
        For X = 2 To 2
            If DatiStampaMese(X) >= 0 Then
                ScriviStringa(gfxBis, page, Format(DatiStampaMese(X), "#,##0"), FontNoB, XBrushes.Black, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfxBis, page, Format(-DatiStampaMese(X), "(#,##0)"), FontNoB, XBrushes.Red, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
            End If
            Tot = Tot + DatiStampaMese(X)
        Next

        RigaAna = RigaAna + 10
        ' Unlike inside the loop, the last group's percentage is printed whatever its name. If the
        ' last group is RICAVI itself, InizioImporto has not been set yet and "//" appears.
        If InizioImporto <> 0 Then
            ScriviStringa(gfxBis, page, Format(-DatiStampaMese(2) / InizioImporto, "#,##0.0%"), FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfxBis, page, "//", FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
        End If

        For X = 1 To 13
            DatiStampaMese(X) = 0
        Next

        RigaAna = RigaAna + 15

        ' The closing cumulative line always follows the final group total, even when DescriLiv
        ' did not change.
        ScriviStringa(gfxBis, page, "   ", FontNoB, XBrushes.Black, Ipp(4) - 10, RigaAna, InizioAnalitico + 50, "S", True, False, 0, 0.2, False) 'linea sotto conto
        Tot = 0
        For X = 2 To 2
            If DatiStampaMeseAP(X) >= 0 Then
                ScriviStringa(gfxBis, page, Format(DatiStampaMeseAP(X), "#,##0"), FontNoB, XBrushes.Black, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(gfxBis, page, Format(-DatiStampaMeseAP(X), "(#,##0)"), FontNoB, XBrushes.Red, Ipp(X + 3), RigaAna, 40, "D", False, False, 0, 1, False)
            End If
            Tot = Tot + DatiStampaMeseAP(X)
        Next

        RigaAna = RigaAna + 10
        If InizioImporto <> 0 Then
            ScriviStringa(gfxBis, page, Format(DatiStampaMeseAP(2) / InizioImporto, "#,##0.0%"), FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(gfxBis, page, "//", FontNoB, XBrushes.Black, Ipp(5), RigaAna, 40, "D", False, False, 0, 1, False)
        End If

        RigaAna = RigaAna + 10

        ' The cumulative values are moved into DatiStampaMeseBU for slots 1 through TipoAnalisi.
        ' All three accumulators are then cleared for those slots.
        For X = 1 To TipoAnalisi
            DatiStampaMeseBU(X) = DatiStampaMeseBU(X) + DatiStampaMeseAP(X)
            DatiStampaMeseAP(X) = 0
            DatiStampaMese(X) = 0
        Next

        Rs_Report.Close()
        If Tipo = 7 Then
            ' For Tipo 7 the footer lists the selected cost centres from ModVariabili.Selezione
            ' with its last five characters cut off. That string must be at least five characters
            ' long.
            ScriviStringa(gfxBis, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss") & " - Centri di costo inclusi: " & ModVariabili.Selezione.Substring(0, ModVariabili.Selezione.Length - 5), FontNo, XBrushes.DarkBlue, 20, Val(page.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
        Else
            ScriviStringa(gfxBis, page, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), FontNo, XBrushes.DarkBlue, 20, Val(page.Height.ToString()) - 10, 200, "S", False, False, 0, 1, False)
        End If

        ScriviStringa(gfxBis, page, "Pagina " & Pagina, FontNo, XBrushes.DarkBlue, Val(page.Width.ToString()) - 120, Val(page.Height.ToString()) - 10, 100, "D", False, False, 0, 1, False)

        ' CreaPDF receives the finished document only after the last page's footer has been drawn.
        CreaPDF(document)

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

End Module
