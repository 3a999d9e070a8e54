' Prints the cash-flow forecast grids of the cash-flow form from a PrintPage handler, one or two
' pages per print job. StampaFORECASH runs once per page and increments the shared page counter.
' It draws a common header (company logo read from the database, title, job filter, timestamp and
' extraction label) and then copies the cell texts of Grd1 (and, for the group view, Grd2) as
' right-aligned columns at fixed coordinates. Page 1 holds the first block of data columns. When
' the shared column count exceeds 13 it requests a second page showing columns 13 to 25. At the
' end it updates the page counters and the page label on the form.
Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports System.IO

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page and decides through e.HasMorePages whether another follows. The branch taken
    ''' depends on _currentPage after the increment below, so _currentPage must be reset before each
    ''' new print job or neither page block is drawn.
    ''' </summary>
    Private Sub StampaFORECASH(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        UltimaPagina = _currentPage
        Dim i As Integer
        Dim sheight As Double
        Dim c As MarginInfo
        Dim pageRight As Single = 0.0F
        Dim pageTop As Single = 0.0F
        Dim pageBottom As Single = 0.0F
        Dim totalPageHeight As Single = 0.0F
        Dim str As String = "Intestazione"
        ' Works on a local copy of the shared column count. A count of 27 is cut to 12 for page 1,
        ' so the first page shows columns 1 to 12 and columns 13 to 25 go to the second page. The
        ' shared value itself stays unchanged and still drives the page decisions further down.
        Dim ColonneCF As Integer = ModVariabili.ColonneCF
        If ColonneCF = 27 Then
            ColonneCF = 12
        End If

        ' The device context handle is needed only to build MarginInfo. It is released in Finally
        ' because GDI+ drawing on e.Graphics fails while the handle is held, and this keeps the
        ' release even if the constructor throws.
        Dim obj As IntPtr = e.Graphics.GetHdc()
        Dim yPos As Double = 0
        Try
            c = New MarginInfo(obj.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(obj)
        End Try
        Dim grayBrush As Brush = Brushes.LightGray
        Dim pen As New System.Drawing.Pen(Brushes.LightGray, 1)
        pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Dim penBlack As New System.Drawing.Pen(Brushes.Gray, 1)
        Dim penBlack2 As New System.Drawing.Pen(Brushes.Yellow, 1)
        Dim solidBrushYellow = New SolidBrush(Color.Yellow)

        Dim SolidBrushGrigio = New SolidBrush(Color.FromArgb(240, 240, 240))
        ' From here on one unit is a hundredth of an inch. Every hard-coded coordinate below uses
        ' this scale, so the 1080-wide frames measure 10.8 inches. Fonts created with
        ' GraphicsUnit.World also follow it, so size 10 text is 0.1 inch tall.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01F
        ' Shifts the origin by the Left and Top offsets held in MarginInfo. leftMargin and pageTop
        ' subtract the same offsets, so they stay consistent with the shifted origin used by the
        ' later drawing calls.
        e.Graphics.TranslateTransform(-c.Left, -c.Top)
        Me.leftMargin = e.MarginBounds.Left - c.Left
        pageRight = e.MarginBounds.Right
        pageTop = e.MarginBounds.Top - c.Top
        pageBottom = e.MarginBounds.Bottom
        totalPageHeight = pageBottom - pageTop
        Me.pageWidth = pageRight - Me.leftMargin
        Dim fontheight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)
        Dim r1 As New System.Drawing.RectangleF(leftMargin, pageTop, pageWidth, fontheight)
        Dim r2 As New System.Drawing.RectangleF(leftMargin, r1.Bottom, pageWidth, totalPageHeight - r1.Height - bodyHeight)
        Dim rFooter As New System.Drawing.RectangleF(leftMargin, r2.Bottom, pageWidth, bodyHeight * 2)
        Dim preAlign As String = ""
        Dim centers As Boolean = True
        Dim stringSize As SizeF
        Dim x As Double
        Dim riga As Integer = 2
        Dim passo As Single = bodyHeight
        Dim Sy As Double
        Dim Recnt As Integer = CInt(r2.Height / passo) - 1
        Dim font As Drawing.Font
        Dim row As Integer
        Dim y As Double = 0
        Dim contatore As Integer = 1
        Dim Scrittura As String = ""
        Dim Countery As String = ""
        Dim col As Integer = 0
        Dim riga1 As Integer
        Dim Distacco2 As Double = 0
        Dim Distacco As Double = 27

        Dim RSlogo As New ADODB.Recordset
        Dim Azienda4 As String
        ' The company code is the first two characters of the first combo box. A non-empty text
        ' shorter than two characters makes Substring throw. An empty selection falls back to the
        ' code IE.
        If FrmCashFlow.ComboBox1.Text <> "" Then
            Azienda4 = FrmCashFlow.ComboBox1.Text.Substring(0, 2)
        Else
            Azienda4 = "IE"
        End If

        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        ' The query is expected to return a row, because the Logo field is read right after
        ' without an EOF check.
        RSlogo.Open("Select Logo from AA_Aziende where Codice = '" & Replace(Azienda4, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim TemplateCashFlow As Integer = 0
        Dim NumeroLogo As Integer = 0
        Dim bImage As Byte()
        ' The binary ADODB stream turns the Logo field value into a file, since Bitmap.FromFile
        ' below needs a path rather than the raw field value.
        Dim s As New ADODB.Stream
        s.Type = ADODB.StreamTypeEnum.adTypeBinary
        s.Open()
        s.Write(RSlogo.Fields("Logo").Value)
        RSlogo.Close()
' Retry loop: when saving fails but the numbered file already exists, the number is incremented
' and the save repeated, so Logo_000.jpg, Logo_001.jpg and so on are tried in turn. A failure with
' no existing file closes the stream and rethrows the original exception.
ww:
        Try
            s.SaveToFile("C:\windows\temp\Logo_" & Format(NumeroLogo, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
        Catch ex As Exception
            If Not File.Exists("C:\windows\temp\Logo_" & Format(NumeroLogo, "000") & ".jpg") Then
                s.Close()
                Throw
            End If
            NumeroLogo = NumeroLogo + 1
            GoTo ww
        End Try
        s.Close()
        ' The previous image is disposed before loading the new one. A Bitmap loaded with FromFile
        ' keeps its file locked until disposed, so this frees the earlier logo file for later
        ' overwrites.
        If PictureBox9.Image IsNot Nothing Then PictureBox9.Image.Dispose()
        PictureBox9.Image = Drawing.Bitmap.FromFile("C:\windows\temp\Logo_" & Format(NumeroLogo, "000") & ".jpg")
        ' The logo is drawn as a 133 by 54 box at 50,30. The border is drawn two units larger on
        ' each side (48,28 with 137 by 58) so it frames the image without touching it.
        e.Graphics.DrawImage(PictureBox9.Image, 50, 30, 133, 54)
        DisegnaBordo(e, _defaultPen, 48, 28, 137, 58, 10)

        font = New Drawing.Font("Arial", 10, GraphicsUnit.World)


        y = 50 - Distacco


        font.Dispose()
        font = New Drawing.Font("Arial", 14, GraphicsUnit.World)
        ' With a company selected, the title carries its RagSociale read from AA_Aziende. Without
        ' one, it prints a fixed group title. Both titles sit at y 73, that is 100 minus the
        ' header offset of 27.
        If FrmCashFlow.ComboBox1.Text <> "" Then
            RSElenco.Open("Select RagSociale FROM AA_Aziende where Codice = '" & Replace(Mid(FrmCashFlow.ComboBox1.Text, 1, 2), "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            stringSize = e.Graphics.MeasureString("Stampa FORECASH - Azienda: " & RSElenco.Fields("RagSociale").Value, _bodyFont)
            ' Centres the text on the printable width. For example, with pageWidth 1000,
            ' leftMargin 50 and text 300 wide, x = 500 - 150 + 50 = 400.
            x = pageWidth / 2 - (stringSize.Width / 2) + leftMargin
            e.Graphics.DrawString("Stampa FORECASH - Azienda: " & RSElenco.Fields("RagSociale").Value, _bodyFont, _defaultBrush, x, 100 - Distacco)
            RSElenco.Close()
        Else
            stringSize = e.Graphics.MeasureString("Stampa FORECASH - ""Gruppo""  (escluso PRE, MARCONI e MERLATA)", _bodyFont)
            x = pageWidth / 2 - (stringSize.Width / 2) + leftMargin
            e.Graphics.DrawString("Stampa FORECASH - ""Gruppo""  (escluso PRE, MARCONI e MERLATA)", _bodyFont, _defaultBrush, x, 100 - Distacco)

        End If

        ' The job filter line is printed only when the second combo box has text. It joins that
        ' text with the texts of the fourth and fifth combo boxes, separated by spaces, and is
        ' centred the same way as the title.
        If FrmCashFlow.ComboBox2.Text <> "" Then
            stringSize = e.Graphics.MeasureString("Commessa/e " & FrmCashFlow.ComboBox2.Text & " " & FrmCashFlow.ComboBox4.Text & " " & FrmCashFlow.ComboBox5.Text, _bodyFont)
            x = pageWidth / 2 - (stringSize.Width / 2) + leftMargin
            e.Graphics.DrawString("Commessa/e " & FrmCashFlow.ComboBox2.Text & " " & FrmCashFlow.ComboBox4.Text & " " & FrmCashFlow.ComboBox5.Text, _bodyFont, _defaultBrush, x, 112)

        End If

        font.Dispose()
        font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)

        ' Timestamp of the print run, in day/month/year and 24-hour format, at a fixed spot near
        ' the right edge.
        e.Graphics.DrawString("Milano, " & Format(Now, "dd/MM/yyyy HH:mm:ss"), font, Brushes.DarkBlue, 950, 50)

        font.Dispose()
        font = New Drawing.Font("Arial", 8, GraphicsUnit.World)
        ' Grid layout constants: altezza is the row pitch and larghezza the column width. h3 is
        ' computed while the header offset is still 27, so the grey background starts at y 113.
        Dim altezza = 13
        Dim larghezza = 75
        Dim primacolonna = 1
        Dim h3 = 140 - Distacco
        Dim w5 = (35 * altezza) + 320 - Distacco
        Dim w6 = 210 + (UltimoMeseAct * larghezza)
        e.Graphics.DrawString("Estrazione: " & FrmCashFlow.Label4.Text, font, Brushes.DarkBlue, 50, 120 - Distacco)

        ' After the header, the offset becomes 32 for the grid, which moves the first grid row on
        ' page 1 to y 118.
        Distacco = 32
        ' The counter is incremented before the test, so the first call of a job sees 1 and the
        ' second sees 2.
        _currentPage += 1
        If _currentPage = 1 Then 'pagina 1

            ' The narrower width of 70 applies on page 1 only when the shared count is below 14.
            ' With 27 columns page 1 keeps 75, so 12 columns end at 210 + 12 × 75 = 1110, inside
            ' the 1125 line end.
            If ModVariabili.ColonneCF < 14 Then
                larghezza = 70
            End If
            ' The grey background starts at the first data column (x 210). Its width follows
            ' UltimoMeseAct columns plus 10, and its height is 40 rows of 13, which is 520 units.
            Dim rectbackground As New Rectangle(210, h3, UltimoMeseAct * larghezza + 10, (40) * altezza)
            e.Graphics.FillRectangle(SolidBrushGrigio, rectbackground)
            y = 150 - Distacco
            Distacco2 = 140 - Distacco
            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

            Dim tabellaCF = FrmCashFlow.Grd1
            x = 50
            ' Every grid row uses the same pattern. The label goes at x 50, and the value columns
            ' start at 210 and step by larghezza. Each value is drawn at x minus its measured
            ' width, so its right edge lines up at x. For example, column 1 ends at 285 with width
            ' 75.
            e.Graphics.DrawString(tabellaCF.Cell(0, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza
                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(0, co).Text, font)
                e.Graphics.DrawString(tabellaCF.Cell(0, co).Text, font, _defaultBrush, x - stringSize.Width, y)
            Next

            y = y + altezza + 3

            x = 50
            ' The yellow band is one unit shorter than the row pitch, so the band of the totals
            ' row does not cover the next row.
            Dim rectbacktotali As New Rectangle(45, y, 1080, altezza - 1)
            e.Graphics.FillRectangle(solidBrushYellow, rectbacktotali)
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            x = 50
            e.Graphics.DrawString(tabellaCF.Cell(1, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(1, co).Text, font)
                ' A value containing an opening parenthesis is drawn with the red brush; every
                ' other value uses the default brush.
                If tabellaCF.Cell(1, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(1, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(1, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

            ' Rows 2 to 11 are the first detail block. Each row adds a line just under its text,
            ' at y + altezza - 1, spanning from 45 to 1125.
            For r = 2 To 11
                y = y + altezza
                x = 50
                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 1 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                ' Even rows get the dotted light-grey pen and odd rows the solid grey pen, which
                ' alternates the divider style down the block.
                Select Case r
                    Case 2, 4, 6, 8, 10
                        DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
                    Case Else
                        DrawLine(e.Graphics, penBlack, 45, y - 1 + altezza, (1125), y - 1 + altezza)

                End Select

            Next

            ' A 20-unit gap separates the first block from the second totals row (row 12), which
            ' gets the same yellow band and bold font as row 1.
            y = y + 20
            Dim rectbacktotali2 As New Rectangle(45, y, 1080, altezza - 1)
            e.Graphics.FillRectangle(solidBrushYellow, rectbacktotali2)

            x = 50
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            x = 50
            e.Graphics.DrawString(tabellaCF.Cell(12, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(12, co).Text, font)
                If tabellaCF.Cell(12, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(12, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(12, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next

            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

            ' TemplateCashFlow stays 0 in this method, so this block prints rows 13 to 25 and
            ' every later offset adds nothing. Here the odd rows get the dotted pen.
            For r = 13 To 25 + TemplateCashFlow
                y = y + altezza
                x = 50
                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 1 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                Select Case r
                    Case 13, 15, 17, 19, 21, 23, 25
                        DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
                    Case Else
                        DrawLine(e.Graphics, penBlack, 45, y - 1 + altezza, (1125), y - 1 + altezza)

                End Select


            Next
            x = 50
            y = y + 20
            ' This 50-unit box encloses the two bold rows 26 and 28. Row 26 is drawn 10 units
            ' inside the top edge and row 28 one pitch lower, at 23 units. Row 27 is not printed.
            DrawRect(e.Graphics, _defaultPen, 45, y, 1080, 50)
            y = y + 10
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            e.Graphics.DrawString(tabellaCF.Cell(26 + TemplateCashFlow, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(26 + TemplateCashFlow, co).Text, font)
                If tabellaCF.Cell(26 + TemplateCashFlow, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(26 + TemplateCashFlow, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(26 + TemplateCashFlow, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            y = y + altezza
            x = 50
            e.Graphics.DrawString(tabellaCF.Cell(28 + TemplateCashFlow, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(28 + TemplateCashFlow, co).Text, font)
                If tabellaCF.Cell(28 + TemplateCashFlow, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(28 + TemplateCashFlow, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(28 + TemplateCashFlow, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            y = y + 20

            ' Loop over the single row 30. It is drawn in the bold font still active from rows 26
            ' and 28.
            For r = 30 + TemplateCashFlow To 30 + TemplateCashFlow
                y = y + altezza
                x = 50

                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 1 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next


                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next

            'SALDI Banche
            y = y + 20

            For r = 31 + TemplateCashFlow To 31 + TemplateCashFlow
                y = y + altezza
                x = 50

                ' VB names are case-insensitive, so Font here is the local font variable, not the
                ' form property. The bank-balance caption is drawn 12 units above the row 31
                ' label, and row 31 prints only its label, with no value columns.
                e.Graphics.DrawString(ModVariabili.Saldo_Banche_1_1, Font, _defaultBrush, x, y - 12)
                x = 50
                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)

                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next

            y = y + altezza

            DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            ' Rows 32 to 34 skip empty cells on page 1. The divider line is still drawn for every
            ' row.
            For r = 32 + TemplateCashFlow To 34 + TemplateCashFlow
                y = y + altezza
                x = 50

                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 1 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text <> "" Then
                        If tabellaCF.Cell(r, co).Text.Contains("(") Then
                            e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                        Else
                            e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                        End If

                    End If

                Next
                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next

            y = y + altezza
            DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            ' A light-grey strip, one unit narrower on each side than the frame, marks the closing
            ' row 35. It starts one pitch below the last line and spans 14 units, slightly taller
            ' than the row.
            Dim SolidBrushGrigio2 = New SolidBrush(Color.FromArgb(240, 240, 240))
            Dim rectbackgrig As New Rectangle(46, y + altezza - 1, 1078, altezza + 1)
            e.Graphics.FillRectangle(SolidBrushGrigio2, rectbackgrig)
            SolidBrushGrigio2.Dispose()
            y = y + altezza
            x = 50

            e.Graphics.DrawString(tabellaCF.Cell(35 + TemplateCashFlow, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 1 To ColonneCF
                x = x + larghezza
                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(35 + TemplateCashFlow, co).Text, font)
                If tabellaCF.Cell(35 + TemplateCashFlow, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(35 + TemplateCashFlow, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(35 + TemplateCashFlow, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            ' Only the local reference is cleared; the grid on the cash-flow form is not affected.
            tabellaCF = Nothing

            ' The extra-entries block is printed only when no company is selected, that is, for
            ' the group view. The TemplateCashFlow test always passes here because the variable
            ' stays 0.
            If FrmCashFlow.ComboBox1.Text = "" And TemplateCashFlow = 0 Then 'TABELLA GRIGIA GRD2
                y = y + altezza
                DrawRect(e.Graphics, _defaultPen, 45, y, 1080, 2)

                x = 50
                y = y + 5

                e.Graphics.DrawString("Scritture aggiuntive", font, _defaultBrush, x, y)
                Dim tabellaCFAdd = FrmCashFlow.Grd2
                y = y + 5
                ' Five rows of Grd2 are printed on page 1, with the same right alignment and red
                ' marking as the main grid.
                For row = 1 To 5
                    y = y + altezza
                    x = 50
                    e.Graphics.DrawString(tabellaCFAdd.Cell(row, 0).Text, font, _defaultBrush, x, y)
                    x = x + 160
                    For col = 1 To ColonneCF
                        x = x + larghezza
                        stringSize = e.Graphics.MeasureString(tabellaCFAdd.Cell(row, col).Text, font)
                        If tabellaCFAdd.Cell(row, col).Text.Contains("(") Then
                            e.Graphics.DrawString(tabellaCFAdd.Cell(row, col).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                        Else
                            e.Graphics.DrawString(tabellaCFAdd.Cell(row, col).Text, font, _defaultBrush, x - stringSize.Width, y)
                        End If
                    Next
                    DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
                Next row


                ' A thin rule is drawn 20 units below the last extra row. y then moves past it so
                ' the closing line sits under the rule.
                DrawRect(e.Graphics, _defaultPen, 45, y + 20, 1080, 1)

                y = y + 20

                y = y + altezza
                x = 50
                e.Graphics.DrawString(tabellaCFAdd.Cell(6, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 1 To ColonneCF
                    x = x + larghezza

                    ' This closing line takes its label from Grd2 row 6, but its values from Grd1
                    ' row 37.
                    stringSize = e.Graphics.MeasureString(FrmCashFlow.Grd1.Cell(37, co).Text, font)
                    If FrmCashFlow.Grd1.Cell(37, co).Text.Contains("(") Then
                        e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                tabellaCFAdd = Nothing

            End If


        ElseIf ModVariabili.ColonneCF > 13 Then 'pagine successive se cF 14 o più
            ' Page 2 starts lower than page 1 (y 150, frame top 140) because the offset of 32 is
            ' not subtracted here.
            y = 150
            Distacco2 = 140
            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)



            ' Page 2 always prints columns 13 to 25 at width 70. That is 13 columns whose last
            ' right edge is 210 + 13 × 70 = 1120. When the shared count is between 14 and 26, page
            ' 1 has already printed some of these columns.
            ColonneCF = 25
            larghezza = 70
            Dim tabellaCF = FrmCashFlow.Grd1
            x = 50
            e.Graphics.DrawString(tabellaCF.Cell(0, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 13 To ColonneCF
                x = x + larghezza
                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(0, co).Text, font)
                e.Graphics.DrawString(tabellaCF.Cell(0, co).Text, font, _defaultBrush, x - stringSize.Width, y)
            Next

            y = y + altezza + 3

            x = 50
            Dim rectbacktotali As New Rectangle(45, y, 1080, altezza - 1)
            e.Graphics.FillRectangle(solidBrushYellow, rectbacktotali)
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString(tabellaCF.Cell(1, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 13 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(1, co).Text, font)
                If tabellaCF.Cell(1, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(1, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(1, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

            ' On page 2 every divider in the detail blocks uses the dotted pen; the alternating
            ' pens are used on page 1 only.
            For r = 2 To 11
                y = y + altezza
                x = 50
                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 13 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            Next
            x = 50
            y = y + 20


            Dim rectbacktotali2 As New Rectangle(45, y, 1080, altezza - 1)
            e.Graphics.FillRectangle(solidBrushYellow, rectbacktotali2)
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString(tabellaCF.Cell(12, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 13 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(12, co).Text, font)
                If tabellaCF.Cell(12, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(12, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(12, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            font.Dispose()
            font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

            For r = 13 To 25
                y = y + altezza
                x = 50
                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 13 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            Next
            x = 50
            y = y + 20
            DrawRect(e.Graphics, _defaultPen, 45, y, 1080, 50)
            y = y + 10
            font.Dispose()
            font = New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            e.Graphics.DrawString(tabellaCF.Cell(26, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 13 To ColonneCF
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(26, co).Text, font)
                If tabellaCF.Cell(26, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(26, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(26, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            y = y + altezza
            x = 50
            e.Graphics.DrawString(tabellaCF.Cell(28, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            ' Row 28 stops at column 24 on this page, one column short of the other rows.
            For co = 13 To ColonneCF - 1  'ColonneCF = 25
                x = x + larghezza

                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(28, co).Text, font)
                If tabellaCF.Cell(28, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(28, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(28, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            y = y + 20

            For r = 30 To 30
                y = y + altezza
                x = 50

                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 13 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next


                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next
            ' On this page the gap before the row 31 label is 10 instead of 20, and no
            ' bank-balance caption is drawn.
            y = y + 10
            For r = 31 To 31
                y = y + altezza
                x = 50


                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)

                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next

            y = y + altezza

            DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            ' Unlike page 1, rows 32 to 34 are drawn without the empty-cell test; empty text draws
            ' nothing visible anyway.
            For r = 32 To 34
                y = y + altezza
                x = 50

                e.Graphics.DrawString(tabellaCF.Cell(r, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 13 To ColonneCF
                    x = x + larghezza
                    stringSize = e.Graphics.MeasureString(tabellaCF.Cell(r, co).Text, font)
                    If tabellaCF.Cell(r, co).Text.Contains("(") Then
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(tabellaCF.Cell(r, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If

                Next
                DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
            Next

            y = y + altezza
            DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)

            Dim SolidBrushGrigio2 = New SolidBrush(Color.FromArgb(240, 240, 240))
            Dim rectbackgrig As New Rectangle(46, y + altezza - 1, 1078, altezza + 1)
            e.Graphics.FillRectangle(SolidBrushGrigio2, rectbackgrig)
            SolidBrushGrigio2.Dispose()
            y = y + altezza
            x = 50

            e.Graphics.DrawString(tabellaCF.Cell(35, 0).Text, font, _defaultBrush, x, y)
            x = x + 160
            For co = 13 To ColonneCF
                x = x + larghezza
                stringSize = e.Graphics.MeasureString(tabellaCF.Cell(35, co).Text, font)
                If tabellaCF.Cell(35, co).Text.Contains("(") Then
                    e.Graphics.DrawString(tabellaCF.Cell(35, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                Else
                    e.Graphics.DrawString(tabellaCF.Cell(35, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                End If
            Next
            tabellaCF = Nothing


            ' On page 2 the extra block prints eight Grd2 rows and columns 13 to 24. Its condition
            ' does not test TemplateCashFlow.
            If FrmCashFlow.ComboBox1.Text = "" Then 'TABELLA GRIGIA GRD2
                y = y + altezza
                DrawRect(e.Graphics, _defaultPen, 45, y, 1080, 2)
                y = y + 20
                x = 50

                e.Graphics.DrawString("Scritture aggiuntive", font, _defaultBrush, x, y)
                Dim tabellaCFAdd = FrmCashFlow.Grd2
                y = y + 5
                For row = 1 To 8
                    y = y + altezza
                    x = 50
                    e.Graphics.DrawString(tabellaCFAdd.Cell(row, 0).Text, font, _defaultBrush, x, y)
                    x = x + 160
                    For col = 13 To ColonneCF - 1
                        x = x + larghezza
                        stringSize = e.Graphics.MeasureString(tabellaCFAdd.Cell(row, col).Text, font)
                        If tabellaCFAdd.Cell(row, col).Text.Contains("(") Then
                            e.Graphics.DrawString(tabellaCFAdd.Cell(row, col).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                        Else
                            e.Graphics.DrawString(tabellaCFAdd.Cell(row, col).Text, font, _defaultBrush, x - stringSize.Width, y)
                        End If
                    Next
                    DrawLine(e.Graphics, pen, 45, y - 1 + altezza, (1125), y - 1 + altezza)
                Next row


                DrawRect(e.Graphics, _defaultPen, 45, y + 20, 1080, 1)
                y = y + 20

                y = y + altezza
                x = 50
                ' As on page 1, the label comes from Grd2 row 6 and the values from Grd1 row 37,
                ' here limited to columns 13 to 24.
                e.Graphics.DrawString(tabellaCFAdd.Cell(6, 0).Text, font, _defaultBrush, x, y)
                x = x + 160
                For co = 13 To ColonneCF - 1
                    x = x + larghezza

                    stringSize = e.Graphics.MeasureString(FrmCashFlow.Grd1.Cell(37, co).Text, font)
                    If FrmCashFlow.Grd1.Cell(37, co).Text.Contains("(") Then
                        e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, co).Text, font, _defaultBrushRed, x - stringSize.Width, y)
                    Else
                        e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, co).Text, font, _defaultBrush, x - stringSize.Width, y)
                    End If
                Next
                tabellaCFAdd = Nothing

            End If





        End If
        ' A second page is requested only from page 1, and only when the shared, unmodified column
        ' count is above 13. Page 2 always ends the job.
        If _currentPage = 1 And ModVariabili.ColonneCF > 13 Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        ' The closing frames use positions from the page just drawn. A 30-high box goes around the
        ' last line, a 25-high box goes around the column headers at Distacco2, and a frame runs
        ' from Distacco2 down to y - 125. For example, on page 1 with y at 700, that last frame is
        ' 575 units high from 108.
        DrawRect(e.Graphics, _defaultPen, 45, y - 10, 1080, 30)
        DrawRect(e.Graphics, _defaultPen, 45, Distacco2, 1080, 25)
        DrawRect(e.Graphics, _defaultPen, 45, Distacco2, 1080, y - 125)
        font.Dispose()
        font = New Drawing.Font("Arial", 10, GraphicsUnit.World)

        ' The last font is measured and then disposed together with the pens and brushes created
        ' at the start. The font is recreated and disposed at each style change through the
        ' method, so each call releases what it created.
        stringSize = e.Graphics.MeasureString("X", font)
        font.Dispose()
        pen.Dispose()
        penBlack.Dispose()
        penBlack2.Dispose()
        solidBrushYellow.Dispose()
        SolidBrushGrigio.Dispose()
        y = y + stringSize.Height
        ' The counters and label shown on the form are refreshed after each page. After a two-page
        ' job the label reads Pagina 1 di 2.
        PaginaCorrente = 1
        UltimaPagina = _currentPage

        Label1.Text = "Pagina 1 di " & UltimaPagina


    End Sub
End Class
