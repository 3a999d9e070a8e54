' Renders a landscape A4 PDF of account values by month, January to December plus a yearly total,
' from the recordset QryElenco on Db, drawing text through ScriviStringa. Groups are found by
' comparing each row's Commessa, Liv0, DescriLiv and Descri with the values kept from the previous
' row. A break prints the previous group's totals before the current row is added. Four arrays of
' monthly totals serve different group levels and are cleared at different breaks. A change of
' Commessa or a nearly full page writes a footer and starts a new page, whose header is drawn
' because Termina is set. After the last row the open groups are closed, a company total follows
' for some Tipo values, and the document goes to CreaPDF.
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Drawing
Imports System.Net.Mail
Imports PdfSharp.Pdf

Partial Module Mod_Stampa

    ''' <summary>
    ''' Tipo chooses title and layout. For 21 and 22 the account rows are hidden and only Descri
    ''' subtotals are shown. Tipo 2 is the only value whose header leaves out the Commessa. Tipo 1
    ''' and 2 take the period from ComboDataTrim and the others take it from ComboAnnoBudget.
    ''' </summary>
    Public Sub StampaActualForecastMensilizzato(ByVal Tipo As Integer)
        Dim Rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset

        ' True asks for a page header on the next pass. It starts True so that the first row draws
        ' the first header, and it is cleared once a header is drawn.
        Dim Termina As Boolean = True
        Dim NumPag As Integer
        Dim Liv0 As String

        Dim DescrLiv As String = ""
        Dim DescrLiv1 As String = ""
        Dim Commessa As String = ""
        Dim DescrPdc As String = ""
        ' Stays True until the first row is done, so no break test prints totals for a previous
        ' group that does not exist.
        Dim Primo As Boolean = True

        ' Slots 0 to 12 exist but only 1 to 12 are used, one per month. Totali holds the current
        ' Liv0 group and is printed and cleared at every Liv0 or Commessa break.
        Dim Totali(12) As Double
        ' Printed under the DescriLiv label. It is cleared only when Commessa changes, and at the
        ' end, each time after being added into TotAzi.
        Dim TotLiv1(12) As Double
        ' Sums every Commessa for the closing "TOTALI AZIENDA" line and is never cleared.
        Dim TotAzi(12) As Double
        ' Printed only for Tipo 21 and 22, where it holds consecutive rows with the same Descri
        ' and is cleared when printed. In other modes it still accumulates and is cleared on each
        ' Commessa change.
        Dim TotLiv0(12) As Double
        Dim TipoFoglio As Integer = 0

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Application.DoEvents()

        Dim Totale As Double
        Dim Font7 As New XFont("Calibri", 7, XFontStyle.Regular)
        Dim FontB7 As New XFont("Calibri", 7, XFontStyle.Bold)
        Dim Font10B As New XFont("Calibri", 10, XFontStyle.Bold)

        ' Column left edges in points: code at 20, description at 80, January at 280, and each
        ' later month 40 further on, so December, posX(13), is at 720. Month i is drawn at posX(i
        ' + 1).
        Dim posX(100) As Double
        posX(0) = 20
        posX(1) = 80
        posX(2) = 280
        For i As Integer = 3 To 4 + 9
            posX(i) = posX(i - 1) + 40
        Next i
        ' The total column starts at 770. With the width of 50 passed for it, it ends near 822,
        ' where the rule lines stop.
        posX(4 + 9 + 1) = posX(4 + 9) + 50

        Dim myDoc As New PdfSharp.Pdf.PdfDocument
        myDoc.Info.Title = "Lista Actual+Forecast mensilizzato"
        Dim Pag As PdfPage = myDoc.AddPage()
        Pag.Orientation = PageOrientation.Landscape
        Pag.Size = PageSize.A4
        Dim QGrDett As XGraphics = XGraphics.FromPdfPage(Pag)
        Dim PenBordoCella As New XPen(XColor.FromArgb(Color.Black.ToArgb()))
        Dim PenStampaCella As New XPen(XColor.FromArgb(Color.Blue.ToArgb()), 0.2)
        Dim PenStampaCella1 As New XPen(XColor.FromArgb(Color.Blue.ToArgb()))

        ' The first page's body starts at 25; pages added later start at 30.
        Dim Startpos As Double = 25
        NumPag = 0
        Termina = True
        Liv0 = ""
        Primo = True

        ' Fields are read by name, and the months by ordinal position, so the query must keep that
        ' column order.
        Rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Try

        While Not Rs.EOF
            ' In summary modes the subtotal for the previous Descri is drawn before the current
            ' row is added. The current row then opens the next subtotal.
            If Tipo = 21 Or Tipo = 22 Then
                If Rs.Fields("Descri").Value <> DescrPdc And Primo = False Then
                    Startpos += 10
                    QGrDett.DrawString(DescrPdc, FontB7, XBrushes.Black, posX(1), Startpos)

                    ' Totale sums the twelve printed monthly values for the total column. The same
                    ' pattern repeats in every totals block below.
                    Totale = 0
                    For i As Integer = 1 To 13 - 1
                        If TotLiv0(i) >= 0 Then
                            ScriviStringa(QGrDett, Pag, Format(TotLiv0(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(QGrDett, Pag, Format(-TotLiv0(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                        End If
                        Totale += TotLiv0(i)
                        TotLiv0(i) = 0
                    Next i

                    If Totale >= 0 Then
                        ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                    End If

                End If

            End If

            ' Detail modes move down 12 points for every row. Summary modes move only when a
            ' subtotal, group total or header is drawn.
            If Tipo <> 21 And Tipo <> 22 Then
                Startpos += 12
            End If

            ' A Liv0 or Commessa change closes the Liv0 group. Its total is labelled with the
            ' previous row's DescriLivo, which DescrLiv still holds.
            If (Rs.Fields("Liv0").Value <> Liv0 Or Rs.Fields("Commessa").Value <> Commessa) And Primo = False Then

                If Tipo = 21 Or Tipo = 22 Then
                    Startpos += 10
                End If

                Startpos += 5

                ' Two thin rules one point apart form a double line over the month and total
                ' columns only, from 280 to 822.
                QGrDett.DrawLine(PenStampaCella, 280, Startpos - 10, 822, Startpos - 10)
                QGrDett.DrawLine(PenStampaCella, 280, Startpos - 9, 822, Startpos - 9)

                QGrDett.DrawString("TOTALE " & DescrLiv, FontB7, XBrushes.Black, posX(1), Startpos)

                Totale = 0
                For i As Integer = 1 To 13 - 1
                    If Totali(i) >= 0 Then
                        ScriviStringa(QGrDett, Pag, Format(Totali(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(QGrDett, Pag, Format(-Totali(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                    End If
                    Totale += Totali(i)
                    Totali(i) = 0
                Next i

                If Totale >= 0 Then
                    ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                End If


                ' Leaves room below the Liv0 total before any DescriLiv block.
                Startpos += 10
                ' Checked only inside a Liv0 or Commessa break. A change of DescriLiv alone, with
                ' the same Liv0 and Commessa, prints nothing here.
                If Rs.Fields("DescriLiv").Value <> DescrLiv1 Or Rs.Fields("Commessa").Value <> Commessa Then

                    Startpos += 5

                    ScriviStringa(QGrDett, Pag, DescrLiv1, FontB7, XBrushes.Black, posX(1), Startpos, 200, "S", True, False, 0, 0.2, False)

                    ScriviStringa(QGrDett, Pag, "   ", FontB7, XBrushes.Black, posX(2), Startpos, 480, "S", True, False, 0, 0.2, False)

                    ' TotLiv1 is not cleared in this loop; only the Commessa branch below clears
                    ' it.
                    Totale = 0
                    For i As Integer = 1 To 13 - 1
                        If TotLiv1(i) >= 0 Then
                            ScriviStringa(QGrDett, Pag, Format(TotLiv1(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                        Else
                            ScriviStringa(QGrDett, Pag, Format(-TotLiv1(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                        End If
                        Totale += TotLiv1(i)
                    Next i

                    If Totale >= 0 Then
                        ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", True, False, 1, 0.2, False)
                    Else
                        ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", True, False, 1, 0.2, False)
                    End If

                    Startpos += 10
                End If


            End If

            ' On a new Commessa the DescriLiv totals are added into TotAzi and every group array
            ' restarts. On the first row all arrays are still zero, so this adds nothing.
            If (Rs.Fields("Commessa").Value <> Commessa) Then

                For i As Integer = 1 To 13 - 1
                    TotAzi(i) += TotLiv1(i)
                    TotLiv1(i) = 0
                    Totali(i) = 0
                    TotLiv0(i) = 0
                Next i
            End If


            ' Fewer than 60 points left, or a new Commessa, ends the page, so each Commessa starts
            ' on a fresh page. The group totals above were already drawn on the old page. The
            ' footer shows NumPag, the number of the page being closed.
            If ((Startpos + 60 > Pag.Height) Or (Rs.Fields("Commessa").Value <> Commessa)) And Primo = False Then
                ScriviStringa(QGrDett, Pag, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Font7, XBrushes.DarkBlue, 20, Val(Pag.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Pagina " & NumPag, Font7, XBrushes.DarkBlue, 722, Val(Pag.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)

                Startpos = 30

                Pag = myDoc.AddPage()
                Pag.Orientation = PageOrientation.Landscape
                Pag.Size = PageSize.A4
                QGrDett = XGraphics.FromPdfPage(Pag)
                Termina = True
            End If

            ' The header advances Startpos by 20, 15 and 20 in turn, so detail rows always begin
            ' 55 points below the header line.
            If Termina = True Then

                ' Looks up the company by the first two characters of ComboBox1's text, with
                ' single quotes doubled to keep the value inside the SQL literal. Substring throws
                ' if the text is shorter than two characters.
                rs1.Open("Select * From AA_Aziende where Codice = '" & Replace(Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2), "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                ScriviStringa(QGrDett, Pag, rs1.Fields("RagSociale").Value, Font7, XBrushes.Black, posX(0), Startpos, 150, "C", True, True, 0, 1, False)


                rs1.Close()

                ' Every title except Tipo 2's is preceded by the Commessa of the row that opened
                ' the page, shown in red.
                If Tipo = 1 Then
                    ScriviStringa(QGrDett, Pag, Rs.Fields("Commessa").Value, Font10B, XBrushes.Red, posX(2) - 80, Startpos, 80, "C", True, True, 1, 0.2, False)
                    ScriviStringa(QGrDett, Pag, "DETTAGLIO CONTI - COMMESSA", Font10B, XBrushes.DarkBlue, posX(2) + 30, Startpos, 400, "C", True, True, 1, 1, False)
                ElseIf Tipo = 2 Then
                    ScriviStringa(QGrDett, Pag, "DETTAGLIO CONTI", Font10B, XBrushes.DarkBlue, posX(2) + 30, Startpos, 400, "C", True, True, 1, 1, False)
                ElseIf Tipo = 11 Then
                    ScriviStringa(QGrDett, Pag, Rs.Fields("Commessa").Value, Font10B, XBrushes.Red, posX(2) - 80, Startpos, 80, "C", True, True, 1, 0.2, False)
                    ScriviStringa(QGrDett, Pag, "BUDGET ECONOMICO X CONTO - COMMESSA", Font10B, XBrushes.DarkBlue, posX(2) + 30, Startpos, 400, "C", True, True, 1, 1, False)
                ElseIf Tipo = 21 Then
                    ScriviStringa(QGrDett, Pag, Rs.Fields("Commessa").Value, Font10B, XBrushes.Red, posX(2) - 80, Startpos, 80, "C", True, True, 1, 0.2, False)
                    ScriviStringa(QGrDett, Pag, "BUDGET ECONOMICO X CONTO", Font10B, XBrushes.DarkBlue, posX(2) + 30, Startpos, 400, "C", True, True, 1, 1, False)
                Else
                    ScriviStringa(QGrDett, Pag, Rs.Fields("Commessa").Value, Font10B, XBrushes.Red, posX(2) - 80, Startpos, 80, "C", True, True, 1, 0.2, False)
                    ScriviStringa(QGrDett, Pag, "ACTUAL ECONOMICO X CONTO", Font10B, XBrushes.DarkBlue, posX(2) + 30, Startpos, 400, "C", True, True, 1, 1, False)
                End If

                ' The period box sits over the total column.
                If Tipo <> 1 And Tipo <> 2 Then
                    ScriviStringa(QGrDett, Pag, Frm_ReportsBCo.ComboAnnoBudget.Text, Font10B, XBrushes.DarkBlue, posX(4 + 9 + 1), Startpos, 50, "C", True, True, 1, 0.2, False)
                Else
                    ' If the first five characters are not "01/01", the text from the seventh
                    ' character on is shown as it is. Otherwise it gets a "Budget " prefix in a
                    ' box moved 10 points left and widened to 60.
                    If Frm_ReportsBCo.ComboDataTrim.Text.Substring(0, 5) <> "01/01" Then
                        ScriviStringa(QGrDett, Pag, Frm_ReportsBCo.ComboDataTrim.Text.Substring(6), Font10B, XBrushes.DarkBlue, posX(4 + 9 + 1), Startpos, 50, "C", True, True, 1, 0.2, False)
                    Else
                        ScriviStringa(QGrDett, Pag, "Budget " & Frm_ReportsBCo.ComboDataTrim.Text.Substring(6), Font10B, XBrushes.DarkBlue, posX(4 + 9 + 1) - 10, Startpos, 60, "C", True, True, 1, 0.2, False)
                    End If
                End If

                ' Cleared here so that the next row does not redraw the header; only the
                ' page-break branch sets it again.
                Termina = False

                Startpos += 20
                ' Counts headers drawn, so it equals the current page's number when that page's
                ' footer is written.
                NumPag += 1


                QGrDett.DrawLine(PenStampaCella1, 20, Startpos - 10, 822, Startpos - 10)
                ' "Descrizioni" spans the code and description columns, between a strong rule
                ' above and a thin rule below.
                ScriviStringa(QGrDett, Pag, "Descrizioni", Font7, XBrushes.Blue, posX(0), Startpos, 220, "C", False, False, 0, 1, False)


                Startpos += 15
                QGrDett.DrawLine(PenStampaCella, 20, Startpos - 10, 822, Startpos - 10)

                QGrDett.DrawString("Codice", Font7, XBrushes.Black, posX(0), Startpos)
                QGrDett.DrawString("Conto", Font7, XBrushes.Black, posX(1), Startpos)
                ScriviStringa(QGrDett, Pag, "Gennaio", Font7, XBrushes.Black, posX(2), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Febbraio", Font7, XBrushes.Black, posX(3), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Marzo", Font7, XBrushes.Black, posX(4), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Aprile", Font7, XBrushes.Black, posX(5), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Maggio", Font7, XBrushes.Black, posX(6), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Giugno", Font7, XBrushes.Black, posX(7), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Luglio", Font7, XBrushes.Black, posX(8), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Agosto", Font7, XBrushes.Black, posX(9), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Settembre", Font7, XBrushes.Black, posX(10), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Ottobre", Font7, XBrushes.Black, posX(11), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Novembre", Font7, XBrushes.Black, posX(12), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "Dicembre", Font7, XBrushes.Black, posX(13), Startpos, 40, "C", False, False, 0, 1, False)
                ScriviStringa(QGrDett, Pag, "TOTALE", Font7, XBrushes.Black, posX(14), Startpos, 50, "C", True, False, 1, 0.2, False)

                ' The underline below the headings leaves a gap from 240 to 280, between the
                ' description and January columns.
                QGrDett.DrawLine(PenStampaCella1, 20, Startpos + 8, 240, Startpos + 8)
                QGrDett.DrawLine(PenStampaCella1, 280, Startpos + 8, 822, Startpos + 8)


                Startpos += 20

            End If

            ' In detail modes a Liv0 heading appears whenever Liv0 changes, including on the first
            ' row, because Liv0 starts empty.
            If Liv0 <> Rs.Fields("Liv0").Value And Tipo <> 21 And Tipo <> 22 Then
                Startpos += 5
                QGrDett.DrawString(CStr(Rs.Fields("DescriLivo").Value), Font7, XBrushes.Blue, posX(0), Startpos)
                Startpos += 13

            End If
            ' Only detail modes draw the account code and description; summary modes still go on
            ' to accumulate the values.
            If Tipo <> 21 And Tipo <> 22 Then

                QGrDett.DrawString(CStr(Rs.Fields("Pdc").Value), Font7, XBrushes.Black, posX(0), Startpos)
                QGrDett.DrawString(CStr(Rs.Fields("Description").Value), Font7, XBrushes.Black, posX(1), Startpos)
            End If

            ' Field ordinals 5 to 16, reached as i + 4, hold January to December. Every month is
            ' added to all three group arrays whether or not the row is drawn.
            Totale = 0
            For i As Integer = 1 To 13 - 1
                If Tipo <> 21 And Tipo <> 22 Then
                    ' Negatives are drawn in red as the absolute value in parentheses, so -1234
                    ' prints as (1,234) in a culture that groups with commas.
                    If Rs.Fields(i + 4).Value >= 0 Then
                        ScriviStringa(QGrDett, Pag, Format(Rs.Fields(i + 4).Value, "#,##0"), Font7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                    Else
                        ScriviStringa(QGrDett, Pag, Format(-Rs.Fields(i + 4).Value, "(#,##0)"), Font7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                    End If
                End If

                Totale += Rs.Fields(i + 4).Value

                Totali(i) += Rs.Fields(i + 4).Value
                TotLiv1(i) += Rs.Fields(i + 4).Value
                TotLiv0(i) += Rs.Fields(i + 4).Value
            Next i

            If Tipo <> 21 And Tipo <> 22 Then
                If Totale >= 0 Then
                    ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), Font7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), Font7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
                End If
            End If
            ' Keeps this row's keys for the next row's break tests. The two description fields
            ' become the labels printed when their groups close, after this row has gone.
            Liv0 = Rs.Fields("Liv0").Value
            DescrLiv = Rs.Fields("DescriLivo").Value
            DescrLiv1 = Rs.Fields("DescriLiv").Value
            Commessa = Rs.Fields("Commessa").Value
            If Tipo = 21 Or Tipo = 22 Then
                DescrPdc = Rs.Fields("Descri").Value
            End If

            ' From here on, every break test above is live.
            Primo = False
            Rs.MoveNext()
        End While
        ' Closed here on the normal path. The Finally block checks the state before closing, so it
        ' does not close Rs a second time.
        Rs.Close()

        ' No row follows the last one to trigger the breaks, so the last Descri subtotal, Liv0
        ' total and DescriLiv total are printed here without conditions. With an empty recordset
        ' they show zeros and blank labels on a page with no header.
        If Tipo = 21 Or Tipo = 22 Then
            Startpos += 10
            QGrDett.DrawString(DescrPdc, FontB7, XBrushes.Black, posX(1), Startpos)

            Totale = 0
            For i As Integer = 1 To 13 - 1
                If TotLiv0(i) >= 0 Then
                    ScriviStringa(QGrDett, Pag, Format(TotLiv0(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                Else
                    ScriviStringa(QGrDett, Pag, Format(-TotLiv0(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
                End If
                Totale += TotLiv0(i)
                TotLiv0(i) = 0
            Next i

            If Totale >= 0 Then
                ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
            End If
            Startpos += 8
        End If

        ' These two steps add the same 20 points as the in-loop break, which applies 12 (detail
        ' modes only), then 10 (summary modes only), then 5.
        Startpos += 15

        Startpos += 5

        QGrDett.DrawLine(PenStampaCella, 280, Startpos - 10, 822, Startpos - 10)
        QGrDett.DrawLine(PenStampaCella, 280, Startpos - 9, 822, Startpos - 9)

        QGrDett.DrawString("TOTALE " & DescrLiv, FontB7, XBrushes.Black, posX(1), Startpos)

        Totale = 0
        For i As Integer = 1 To 13 - 1
            If Totali(i) >= 0 Then
                ScriviStringa(QGrDett, Pag, Format(Totali(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(QGrDett, Pag, Format(-Totali(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
            End If
            Totale += Totali(i)
            Totali(i) = 0
        Next i

        If Totale >= 0 Then
            ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
        Else
            ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", False, False, 0, 1, False)
        End If

        ' Unlike the in-loop break, this final DescriLiv block is printed even when DescriLiv did
        ' not change.
        Startpos += 15
        ScriviStringa(QGrDett, Pag, DescrLiv1, FontB7, XBrushes.Black, posX(1), Startpos, 200, "S", True, False, 0, 0.2, False)

        ScriviStringa(QGrDett, Pag, "   ", FontB7, XBrushes.Black, posX(2), Startpos, 480, "S", True, False, 0, 0.2, False)

        Totale = 0
        For i As Integer = 1 To 13 - 1
            If TotLiv1(i) >= 0 Then
                ScriviStringa(QGrDett, Pag, Format(TotLiv1(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
            Else
                ScriviStringa(QGrDett, Pag, Format(-TotLiv1(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", False, False, 0, 1, False)
            End If
            Totale += TotLiv1(i)
        Next i

        If Totale >= 0 Then
            ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", True, False, 1, 0.2, False)
        Else
            ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", True, False, 1, 0.2, False)
        End If

        Startpos += 10

        ' The same fold into TotAzi as on a Commessa change, so the last Commessa is counted in
        ' the company total.
        For i As Integer = 1 To 13 - 1
            TotAzi(i) += TotLiv1(i)
            TotLiv1(i) = 0
            Totali(i) = 0
        Next i
        ' The company total is printed only for Tipo 1, 11, 21 and 22; Tipo 2 and any other value
        ' end after the group totals.
        If Tipo = 1 Or Tipo = 11 Or Tipo = 21 Or Tipo = 22 Then

            Startpos += 15

            ScriviStringa(QGrDett, Pag, "TOTALI AZIENDA", FontB7, XBrushes.Black, posX(1), Startpos, 200, "S", True, False, 0, 0.2, False)

            ScriviStringa(QGrDett, Pag, "   ", FontB7, XBrushes.Black, posX(2), Startpos, 480, "S", True, False, 0, 0.2, False)

            Totale = 0
            For i As Integer = 1 To 13 - 1
                If TotAzi(i) >= 0 Then
                    ScriviStringa(QGrDett, Pag, Format(TotAzi(i), "#,##0"), FontB7, XBrushes.Black, posX(i + 1), Startpos, 40, "D", True, False, 2, 0.2, False)
                Else
                    ScriviStringa(QGrDett, Pag, Format(-TotAzi(i), "(#,##0)"), FontB7, XBrushes.Red, posX(i + 1), Startpos, 40, "D", True, False, 2, 0.2, False)
                End If
                Totale += TotAzi(i)
            Next i

            If Totale >= 0 Then
                ScriviStringa(QGrDett, Pag, Format(Totale, "#,##0"), FontB7, XBrushes.Black, posX(13 + 1), Startpos, 50, "D", True, False, 2, 0.2, False)
            Else
                ScriviStringa(QGrDett, Pag, Format(-Totale, "(#,##0)"), FontB7, XBrushes.Red, posX(13 + 1), Startpos, 50, "D", True, False, 2, 0.2, False)
            End If
        End If

        Startpos += 10

        ' Footer for the last page, which the loop never closes itself.
        ScriviStringa(QGrDett, Pag, "Ufficio controllo gestione " & Format(Now, "dd/MM/yyyy HH:mm:ss"), Font7, XBrushes.DarkBlue, 20, Val(Pag.Height.ToString) - 10, 200, "S", False, False, 0, 1, False)
        ScriviStringa(QGrDett, Pag, "Pagina " & NumPag, Font7, XBrushes.DarkBlue, 722, Val(Pag.Height.ToString) - 10, 100, "D", False, False, 0, 1, False)

        ' Reached only if every step above succeeded; any exception skips the output but still
        ' runs the Finally block.
        CreaPDF(myDoc)
        Finally
            ' Closes any recordset left open by an exception and restores the cursor set at the
            ' start.
            If Rs.State <> ADODB.ObjectStateEnum.adStateClosed Then Rs.Close()
            If rs1.State <> ADODB.ObjectStateEnum.adStateClosed Then rs1.Close()
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub


End Module
