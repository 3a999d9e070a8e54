' Builds a PDF comparing two columns of figures and their difference, grouped under RICAVI, COSTI
' VARIABILI, COSTI FISSI, AMMORTAMENTI, GESTIONE FINANZIARIA and IMPOSTE, from rows returned by
' the shared query text QryElenco on the shared connection Db. StampaReport_DPZ reads the
' recordset once. It finds group and order breaks by comparing each row with the key values saved
' from the row before, so the query must return rows already sorted by those keys. Sums per group,
' per order, running and overall are kept in local arrays, and text is placed through
' ScriviStringa. Headings read the selections on Frm_ReportsBCo and ask the user for titles, which
' are kept in the shared Titolo1, Titolo2 and TitoloStampa, and the finished document is handed to
' CreaPDF.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa

    ' Stampa report DPZ
    Public Sub StampaReport_DPZ(ByVal Tipo As Integer)

        ' rs supplies the report rows, while rs1 is opened and closed again in every page header
        ' to read the company name.
        Dim rs As New Recordset
        Dim rs1 As New Recordset
        ' True means the next row must first draw the page header; it starts True so the first
        ' page gets one.
        Dim NuovaPag As Boolean = True
        ' Page counter, raised each time a header is drawn and printed in every footer.
        Dim g As Integer
        ' Liv0 of the previous row; it starts empty so the first row always opens a group.
        Dim gr0 As String
        Dim DescrLivo As String = ""
        Dim DescrLiv As String = ""
        Dim Conto As String = ""
        ' Ordine of the previous row; it is only updated for Tipo 1002, so for other types it
        ' stays 0.
        Dim Ordine As Integer = 0
        ' Stays True until the first row is done; it holds back the closing totals and the
        ' page-break test, which both need a previous row.
        Dim Primo As Boolean = True
        ' Slots 1 to 3 sum the three numeric columns of the current Liv0 group, and slots 11 to 13
        ' sum the same columns for the current order when Tipo is 1002.
        Dim TotAree(20) As Double
        ' Slots 1 to 3 add up every printed row and feed the closing NET INCOME line.
        Dim NetIncome(20) As Double
        ' Collects each closed group's totals, so after every group but RICAVI it shows the
        ' running result down to that group.
        Dim Totali(20) As Double
        Dim Prov(20) As Double
        Dim UltDesc As Integer = 0
        Dim TitMax As String = ""
        Dim DataAFCalcolo As String = ""

        ' Clearing the shared titles makes the first header of each run ask for them again.
        Titolo1 = ""
        Titolo2 = ""
        TitoloStampa = ""
        ' Cursore WAIT
        Cursor.Current = Cursors.WaitCursor
        ' Lets the wait cursor appear before the long, blocking work starts.
        Application.DoEvents()

        Dim totcol1 As Double
        Dim stringa As String = ""
        ' Creo il pdf
        Dim DimensioneFont As XFont = New XFont("Calibri", 7, XFontStyle.Regular)
        Dim DimensioneFontAziende As XFont = New XFont("Calibri", 7, XFontStyle.Bold)
        Dim DimensioneFontCoi As XFont = New XFont("Calibri", 10, XFontStyle.Bold)

        Dim posizionix(100) As Double
        posizionix(0) = 100
        posizionix(1) = 180
        posizionix(2) = 380
        Dim Da As Integer
        Dim TopMargin As Double
        ' Each slot from 3 to 13 is 50 points right of the one before, so the printed columns sit
        ' at 380, 430, 480 and 530, and slot 7 is at 580.
        For Da = 3 To 13
            posizionix(Da) = posizionix(Da - 1) + 50
        Next

        posizionix(14) = posizionix(13) + 50
        Dim PosizioneXPerc As Integer
        ' Right end of the rules under totals and headers, matching posizionix(7).
        Dim Dimensione1 As Integer = 580
        Dim Dimensione As Integer = 150
        Dim d0 As Integer
        Dim Ago As Integer

        Dim pdf As New PdfDocument()
        pdf.Info.Title = "Confronto bilanci"

        ' The first page is portrait A4, and every later page is set up the same way.
        Dim pdfPage As PdfPage = pdf.AddPage()
        pdfPage.Orientation = PageOrientation.Portrait
        pdfPage.Size = PageSize.A4

        Dim gfx As XGraphics
        gfx = XGraphics.FromPdfPage(pdfPage)
        Dim Penna As New XPen(XColors.Black)
        Dim penna_riquadro As New XPen(XColors.Blue, 0.2)
        Dim Penna_testata As New XPen(XColors.Blue)

        ' Setto i margini
        TopMargin = 20

        g = 0
        NuovaPag = True
        gr0 = ""
        Primo = True

        ' The query text is flattened to a single line before it is opened.
        QryElenco = QryElenco.Replace(vbCrLf, " ")
        QryElenco = QryElenco.Replace(vbTab, " ")

        ' The rows must carry Liv0, Descri, DescriLivo and DescriLiv, plus Ordine, Pdc and
        ' DescConto for Tipo 1002, with the three figures at field positions 5, 6 and 7. A Liv0
        ' that comes back after another value opens a fresh group.
        rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While rs.EOF = False

            ' Salto riga
            TopMargin = TopMargin + 12

            ' The order subtotal is tested before the group total, so when both keys change on the
            ' same row the order subtotal prints above the group total.
            If Tipo = 1002 Then
                If rs.Fields("Ordine").Value <> Ordine And Primo = False Then
                    ' Totale 1° ordine
                    TopMargin = TopMargin + 5
                    gfx.DrawLine(Penna, 350, TopMargin - 10, Dimensione1, TopMargin - 10)
                    For Da = 1 To 3
                        ' Prints the order sums from slots 11 to 13 under columns 380, 430 and
                        ' 480, with negatives in red parentheses.
                        If TotAree(Da + 10) >= 0 Then
                            ScriviStringa(gfx, pdfPage, Format(TotAree(Da + 10), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                        Else
                            ScriviStringa(gfx, pdfPage, Format(-TotAree(Da + 10), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
                        End If
                        totcol1 = totcol1 + TotAree(Da)
                    Next
                    ' % sul totale ricavi (per ogni livello)
                    If TotAree(12) <> 0 Then
                        ' The percentage is the delta sum divided by the second column's sum: 200
                        ' and -50 give "-25.0" in red. A zero divisor prints 0.0.
                        If TotAree(13) >= 0 Then
                            ScriviStringa(gfx, pdfPage, Format(Math.Abs(TotAree(13) / TotAree(12) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                        Else
                            ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(TotAree(13) / TotAree(12) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
                        End If
                    Else
                        ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                    End If
                    ' Clearing slots 11 to 20 starts the next order's sums from zero.
                    For Da = 11 To 20
                        TotAree(Da) = 0
                    Next
                    TopMargin = TopMargin + 12
                End If
            End If


            ' Closes the previous group. The label comes from gr0 because DescrLivo was
            ' overwritten with the DescriLivo field at the end of the last row. A code outside the
            ' six leaves that field text as the label.
            If rs.Fields("Liv0").Value <> gr0 And Primo = False Then
                TopMargin = TopMargin + 5
                ' Two rules one point apart mark a group total.
                gfx.DrawLine(penna_riquadro, 350, TopMargin - 10, Dimensione1, TopMargin - 10)
                gfx.DrawLine(penna_riquadro, 350, TopMargin - 9, Dimensione1, TopMargin - 9)
                If gr0 = "A01" Then
                    DescrLivo = "RICAVI"
                ElseIf gr0 = "A2" Then
                    DescrLivo = "COSTI VARIABILI"
                ElseIf gr0 = "B2" Then
                    DescrLivo = "COSTI FISSI"
                ElseIf gr0 = "C1" Then
                    DescrLivo = "AMMORTAMENTI"
                ElseIf gr0 = "C2" Then
                    DescrLivo = "GESTIONE FINANZIARIA"
                ElseIf gr0 = "C3" Then
                    DescrLivo = "IMPOSTE"
                End If
                gfx.DrawString("TOTALE " & DescrLivo, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
                totcol1 = 0
                For Da = 1 To 3
                    If TotAree(Da) >= 0 Then
                        ScriviStringa(gfx, pdfPage, Format(TotAree(Da), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                    Else
                        ScriviStringa(gfx, pdfPage, Format(-TotAree(Da), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
                    End If
                    totcol1 = totcol1 + TotAree(Da)
                    ' The group's totals join the running sums here, so the running line below
                    ' already includes this group.
                    Totali(Da) = Totali(Da) + TotAree(Da)
                Next
                ' % sul totale ricavi (per ogni livello)
                If TotAree(2) <> 0 Then
                    If TotAree(3) >= 0 Then
                        ScriviStringa(gfx, pdfPage, Format(Math.Abs(TotAree(3) / TotAree(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                    Else
                        ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(TotAree(3) / TotAree(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
                    End If
                Else
                    ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                End If

                TopMargin = TopMargin + 15
                If DescrLivo = "COSTI VARIABILI" Then
                    gfx.DrawString("--- MARGINE CONTRIBUZIONE ---", DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
                End If
                If DescrLivo = "COSTI FISSI" Then
                    gfx.DrawString("--- EBITDA ---", DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
                End If
                If DescrLivo = "AMMORTAMENTI" Then
                    gfx.DrawString("--- EBIT ---", DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
                End If
                If DescrLivo = "GESTIONE FINANZIARIA" Then
                    gfx.DrawString("--- EBT ---", DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
                End If
                ' Running totals print after every group except RICAVI. IMPOSTE gets the numbers
                ' with no label line. For example, a RICAVI total of 1000 followed by a COSTI
                ' VARIABILI total of -400 shows 600 beside MARGINE CONTRIBUZIONE.
                If DescrLivo <> "RICAVI" Then
                    For Da = 1 To 3
                        If Totali(Da) >= 0 Then
                            ScriviStringa(gfx, pdfPage, Format(Totali(Da), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                        Else
                            ScriviStringa(gfx, pdfPage, Format(-Totali(Da), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
                        End If
                    Next
                    ' Same percentage rule as the rows, applied to the running sums.
                    If Totali(2) = 0 Then
                        ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                    ElseIf Totali(3) >= 0 Then
                        ScriviStringa(gfx, pdfPage, Format(Math.Abs(Totali(3) / Totali(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                    Else
                        ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(Totali(3) / Totali(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
                    End If
                    TopMargin = TopMargin + 10
                End If

                ' Clearing 1 to 13 also empties the order slots, so an order that runs across two
                ' groups restarts its subtotal.
                For Da = 1 To 13
                    TotAree(Da) = 0
                Next
                Primo = False
            End If

            ' An A4 page is about 842 points tall, so a break happens once TopMargin passes about
            ' 802. The footer with the current page number is drawn on the old page before the new
            ' one replaces gfx.
            If TopMargin + 40 > pdfPage.Height And Not Primo Then
                ScriviStringa(gfx, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), DimensioneFont, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S")
                ScriviStringa(gfx, pdfPage, "Pagina " & g, DimensioneFont, XBrushes.DarkBlue, pdfPage.Width.Point - 120, Val(pdfPage.Height.ToString) - 10, 100, "D")

                TopMargin = 30
                pdfPage = pdf.AddPage()
                pdfPage.Orientation = PageOrientation.Portrait
                pdfPage.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(pdfPage)

                NuovaPag = True
            End If

            ' On the first page the row height starts at 20+12=32, the title sits at 72, the
            ' column labels at 112, and the row itself at 132. After a break it starts from 30 and
            ' lands at 130.
            If NuovaPag Then
                ' Quì ci vuole l'intestazione del report
                rs1.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfx, pdfPage, rs1.Fields("RagSociale").Value, DimensioneFont, XBrushes.Black, posizionix(0), TopMargin, 150, "C", True, True, 0, 1)
                rs1.Close()

                ' Both dates are read as dd/MM/yyyy text: the year is taken from characters 6 to
                ' 9, and a value starting 01/01 is shown as BDG plus that year.
                TitMax = Frm_ReportsBCo.ComboData1.Text
                If TitMax.Substring(0, 5) = "01/01" Then
                    TitMax = "BDG " & TitMax.Substring(6, 4)
                End If
                DataAFCalcolo = Frm_ReportsBCo.ComboData2.Text

                ' When the end month is not 12, the second date becomes the last day of that month
                ' in ComboData2's year. Month 6, for example, gives 30/06 followed by the year.
                If Val(Frm_ReportsBCo.ComboBoxMeseFine.Text) <> 12 Then

                    Dim GG As Integer
                    Dim MeseFine As Integer = Val(Frm_ReportsBCo.ComboBoxMeseFine.Text)
                    Select Case MeseFine
                        Case 1, 3, 5, 7, 8, 10, 12  'gennaio, marzo, maggio, luglio, agosto, ottobre, dicembre
                            GG = 31
                        Case 4, 6, 9, 11  'aprile, giugno, settembre, novembre
                            GG = 30
                        Case 2 'febbraio
                            GG = 28
                    End Select
                    ' February gets 29 when the ComboData2 year, the one written below, is divisible
                    ' by 4.
                    If Val(DataAFCalcolo.Substring(6, 4)) Mod 4 = 0 And MeseFine = 2 Then
                        GG = 29
                    End If

                    DataAFCalcolo = GG.ToString("00") & "/" & Val(Frm_ReportsBCo.ComboBoxMeseFine.Text).ToString("00") & "/" & DataAFCalcolo.Substring(6, 4)
                End If

                If DataAFCalcolo.Substring(0, 5) = "01/01" Then
                    DataAFCalcolo = "BDG " & DataAFCalcolo.Substring(6, 4)
                End If

                TopMargin = TopMargin + 40

                ' The title is asked for only while it is empty, so normally just the first header
                ' prompts. Cancelling the InputBox returns an empty string, so the next page asks
                ' again.
                If TitoloStampa = "" Then
                    TitoloStampa = InputBox("Titolo stampa (intestazione)", "Intestazione stampa", TitMax & "   VS   " & DataAFCalcolo)
                End If
                Dim SS2 As XSize = gfx.MeasureString(TitoloStampa, DimensioneFontCoi)
                Dim larghezza As Double = SS2.Width + 20
                Dim x As Double = pdfPage.Width
                ' Centred, then moved 50 points right: on A4, 595 points wide, the box starts at
                ' 297.5 minus half its width plus 50.
                ScriviStringa(gfx, pdfPage, TitoloStampa, DimensioneFontCoi, XBrushes.DarkBlue, x / 2 - larghezza / 2 + 50, TopMargin, larghezza, "C", True, True, 1)

                If Titolo1 = "" Then
                    Titolo1 = InputBox("Titolo colonna 1", "Intestazione colonne", TitMax)
                End If
                If Titolo2 = "" Then
                    Titolo2 = InputBox("Titolo colonna 2", "Intestazione colonne", DataAFCalcolo)
                End If

                'salto riga
                TopMargin = TopMargin + 40
                gfx.DrawLine(penna_riquadro, 100, TopMargin - 10, Dimensione1, TopMargin - 10)

                gfx.DrawString("Gruppo", DimensioneFont, XBrushes.Black, posizionix(0), TopMargin)
                gfx.DrawString("Descrizione", DimensioneFont, XBrushes.Black, posizionix(1), TopMargin)

                ScriviStringa(gfx, pdfPage, Titolo1, DimensioneFont, XBrushes.Black, posizionix(2), TopMargin, 40, "C")
                ScriviStringa(gfx, pdfPage, Titolo2, DimensioneFont, XBrushes.Black, posizionix(3), TopMargin, 40, "C")
                ScriviStringa(gfx, pdfPage, "Delta", DimensioneFont, XBrushes.Black, posizionix(4), TopMargin, 40, "C")
                ScriviStringa(gfx, pdfPage, "%", DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "C")


                gfx.DrawLine(Penna_testata, 100, TopMargin + 8, 370, TopMargin + 8)
                gfx.DrawLine(Penna_testata, 380, TopMargin + 8, Dimensione1, TopMargin + 8)

                ' The header is drawn once per page; the row then continues 20 points below the
                ' column labels.
                NuovaPag = False

                TopMargin = TopMargin + 20
                g = g + 1

            End If

            ' The heading of the new group prints in blue at x 100 before the first row. Only the
            ' six known codes replace DescrLivo; any other code keeps the text from the row
            ' before.
            If gr0 <> rs.Fields("Liv0").Value Then
                ' Ho finito il raggruppamento e passo al successivo
                ' Si salta una riga e si stampa il gruppo che segue
                TopMargin = TopMargin + 10
                Select Case rs.Fields("Liv0").Value
                    Case "A01"
                        DescrLivo = "RICAVI"
                    Case "A2"
                        DescrLivo = "COSTI VARIABILI"
                    Case "B2"
                        DescrLivo = "COSTI FISSI"
                    Case "C1"
                        DescrLivo = "AMMORTAMENTI"
                    Case "C2"
                        DescrLivo = "GESTIONE FINANZIARIA"
                    Case "C3"
                        DescrLivo = "IMPOSTE"
                End Select
                gfx.DrawString(DescrLivo, DimensioneFont, XBrushes.Blue, posizionix(0), TopMargin)
            End If
            ' Tipo 1001 prints one line per row. Other types print Descri once per order, then
            ' each account's DescConto on its own line, indented 30 points.
            If Tipo = 1001 Then
                gfx.DrawString(rs.Fields("Descri").Value, DimensioneFont, XBrushes.Black, posizionix(1), TopMargin)
            Else
                If rs.Fields("Ordine").Value <> Ordine Then
                    gfx.DrawString(rs.Fields("Descri").Value, DimensioneFont, XBrushes.Black, posizionix(1), TopMargin)
                    TopMargin = TopMargin + 10
                End If
                gfx.DrawString(rs.Fields("DescConto").Value, DimensioneFont, XBrushes.Black, posizionix(1) + 30, TopMargin)
            End If


            totcol1 = 0
            ' Fields 5, 6 and 7 go to the columns at 380, 430 and 480 under Titolo1, Titolo2 and
            ' Delta. A negative value prints red in parentheses, so -1234.6 shows as "(1,235)".
            For Da = 1 To 3
                If rs.Fields(Da + 4).Value >= 0 Then
                    If Da <> 4 And Da <> 7 And Da <> 10 And Da <> 13 Then
                        ScriviStringa(gfx, pdfPage, Format(rs.Fields(Da + 4).Value, "#,##0"), DimensioneFont, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                    Else
                        ScriviStringa(gfx, pdfPage, Format(Math.Abs(rs.Fields(Da + 4).Value), "#,##0.00"), DimensioneFont, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                    End If
                Else
                    If Da <> 4 And Da <> 7 And Da <> 10 And Da <> 13 Then
                        ScriviStringa(gfx, pdfPage, Format(-rs.Fields(Da + 4).Value, "(#,##0)"), DimensioneFont, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
                    Else
                        ScriviStringa(gfx, pdfPage, Format(Math.Abs(rs.Fields(Da + 4).Value), "#,##0.00"), DimensioneFont, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                    End If
                End If
                totcol1 = totcol1 + rs.Fields(Da + 4).Value
                ' Each value is added to the group, net income and order sums in the same pass, so
                ' every total covers exactly the rows drawn.
                TotAree(Da) = TotAree(Da) + rs.Fields(Da + 4).Value
                NetIncome(Da) = NetIncome(Da) + rs.Fields(Da + 4).Value
                TotAree(Da + 10) = TotAree(Da + 10) + rs.Fields(Da + 4).Value
                NetIncome(Da + 10) = NetIncome(Da + 10) + rs.Fields(Da + 4).Value
            Next
            ' % sul totale ricavi (per ogni livello)
            If rs.Fields(6).Value <> 0 Then
                If rs.Fields(7).Value >= 0 Then
                    ScriviStringa(gfx, pdfPage, Format(Math.Abs(rs.Fields(7).Value / rs.Fields(6).Value * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                Else
                    ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(rs.Fields(7).Value / rs.Fields(6).Value * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
                End If
            Else
                ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
            End If

            ' The keys are saved after drawing so the next row compares against this one.
            gr0 = rs.Fields("Liv0").Value
            DescrLivo = rs.Fields("DescriLivo").Value
            DescrLiv = rs.Fields("DescriLiv").Value
            If Tipo = 1002 Then
                Conto = rs.Fields("Pdc").Value
                Ordine = rs.Fields("Ordine").Value
            End If

            Primo = False

            rs.MoveNext()

        Loop

        ' The closing lines below take up to 64 points, and 40 more are kept clear for the footer.
        If TopMargin + 64 + 40 > pdfPage.Height Then
            ScriviStringa(gfx, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), DimensioneFont, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S")
            ScriviStringa(gfx, pdfPage, "Pagina " & g, DimensioneFont, XBrushes.DarkBlue, pdfPage.Width.Point - 120, Val(pdfPage.Height.ToString) - 10, 100, "D")
            TopMargin = 30
            pdfPage = pdf.AddPage()
            pdfPage.Orientation = PageOrientation.Portrait
            pdfPage.Size = PageSize.A4
            gfx = XGraphics.FromPdfPage(pdfPage)
            ' The overflow page gets no header, so the page counter is raised here instead.
            g = g + 1
        End If

        ' The loop only closes a group or order when a later row differs, so the last order and
        ' the last group are closed here.
        TopMargin = TopMargin + 12

        If Tipo = 1002 Then
            ' Totale 1° ordine
            TopMargin = TopMargin + 5
            gfx.DrawLine(Penna, 350, TopMargin - 10, Dimensione1, TopMargin - 10)
            For Da = 1 To 3
                If TotAree(Da + 10) >= 0 Then
                    ScriviStringa(gfx, pdfPage, Format(TotAree(Da + 10), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
                Else
                    ScriviStringa(gfx, pdfPage, Format(-TotAree(Da + 10), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
                End If
                totcol1 = totcol1 + TotAree(Da)
            Next
            ' % sul totale ricavi (per ogni livello)
            If TotAree(12) <> 0 Then
                If TotAree(13) >= 0 Then
                    ScriviStringa(gfx, pdfPage, Format(Math.Abs(TotAree(13) / TotAree(12) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
                Else
                    ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(TotAree(13) / TotAree(12) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
                End If
            Else
                ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
            End If
            For Da = 11 To 20
                TotAree(Da) = 0
            Next
        End If

        TopMargin = TopMargin + 15

        TopMargin = TopMargin + 5
        gfx.DrawLine(penna_riquadro, 350, TopMargin - 10, Dimensione1, TopMargin - 10)
        gfx.DrawLine(penna_riquadro, 350, TopMargin - 9, Dimensione1, TopMargin - 9)
        ' The label comes from the last row's Liv0. With no rows at all, gr0 is empty and the line
        ' reads "TOTALE " with zero sums.
        If gr0 = "A01" Then
            DescrLivo = "RICAVI"
        ElseIf gr0 = "A2" Then
            DescrLivo = "COSTI VARIABILI"
        ElseIf gr0 = "B2" Then
            DescrLivo = "COSTI FISSI"
        ElseIf gr0 = "C1" Then
            DescrLivo = "AMMORTAMENTI"
        ElseIf gr0 = "C2" Then
            DescrLivo = "GESTIONE FINANZIARIA"
        ElseIf gr0 = "C3" Then
            DescrLivo = "IMPOSTE"
        End If
        gfx.DrawString("TOTALE " & DescrLivo, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)
        ' Unlike the close inside the loop, this one adds nothing to Totali and prints no
        ' running-result line.
        totcol1 = 0
        For Da = 1 To 3
            If TotAree(Da) >= 0 Then
                ScriviStringa(gfx, pdfPage, Format(TotAree(Da), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
            Else
                ScriviStringa(gfx, pdfPage, Format(-TotAree(Da), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
            End If
            totcol1 = totcol1 + TotAree(Da)
        Next
        ' % sul totale ricavi (per ogni livello)

        If TotAree(2) <> 0 Then
            If TotAree(3) >= 0 Then
                ScriviStringa(gfx, pdfPage, Format(Math.Abs(TotAree(3) / TotAree(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
            Else
                ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(TotAree(3) / TotAree(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
            End If
        Else
            ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
        End If

        ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(7), TopMargin, 40, "D")

        For Da = 1 To 13
            TotAree(Da) = 0
        Next

        TopMargin = TopMargin + 15

        ' Tipo values of 1000 or more, such as 1001 and 1002, fall to the last branch: DescrLiv
        ' starts at 180 with width 380-20-180=180, followed by a blank box at 370 with width 160.
        If Tipo <> 5 And Tipo <> 6 And Tipo <> 1 And Tipo < 1000 Then
            ScriviStringa(gfx, pdfPage, DescrLiv, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin, 200, "S", True, False, 0, 0.2)
            ScriviStringa(gfx, pdfPage, "   ", DimensioneFontAziende, XBrushes.Black, posizionix(2), TopMargin, Dimensione + 40, "S", True, False, 0, 0.2)
        ElseIf Tipo = 5 Then
            ScriviStringa(gfx, pdfPage, DescrLiv, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin, 190, "S", True, False, 0, 0.2)
            ScriviStringa(gfx, pdfPage, "   ", DimensioneFontAziende, XBrushes.Black, posizionix(2) - 10, TopMargin, Dimensione + 50, "S", True, False, 0, 0.2)
        ElseIf Tipo = 6 Then
            ScriviStringa(gfx, pdfPage, DescrLiv, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin, posizionix(4) - 10 - posizionix(1), "S", True, False, 0, 0.2)
            ScriviStringa(gfx, pdfPage, "   ", DimensioneFontAziende, XBrushes.Black, posizionix(4) - 10, TopMargin, Dimensione + 50, "S", True, False, 0, 0.2)
        Else
            ScriviStringa(gfx, pdfPage, DescrLiv, DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin, posizionix(2) - 20 - posizionix(1), "S", True, False, 0, 0.2)
            ScriviStringa(gfx, pdfPage, "   ", DimensioneFontAziende, XBrushes.Black, posizionix(2) - 10, TopMargin, Dimensione + 10, "S", True, False, 0, 0.2)
        End If

        totcol1 = 0

        totcol1 = 0

        TopMargin = TopMargin + 12
        ' NET INCOME is the sum of every row in each column, with the same
        ' delta-over-second-column percentage.
        gfx.DrawString("NET INCOME", DimensioneFontAziende, XBrushes.Black, posizionix(1), TopMargin)

        For Da = 1 To 3
            If NetIncome(Da) >= 0 Then
                ScriviStringa(gfx, pdfPage, Format(NetIncome(Da), "#,##0"), DimensioneFontAziende, XBrushes.Black, posizionix(Da + 1), TopMargin, 40, "D")
            Else
                ScriviStringa(gfx, pdfPage, Format(-NetIncome(Da), "(#,##0)"), DimensioneFontAziende, XBrushes.Red, posizionix(Da + 1), TopMargin, 40, "D")
            End If
            totcol1 = totcol1 + NetIncome(Da)
        Next
        ' % sul totale ricavi (per ogni livello)
        If NetIncome(2) <> 0 Then
            If NetIncome(3) >= 0 Then
                ScriviStringa(gfx, pdfPage, Format(Math.Abs(NetIncome(3) / NetIncome(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
            Else
                ScriviStringa(gfx, pdfPage, "-" & Format(Math.Abs(NetIncome(3) / NetIncome(2) * 100), "#,##0.0"), DimensioneFont, XBrushes.Red, posizionix(5), TopMargin, 40, "D")
            End If
        Else
            ScriviStringa(gfx, pdfPage, Format(0, "#,##0.0"), DimensioneFont, XBrushes.Black, posizionix(5), TopMargin, 40, "D")
        End If

        TopMargin = TopMargin + 10

        rs.Close()
        ' Stampo in fondo alla pagina data, ora e numero di pagina

        ScriviStringa(gfx, pdfPage, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), DimensioneFont, XBrushes.DarkBlue, 20, Val(pdfPage.Height.ToString) - 10, 200, "S")
        ' The final footer shows the count of pages that got a header, plus one if the closing
        ' lines overflowed.
        ScriviStringa(gfx, pdfPage, "Pagina " & g, DimensioneFont, XBrushes.DarkBlue, pdfPage.Width.Point - 120, Val(pdfPage.Height.ToString) - 10, 100, "D")
        ' The whole document is built before it is passed to CreaPDF.
        CreaPDF(pdf)

        ' Cursore default
        Cursor.Current = Cursors.Default

    End Sub


End Module
