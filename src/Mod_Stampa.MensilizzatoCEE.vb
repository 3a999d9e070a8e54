' Builds a landscape A4 PDF listing, one row per account, the twelve monthly amounts returned by
' the query in ModVariabili.QryElenco, grouped by the Riclassifica column and, above that, by
' DescriLiv. StampaMensilizzatoBilanciCEE reads the recordset once in query order and detects a
' group by a change of value, so rows must arrive sorted by those two columns for each group to
' print as one block. When Riclassifica changes it prints a subtotal row from Totale, and when
' DescriLiv also changes it prints a level row from the running TotMens. Every page opens with the
' company name from AA_Aziende, a title and the month headings. The finished document is passed to
' CreaPDF, and only the last page gets the footer.
Imports ADODB    'per gestione DB
Imports System.Math
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Drawing.Color
Imports PdfSharp.Fonts
Partial Module Mod_Stampa

    ''' <summary>
    ''' Reads every row of ModVariabili.QryElenco, draws it, and keeps the totals needed for the
    ''' group and level rows. ModVariabili.TitoloStampa is cleared at the start, so the title is
    ''' asked for again on every run.
    ''' </summary>
    Public Sub StampaMensilizzatoBilanciCEE()
        Dim Rec As New ADODB.Recordset
        Dim Rec1 As New ADODB.Recordset
        ' True whenever the next pass must draw the page heading: at the start and after every
        ' page break.
        Dim NuovoClasse As Boolean = True
        Dim t, n, i As Integer
        Dim RifRiga As String
        Dim RifLiv As String = ""
        Dim PrimaPag As Boolean = True
        ' Running level totals, one slot per month. Only slots 0 to 11 are used, because r stays
        ' 0. Nothing in the method clears them, so each level row shows the sum of every group
        ' closed so far.
        Dim TotMens(40) As Double
        Dim MaxLun As Integer
        Dim Bc As Integer
        Dim OldRow As Integer
        Dim Pen As PdfSharp.Drawing.XPen
        Dim carattere As String
        Dim Mese As Integer

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        'descrizione cella
        Dim FontNormale As New XFont("Calibri", 8, XFontStyle.Regular)
        Dim FontGrassetto As New XFont("Calibri", 8, XFontStyle.Bold)
        Dim FontTitolo1 As New XFont("Calibri", 12, FontStyle.Bold)
        Dim FontTitolo2 As New XFont("Calibri", 10)
        Dim FontTitolo3 As New XFont("Calibri", 7, XFontStyle.Regular)
        ' Vertical cursor in page units, growing downward. Each block below moves it by fixed
        ' steps before or after drawing.
        Dim Int_RigaDaStampare As Double

        'istanzio gli oggetti per la stampa
        Dim MyPDFDocume As PdfDocument = New PdfDocument()
        MyPDFDocume.Info.Title = "Mensilizzato bilancio CEE"
        Dim MyPDFPage As PdfPage = MyPDFDocume.AddPage()
        MyPDFPage.Orientation = PdfSharp.PageOrientation.Landscape
        MyPDFPage.Size = PdfSharp.PageSize.A4
        Dim MyPDFGraphics As XGraphics = XGraphics.FromPdfPage(MyPDFPage)

        'imposto i colori
        Dim Pen1 As XPen = New XPen(XColors.Black)
        Dim Pen2 As XPen = New XPen(XColors.Blue)
        Dim BrushGrigio As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(240, 240, 245))
        ' Per-month subtotals of the current Riclassifica group, slots 0 to 11. They are added
        ' into TotMens and zeroed when the group closes.
        Dim Totale(40) As Double

        Dim MaxRighe As Integer = 10
        Dim Pag As Integer = 1
        Dim r As Integer = 0

        Dim MyPen As New XPen(XColors.Black, 0.2)


        ModVariabili.Titolo1 = ""
        ModVariabili.Titolo2 = ""
        ModVariabili.TitoloStampa = ""
        ' A static, read-only cursor, so the whole result can be walked forward with EOF checks
        ' and closed at the end.
        Rec.Open(ModVariabili.QryElenco, ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Int_RigaDaStampare = 10
        NuovoClasse = True
        RifRiga = ""
        PrimaPag = True
        Dim xr As Integer
        Dim W As Long = 1148
        Dim X(20) As Integer

        ' Column left edges: X(0) is the code, X(1) the description, and X(2) onward the months.
        X(0) = 20
        X(1) = 80
        X(2) = 280

        ' Month columns are 42 units apart. GEN sits at X(2)=280 and DIC at X(13)=280+11*42=742.
        ' X(14)=784 is computed but no text is placed there.
        X(3) = X(2) + 42
        X(4) = X(3) + 42
        X(5) = X(4) + 42
        X(6) = X(5) + 42
        X(7) = X(6) + 42
        X(8) = X(7) + 42
        X(9) = X(8) + 42
        X(10) = X(9) + 42
        X(11) = X(10) + 42
        X(12) = X(11) + 42
        X(13) = X(12) + 42
        X(14) = X(13) + 42

        ' Stops at once only if the recordset is empty at the start. After the first row PrimaPag
        ' is False, so the loop runs one more pass at EOF to close the last group, and leaves
        ' through the Exit While after the totals.
        While Not (PrimaPag = True And Rec.EOF = True)

            ' A new page starts when fewer than 120 units remain between the cursor and the page
            ' height, enough for a pass that closes a group with subtotal, level row and heading.
            If (Int_RigaDaStampare + 120) > MyPDFPage.Height Then
                ' This value is overwritten by 50 in the heading block, which always runs after a
                ' break because NuovoClasse is set just below.
                Int_RigaDaStampare = 30

                MyPDFPage = MyPDFDocume.AddPage()
                MyPDFPage.Orientation = PdfSharp.PageOrientation.Landscape
                MyPDFPage.Size = PdfSharp.PageSize.A4
                ' The graphics object must be rebuilt for the new page, because every later
                ' drawing call goes through MyPDFGraphics.
                MyPDFGraphics = XGraphics.FromPdfPage(MyPDFPage)

                NuovoClasse = True
            End If
            ' squadra azienda
            If NuovoClasse = True Then
                'squadra azienda
                Int_RigaDaStampare = 50

                ' Page width, truncated to an integer, used only to centre the title.
                Dim LunPag As Integer = MyPDFPage.Width
                Dim Font_Titolo = New XFont("Calibri", 12, XFontStyle.Bold)
                ' The company code is the first two characters of the combo box text, with quotes
                ' doubled for the SQL literal. Substring(0, 2) throws if the text is shorter than
                ' two characters.
                Rec1.Open("Select * From AA_Aziende where Codice = '" & Replace(Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2), "'", "''") & "'", ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                ' Company name drawn at y=30 across the page width minus a 30-unit margin on each
                ' side.
                ScriviStringa(MyPDFGraphics, MyPDFPage, Rec1("RagSociale").Value, Font_Titolo, XBrushes.Black, 15, Int_RigaDaStampare - 20, MyPDFGraphics.PageSize.Width - 60, "C", True, True, 0, 0.2)
                Rec1.Close()

                ' Cursor trace for the heading: 50, then 40 for the blue rule, then 90. The title
                ' is drawn at 70 and the cursor moves to 100. The months go at 100, the rule at
                ' 80, and the first content starts at 110.
                Int_RigaDaStampare = Int_RigaDaStampare - 10
                MyPDFGraphics.DrawLine(Pen2, 15, Int_RigaDaStampare, MyPDFGraphics.PageSize.Width - 15, Int_RigaDaStampare)
                Int_RigaDaStampare = Int_RigaDaStampare + 50

                'stampo titolo
                If ModVariabili.TitoloStampa = "" Then
                    ' Asked only while the title is empty, so one answer serves every page of this
                    ' run. An empty answer from the dialog leaves it empty, so the prompt returns
                    ' at the next page heading.
                    ModVariabili.TitoloStampa = InputBox("Titolo stampa (intestazione)", "Intestazione stampa", "Mensilizzato bilancio CEE")
                End If
                Dim TSize As XSize = MyPDFGraphics.MeasureString(ModVariabili.TitoloStampa, Font_Titolo)
                ' The title box is the measured text width plus 20, centred on the page. For
                ' example, a 180-wide title gives Metri=200 and x=LunPag/2-100.
                Dim Metri As Double = TSize.Width + 20
                ScriviStringa(MyPDFGraphics, MyPDFPage, ModVariabili.TitoloStampa, Font_Titolo, XBrushes.DarkBlue, LunPag / 2 - Metri / 2, Int_RigaDaStampare - 20, Metri, "C", True, True, 1, 1)
                Int_RigaDaStampare = Int_RigaDaStampare + 10

                'stampo mesi
                Dim tmp_Mese As String = ""
                For Mese = 1 To 12
                    Select Case Mese
                        Case 1
                            tmp_Mese = "GEN"
                        Case 2
                            tmp_Mese = "FEB"
                        Case 3
                            tmp_Mese = "MAR"
                        Case 4
                            tmp_Mese = "APR"
                        Case 5
                            tmp_Mese = "MAG"
                        Case 6
                            tmp_Mese = "GIU"
                        Case 7
                            tmp_Mese = "LUG"
                        Case 8
                            tmp_Mese = "AGO"
                        Case 9
                            tmp_Mese = "SET"
                        Case 10
                            tmp_Mese = "OTT"
                        Case 11
                            tmp_Mese = "NOV"
                        Case 12
                            tmp_Mese = "DIC"
                    End Select
                    ' Month Mese goes in column X(1+Mese), the same column its values use below:
                    ' GEN at X(2), DIC at X(13).
                    ScriviStringa(MyPDFGraphics, MyPDFPage, tmp_Mese, FontGrassetto, XBrushes.Black, X(1 + Mese), Int_RigaDaStampare, 80, "D")
                Next
                'linea
                Int_RigaDaStampare = Int_RigaDaStampare - 20
                MyPDFGraphics.DrawLine(Pen2, 15, Int_RigaDaStampare, MyPDFGraphics.PageSize.Width - 15, Int_RigaDaStampare)
                'fine squadra azienda
                NuovoClasse = False
                ' The first group heading of a page is written at this cursor, 110 on every page.
                Int_RigaDaStampare = Int_RigaDaStampare + 30
            End If

            ' r is always 0 here, so every Totale and TotMens index below is a plain month offset
            ' 0 to 11.
            r = 0
            Dim RifRiga1, Riga2 As String
            ' At EOF the row fields can't be read. Using empty strings makes the closing pass see
            ' a change of group and of level, which forces the last subtotal and level row to
            ' print.
            If Not Rec.EOF Then
                RifRiga1 = Rec("Riclassifica").Value
                Riga2 = Rec("DescriLiv").Value
            Else
                RifRiga1 = ""
                Riga2 = ""

            End If

            ' A change of Riclassifica between this row and the previous one closes the previous
            ' group and opens a new one.
            If RifRiga1 <> RifRiga Then

                'qui non stampare il totale per non confondersi se termina a pagina successiva
                ' stampo solo il nome della riga per il TOTALE lo stampo sopra passando da una stampa all'altra
                If Not PrimaPag Then
                    Int_RigaDaStampare = Int_RigaDaStampare + 14
                    ' rigo del totale
                    'Stampo il valore Total nella prima colonna della riga del TOTALE
                    ScriviStringa(MyPDFGraphics, MyPDFPage, "Totale", FontGrassetto, XBrushes.Black, X(1), Int_RigaDaStampare, (X(2) - X(1)), "D")


                    ' Negative amounts are shown in red, with the sign removed and parentheses
                    ' added. For example, -1234.6 prints as (1,235), rounded to whole units with
                    ' the current culture's grouping separator.
                    If Totale(r) >= 0 Then
                        ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Totale(r), "#,##0"), FontGrassetto, XBrushes.Black, X(2), Int_RigaDaStampare, 80, "D")
                    Else
                        ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Totale(r), "(#,##0)"), FontGrassetto, XBrushes.Red, X(2), Int_RigaDaStampare, 80, "D")
                    End If

                    ' Slots 1 to 11 fill columns X(3) to X(13), one step to the right of slot 0 at
                    ' X(2).
                    For n = 1 To 11
                        If Totale(r + n) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Totale(r + n), "#,##0"), FontGrassetto, XBrushes.Black, X(2 + n), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Totale(r + n), "(#,##0)"), FontGrassetto, XBrushes.Red, X(2 + n), Int_RigaDaStampare, 80, "D")
                        End If
                    Next

                    ' The subtotal is added into the level totals before it is zeroed. This order
                    ' matters: zeroing first would lose the group's amounts from TotMens.
                    TotMens(r) += Totale(r)
                    Totale(r) = 0
                    For n = 1 To 11
                        TotMens(r + n) += Totale(r + n)
                        Totale(r + n) = 0
                    Next

                    ' A level row is printed only when DescriLiv also changes. RifLiv still holds
                    ' the level of the group just closed, so that is the label used.
                    Int_RigaDaStampare = Int_RigaDaStampare + 15

                    'qui stampo il totale della riga TOTALE
                    If RifLiv <> Riga2 Then

                        Int_RigaDaStampare = Int_RigaDaStampare + 10
                        ' Thin separator drawn 12 units above the level row's baseline. A matching
                        ' one is drawn below it after the cursor moves on.
                        MyPDFGraphics.DrawLine(MyPen, 15, Int_RigaDaStampare - 12, MyPDFGraphics.PageSize.Width - 15, Int_RigaDaStampare - 12)

                        ' The level row uses the same month columns as the subtotal, but the
                        ' larger title font for its label.
                        ScriviStringa(MyPDFGraphics, MyPDFPage, RifLiv, FontTitolo2, XBrushes.Black, X(1), Int_RigaDaStampare, (X(2) - X(1)), "D")


                        ' The twelve level cells are written out one by one. Each follows the same
                        ' rule as the subtotal: black when zero or positive, red in parentheses
                        ' when negative.
                        If TotMens(r) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r), "#,##0"), FontGrassetto, XBrushes.Black, X(2), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r), "(#,##0)"), FontGrassetto, XBrushes.Red, X(2), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 1) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 1), "#,##0"), FontGrassetto, XBrushes.Black, X(3), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 1), "(#,##0)"), FontGrassetto, XBrushes.Red, X(3), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 2) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 2), "#,##0"), FontGrassetto, XBrushes.Black, X(4), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 2), "(#,##0)"), FontGrassetto, XBrushes.Red, X(4), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 3) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 3), "#,##0"), FontGrassetto, XBrushes.Black, X(5), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 3), "(#,##0)"), FontGrassetto, XBrushes.Red, X(5), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 4) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 4), "#,##0"), FontGrassetto, XBrushes.Black, X(6), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 4), "(#,##0)"), FontGrassetto, XBrushes.Red, X(6), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 5) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 5), "#,##0"), FontGrassetto, XBrushes.Black, X(7), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 5), "(#,##0)"), FontGrassetto, XBrushes.Red, X(7), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 6) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 6), "#,##0"), FontGrassetto, XBrushes.Black, X(8), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 6), "(#,##0)"), FontGrassetto, XBrushes.Red, X(8), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 7) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 7), "#,##0"), FontGrassetto, XBrushes.Black, X(9), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 7), "(#,##0)"), FontGrassetto, XBrushes.Red, X(9), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 8) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 8), "#,##0"), FontGrassetto, XBrushes.Black, X(10), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 8), "(#,##0)"), FontGrassetto, XBrushes.Red, X(10), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 9) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 9), "#,##0"), FontGrassetto, XBrushes.Black, X(11), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 9), "(#,##0)"), FontGrassetto, XBrushes.Red, X(11), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 10) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 10), "#,##0"), FontGrassetto, XBrushes.Black, X(12), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 10), "(#,##0)"), FontGrassetto, XBrushes.Red, X(12), Int_RigaDaStampare, 80, "D")
                        End If

                        If TotMens(r + 11) >= 0 Then
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(TotMens(r + 11), "#,##0"), FontGrassetto, XBrushes.Black, X(13), Int_RigaDaStampare, 80, "D")
                        Else
                            ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-TotMens(r + 11), "(#,##0)"), FontGrassetto, XBrushes.Red, X(13), Int_RigaDaStampare, 80, "D")
                        End If

                        ' Trace from an account row at y: subtotal at y+14, level label at y+39,
                        ' rules at y+27 and y+42. The next heading then lands at y+69 and its
                        ' first account row at y+80.
                        Int_RigaDaStampare = Int_RigaDaStampare + 15
                        MyPDFGraphics.DrawLine(MyPen, 15, Int_RigaDaStampare - 12, MyPDFGraphics.PageSize.Width - 15, Int_RigaDaStampare - 12)

                    Else
                        ' Without a level row the cursor moves back 20. From an account row at y,
                        ' the subtotal sits at y+14, the next heading at y+24 and its first
                        ' account at y+35.
                        Int_RigaDaStampare = Int_RigaDaStampare - 20

                    End If


                    ' Ends the report after the last group and level totals, before any heading or
                    ' row would be read from the closed-out recordset.
                    If Rec.EOF Then Exit While


                End If


                ' The first heading of the report is written directly at the cursor left by the
                ' page heading, with no extra gap.
                If PrimaPag = False Then

                    Int_RigaDaStampare = Int_RigaDaStampare + 15

                End If

                ' Group heading: the new Riclassifica value, written from x=60 in a 200-wide box.
                ScriviStringa(MyPDFGraphics, MyPDFPage, RifRiga1, FontTitolo2, XBrushes.Black, 60, Int_RigaDaStampare, 200, "S")

            End If

            ' Each account row sits 11 units below the previous line.
            Int_RigaDaStampare = Int_RigaDaStampare + 11

            'stampo il codice di 5 cifre
            ScriviStringa(MyPDFGraphics, MyPDFPage, Rec("Cod").Value, FontNormale, XBrushes.Black, X(0), Int_RigaDaStampare, (X(1) - X(0)), "S")

            'stampo la descri del conto della condizione
            ScriviStringa(MyPDFGraphics, MyPDFPage, Rec("Descri_1").Value, FontTitolo3, XBrushes.Black, X(1), Int_RigaDaStampare, (X(2) - X(1)), "S")

            ' Monthly values are compared with zero directly. A non-numeric or null field in these
            ' columns would fail here rather than being skipped.
            If (Rec("GEN").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("GEN").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(2), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("GEN").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(2), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("FEB").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("FEB").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(3), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("FEB").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(3), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("MAR").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("MAR").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(4), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("MAR").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(4), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("APR").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("APR").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(5), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("APR").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(5), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("MAG").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("MAG").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(6), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("MAG").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(6), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("GIU").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("GIU").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(7), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("GIU").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(7), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("LUG").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("LUG").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(8), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("LUG").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(8), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("AGO").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("AGO").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(9), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("AGO").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(9), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("SET").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("SET").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(10), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("SET").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(10), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("OTT").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("OTT").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(11), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("OTT").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(11), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("NOV").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("NOV").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(12), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("NOV").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(12), Int_RigaDaStampare, 80, "D")
            End If

            If (Rec("DIC").Value >= 0) Then
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Rec("DIC").Value, "#,##0"), FontGrassetto, XBrushes.Black, X(13), Int_RigaDaStampare, 80, "D")
            Else
                ScriviStringa(MyPDFGraphics, MyPDFPage, Format(-Rec("DIC").Value, "(#,##0)"), FontGrassetto, XBrushes.Red, X(13), Int_RigaDaStampare, 80, "D")
            End If
            ' Adds this row's months into the group subtotal, which is printed and cleared when
            ' Riclassifica next changes or at EOF.
            Totale(r) += Rec("GEN").Value
            Totale(r + 1) += Rec("FEB").Value
            Totale(r + 2) += Rec("MAR").Value
            Totale(r + 3) += Rec("APR").Value
            Totale(r + 4) += Rec("MAG").Value
            Totale(r + 5) += Rec("GIU").Value
            Totale(r + 6) += Rec("LUG").Value
            Totale(r + 7) += Rec("AGO").Value
            Totale(r + 8) += Rec("SET").Value
            Totale(r + 9) += Rec("OTT").Value
            Totale(r + 10) += Rec("NOV").Value
            Totale(r + 11) += Rec("DIC").Value

            ' Remembered so the next pass can detect a change of group and of level by comparing
            ' them with the incoming row.
            RifRiga = Rec("Riclassifica").Value
            RifLiv = Rec("DescriLiv").Value

            ' From here on, a value change triggers totals, and the loop no longer stops on EOF
            ' alone.
            PrimaPag = False

            Rec.MoveNext()

        End While

        'piede
        ScriviStringa(MyPDFGraphics, MyPDFPage, "Ufficio controllo gestione", FontNormale, XBrushes.Black, 15, MyPDFGraphics.PageSize.Height - 20, 150, "S")

        ' The footer is drawn only on the page current when the loop ends. Earlier pages carry no
        ' footer or timestamp.
        ScriviStringa(MyPDFGraphics, MyPDFPage, Format(Now, "dd/MM/yyyy HH:mm:ss"), FontNormale, XBrushes.Black, MyPDFGraphics.PageSize.Width - 140, MyPDFGraphics.PageSize.Height - 20, 120, "D")


        Rec.Close()

        ' The document is handed over only after every page has been drawn and the recordset
        ' closed.
        CreaPDF(MyPDFDocume)

        ' Restores the wait cursor set at the start. This line is reached only when nothing above
        ' throws.
        Cursor.Current = Cursors.Default

    End Sub

End Module
