' Builds a landscape A3 PDF that sets two figures per company side by side for each row of the
' QryElenco recordset. Rows are grouped by DescriLivo, with a bold subtotal per group, cumulative
' margin rows, variances and percent-of-revenue rows. StampaConfrontoDirezionale reads the same
' recordset three times. Pass one fills a first page with the companies whose SequenzaReport is
' from 1 to 10. Pass two fills a second page with the companies above 10, and pass three goes back
' over that second page to fill only the aggregate column with sums across all company fields. The
' Totale, TotRicavi and Ricavi accumulators are shared by the drawing steps of a pass, every text
' is placed through ScriviStringa, and the finished document goes to CreaPDF.
Imports System.IO.Directory
Imports System.Net.Mail
Imports ADODB
Imports System.Drawing
Imports System.Drawing.Imaging
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Data.OleDb
Imports System.Drawing.Text

Partial Module Mod_Stampa

    ''' <summary>
    ''' The counter NumEsecuzioni goes 1, 2, 3 as each pass draws its header, and it decides almost
    ''' everything below: which recordset fields are read, how many columns are drawn, where the
    ''' subtotals go and how the pass ends.
    ''' </summary>
    Public Sub StampaConfrontoDirezionale()
        ' Holds the right edge of the last header box drawn, which is later used to place the
        ' date. With ten columns it is 170 + 9 * 100 + 90 = 1160.
        Dim Riga As Long
        Dim MyRs As New ADODB.Recordset
        Dim MyRs1 As New ADODB.Recordset
        ' True at the start of each pass, so the page header is drawn just before that pass's
        ' first row.
        Dim PrimaVolta As Boolean = True
        Dim Colonne, Sequenza As Integer
        ' Group of the previous row. When the current row's DescriLivo differs, the subtotal and
        ' margin block for this old group is drawn first.
        Dim DescriLivoOld As String
        Dim Costi1, Costi2 As Double
        ' Per-group subtotals. In passes one and two, slots 2n-1 and 2n hold the two figures of
        ' company n (slots 1 to 20). In pass three, slots 39 and 40 hold the two aggregate
        ' figures.
        Dim Totale(40) As Double
        ' Stays True until the first record of a pass is processed. Without it, the group change
        ' seen on the very first row, against an empty DescriLivoOld, would draw an empty
        ' subtotal.
        Dim C_RicaviValutaNaz As Boolean = True
        Dim TotColonna1, TotColonna2 As Double
        ' Running sum of all group subtotals closed so far in the pass, which gives the cumulative
        ' margin after each group. It uses the same slot layout as Totale.
        Dim TotRicavi(40) As Double
        Dim PercColonna As Double

        ' DoEvents lets the wait cursor repaint before the long drawing work blocks the UI thread.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim FontDescrizione As New XFont("Calibri", 8, XFontStyle.Regular)
        Dim FontDescrizioneGrassetto As New XFont("Calibri", 8, XFontStyle.Bold)
        Dim x, PercRic As Double
        Dim myPDF As PdfDocument
        myPDF = New PdfDocument()

        With myPDF
            .Info.Title = "Confronto direzionale"
        End With

        Dim myPage As PdfPage
        myPage = myPDF.AddPage
        myPage.Orientation = PageOrientation.Landscape
        myPage.Size = PageSize.A3

        Dim gfx As XGraphics = XGraphics.FromPdfPage(myPage)
        Dim PenNero As New XPen(XColors.Black)
        Dim PenBlu As New XPen(XColors.Blue)
        Dim ColoreSfondo As New SolidBrush(Color.FromArgb(240, 240, 245))
        ' Number of company columns drawn. It is 10 in pass one, 5 in pass two and 1 for the
        ' pass-three header, and it becomes 6 once pass three draws its first margin block.
        Dim NumColonne As Integer = 10
        Dim NumPag As Integer = 1
        ' Number of page headers drawn so far. It is 0 before the first pass and is raised inside
        ' the header step.
        Dim NumEsecuzioni As Integer = 0
        Dim Col1, Col2 As String
        ' Takes the leading five characters, the "dd/MM" part, of each selected date. Each combo
        ' text must have at least five characters, or Substring throws
        ' ArgumentOutOfRangeException.
        Col1 = Frm_ReportsBCo.ComboData1.Text.Substring(0, 5)
        Col2 = Frm_ReportsBCo.ComboData2.Text.Substring(0, 5)

        ' These default column headings are adjusted below from the two dates, and the user can
        ' then override them.
        Dim pFC As String = "Forecast"
        Dim pBG As String = "Budget"

        ' A first date of 01/01 gives "Budget" against "Forecast".
        If Col1 = "01/01" Then
            pFC = "Budget"
            pBG = "Forecast"
        End If
        ' A first date of 31/12 labels the first column "Actual". For example, Col1 "31/12" with
        ' Col2 "01/01" ends as "Actual" against "Budget".
        If Col1 = "31/12" Then
            pFC = "Actual"
            pBG = "Forecast"
            If Col2 = "01/01" Then
                pBG = "Budget"
            End If
        End If
        ' This test runs after the Col1 tests, so if both dates are 31/12 the result is "Forecast"
        ' against "Actual".
        If Col2 = "31/12" Then
            pFC = "Forecast"
            pBG = "Actual"
            If Col1 = "01/01" Then
                pFC = "Budget"
            End If
        End If
        ' When neither date is 01/01 or 31/12, both headings show the date itself. For example,
        ' "30/06" and "30/09" give "Fcs 30/06" and "Fcs 30/09".
        If Col1 <> "01/01" And Col2 <> "01/01" And Col1 <> "31/12" And Col2 <> "31/12" Then
            pFC = "Fcs " & Col1
            pBG = "Fcs " & Col2
        End If

        Dim pAT As String = "Forecast"
        Dim pPY As String = "Actual"

        ' The computed text is offered as the default and can be edited. A cancelled InputBox
        ' returns an empty string, so that heading prints blank. The -1 positions keep the dialog
        ' at its default centred place.
        pFC = InputBox("Titolo colonna 1", "Intestazione colonne", pFC, -1, -1)
        pBG = InputBox("Titolo colonna 2", "Intestazione colonne", pBG, -1, -1)

        ' A static cursor lets MoveFirst rewind the same rows at the end of passes one and two.
        MyRs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' Each iteration is one pass over the whole recordset. The Select Case at the bottom
        ' prepares the next pass or leaves the loop after the third.
        Do

            ' x restarts at 10 on every pass, so pass three starts again at the top of the page
            ' pass two drew on. Every pass advances x by the same amounts, so pass three's figures
            ' land on pass two's rows.
            x = 10
            PrimaVolta = True
            DescriLivoOld = ""
            C_RicaviValutaNaz = True
            ' Created fresh for each pass. It holds the subtotals of the RICAVI group, which serve
            ' as the denominators for the "% RICAVI" rows.
            Dim Ricavi(40) As Double

            While Not MyRs.EOF

                If PrimaVolta = True Then

                    ' The logo is drawn at 90% size, but x moves down by its full height, which
                    ' leaves a small gap before the title band.
                    gfx.DrawImage(Frm_BCo.PictureBox2.Image, 30, x, Frm_BCo.PictureBox2.Width * 0.9, Frm_BCo.PictureBox2.Height * 0.9)
                    x = x + (Frm_BCo.PictureBox2.Height)

                    Dim FontTitolo As New XFont("Calibri", 12, XFontStyle.Bold)
                    ' The title and the month and year written after it sit 20 units above the new
                    ' x, in the space below the logo.
                    ScriviStringa(gfx, myPage, "REPORT DIREZIONALE CASALBA HOLDING YTD", FontTitolo, XBrushes.DarkBlue, 172, x - 20, 350, "C", True, True, 1, 1, False)

                    Dim Mese As String = ""

                    ' The combo text is compared with numbers 1 to 12. Any other value leaves Mese
                    ' empty, so no month is printed.
                    Select Case Frm_ReportsBCo.ComboBoxMeseFine.Text
                        Case 1
                            Mese = "Gennaio"
                        Case 2
                            Mese = "Febbraio"
                        Case 3
                            Mese = "Marzo"
                        Case 4
                            Mese = "Aprile"
                        Case 5
                            Mese = "Maggio"
                        Case 6
                            Mese = "Giugno"
                        Case 7
                            Mese = "Luglio"
                        Case 8
                            Mese = "Agosto"
                        Case 9
                            Mese = "Settembre"
                        Case 10
                            Mese = "Ottobre"
                        Case 11
                            Mese = "Novembre"
                        Case 12
                            Mese = "Dicembre"
                    End Select
                    ScriviStringa(gfx, myPage, Mese, FontTitolo, XBrushes.DarkBlue, 530, x - 20, 60, "C", True, True, 1, 1, False)
                    ScriviStringa(gfx, myPage, Frm_ReportsBCo.ComboAnnoBudget.Text, FontTitolo, XBrushes.DarkBlue, 600, x - 20, 40, "C", True, True, 1, 1, False)

                    gfx.DrawRectangle(PenBlu, ColoreSfondo, 20, x, 140, 40)
                    For Colonne = 1 To NumColonne
                        gfx.DrawRectangle(PenBlu, ColoreSfondo, 170 + (Colonne - 1) * 100, x, 90, 40)
                        gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100, x + 25, 170 + (Colonne - 1) * 100 + 90, x + 25)
                        ' After the last iteration this holds the right edge of the last column
                        ' box, which the date placement at the end of the pass relies on.
                        Riga = 170 + (Colonne - 1) * 100 + 90
                    Next

                    ScriviStringa(gfx, myPage, "SOCIETA'", FontDescrizione, XBrushes.DarkBlue, 120, x + 15, 90, "L", False, False, 0, 1, False)
                    ScriviStringa(gfx, myPage, "DESCRIZIONE", FontDescrizione, XBrushes.DarkBlue, 30, x + 35, 90, "L", False, False, 0, 1, False)

                    Colonne = 0

                    ' Only the first pass reads companies 1 to 10. Passes two and three both read
                    ' the companies above 10, so pass three rewrites pass two's names in the same
                    ' spots.
                    If NumEsecuzioni = 0 Then
                        MyRs1.Open("Select * From AA_Aziende where SequenzaReport < 11 and SequenzaReport >= 1 order By SequenzaReport", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    Else
                        MyRs1.Open("Select * From AA_Aziende where SequenzaReport > 10 order By SequenzaReport", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    End If


                    ' Colonne counts the company rows returned. Each name is centred over its box,
                    ' and the two headings take the left and right 45-unit halves.
                    While Not MyRs1.EOF
                        Colonne = Colonne + 1

                        ScriviStringa(gfx, myPage, MyRs1.Fields("RagSociale").Value, FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100, x + 15, 92, "C", False, False, 0, 1, False)

                        ScriviStringa(gfx, myPage, pFC, FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100, x + 35, 45, "C", False, False, 0, 1, False)
                        ScriviStringa(gfx, myPage, pBG, FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100 + 45, x + 35, 45, "C", False, False, 0, 1, False)

                        MyRs1.MoveNext()
                    End While

                    MyRs1.Close()
                    ' From here until the end of the pass, NumEsecuzioni reads 1, 2 or 3, and
                    ' every layout test below uses that value.
                    NumEsecuzioni = NumEsecuzioni + 1

                    ' Pass two only. After the company loop, Colonne is one past the last company,
                    ' so the 205-wide AGGREGATO box sits right of the companies. With five
                    ' companies that is column 6, starting at 665. Its four sub-headings are 50
                    ' units apart.
                    If NumEsecuzioni = 2 Then
                        Colonne = Colonne + 1
                        gfx.DrawRectangle(PenBlu, ColoreSfondo, 170 + (Colonne - 1) * 100 - 5, x, 205, 40)
                        gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100 - 5, x + 25, 170 + (Colonne - 1) * 100 + 200, x + 25)

                        ScriviStringa(gfx, myPage, "AGGREGATO", FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100, x + 15, 200, "C", False, False, 0, 1, False)

                        ScriviStringa(gfx, myPage, pFC, FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100, x + 35, 50, "C", False, False, 0, 1, False)
                        ScriviStringa(gfx, myPage, pBG, FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100 + 50, x + 35, 50, "C", False, False, 0, 1, False)
                        ScriviStringa(gfx, myPage, "DELTA", FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100 + 100, x + 35, 50, "C", False, False, 0, 1, False)
                        ScriviStringa(gfx, myPage, "%", FontDescrizione, XBrushes.DarkBlue, 170 + (Colonne - 1) * 100 + 150, x + 35, 50, "C", False, False, 0, 1, False)

                    End If

                    PrimaVolta = False
                    ' Moves below the 40-unit header boxes to the first data row.
                    x = x + 40

                End If

                ' Sequenza is reused below as the index into Totale and TotRicavi, starting from
                ' slot 1.
                Sequenza = 0

                ' On the first row of a pass this test is true because DescriLivoOld is empty, but
                ' C_RicaviValutaNaz skips the subtotal and only the group label is drawn.
                If MyRs.Fields("DescriLivo").Value <> DescriLivoOld Then

                    If C_RicaviValutaNaz = False Then
                        ' Closes the previous group with a rule under each company column. When
                        ' the loop ends, Colonne is NumColonne + 1, so pass two's wider rule falls
                        ' under the aggregate column.
                        x = x + 12
                        For Colonne = 1 To NumColonne
                            gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100, x - 8, 170 + (Colonne - 1) * 100 + 90, x - 8)
                        Next
                        If NumEsecuzioni = 2 Then
                            gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100, x - 8, 170 + (Colonne - 1) * 100 + 200, x - 8)
                        End If

                        ' Pass three writes the group subtotal in column 6 only: first figure,
                        ' second figure, their difference and the difference as a share of the
                        ' first. For example, 200 and 150 give a red "(50)" and "-25.0%".
                        If NumEsecuzioni = 3 Then
                            Colonne = 6
                            If Totale(39) >= 0 Then
                                ScriviStringa(gfx, myPage, Format(Totale(39), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, myPage, Format(Totale(39) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                            End If
                            ' Ricavi keeps the revenue subtotal only when the RICAVI group is
                            ' closed. TotRicavi adds every group, so it holds the cumulative
                            ' result after this group.
                            If DescriLivoOld = "RICAVI" Then Ricavi(1) = Totale(39)
                            TotRicavi(1) = TotRicavi(1) + Totale(39)
                            If Totale(40) >= 0 Then
                                ScriviStringa(gfx, myPage, Format(Totale(40), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, myPage, Format(Totale(40) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                            End If
                            If DescriLivoOld = "RICAVI" Then Ricavi(2) = Totale(40)
                            TotRicavi(2) = TotRicavi(2) + Totale(40)

                            If Totale(40) - Totale(39) >= 0 Then
                                ScriviStringa(gfx, myPage, Format(Totale(40) - Totale(39), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                                ScriviStringa(gfx, myPage, Format(If(Totale(39) <> 0, (Totale(40) - Totale(39)) / Totale(39), 0), "#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                            Else
                                ScriviStringa(gfx, myPage, Format(Totale(40) * -1 + Totale(39), "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                                ScriviStringa(gfx, myPage, Format(If(Totale(39) <> 0, Math.Abs((Totale(40) - Totale(39)) / Totale(39)), 0), "-#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                            End If

                            ' Both aggregate slots are cleared so the next group starts from zero.
                            Totale(39) = 0
                            Totale(40) = 0
                        Else
                            ' Passes one and two print the closed group's name and one subtotal
                            ' pair per company.
                            ScriviStringa(gfx, myPage, DescriLivoOld, FontDescrizioneGrassetto, XBrushes.Black, 25, x, 130, "D", False, False, 0, 1, False)

                            ' Sequenza walks the Totale slots in pairs: column 1 uses slots 1 and
                            ' 2, and column 4 uses slots 7 and 8.
                            For Colonne = 1 To NumColonne
                                Sequenza = Sequenza + 1
                                If Totale(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(Totale(Sequenza), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(Totale(Sequenza) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                                End If

                                If DescriLivoOld = "RICAVI" Then Ricavi(Sequenza) = Totale(Sequenza)
                                TotRicavi(Sequenza) = TotRicavi(Sequenza) + Totale(Sequenza)

                                ' The slot is cleared right after being copied into TotRicavi,
                                ' ready for the next group.
                                Totale(Sequenza) = 0

                                Sequenza = Sequenza + 1
                                If Totale(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(Totale(Sequenza), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(Totale(Sequenza) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)

                                End If

                                If DescriLivoOld = "RICAVI" Then Ricavi(Sequenza) = Totale(Sequenza)
                                TotRicavi(Sequenza) = TotRicavi(Sequenza) + Totale(Sequenza)
                                Totale(Sequenza) = 0

                            Next
                        End If

                        ' Every group except RICAVI is followed by a margin block. It is a 35-unit
                        ' yellow box holding three text lines at x - 25, x - 15 and x - 5.
                        If DescriLivoOld <> "RICAVI" Then
                            x = x + 5
                            Colonne = 6
                            If NumEsecuzioni = 3 Then
                                gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + (Colonne - 1) * 100, x, 200, 35)
                            Else
                                For Colonne = 1 To NumColonne
                                    gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + (Colonne - 1) * 100, x, 90, 35)
                                Next
                            End If
                            x = x + 35
                        End If

                        ' The margin name depends on the group just closed. Any group name not
                        ' listed here gets no margin label.
                        If NumEsecuzioni <> 3 Then
                            If DescriLivoOld = "COSTI VARIABILI" Then
                                ScriviStringa(gfx, myPage, "GROSS OPERATING PROFIT", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 25, 130, "D", False, False, 0, 1, False)
                            ElseIf DescriLivoOld = "COSTI FISSI" Then
                                ScriviStringa(gfx, myPage, "EBITDA", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 25, 130, "D", False, False, 0, 1, False)
                            ElseIf DescriLivoOld = "AMMORTAMENTI" Then
                                ScriviStringa(gfx, myPage, "EBIT", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 25, 130, "D", False, False, 0, 1, False)
                            ElseIf DescriLivoOld = "GESTIONE FINANZIARIA" Then
                                ScriviStringa(gfx, myPage, "EBT", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 25, 130, "D", False, False, 0, 1, False)
                            End If
                        End If

                        If DescriLivoOld <> "RICAVI" Then

                            If NumEsecuzioni <> 3 Then
                                ScriviStringa(gfx, myPage, "SCOSTAMENTO", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 15, 130, "D", False, False, 0, 1, False)
                                ScriviStringa(gfx, myPage, "% RICAVI", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 5, 130, "D", False, False, 0, 1, False)
                            End If

                            ' In pass three the loop range below becomes 6 To 5, so the loop body
                            ' is skipped and Colonne stays 6. NumColonne also stays 6 for the rest
                            ' of the pass, so the later separator loops draw six rules.
                            Sequenza = 0
                            Colonne = 1
                            If NumEsecuzioni = 3 Then
                                Colonne = 6
                                NumColonne = 6
                            End If

                            Dim Fine As Integer = 0
                            If NumEsecuzioni = 3 Then
                                Fine = 1
                            End If

                            ' For each company, the top line shows both cumulative figures. The
                            ' second line shows the first minus the second, and that gap as a
                            ' share of the second. The third line shows each figure as a share of
                            ' its revenue subtotal. For example, 120 and 100 with revenue 400 and
                            ' 400 give 20, 20%, then 30% and 25%.
                            For Colonne = Colonne To NumColonne - Fine

                                Sequenza = Sequenza + 1
                                If TotRicavi(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 25, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 25, 45, "D", False, False, 0, 1, False)
                                End If

                                ' A negative gap is printed in red parentheses. 100 against 120
                                ' gives "(20)".
                                If TotRicavi(Sequenza) - TotRicavi(Sequenza + 1) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) - TotRicavi(Sequenza + 1), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 15, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1 + TotRicavi(Sequenza + 1), "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 15, 45, "D", False, False, 0, 1, False)
                                End If

                                ' When the first cumulative figure is zero, the gap percentage is
                                ' printed as 0%.
                                If TotRicavi(Sequenza) <> 0 Then
                                    PercColonna = (TotRicavi(Sequenza) - TotRicavi(Sequenza + 1)) / TotRicavi(Sequenza + 1)
                                Else
                                    PercColonna = 0
                                End If
                                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 15, 45, "D", False, False, 0, 1, False)

                                ' The revenue share is 0% when this column has no RICAVI subtotal.
                                If Ricavi(Sequenza) <> 0 Then
                                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                                Else
                                    PercColonna = 0
                                End If
                                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 5, 45, "D", False, False, 0, 1, False)

                                Sequenza = Sequenza + 1
                                If TotRicavi(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 25, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 45, x - 25, 45, "D", False, False, 0, 1, False)
                                End If

                                If Ricavi(Sequenza) <> 0 Then
                                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                                Else
                                    PercColonna = 0
                                End If
                                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 5, 45, "D", False, False, 0, 1, False)

                            Next


                            ' The aggregate margin is drawn in the third pass only, from the running
                            ' totals kept in TotRicavi(1) and (2).
                            If NumEsecuzioni = 3 Then
                                ' Sequenza goes from 0 to 1 here, so the aggregate reads
                                ' TotRicavi(1) and (2) in column 6.
                                Sequenza = Sequenza + 1
                                If TotRicavi(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 25, 50, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 25, 50, "D", False, False, 0, 1, False)
                                End If

                                ' Here the gap is the second figure minus the first, divided by
                                ' the first, which is the opposite direction from the company
                                ' columns. For example, 100 and 80 give a red "(20)" and "-20.0%".
                                If TotRicavi(Sequenza) <> 0 Then
                                    PercColonna = (TotRicavi(Sequenza + 1) - TotRicavi(Sequenza)) / TotRicavi(Sequenza)
                                Else
                                    PercColonna = 0
                                End If

                                If TotRicavi(Sequenza + 1) - TotRicavi(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza + 1) - TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 100, x - 25, 50, "D", False, False, 0, 1, False)
                                    ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0.0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x - 25, 45, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza + 1) * -1 + TotRicavi(Sequenza), "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 100, x - 25, 50, "D", False, False, 0, 1, False)
                                    ScriviStringa(gfx, myPage, Format(Math.Abs(PercColonna), "-#,##0.0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x - 25, 45, "D", False, False, 0, 1, False)
                                End If
                                If Ricavi(Sequenza) <> 0 Then
                                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                                Else
                                    PercColonna = 0
                                End If
                                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 5, 50, "D", False, False, 0, 1, False)

                                Sequenza = Sequenza + 1
                                If TotRicavi(Sequenza) >= 0 Then
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x - 25, 50, "D", False, False, 0, 1, False)
                                Else
                                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 50, x - 25, 50, "D", False, False, 0, 1, False)
                                End If

                                If Ricavi(Sequenza) <> 0 Then
                                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                                Else
                                    PercColonna = 0
                                End If
                                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 5, 50, "D", False, False, 0, 1, False)
                            End If

                        End If

                    End If

                    ' The extra 10 units separate groups. Pass three keeps this spacing even
                    ' though it prints no label.
                    x = x + 10

                    If NumEsecuzioni <> 3 Then ScriviStringa(gfx, myPage, MyRs.Fields("DescriLivo").Value, FontDescrizione, XBrushes.DarkBlue, 25, x, 60, "S", False, False, 0, 1, False)
                End If

                ' Each detail row sits 8 units below the previous one.
                x = x + 8 ' Descrizione voci
                If NumEsecuzioni <> 3 Then
                    ScriviStringa(gfx, myPage, MyRs.Fields("Descri").Value, FontDescrizione, XBrushes.Black, 35, x, 100, "S", False, False, 0, 1, False)

                    ' Pass one reads fields 4 to 23 and pass two reads fields 24 to 33, two per
                    ' company. Subtracting SequenzaTot maps them onto Totale from slot 1. For
                    ' example, pass two's second company reads fields 26 and 27 into Totale(3) and
                    ' (4).
                    Sequenza = 3
                    Dim SequenzaTot As Integer = 3
                    If NumEsecuzioni = 2 Then Sequenza = 23 : SequenzaTot = 23
                    For Colonne = 1 To NumColonne
                        Sequenza = Sequenza + 1

                        ' Negative values are negated and printed in red parentheses. -1500 shows
                        ' as "(1,500)".
                        If MyRs.Fields(Sequenza).Value >= 0 Then
                            ScriviStringa(gfx, myPage, Format(MyRs.Fields(Sequenza).Value, "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfx, myPage, Format(-MyRs.Fields(Sequenza).Value, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                        End If
                        Totale(Sequenza - SequenzaTot) = Totale(Sequenza - SequenzaTot) + MyRs.Fields(Sequenza).Value

                        Sequenza = Sequenza + 1
                        If MyRs.Fields(Sequenza).Value >= 0 Then
                            ScriviStringa(gfx, myPage, Format(MyRs.Fields(Sequenza).Value, "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(gfx, myPage, Format(-MyRs.Fields(Sequenza).Value, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)
                        End If
                        Totale(Sequenza - SequenzaTot) = Totale(Sequenza - SequenzaTot) + MyRs.Fields(Sequenza).Value

                    Next
                Else
                    ' Pass three sums every first field (4, 6, 8, …) into Tot1 and every second
                    ' field (5, 7, 9, …) into Tot2, across all company pairs in the row. For
                    ' example, fields 4 to 7 holding 10, 5, 20 and 15 give 30 and 20.
                    Dim Tot1, Tot2 As Double
                    Tot1 = 0
                    Tot2 = 0
                    For Sequenza = 4 To MyRs.Fields.Count - 1 Step +2
                        Tot1 = Tot1 + MyRs.Fields(Sequenza).Value
                        Tot2 = Tot2 + MyRs.Fields(Sequenza + 1).Value
                    Next

                    Colonne = 6
                    If Tot1 >= 0 Then
                        ScriviStringa(gfx, myPage, Format(Tot1, "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, myPage, Format(-Tot1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                    End If

                    ' The row totals feed the group subtotal that is drawn at the next group
                    ' change or at the end of the pass.
                    Totale(39) = Totale(39) + Tot1
                    Sequenza = Sequenza + 1

                    If Tot2 >= 0 Then
                        ScriviStringa(gfx, myPage, Format(Tot2, "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, myPage, Format(-Tot2, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                    End If
                    Totale(40) = Totale(40) + Tot2

                    ' The gap is Tot2 minus Tot1. Its percentage is printed only when Tot1 is
                    ' non-zero, so otherwise the cell stays empty. For example, 30 and 20 give a
                    ' red "(10)" and "-33.3%".
                    If Tot2 - Tot1 >= 0 Then
                        ScriviStringa(gfx, myPage, Format(Tot2 - Tot1, "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                        If Tot1 <> 0 Then ScriviStringa(gfx, myPage, Format(Math.Abs((Tot2 - Tot1) / Tot1), "#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, myPage, Format(-Tot2 + Tot1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                        If Tot1 <> 0 Then ScriviStringa(gfx, myPage, Format((-Tot2 + Tot1) / Tot1, "-#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                    End If

                End If

                ' Stores this row's group for the next comparison. Clearing C_RicaviValutaNaz lets
                ' the next group change draw a subtotal.
                DescriLivoOld = MyRs.Fields("DescriLivo").Value
                C_RicaviValutaNaz = False

                MyRs.MoveNext()

            End While

            ' After the last row, the final group is closed the same way as at a group change, but
            ' without testing for a change.
            x = x + 12

            For Colonne = 1 To NumColonne
                gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100, x - 8, 170 + (Colonne - 1) * 100 + 90, x - 8)
            Next
            If NumEsecuzioni = 2 Then
                gfx.DrawLine(PenBlu, 170 + (Colonne - 1) * 100, x - 8, 170 + (Colonne - 1) * 100 + 200, x - 8)
            End If

            Sequenza = 0
            ' The last group's name is also written in pass three, over pass two's text at the
            ' same spot.
            ScriviStringa(gfx, myPage, DescriLivoOld, FontDescrizioneGrassetto, XBrushes.Black, 25, x, 130, "D", False, False, 0, 1, False)

            ' Same aggregate subtotal as in the group-change step. Ricavi is not updated at this
            ' point.
            If NumEsecuzioni = 3 Then
                Colonne = 6
                If Totale(39) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(Totale(39), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(Totale(39) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 50, "D", False, False, 0, 1, False)
                End If
                TotRicavi(1) = TotRicavi(1) + Totale(39)
                If Totale(40) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(Totale(40), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(Totale(40) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 50, x, 50, "D", False, False, 0, 1, False)
                End If
                TotRicavi(2) = TotRicavi(2) + Totale(40)
                If Totale(40) - Totale(39) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(Totale(40) - Totale(39), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, myPage, Format(If(Totale(39) <> 0, (Totale(40) - Totale(39)) / Totale(39), 0), "#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(Totale(40) * -1 + Totale(39), "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 100, x, 50, "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, myPage, Format(If(Totale(39) <> 0, Math.Abs((Totale(40) - Totale(39)) / Totale(39)), 0), "-#,##0.0%"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x, 50, "D", False, False, 0, 1, False)
                End If

                Totale(39) = 0
                Totale(40) = 0
            Else

                ' Passes one and two print the final group's pairs and open a yellow box under
                ' each column for the NET INCOME block.
                For Colonne = 1 To NumColonne
                    Sequenza = Sequenza + 1
                    If Totale(Sequenza) >= 0 Then
                        ScriviStringa(gfx, myPage, Format(Totale(Sequenza), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, myPage, Format(Totale(Sequenza) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100, x, 45, "D", False, False, 0, 1, False)
                    End If
                    TotRicavi(Sequenza) = TotRicavi(Sequenza) + Totale(Sequenza)
                    Totale(Sequenza) = 0

                    Sequenza = Sequenza + 1
                    If Totale(Sequenza) >= 0 Then
                        ScriviStringa(gfx, myPage, Format(Totale(Sequenza), "#,##0"), FontDescrizioneGrassetto, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(gfx, myPage, Format(Totale(Sequenza) * -1, "(#,##0)"), FontDescrizioneGrassetto, XBrushes.Red, 170 + (Colonne - 1) * 100 + 45, x, 45, "D", False, False, 0, 1, False)
                    End If
                    TotRicavi(Sequenza) = TotRicavi(Sequenza) + Totale(Sequenza)
                    Totale(Sequenza) = 0

                    gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + (Colonne - 1) * 100, x + 5, 90, 35)

                Next
            End If
            ' Colonne is NumColonne + 1 after the loop, so this wide box sits under pass two's
            ' aggregate column.
            If NumEsecuzioni = 2 Then
                gfx.DrawRectangle(PenBlu, XBrushes.LightYellow, 170 + (Colonne - 1) * 100, x + 5, 200, 35)
            End If
            ' Moves past the 35-unit box plus its 5-unit gap. The three label lines below sit
            ' inside it.
            x = x + 40

            ' NET INCOME is printed whatever the name of the last group.
            ScriviStringa(gfx, myPage, "NET INCOME", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 25, 130, "D", False, False, 0, 1, False)
            ScriviStringa(gfx, myPage, "SCOSTAMENTO", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 15, 130, "D", False, False, 0, 1, False)
            ScriviStringa(gfx, myPage, "% RICAVI", FontDescrizioneGrassetto, XBrushes.Black, 25, x - 5, 130, "D", False, False, 0, 1, False)

            ' Same cumulative margin layout as after each group. In pass three the loop is skipped
            ' and only the aggregate block below runs.
            Sequenza = 0
            Colonne = 1
            If NumEsecuzioni = 3 Then
                Colonne = 6
                NumColonne = 6
            End If

            Dim Fine1 As Integer = 0
            If NumEsecuzioni = 3 Then
                Fine1 = 1
            End If

            For Colonne = Colonne To NumColonne - Fine1

                Sequenza = Sequenza + 1
                If TotRicavi(Sequenza) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 25, 45, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 25, 45, "D", False, False, 0, 1, False)
                End If

                If TotRicavi(Sequenza) - TotRicavi(Sequenza + 1) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) - TotRicavi(Sequenza + 1), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 15, 45, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1 + TotRicavi(Sequenza + 1), "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 15, 45, "D", False, False, 0, 1, False)
                End If

                If TotRicavi(Sequenza) <> 0 Then
                    PercColonna = (TotRicavi(Sequenza) - TotRicavi(Sequenza + 1)) / TotRicavi(Sequenza + 1)
                Else
                    PercColonna = 0
                End If
                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 15, 45, "D", False, False, 0, 1, False)

                If Ricavi(Sequenza) <> 0 Then
                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                Else
                    PercColonna = 0
                End If
                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 5, 45, "D", False, False, 0, 1, False)

                Sequenza = Sequenza + 1
                If TotRicavi(Sequenza) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 25, 45, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 45, x - 25, 45, "D", False, False, 0, 1, False)
                End If

                If Ricavi(Sequenza) <> 0 Then
                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                Else
                    PercColonna = 0
                End If
                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 45, x - 5, 45, "D", False, False, 0, 1, False)

            Next


            ' This aggregate NET INCOME block for pass three uses the same signs and percentages
            ' as the margin block inside the row loop.
            If NumEsecuzioni = 3 Then
                Sequenza = Sequenza + 1
                If TotRicavi(Sequenza) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 25, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100, x - 25, 50, "D", False, False, 0, 1, False)
                End If

                If TotRicavi(Sequenza) <> 0 Then
                    PercColonna = (TotRicavi(Sequenza + 1) - TotRicavi(Sequenza)) / TotRicavi(Sequenza)
                Else
                    PercColonna = 0
                End If

                If TotRicavi(Sequenza + 1) - TotRicavi(Sequenza) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza + 1) - TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 100, x - 25, 50, "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0.0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x - 25, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza + 1) * -1 + TotRicavi(Sequenza), "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 100, x - 25, 50, "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, myPage, Format(Math.Abs(PercColonna), "-#,##0.0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 150, x - 25, 50, "D", False, False, 0, 1, False)
                End If
                If Ricavi(Sequenza) <> 0 Then
                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                Else
                    PercColonna = 0
                End If
                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100, x - 5, 45, "D", False, False, 0, 1, False)

                Sequenza = Sequenza + 1
                If TotRicavi(Sequenza) >= 0 Then
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza), "#,##0"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x - 25, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(gfx, myPage, Format(TotRicavi(Sequenza) * -1, "(#,##0)"), FontDescrizione, XBrushes.Red, 170 + (Colonne - 1) * 100 + 50, x - 25, 50, "D", False, False, 0, 1, False)
                End If

                If Ricavi(Sequenza) <> 0 Then
                    PercColonna = TotRicavi(Sequenza) / Ricavi(Sequenza)
                Else
                    PercColonna = 0
                End If
                ScriviStringa(gfx, myPage, Format(PercColonna, "#,##0%"), FontDescrizione, XBrushes.Black, 170 + (Colonne - 1) * 100 + 50, x - 5, 50, "D", False, False, 0, 1, False)

            End If

            ' Slots 1 to 20 of all three arrays are cleared here. Slots 39 and 40 were already
            ' cleared after each subtotal, so the next pass starts from zero.
            For Colonne = 1 To 20
                Totale(Colonne) = 0
                Ricavi(Colonne) = 0
                TotRicavi(Colonne) = 0
            Next

            ' Footer line under the last margin block.
            ScriviStringa(gfx, myPage, "Ufficio controllo gestione", FontDescrizione, XBrushes.Black, 172, x + 15, 150, "S", False, False, 0, 1, False)

            Select Case NumEsecuzioni

                Case 1
                    ' After pass one, the date is placed 100 units left of the right edge of
                    ' column 10, at 1060. A new page is then opened for the five companies above
                    ' 10, and MoveFirst rewinds the rows.
                    ScriviStringa(gfx, myPage, Format(Now, "dd/MM/yyyy"), FontDescrizione, XBrushes.Black, Riga - 100, x + 15, 100, "D", False, False, 0, 1, False)
                    x = 30
                    myPage = myPDF.AddPage
                    myPage.Orientation = PageOrientation.Landscape
                    myPage.Size = PageSize.A3
                    gfx = XGraphics.FromPdfPage(myPage)
                    PrimaVolta = True
                    NumColonne = 5
                    NumPag = 11
                    MyRs.MoveFirst()
                Case 2
                    ' After pass two, the date goes to the right of the last box: Riga is 660 with
                    ' five columns, so the date is at 750. No page is added, so pass three draws
                    ' on this same page, and NumColonne 1 makes its header draw a single box.
                    ScriviStringa(gfx, myPage, Format(Now, "dd/MM/yyyy"), FontDescrizione, XBrushes.Black, Riga + 90, x + 15, 120, "D", False, False, 0, 1, False)
                    x = 30
                    PrimaVolta = True
                    NumColonne = 1
                    NumPag = 18
                    MyRs.MoveFirst()
                ' After pass three, NumEsecuzioni is 3 and the loop ends.
                Case Else
                    Exit Do

            End Select

        Loop

        MyRs.Close()

        ' The finished document is handed to CreaPDF.
        CreaPDF(myPDF)

        Cursor.Current = Cursors.Default

    End Sub

End Module
