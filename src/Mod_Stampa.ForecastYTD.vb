' Builds a multi-page A3 landscape PDF report that compares budget and actual amounts at four
' quarter-end dates, reading rows from the query in ModVariabili.QryElenco. A single loop walks
' the recordset. When the vertical cursor nears the page bottom it starts a new page with
' headings. When the DescriLivo value changes it prints a subtotal and a cumulative line. It then
' prints the current row's four quarter groups. Section sums live in vettoreTotSez, which is
' cleared after each subtotal, and running sums across sections live in vettoreTot; both use slots
' 3 to 6 for budget and 7 to 10 for actual, matching the recordset field ordinals. After the last
' record the loop makes one extra pass so the final subtotal is printed before the column lines,
' the footer and CreaPDF.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.IO.IsolatedStorage
Imports System.Drawing


Partial Module Mod_Stampa


    Public Sub StampaForecastYTD()
        Dim i As Double
        Dim d1 As Double, d2 As Double
        Dim DataFine As Date
        Dim Posizione As Integer, Pilota As Boolean
        Dim XOrizzontale As Double, YVerticale As Double
        Dim rsAz As New Recordset
        Dim i1 As Integer
        Dim Quante As Integer, Descr As String, Annotazioni As String, Linea As Integer
        Dim TipoRec As String
        Dim vcont() As Integer
        Dim Denaro As Double
        Dim vettoreTot(0 To 40) As Double
        Dim NomeFile As String
        Dim X As Integer, Tipo As String
        Dim DodicesimeSchermo As Integer
        Dim rs As New Recordset
        Dim LivelloGenerale As String, Fila As Integer
        Dim Errore As Boolean, CapoSezione As String
        Dim PrimoGiro As Boolean
        Dim v() As String, Quale As Integer
        Dim vettoreTotSez(0 To 40) As Double
        Dim Scostamento As Double
        Dim Verde As Boolean, Valore As Double
        Dim PosizionePdf As Long
        Dim Dipende As String
        Dim PosTemp As Integer
        Dim lFormat As String

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim fontTesto As XFont = New XFont("Calibri", 8, XFontStyle.Regular)
        Dim fontTestoB As XFont = New XFont("Calibri", 8, XFontStyle.Bold)
        Dim fontTestoBGrande As XFont = New XFont("Calibri", 10, XFontStyle.Bold)
        Dim fontTestoG As XFont = New XFont("Calibri", 10)

        ' Create a new PDF document
        Dim document As PdfDocument = New PdfDocument()
        document.Info.Title = "Forecast YTD"

        ' Create an empty page
        Dim page As PdfPage = document.AddPage()
        ' Rows continue on further pages of the same format as needed.
        page.Orientation = PageOrientation.Landscape
        ' Portrait or Landscape
        page.Size = PageSize.A3

        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)

        Dim penNero As XPen = New XPen(XColors.Black)
        Dim penBlue As XPen = New XPen(XColors.Blue)

        Dim BrushVerdeChiaro As New System.Drawing.SolidBrush(Color.FromArgb(240, 240, 245))

        ' The values set here and just below are not read again anywhere in this method.
        Quante = 10

        Dim RadiceOk As Boolean
        Dim CurrentX As Long = 1148
        'X orizzontale corrente

        DodicesimeSchermo = 1
        Linea = 0

        ' The query must expose DescriLivo, Descri
        ' and the ordinal fields 3 to 10, with rows grouped by level.
        rs.Open(ModVariabili.QryElenco, ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)


        YVerticale = 10
        PrimoGiro = True
        CapoSezione = "" ' cambiamenti di capoSezione '
        Pilota = True
        ' On an empty recordset this condition is already true, so the loop is skipped. After the
        ' first row Pilota is False, so the loop runs once more at EOF, and that pass prints the
        ' last section's total.
        Do Until Pilota = True And rs.EOF = True
            ' A row is started only while it begins more than 100 points above the page bottom.
            ' Before switching pages, the four blue separators are drawn down to the current row,
            ' starting 20 points above PosTemp.
            If YVerticale > page.Height.Point - 100 Then
                For Quale = 1 To 4
                    gfx.DrawLine(penBlue, 270 + ((Quale - 1) * 220) - 2, PosTemp - 20, 270 + ((Quale - 1) * 220) - 2, YVerticale + 5)
                Next
                gfx.Dispose()
                page = document.AddPage()
                page.Orientation = PageOrientation.Landscape
                page.Size = PageSize.A3
                gfx = XGraphics.FromPdfPage(page)
                PrimoGiro = True
            End If
            ' Headings are drawn on the first page and again after every page break.
            If PrimoGiro = True Then
                YVerticale = 50
                Dim LarghezzaPagina As Integer
                ' The page width is used to centre the 300-point title box: (width / 2) - 150.
                LarghezzaPagina = page.Width
                Dim Intestazione As XFont = New XFont("Calibri", 12, XFontStyle.Bold)

                ' This needs ComboBox1 to hold at least two characters, since Substring(0, 2)
                ' fails on shorter text. Single quotes in the code are doubled before being placed
                ' in the SQL literal.
                rsAz.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfx, page, rsAz.Fields("RagSociale").Value, Intestazione, XBrushes.Black, 30, YVerticale - 20, 300, "S", False)
                rsAz.Close()

                ' The year box sits 20 points to the right of the 300-point title box.
                ScriviStringa(gfx, page, "FORECAST YEAR TO DATE", Intestazione, XBrushes.DarkBlue, ((LarghezzaPagina) / 2) - 150, YVerticale - 20, 300, "C", True, True, 1)
                ScriviStringa(gfx, page, Frm_ReportsBCo.ComboAnnoBudget.Text, Intestazione, XBrushes.DarkBlue, ((LarghezzaPagina) / 2) - 150 + 300 + 20, YVerticale - 20, 40, "C", True, True, 1)


                YVerticale = YVerticale + 10
                ScriviStringa(gfx, page, "Conto", fontTestoG, XBrushes.DarkBlue, 30, YVerticale + 15, 80, "S")
                ScriviStringa(gfx, page, "Descrizione", fontTestoG, XBrushes.DarkBlue, 100, YVerticale + 15, 150, "S")
                ' Each quarter group starts at 270 + (Quale - 1) * 220, so the groups start at
                ' 270, 490, 710 and 930. Inside a group, the budget, actual, delta and percentage
                ' cells start at offsets 0, 55, 110 and 165.
                For Quale = 1 To 4
                    Select Case Quale
                        Case 1
                            ScriviStringa(gfx, page, "31 Marzo", fontTestoBGrande, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220), YVerticale, 180, "C")

                        Case 2
                            ScriviStringa(gfx, page, "30 Giugno", fontTestoBGrande, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220), YVerticale, 180, "C")

                        Case 3
                            ScriviStringa(gfx, page, "30 Settembre", fontTestoBGrande, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220), YVerticale, 180, "C")

                        Case 4
                            ScriviStringa(gfx, page, "31 Dicembre", fontTestoBGrande, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220), YVerticale, 180, "C")
                    End Select
                    ScriviStringa(gfx, page, "BUDGET", fontTestoG, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220), YVerticale + 15, 55, "C")
                    ScriviStringa(gfx, page, "ACTUAL", fontTestoG, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220) + 55, YVerticale + 15, 55, "C")
                    ScriviStringa(gfx, page, "Delta", fontTestoG, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220) + 110, YVerticale + 15, 55, "C")
                    ScriviStringa(gfx, page, "%", fontTestoG, XBrushes.DarkBlue, 270 + ((Quale - 1) * 220) + 165, YVerticale + 15, 45, "C")

                Next


                gfx.DrawLine(penBlue, 30, YVerticale + 25, 1160, YVerticale + 25)

                PrimoGiro = False
                YVerticale = YVerticale + 40
                ' PosTemp marks where the vertical separators start on this page: 20 points below
                ' the heading line's baseline reference.
                PosTemp = YVerticale + 20
            End If
            Fila = 0

            Try
                ' At EOF reading a field raises an exception. LivelloGenerale then becomes empty,
                ' which forces the section-change branch below on the final pass.
                If Not IsDBNull(rs.Fields("DescriLivo").Value) Then
                    LivelloGenerale = rs.Fields("DescriLivo").Value
                Else
                    LivelloGenerale = ""
                End If
            Catch exA As Exception
                LivelloGenerale = ""
            End Try

            ' On the very first row Pilota is True, so no subtotal is printed; only the new
            ' level's name is written.
            If LivelloGenerale <> CapoSezione Or rs.EOF = True Then
                If Pilota = False Then
                    YVerticale = YVerticale + 12
                    Fila = 2
                    ScriviStringa(gfx, page, "TOTALE " & CapoSezione, fontTestoBGrande, XBrushes.Black, 30, YVerticale, 150, "S")

                    For Quale = 1 To 4
                        Fila = Fila + 1
                        ' Negative amounts are printed as their absolute value in parentheses and
                        ' in red. For example, -1500 appears as (1,500).
                        If vettoreTotSez(Fila) >= 0 Then
                            ScriviStringa(gfx, page, Format(vettoreTotSez(Fila), "#,##0"), fontTestoB, XBrushes.Black, 270 + ((Quale - 1) * 220), YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-vettoreTotSez(Fila), "(#,##0)"), fontTestoB, XBrushes.Red, 270 + ((Quale - 1) * 220), YVerticale, 55, "D")
                        End If
                        ' Before the section slots are cleared, each section subtotal is added
                        ' into the running totals.
                        vettoreTot(Fila) = vettoreTot(Fila) + (vettoreTotSez(Fila))
                        If vettoreTotSez(Fila + 4) >= 0 Then
                            ScriviStringa(gfx, page, Format(vettoreTotSez(Fila + 4), "#,##0"), fontTestoB, XBrushes.Black, 270 + ((Quale - 1) * 220) + 55, YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-vettoreTotSez(Fila + 4), "(#,##0)"), fontTestoB, XBrushes.Red, 270 + ((Quale - 1) * 220) + 55, YVerticale, 55, "D")
                        End If
                        vettoreTot(Fila + 4) = vettoreTot(Fila + 4) + (vettoreTotSez(Fila + 4))

                        ' Delta is actual minus budget. For example, budget 200 and actual 250
                        ' give 50.
                        Denaro = vettoreTotSez(Fila + 4) - vettoreTotSez(Fila)
                        If Denaro >= 0 Then
                            ScriviStringa(gfx, page, Format(Denaro, "#,##0"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 110, YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-Denaro, "(#,##0)"), fontTesto, XBrushes.Red, 270 + ((Quale - 1) * 220) + 110, YVerticale, 55, "D")
                        End If
                        ' The percentage is delta divided by budget, and the % format multiplies
                        ' by 100, so 50 / 200 prints as 25%. A zero budget prints 0% when actual
                        ' is also zero and 100% otherwise, which avoids dividing by zero.
                        If vettoreTotSez(Fila) <> 0 Then
                            Denaro = (vettoreTotSez(Fila + 4) - vettoreTotSez(Fila)) / (vettoreTotSez(Fila))
                            ScriviStringa(gfx, page, Format(Denaro, "#,##0%"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                        Else
                            If vettoreTotSez(Fila + 4) = 0 Then
                                ScriviStringa(gfx, page, "0%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                            Else
                                ScriviStringa(gfx, page, "100%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                            End If
                        End If
                        ' Clearing these slots starts the next section from zero.
                        vettoreTotSez(Fila) = 0
                        vettoreTotSez(Fila + 4) = 0
                    Next

                    YVerticale = YVerticale + 15
                    ' The cumulative line gets a label only for these four section names. Any
                    ' other name leaves the label cell blank but still prints the figures.
                    Select Case CapoSezione

                        Case Is = "COSTI VARIABILI"
                            ScriviStringa(gfx, page, "GROSS OPERATING PROFIT", fontTestoBGrande, XBrushes.Black, 30, YVerticale, 130, "S")
                        Case Is = "COSTI FISSI"
                            ScriviStringa(gfx, page, "EBITDA", fontTestoBGrande, XBrushes.Black, 30, YVerticale, 130, "S")
                        Case Is = "AMMORTAMENTI"
                            ScriviStringa(gfx, page, "EBIT", fontTestoBGrande, XBrushes.Black, 30, YVerticale, 130, "S")
                        Case Is = "GESTIONE FINANZIARIA"
                            ScriviStringa(gfx, page, "EBT", fontTestoBGrande, XBrushes.Black, 30, YVerticale, 130, "S")

                    End Select
                    Fila = 2
                    ' The cumulative figures are plain sums of every section printed so far. After
                    ' the RICAVI section no cumulative line is drawn, and the cursor is moved back
                    ' up instead.
                    If CapoSezione <> "RICAVI" Then
                        For Quale = 1 To 4
                            Fila = Fila + 1
                            If vettoreTot(Fila) >= 0 Then
                                ' The cumulative cells are shifted 5 points right and are 5 points
                                ' narrower than the subtotal cells, and they pass an extra True
                                ' argument to ScriviStringa. The zero-budget branches below still
                                ' use the unshifted position.
                                ScriviStringa(gfx, page, Format(vettoreTot(Fila), "#,##0"), fontTestoB, XBrushes.Black, 270 + ((Quale - 1) * 220) + 5, YVerticale, 50, "D", True)
                            Else
                                ScriviStringa(gfx, page, Format(-vettoreTot(Fila), "(#,##0)"), fontTestoB, XBrushes.Red, 270 + ((Quale - 1) * 220) + 5, YVerticale, 50, "D", True)
                            End If

                            'legge B
                            If vettoreTot(Fila + 4) >= 0 Then
                                ScriviStringa(gfx, page, Format(vettoreTot(Fila + 4), "#,##0"), fontTestoB, XBrushes.Black, 270 + ((Quale - 1) * 220) + 60, YVerticale, 50, "D", True)
                            Else
                                ScriviStringa(gfx, page, Format(-vettoreTot(Fila + 4), "(#,##0)"), fontTestoB, XBrushes.Red, 270 + ((Quale - 1) * 220) + 60, YVerticale, 50, "D", True)
                            End If


                            Denaro = vettoreTot(Fila + 4) - vettoreTot(Fila)

                            If Denaro >= 0 Then
                                ScriviStringa(gfx, page, Format(Denaro, "#,##0"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 115, YVerticale, 50, "D", True)
                            Else
                                ScriviStringa(gfx, page, Format(-Denaro, "(#,##0)"), fontTesto, XBrushes.Red, 270 + ((Quale - 1) * 220) + 115, YVerticale, 50, "D", True)
                            End If

                            'Percentuale
                            If vettoreTot(Fila) <> 0 Then
                                Denaro = (vettoreTot(Fila + 4) - vettoreTot(Fila)) / (vettoreTot(Fila))
                                ScriviStringa(gfx, page, Format(Denaro, "#,##0%"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 170, YVerticale, 40, "D", True)
                            Else
                                If vettoreTot(Fila + 4) = 0 Then
                                    ScriviStringa(gfx, page, "0%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                                Else
                                    ScriviStringa(gfx, page, "100%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                                End If
                            End If
                        Next
                    Else
                        ' This undoes the 15-point step above and offsets the +20 below, so after
                        ' RICAVI the next level name sits 15 points lower rather than 35.
                        YVerticale = YVerticale - 20
                    End If ' non è ricavi
                    ' This is the extra EOF pass; no row data is read after the final totals.
                    If rs.EOF = True Then
                        Exit Do
                    End If
                End If

                YVerticale = YVerticale + 20
                'Descrizione linea principale
                ScriviStringa(gfx, page, LivelloGenerale, fontTestoG, XBrushes.Black, 30, YVerticale, 80, "S")
            End If
            'Descrizione
            If Pilota = False Then YVerticale = YVerticale + 15
            ' Only the first record sets PosTemp here. It pins the separators on the first page to
            ' that record's line.
            If Pilota = True Then
                PosTemp = YVerticale
            End If

            ' A null or missing Descri leaves the description cell empty without stopping the
            ' report.
            Try
                If Not IsDBNull(rs.Fields("Descri").Value) Then
                    ScriviStringa(gfx, page, rs.Fields("Descri").Value, fontTestoG, XBrushes.Black, 100, YVerticale, 150, "S")
                End If
            Catch exD As Exception
            End Try
            ' Fields 3 to 6 hold budget for quarters 1 to 4, and field Fila + 4 holds the matching
            ' actual. For example, quarter 2 reads fields 4 and 8.
            Fila = 2
            X = 3
            For Quale = 1 To 4
                Fila = Fila + 1
                Try

                    ' If a quarter's budget is null, the whole group is skipped, including its
                    ' actual. If a later field fails, the exception is swallowed for that quarter
                    ' only, and some cells may already have been drawn.
                    If Not IsDBNull(rs.Fields(Fila).Value) Then


                        If rs.Fields(Fila).Value >= 0 Then
                            ScriviStringa(gfx, page, Format(rs.Fields(Fila).Value, "#,##0"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220), YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-rs.Fields(Fila).Value, "(#,##0)"), fontTesto, XBrushes.Red, 270 + ((Quale - 1) * 220), YVerticale, 55, "D")
                        End If
                        ' Row values are added into the section slots only when the budget is not
                        ' null.
                        vettoreTotSez(Fila) = vettoreTotSez(Fila) + (rs.Fields(Fila).Value)


                        If rs.Fields(Fila + 4).Value >= 0 Then
                            ScriviStringa(gfx, page, Format(rs.Fields(Fila + 4).Value, "#,##0"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 55, YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-rs.Fields(Fila + 4).Value, "(#,##0)"), fontTesto, XBrushes.Red, 270 + ((Quale - 1) * 220) + 55, YVerticale, 55, "D")
                        End If
                        vettoreTotSez(Fila + 4) = vettoreTotSez(Fila + 4) + (rs.Fields(Fila + 4).Value)

                        Denaro = rs.Fields(Fila + 4).Value - rs.Fields(Fila).Value
                        If Denaro >= 0 Then
                            ScriviStringa(gfx, page, Format(Denaro, "#,##0"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 110, YVerticale, 55, "D")
                        Else
                            ScriviStringa(gfx, page, Format(-Denaro, "(#,##0)"), fontTesto, XBrushes.Red, 270 + ((Quale - 1) * 220) + 110, YVerticale, 55, "D")
                        End If
                        If rs.Fields(Fila).Value <> 0 Then
                            Denaro = (rs.Fields(Fila + 4).Value - rs.Fields(Fila).Value) / (rs.Fields(Fila).Value)
                            ScriviStringa(gfx, page, Format(Denaro, "#,##0%"), fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                        Else
                            If rs.Fields(Fila + 4).Value = 0 Then
                                ScriviStringa(gfx, page, "0%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                            Else
                                ScriviStringa(gfx, page, "100%", fontTesto, XBrushes.Black, 270 + ((Quale - 1) * 220) + 165, YVerticale, 45, "D")
                            End If
                        End If
                    End If


                Catch ex As Exception
                End Try
            Next

            ' CapoSezione takes this row's level, so the next iteration can detect a change by
            ' comparing against it.
            Try
                If Not IsDBNull(rs.Fields("DescriLivo").Value) Then
                    CapoSezione = rs.Fields("DescriLivo").Value
                Else
                    CapoSezione = ""
                End If
            Catch ex As Exception
                CapoSezione = ""
            End Try

            ' MoveNext comes last. This way the EOF state is seen only at the top of the next
            ' pass.
            Pilota = False
            rs.MoveNext()

        Loop
        ' After the loop, the separators on the last page are closed down to just below the final
        ' printed line.
        YVerticale = YVerticale + 12
        For Quale = 1 To 4
            gfx.DrawLine(penBlue, 270 + ((Quale - 1) * 220) - 2, PosTemp - 20, 270 + ((Quale - 1) * 220) - 2, YVerticale + 5)
        Next


        ScriviStringa(gfx, page, "Ufficio controllo gestione", fontTesto, XBrushes.Black, 30, YVerticale + 15, 150, "S")
        ' The timestamp cell ends at CurrentX (1148): it starts at 1048 and is 100 points wide.
        ScriviStringa(gfx, page, Format(Now, "dd/MM/yyyy HH:mm:ss"), fontTesto, XBrushes.Black, CurrentX - 100, YVerticale + 15, 100, "D")

        rs.Close()

        ' The recordset is closed before the finished document is passed to CreaPDF.
        CreaPDF(document)

        Cursor.Current = Cursors.Default


    End Sub

End Module
