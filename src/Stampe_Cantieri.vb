' Builds three PDF reports with PdfSharp from ADO recordsets and opens each one with xdg-open. The
' first is a monthly cost summary per cost centre, grouped by job, on landscape A3. The second is
' a job cost and invoicing grid on landscape A4, and the third is a per-company grid for a job on
' portrait A4. Each report runs the query text held in QryElenco, draws one line per row, adds
' each row into module-level total arrays and prints those totals after the last row. Text is
' placed with Stampa, which finds a column's x from the widths in LCol, or with ScriviStringa at
' explicit x values. The reports share module-level state (CurrentX, CurrentY, Y1, Y2,
' TextMeasurement, _Font, LCol, the total arrays and RS), so each one resets the parts it reads
' before using them.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Drawing
Imports System.Drawing.Text
Imports System.IO
Imports System.Drawing.Imaging

Module Stampe_Cantieri
    Dim TotaleSAL As Double
    Dim NPagina As Integer
    Dim UltimaPaginaDI As Integer
    ''' <summary>
    ''' CurrentY and CurrentX are the shared drawing cursor, in points from the page's top-left
    ''' corner. Stampa takes its own y argument and a local x, so calling it leaves both fields
    ''' unchanged.
    ''' </summary>
    Dim CurrentY As Double
    Dim CurrentX As Double
    Dim CurrentX_D As Double
    ''' <summary>
    ''' This is the font of the block being drawn. Each block replaces it, and every Stampa and
    ''' ScriviStringa call passes it explicitly.
    ''' </summary>
    Dim _Font As PdfSharp.Drawing.XFont
    ''' <summary>
    ''' Stampa overwrites this on every call with non-empty text, and so do the MeasureString calls
    ''' in the reports. Several row-advance steps read its Height, so it always holds the size of
    ''' whichever text was measured last.
    ''' </summary>
    Dim TextMeasurement As XSize
    ''' <summary>
    ''' Both financial reports open this shared recordset on QryElenco and close it after their
    ''' total row. It has to be closed before the next report opens it again.
    ''' </summary>
    Dim RS As New ADODB.Recordset
    Dim LRiga As Integer
    Dim CompanyNameTesta As String

    Dim OldCostCenter As String
    Dim OldCostCenterDescr As String
    Dim NumeroSAL As String
    Dim DataSAL As String
    ''' <summary>
    ''' This holds the Job of the previous row in the progress report. The first row with a
    ''' different Job prints the subtotal of the jobs before it.
    ''' </summary>
    Dim OldCommessa As String
    ''' <summary>
    ''' In the progress report, slots 1-12 are months and the next slots are prior years and the row
    ''' total, summed over all jobs. In the financial reports the slot number equals the LCol column
    ''' number, so each total prints under its own column.
    ''' </summary>
    Dim TotOrdine(30) As Double
    ''' <summary>
    ''' This is the progress report's revenue per slot: each job's subtotal, multiplied by RicavoPz,
    ''' is added here when the job closes.
    ''' </summary>
    Dim TotFornitore(30) As Double
    ''' <summary>
    ''' These are the running slot totals of the current job in the progress report. Each slot is
    ''' zeroed as soon as it is printed in a job subtotal.
    ''' </summary>
    Dim TotCommessa(30) As Double

    ''' <summary>
    ''' This stays True until the first row of the progress report has been read, so the job-change
    ''' test cannot fire against the OldCommessa value left by an earlier run.
    ''' </summary>
    Dim Iniz As Boolean = True

    ''' <summary>
    ''' This loop counter is shared by the For loops of the report methods. Stampa declares its own
    ''' i, so a Stampa call inside such a loop does not disturb it.
    ''' </summary>
    Dim i As Integer = 0
    ''' <summary>
    ''' Y1 and Y2 are the top and bottom of the framed table. The outer frame is drawn between them
    ''' when a page or a report is finished.
    ''' </summary>
    Dim Y1 As Single = 0
    Dim Y2 As Single = 0
    Dim YTesta As Single = 0
    ''' <summary>
    ''' These are column widths in points, indexed from 1. Stampa puts column n at the margin plus
    ''' the widths of columns 1 to n-1, so changing one width moves every column to its right.
    ''' </summary>
    Dim LCol(50) As Integer

    Dim document As New PdfDocument

    ''' <summary>
    ''' Draws the outline of a box at X, Y with width Lung and height Alz. A non-zero CrnL gives it
    ''' rounded corners of diameter CrnL: four straight sides shortened by the radius at each end,
    ''' joined by quarter arcs. With CrnL 0 it draws a plain rectangle.
    ''' </summary>
    Private Sub DisegnaBordo(ByVal gfx As XGraphics, ByVal Penna As XPen, ByVal X As Integer, ByVal Y As Integer, ByVal Lung As Integer, ByVal Alz As Integer, ByVal CrnL As Integer)
        If CrnL <> 0 Then
            ' CrnL is an Integer, so the half is rounded back to a whole number by banker's
            ' rounding: 10 gives 5, and 5 gives 2, not 3. For X 0, Lung 100 and CrnL 10, the top
            ' side runs from 5 to 95 and each corner arc fits a 10 by 10 square.
            CrnL = CrnL / 2
            gfx.DrawLine(Penna, X + CrnL, Y, (X + CrnL) + (Lung - (CrnL * 2)), Y)
            gfx.DrawLine(Penna, X + CrnL, Y + Alz, (X + CrnL) + (Lung - (CrnL * 2)), Y + Alz)
            gfx.DrawLine(Penna, X, Y + CrnL, X, (Y + CrnL) + (Alz - (CrnL * 2)))
            gfx.DrawLine(Penna, X + Lung, Y + CrnL, X + Lung, (Y + CrnL) + (Alz - (CrnL * 2)))
            ' Angles are in degrees, measured with y growing downward. The sweep from 270 to 360
            ' is the top-right corner, 180-270 the top-left, 0-90 the bottom-right and 90-180 the
            ' bottom-left.
            gfx.DrawArc(Penna, (X + Lung) - (CrnL * 2), Y, CrnL * 2, CrnL * 2, 270, 90)
            gfx.DrawArc(Penna, X, Y, CrnL * 2, CrnL * 2, 180, 90)
            gfx.DrawArc(Penna, (X + Lung) - (CrnL * 2), (Y + Alz) - (CrnL * 2), CrnL * 2, CrnL * 2, 0, 90)
            gfx.DrawArc(Penna, X, (Y + Alz) - (CrnL * 2), CrnL * 2, CrnL * 2, 90, 90)

        Else
            ' Every call in this module passes 0 for CrnL, so the reports always get this plain
            ' rectangle.
            gfx.DrawRectangle(Penna, X, Y, Lung, Alz)

        End If
    End Sub

    ''' <summary>
    ''' Draws one piece of text in grid column Colonna on the baseline CurrentY. It trims the text
    ''' until it fits the column, can frame the column cell, and aligns the text left (S), right (D)
    ''' or centred (C). The y parameter is a Long, so a fractional cursor such as 95.6 is rounded to
    ''' a whole point before drawing. TextMeasurement is left holding the size of the text as drawn.
    ''' </summary>
    Private Sub Stampa(ByVal gfx As XGraphics, ByVal Colonna As Integer, ByVal Sposta As Integer, ByVal XFont As PdfSharp.Drawing.XFont, _
               ByVal XdefaultBrush As XBrush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, _
               Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As System.Drawing.Color = Nothing,
                Optional ByVal ombreggiato As Boolean = False, Optional ByVal MarginLeft As Long = 50)
        Dim i As Integer
        ' This local CurrentX shadows the module field, which keeps the shared cursor unchanged.
        Dim CurrentX As Long = MarginLeft

        ' The x position is the margin plus the widths of the earlier columns. With LCol(1) = 1,
        ' LCol(2) = 86 and margin 50, column 3 starts at 50 + 1 + 86 = 137.
        For i = 1 To Colonna - 1
            CurrentX += LCol(i)
        Next

        ' The last character is dropped until the text is at most the column width less 5 points
        ' wide; in a 42-point column the text must fit in 37. For an empty string nothing is
        ' measured, and TextMeasurement keeps its earlier value for the frame height and the
        ' alignment below.
        If Testo.Length > 0 Then
            TextMeasurement = gfx.MeasureString(Testo, XFont)
            While TextMeasurement.Width > LCol(Colonna) - 5
                If Testo = "" Then Testo = "---"
                Testo = Mid(Testo, 1, Testo.Length - 1)
                TextMeasurement = gfx.MeasureString(Testo, XFont)
            End While

        End If

        'Stampe cornici
        Dim Penna As New XPen(XColors.Gray, 0.5)
        ' The cell frame is drawn with this dotted grey 0.5-point pen.
        Penna.DashStyle = XDashStyle.Dot
        If StampaCornice = True Then
            Dim Area As New System.Drawing.Rectangle
            ' The frame starts 10 points above the baseline and is two points taller than the
            ' text, so it encloses the glyphs drawn at CurrentY. It begins Sposta points into the
            ' column and loses that much width. For baseline 130 and text 9 points high, the box
            ' runs from y 120 to 131.
            Area.Y = CurrentY - 2 - 6 - 2
            Area.X = CurrentX + Sposta
            Area.Width = LCol(Colonna) - Sposta
            Area.Height = TextMeasurement.Height + 2
            Dim Pen As New System.Drawing.Pen(colore, 5)
            Dim msBrush As New System.Drawing.SolidBrush(colore)
            ' A shaded call only moves the text 2 points to the right; the frame itself keeps its
            ' position.
            If ombreggiato = True Then
                Dim Ombra As New System.Drawing.Rectangle
                Ombra.Y = Area.Y + 2
                Ombra.X = Area.X + 2
                Ombra.Width = Area.Width
                Ombra.Height = Area.Height
                CurrentX = CurrentX + 2
            End If

            gfx.DrawRectangle(Penna, Area)

        End If

        ' For any letter other than S, D or C, the text stays at the column's left edge and Sposta
        ' is ignored.
        Select Case Allineamento
            Case "S"
                CurrentX += Sposta

            ' For right alignment the text ends 1 point inside the column's right edge. For column
            ' 3 at x 137, width 42 and text 20 wide, it starts at 137 + 42 - 20 - 1 = 158.
            Case "D"
                CurrentX += LCol(Colonna)
                CurrentX = CurrentX - TextMeasurement.Width - 1

            ' For centring, the text is placed in the part of the column after Sposta. With Sposta
            ' 0, a 42-point column at 137 and text 20 wide, it starts at 137 + 21 - 10 = 148.
            Case "C"
                CurrentX += (Sposta + ((LCol(Colonna) - Sposta) / 2))
                CurrentX -= (TextMeasurement.Width / 2)
        End Select

        gfx.DrawString(Testo, XFont, XdefaultBrush, CurrentX, CurrentY)


    End Sub

    ''' <summary>
    ''' Prepares a value for a quoted SQL literal. Nothing and DBNull become an empty string, and
    ''' each single quote is doubled, so l'opera becomes l''opera.
    ''' </summary>
    Private Function SqlTesto(ByVal Valore As Object) As String
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return ""
        Return CStr(Valore).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Prints the yearly progress summary from QryElenco on landscape A3 pages, one line per cost
    ''' centre, with a subtotal whenever the Job changes. After the rows it prints revenue, each
    ''' job's totals raised by the percentage in Frm_Operativo.TextBox1, and margin, which is
    ''' revenue less cost. TipoStampa 1006 prints twelve months and a total; any other value adds a
    ''' prior-years column in front of the months. Rows must come ordered by Job, because subtotals
    ''' are only triggered by a change from the previous row.
    ''' </summary>
    Sub RiepilogoAvanzamentoLavori_New()
        Dim rs As New ADODB.Recordset
        Dim Comando As String = ""
        Dim Document As New PdfDocument
        Dim Y As Double
        Dim Roman As XFont

        Document.Info.Title = "Riepilogo avanzamento lavori"
        Dim page1 As PdfPage = Document.AddPage
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page1)
        Dim Penna As XPen = New XPen(XColors.Black)
        page1.Orientation = PageOrientation.Landscape
        page1.Size = PageSize.A3
        Dim Nuovo As Boolean = True
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Dim MaxPaginaY As Double = 20

        ' XCol holds the left x of each printed column. Both layouts end at 1162, inside the frame
        ' edge at 1165. For 1006: XCol(2) is 265, months step 67 to XCol(13) = 1002, and the total
        ' is 80 wide at 1082. Otherwise: the prior-years column is 65 wide at 265, months step 62
        ' from 330, and the total is 75 wide at XCol(15) = 1087.
        Dim XCol(20) As Double
        XCol(0) = 50
        XCol(1) = XCol(0) + 75
        XCol(2) = XCol(1) + 140
        Dim LarMens As Integer
        Dim LarCumu As Integer
        If TipoStampa = 1006 Then
            XCol(3) = XCol(2) + 67
            XCol(4) = XCol(3) + 67
            XCol(5) = XCol(4) + 67
            XCol(6) = XCol(5) + 67
            XCol(7) = XCol(6) + 67
            XCol(8) = XCol(7) + 67
            XCol(9) = XCol(8) + 67
            XCol(10) = XCol(9) + 67
            XCol(11) = XCol(10) + 67
            XCol(12) = XCol(11) + 67
            XCol(13) = XCol(12) + 67
            XCol(14) = XCol(13) + 80
            XCol(15) = XCol(14) + 80
            LarMens = 67
            LarCumu = 80
        Else


            XCol(3) = XCol(2) + 65

            XCol(4) = XCol(3) + 62
            XCol(5) = XCol(4) + 62
            XCol(6) = XCol(5) + 62
            XCol(7) = XCol(6) + 62
            XCol(8) = XCol(7) + 62
            XCol(9) = XCol(8) + 62
            XCol(10) = XCol(9) + 62
            XCol(11) = XCol(10) + 62
            XCol(12) = XCol(11) + 62
            XCol(13) = XCol(12) + 62
            XCol(14) = XCol(13) + 62
            XCol(15) = XCol(14) + 75
            LarMens = 62
            LarCumu = 75
        End If

        ' Slots 1 to 14 cover every slot this report uses, because the highest is 13 + bimp, which
        ' is at most 14.
        For i = 1 To 14
            TotCommessa(i) = 0
            TotOrdine(i) = 0
            TotFornitore(i) = 0
        Next

        Dim RicavoPz As Double
        ' RicavoPz is 1 plus the entered percentage. A value containing a comma is read by CDbl
        ' with the current culture; otherwise Val reads it, taking only '.' as the decimal point.
        ' Both 12,5 and 12.5 give 1.125, and 10 gives 1.1.
        If Frm_Operativo.TextBox1.Text.Contains(",") = True Then
            RicavoPz = 1 + CDbl(Frm_Operativo.TextBox1.Text) / 100
        Else
            RicavoPz = 1 + Val(Frm_Operativo.TextBox1.Text) / 100
        End If

        Dim pena As New System.Drawing.Pen(System.Drawing.Brushes.Black, 1)
        Dim bimp As Integer
        bimp = 0
        ' bimp shifts everything one column right when the prior-years column is present. Month i
        ' is then drawn at XCol(i + 1 + bimp), prior years use slot 13 and the row total uses slot
        ' 13 + bimp. For 1006, January is at XCol(2) and the total is slot 13; otherwise January
        ' is at XCol(3) and the total is slot 14.
        If TipoStampa <> 1006 Then bimp = 1

        Dim Div As Object
        ' Every printed amount is divided by Div at print time while the totals stay unscaled. At
        ' 1 the figures print as stored.
        Div = 1

        Dim TotRiga As Double = 0
        Comando = QryElenco

        ' This is the height of the landscape A3 page in points, read after the size and
        ' orientation are set. A new page starts once the cursor passes 150 points above the
        ' bottom edge.
        Dim AltPag As Integer = page1.Height

        _Font = New XFont("Arial", 10)

        Iniz = True
        CurrentY = 0
        ' The query must return the fields Job, CostCenter and Description, the twelve months at
        ' field ordinals 2 to 13, and ANNIPREC when TipoStampa is not 1006.
        rs.Open(Comando, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        While rs.EOF = False

            ' The subtotal line for the job just ended is printed 10 points below its last row.
            ' Each slot is moved into revenue and then cleared, so the next job starts from zero.
            If rs.Fields("Job").Value <> OldCommessa And Iniz = False Then
                CurrentY += 10
                CurrentX = 50
                ScriviStringa(gfx, page1, "TOT.COSTI COMMESSA " & OldCommessa,
                              _Font, System.Drawing.Brushes.Black,
                              50, CurrentY, 200, "S", False, False, 0, 1, False)


                For i = 1 To 12
                    ScriviStringa(gfx, page1, Format(TotCommessa(i) / Div, "#,##0.00;(#,##0.00)"), _Font,
                                  System.Drawing.Brushes.Black, XCol(i + 1 + bimp),
                                  CurrentY, LarMens, "D", False, False, 0, 1, False)

                    ' Revenue is the job's cost scaled by RicavoPz: a month total of 1,000 at 10%
                    ' adds 1,100.
                    TotFornitore(i) += TotCommessa(i) * RicavoPz
                    TotCommessa(i) = 0
                Next

                ' The prior-years slot only exists when TipoStampa is not 1006, and its subtotal
                ' goes to the 65-wide column at XCol(2).
                If TipoStampa <> 1006 Then

                    ScriviStringa(gfx, page1, Format(TotCommessa(13) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", False, False, 0, 1, False)
                    TotFornitore(13) += TotCommessa(13) * RicavoPz
                    TotCommessa(13) = 0
                End If

                ' The row-total slot, 13 + bimp, is printed in the last column and moved into
                ' revenue the same way as the months.
                ScriviStringa(gfx, page1, Format(TotCommessa(13 + bimp) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(14 + bimp), CurrentY, LarCumu, "D", False, False, 0, 1, False)
                TotFornitore(13 + bimp) += TotCommessa(13 + bimp) * RicavoPz

                TotCommessa(13 + bimp) = 0
                gfx.DrawLine(System.Drawing.Pens.Black, 45, CurrentY + 10, 1165, CurrentY + 10)

                CurrentY = CurrentY + 25


            End If


            Iniz = False
            ' Before a new page, the frame of the current page is closed 12 points above the
            ' cursor. A line at XCol(2) separates the descriptions from the amounts.
            If CurrentY > AltPag - 150 Then
                Y2 = CurrentY - 12
                gfx.DrawLine(System.Drawing.Pens.Black, 45, Y2, 1165, Y2)
                gfx.DrawLine(System.Drawing.Pens.Black, 45, Y1, 1165, Y1)
                gfx.DrawLine(System.Drawing.Pens.Black, 45, Y1, 45, Y2)
                gfx.DrawLine(System.Drawing.Pens.Black, 1165, Y1, 1165, Y2)
                gfx.DrawLine(pena, XCol(2), Y1, XCol(2), Y2)
                MaxPaginaY = 30
                ' Each PdfPage has its own size and orientation, so both are set again on the new
                ' page. Setting Nuovo makes the header be drawn before the next row.
                page1 = Document.AddPage
                page1.Size = PageSize.A3
                page1.Orientation = PageOrientation.Landscape
                gfx = XGraphics.FromPdfPage(page1)
                Nuovo = True

            End If


            ' The page header sets the cursor for the page: Y1 = 140 is the frame top, the
            ' headings start at 150, and the first row goes below the rule at 180.
            If Nuovo = True Then
                Dim NewrSet As ADODB.Recordset, TmpC As String
                Roman = New XFont("Arial", 10)

                ' The logo image depends on the connected database name. One name takes
                ' PictureBox4's image, and any other name takes PictureBox8's.
                If NDataBase = "Briririo_Net" Then
                    gfx.DrawImage(PrintForm.PictureBox4.Image, 50, 30, 150, 80)
                Else

                    gfx.DrawImage(PrintForm.PictureBox8.Image, 50, 30, 150, 80)
                End If

                NewrSet = New ADODB.Recordset
                TmpC = ""
                ' Gruppo must name a group that exists in MA_JobGroups, because its Description is
                ' read without checking for an empty result.
                If Gruppo <> "" Then
                    NewrSet.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & SqlTesto(Gruppo) & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    TmpC = NewrSet.Fields("Description").Value
                    NewrSet.Close()
                End If

                _Font = New XFont("Arial", 12, XFontStyle.Bold)
                ' The job or group name ends at the right edge given here. A name 200 points wide
                ' at the 1125 edge starts at 925.
                If Gruppo = "" Then
                    TextMeasurement = gfx.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
                    CurrentX_D = 1125 - TextMeasurement.Width
                    gfx.DrawString(Frm_Operativo.ComboBox1.Text, _Font, Brushes.Red, CurrentX_D, 50)
                Else
                    TextMeasurement = gfx.MeasureString(Gruppo & " - " & TmpC, _Font)
                    CurrentX_D = 1130 - TextMeasurement.Width
                    gfx.DrawString(Gruppo & " - " & TmpC, _Font, Brushes.Black, CurrentX_D, 50)
                End If

                _Font = New XFont("Arial", 18, XFontStyle.Bold)
                CurrentX = 400
                ScriviStringa(gfx, page1, "RIEPILOGO AVANZAMENTO LAVORI", _Font, System.Drawing.Brushes.Red, CurrentX, 80, 500, "C", True, False, 0, 1, False)
                Y2 = CurrentY + TextMeasurement.Height + 1
                _Font = New XFont("Arial", 10)
                gfx.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 800)

                _Font = New XFont("Arial", 8)


                CurrentY = 150
                Y1 = 140
                _Font = New XFont("Arial", 10, XFontStyle.Bold)
                CurrentX = XCol(4)

                ' The heading is centred over six month columns starting at XCol(4). With the 1006
                ' widths that is 399 + 201 = 600, less half the heading's width.
                If TipoStampa = 1006 Then
                    TextMeasurement = gfx.MeasureString("RIPARTIZIONE MENSILE ESEGUITO/SAL", _Font)
                    gfx.DrawString("RIPARTIZIONE MENSILE ESEGUITO/SAL", _Font, System.Drawing.Brushes.Black, CurrentX + (LarMens * 6) / 2 - TextMeasurement.Width / 2, CurrentY)
                    LRiga += LarMens * 6

                Else

                    TextMeasurement = gfx.MeasureString("RIPARTIZIONE PROGRESSIVA MENSILE ESEGUITO/SAL", _Font)


                    gfx.DrawString("RIPARTIZIONE PROGRESSIVA MENSILE ESEGUITO/SAL", _Font, System.Drawing.Brushes.Black, CurrentX + (LarMens * 6) / 2 - TextMeasurement.Width / 2, CurrentY)
                    LRiga += LarMens * 7
                End If
                ScriviStringa(gfx, page1, "ANNO " & Frm_Operativo.ComboBox3.Text, _Font, System.Drawing.Brushes.Red, XCol(0), CurrentY, 200, "S", False, False, 0, 1, False)

                _Font = New XFont("Arial", 9)
                CurrentY += TextMeasurement.Height + 10
                CurrentX = 50


                ' Each heading uses the same XCol index and width as the values below it, so the
                ' right-aligned titles line up with the numbers.
                ScriviStringa(gfx, page1, "Centro", _Font, System.Drawing.Brushes.Black, XCol(0), CurrentY, 75, "S", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Descrizione Centro", _Font, System.Drawing.Brushes.Black, XCol(1), CurrentY, 140, "S", False, False, 0, 1, False)

                If TipoStampa <> 1006 Then
                    ScriviStringa(gfx, page1, "Anno - 1", _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", False, False, 0, 1, False)
                End If
                ScriviStringa(gfx, page1, "Gennaio", _Font, System.Drawing.Brushes.Black, XCol(2 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Febbraio", _Font, System.Drawing.Brushes.Black, XCol(3 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Marzo", _Font, System.Drawing.Brushes.Black, XCol(4 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Aprile", _Font, System.Drawing.Brushes.Black, XCol(5 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Maggio", _Font, System.Drawing.Brushes.Black, XCol(6 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Giugno", _Font, System.Drawing.Brushes.Black, XCol(7 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Luglio", _Font, System.Drawing.Brushes.Black, XCol(8 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Agosto", _Font, System.Drawing.Brushes.Black, XCol(9 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Settembre", _Font, System.Drawing.Brushes.Black, XCol(10 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Ottobre", _Font, System.Drawing.Brushes.Black, XCol(11 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Novembre", _Font, System.Drawing.Brushes.Black, XCol(12 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "Dicembre", _Font, System.Drawing.Brushes.Black, XCol(13 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)
                ScriviStringa(gfx, page1, "TOTALE", _Font, System.Drawing.Brushes.Black, XCol(14 + bimp), CurrentY, LarCumu, "D", True, False, 0, 1, False)
                gfx.DrawLine(System.Drawing.Pens.Black, 45, Y1 + 40, 1165, Y1 + 40)
                YTesta = Y1 + 40
                Nuovo = False
                _Font = New XFont("Arial", 10)
                TextMeasurement = gfx.MeasureString("X", _Font)
                CurrentY = CurrentY + TextMeasurement.Height + 10
            End If

            ' With TipoStampa 1006, rows keep the 10-point font set at the end of the header;
            ' other layouts use 9 points to fit the extra column.
            If TipoStampa <> 1006 Then
                _Font = New XFont("Arial", 9)
            End If
            ScriviStringa(gfx, page1, rs.Fields("CostCenter").Value, _Font, System.Drawing.Brushes.Black, XCol(0), CurrentY, 200, "S", False, False, 0, 1, False)

            ' A row without a description shows a message box and is still printed and totalled,
            ' with the description cell left blank.
            If IsDBNull(rs.Fields("Description").Value) = True Then
                MsgBox("Attenzione! Manca un Centro di Costo")
            Else
                ScriviStringa(gfx, page1, rs.Fields("Description").Value, _Font, System.Drawing.Brushes.Black, XCol(1), CurrentY, 200, "S", False, False, 0, 1, False)
            End If

            'tot. spese
            TotRiga = 0
            ' Field i holds month i - 1: field 2 is January, in slot 1. Each month goes into the
            ' cost grand total, the job subtotal and the row total.
            For i = 2 To 13
                ScriviStringa(gfx, page1, Format(rs.Fields(i).Value / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(i + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)

                TotOrdine(i - 1) += rs.Fields(i).Value
                TotCommessa(i - 1) += rs.Fields(i).Value
                TotRiga += rs.Fields(i).Value

            Next

            ' ANNIPREC is printed in its own column and is counted in the row total too, so the
            ' last column covers prior years plus the twelve months.
            If TipoStampa <> 1006 Then
                ScriviStringa(gfx, page1, Format(rs.Fields("ANNIPREC").Value / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", False, False, 0, 1, False)
                TotOrdine(13) += rs.Fields("ANNIPREC").Value
                TotCommessa(13) += rs.Fields("ANNIPREC").Value
                TotRiga += rs.Fields("ANNIPREC").Value
            End If
            ScriviStringa(gfx, page1, Format(TotRiga / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(14 + bimp), CurrentY, LarCumu, "D", False, False, 0, 1, False)
            TotCommessa(13 + bimp) += TotRiga
            TotOrdine(13 + bimp) += TotRiga

            ' This must be set after the row is totalled, so that the next row's Job is compared
            ' with this one.
            OldCommessa = rs.Fields("Job").Value

            rs.MoveNext()

            TextMeasurement = gfx.MeasureString("X", _Font)
            ' Rows advance a fixed 15 points whatever the font.
            CurrentY = CurrentY + 15
        End While
        rs.Close()

        'RICAVO CANTIERI COMMERCIALI

        CurrentY = CurrentY + 10
        ' The last job gets its subtotal here, because inside the loop subtotals are only printed
        ' when the next Job appears.
        CurrentX = 50

        For i = 1 To 12
            ScriviStringa(gfx, page1, Format(TotCommessa(i) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(i + 1 + bimp), CurrentY, LarMens, "D", False, False, 0, 1, False)

            TotFornitore(i) += TotCommessa(i) * RicavoPz
            TotCommessa(i) = 0
        Next

        If TipoStampa <> 1006 Then
            ScriviStringa(gfx, page1, Format(TotCommessa(13) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", False, False, 0, 1, False)
            TotFornitore(13) += TotCommessa(13) * RicavoPz
            TotCommessa(13) = 0
        End If

        ScriviStringa(gfx, page1, Format(TotCommessa(13 + bimp) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(14 + bimp), CurrentY, LarCumu, "D", False, False, 0, 1, False)
        TotFornitore(13 + bimp) += TotCommessa(13 + bimp) * RicavoPz

        TotCommessa(13 + bimp) = 0
        gfx.DrawLine(System.Drawing.Pens.Black, 45, CurrentY + 10, 1165, CurrentY + 10)

        ' Y2 is set 25 points below the revenue row, so the revenue row and the margin row 15
        ' points under it both fall inside the frame.
        CurrentY = CurrentY + 22
        Y2 = CurrentY + 25
        gfx.DrawLine(System.Drawing.Pens.Black, 45, Y2, 1165, Y2)
        gfx.DrawLine(System.Drawing.Pens.Black, 45, Y1, 1165, Y1)
        gfx.DrawLine(System.Drawing.Pens.Black, 45, Y1, 45, Y2)
        gfx.DrawLine(System.Drawing.Pens.Black, 1165, Y1, 1165, Y2)
        gfx.DrawLine(pena, XCol(2) - 5, Y1, XCol(2) - 5, Y2)

        Y = CurrentY

        ScriviStringa(gfx, page1, "RICAVO CANTIERI COMMERCIALI", _Font, System.Drawing.Brushes.Black, 50, CurrentY, 200, "S", False, False, 0, 1, False)


        ' Revenue per slot is the sum of every job's subtotal times RicavoPz.
        For i = 1 To 12
            ScriviStringa(gfx, page1, Format(TotFornitore(i) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(i + 1 + bimp), CurrentY, LarMens, "D", True, False, 1, 1, False)
        Next

        If TipoStampa <> 1006 Then
            ScriviStringa(gfx, page1, Format(TotFornitore(13) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", True, False, 1, 1, False)
        End If

        ScriviStringa(gfx, page1, Format(TotFornitore(13 + bimp) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(14 + bimp), CurrentY, LarCumu, "D", True, False, 1, 1, False)


        CurrentY = CurrentY + 15
        ScriviStringa(gfx, page1, "U T I L E", _Font, System.Drawing.Brushes.Black, 50, CurrentY, 200, "S", False, False, 0, 1, False)


        ' The margin is revenue less the cost grand total, so it equals cost times the percentage.
        ' A month costing 1,000 at 10% shows 1,100 revenue and 100 margin.
        For i = 1 To 12
            ScriviStringa(gfx, page1, Format((TotFornitore(i) - TotOrdine(i)) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(i + 1 + bimp), CurrentY, LarMens, "D", True, False, 3, 1, False)
        Next

        If TipoStampa <> 1006 Then
            ScriviStringa(gfx, page1, Format((TotFornitore(13) - TotOrdine(13)) / Div, "#,##0.00;(#,##0.00)"), _Font, System.Drawing.Brushes.Black, XCol(2), CurrentY, 65, "D", True, False, 3, 1, False)
        End If


        ScriviStringa(gfx, page1, Format((TotFornitore(13 + bimp) - TotOrdine(13 + bimp)) / Div, "#,##0.00;(#,##0.00)"),
                      _Font, System.Drawing.Brushes.Black,
                      XCol(14 + bimp), CurrentY, LarCumu, "D", True, False, 3, 1, False)

        Dim m As Integer = 0
        Try
            ' Deleting earlier outputs is best effort. Kill raises an error when nothing matches
            ' or a file is still open, and that error is ignored.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
Ripeti:
        ' Tries Temp_000.pdf, Temp_001.pdf and so on. An exception from either Save or
        ' Process.Start on a file that exists moves on to the next number, so a name still held
        ' open by a viewer is passed over; any other is passed on.
        Try
            Dim nome As String = "C:\windows\temp\Temp_" & Format(m, "000") & ".pdf"

            Document.Save(nome)
            ' The path is wrapped in quotes so it reaches xdg-open as one argument.
            Process.Start("xdg-open", """" & nome & """")
        Catch ex As Exception
            If Not System.IO.File.Exists("C:\windows\temp\Temp_" & Format(m, "000") & ".pdf") Then Throw
            m += 1
            GoTo Ripeti
        End Try


        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Prints one landscape A4 page comparing, for each row of QryElenco, budget with authorised,
    ''' ordered, executed (SAL), invoiced and paid amounts. TipoStampa above 5000 takes its titles
    ''' from Frm_CommesseIntercompany and prints both the initial and the current budget. Other
    ''' values take the job from Frm_Operativo and read the budget from the query, or from CC_CME
    ''' when the job has CME rows. All rows go on the single page, and a framed total row follows
    ''' them.
    ''' </summary>
    Sub RiepilogoFinanziarioDiCommessa_Direzione_New(ByVal Gruppo As String)
        Dim Titolo As String = "Intestazione"
        Dim X1 As Single = 0
        Dim X2 As Single = 0

        Dim Percentuale As Double
        Dim Budget As Double
        Dim Actual As Double
        Dim rs2 As New ADODB.Recordset

        Dim Document As New PdfDocument

        Dim brush As Brush
        brush = Brushes.Black

        Dim XBrush As XBrush
        XBrush = XBrushes.LightGray

        Dim PenaL As New XPen(XColors.LightGray, 1.0)
        Dim PenaM As New XPen(XColors.Gray, 1.0)
        Dim Penn As New XPen(XColors.Black, 0.25)

        Dim page1 As PdfPage = Document.AddPage
        page1.Orientation = PageOrientation.Landscape
        page1.Size = PageSize.A4

        Dim gfx2 As XGraphics = XGraphics.FromPdfPage(page1)

        Dim Pen2I As New System.Drawing.Pen(Brushes.Yellow, 1)
        Dim brush2I As New SolidBrush(Color.Yellow)
        Dim brush2 As New SolidBrush(Color.FromArgb(240, 240, 240))
        Dim foreColor As Brush = Brushes.Black
        Dim SalComm As String = ""
        Dim P As String = ""
        Dim Penn1 As New XPen(XColors.Gray, 0.5)
        Dim Penn2 As New XPen(XColors.Black, 0.5)

        Dim PosTrat As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")
        Dim CommCMEgruppo As String = ""
        Dim nome_gruppo As String = ""


        ' The headings start at baseline 105. Y1 is the frame top; it is lowered by 8 to 95.6
        ' before the frame is drawn.
        CurrentY = 105
        Y1 = 103.6

        ' Columns of width 1 act as gaps and are never printed in. With margin 50 the printed
        ' columns start at 51 (descriptions), 137, 179, 221, 268, 314, 361, 399, 447, 486, 529,
        ' 568, 611, 654, 691, 734 and 780, so the grid ends at 823.
        LCol(1) = 1
        LCol(2) = 86
        LCol(3) = 42
        LCol(4) = 42
        LCol(5) = 46
        LCol(6) = 1
        LCol(7) = 46
        LCol(8) = 46
        LCol(9) = 1
        LCol(10) = 38
        LCol(11) = 46
        LCol(12) = 1
        LCol(13) = 1
        LCol(14) = 38
        LCol(15) = 1
        LCol(16) = 43
        LCol(17) = 39
        LCol(18) = 43
        LCol(19) = 43
        LCol(20) = 37
        LCol(21) = 43
        LCol(22) = 46
        LCol(23) = 42
        LCol(24) = 0

        _Font = New XFont("Arial", 11)
        ' CME is a shared flag, so it is cleared here and only the lookup below can set it for
        ' this run.
        CME = False
        If TipoStampa > 5000 Then

            gfx2.DrawImage(PrintForm.PictureBox8.Image, 35, 21, 105, 56)
            _Font = New XFont("Arial", 13, XFontStyle.Bold)
            CurrentX = 244.99999999999997
            gfx2.DrawString("QUADRO ECONOMICO - CICLO PASSIVO DI COMMESSA", _Font, brush, CurrentX, 77)

            Y2 = CurrentY + TextMeasurement.Height + 0.7
            DisegnaBordo(gfx2, Penn, 206, 62, 412, 18, 0)

            _Font = New XFont("Arial", 12, XFontStyle.Bold)

            TextMeasurement = gfx2.MeasureString(Frm_CommesseIntercompany.TextBox2.Text, _Font)
            ' Column 22 is widened to 88 only for this framed text, and the margin 35 puts it at
            ' 35 + 684 = 719. Its width is then set to 43, which is the width column 22 keeps for
            ' the rest of the report.
            LCol(22) = 88
            Stampa(gfx2, 22, 0, _Font, brush, "C", Frm_CommesseIntercompany.TextBox2.Text, 25, True, , , 35)
            LCol(22) = 43

            _Font = New XFont("Arial", 13, XFontStyle.Bold)
            TextMeasurement = gfx2.MeasureString("Commessa: " & Frm_CommesseIntercompany.ComboBox1.Text, _Font)
            gfx2.DrawString("Commessa: " & Frm_CommesseIntercompany.ComboBox1.Text, _Font, brush, 822.5 - TextMeasurement.Width - 5, 45)
        Else

            ' The job code is the part of the combo text before " - ".
            CommCMEgruppo = Mid(Frm_Operativo.ComboBox1.Text, 1, PosTrat)
            ' For TipoStampa 3003, one job code is replaced by another before the CME lookup.
            If CommCMEgruppo = "CINIS-ATF" And TipoStampa = 3003 Then CommCMEgruppo = "CINIS-APP"
            'Controllo se e' un Gruppo gestito tramite CME
            If NDataBase = "Briririo_Net" Then
                ' Only on one database is the job checked for rows in CC_CME. If any exist, the
                ' budget column shows CME amounts under the heading CME.
                rs2.Open("Select Top 1 Commessa from CC_CME where Commessa = '" & SqlTesto(CommCMEgruppo) & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If rs2.EOF = False Then
                    CME = True
                End If
                rs2.Close()
            End If

            If NDataBase = "Briririo_Net" Then

                gfx2.DrawImage(PrintForm.PictureBox4.Image, 35, 21, 105, 56)
            Else
                gfx2.DrawImage(PrintForm.PictureBox8.Image, 35, 21, 105, 56)
            End If

            ' Gruppo must exist in MA_JobGroups, because its Description is read without checking
            ' for an empty result.
            If Gruppo <> "" Then
                rs2.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & SqlTesto(Gruppo) & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                nome_gruppo = rs2.Fields("Description").Value
                rs2.Close()
            End If
            _Font = New XFont("Arial", 13, XFontStyle.Bold)
            ' The heading is laid out on the landscape A4 page in points, as the branch above: the
            ' job or group ends at the frame's right edge, 822.5.
            If Gruppo = "" Then
                TextMeasurement = gfx2.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
                CurrentX_D = 822.5 - TextMeasurement.Width - 5
                gfx2.DrawString(Frm_Operativo.ComboBox1.Text, _Font, brush, CurrentX_D, 50)
            Else
                TextMeasurement = gfx2.MeasureString(Gruppo & " - " & nome_gruppo, _Font)
                CurrentX_D = 822.5 - TextMeasurement.Width - 5
                gfx2.DrawString(Gruppo & " - " & nome_gruppo, _Font, brush, CurrentX_D, 50)
            End If

            _Font = New XFont("Arial", 13, XFontStyle.Bold)

            CurrentX = 221
            gfx2.DrawString("QUADRO ECONOMICO - FINANZIARIO PASSIVO DI COMMESSA", _Font, brush, CurrentX, 77)

            Y2 = CurrentY + TextMeasurement.Height + 1
            DisegnaBordo(gfx2, Penn, 212, 62, 423, 18, 0)
            _Font = New XFont("Arial", 10)
            ' The date line sits at 576, near the bottom of the 595-point-tall landscape A4 page.
            gfx2.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 576)

        End If
        _Font = New XFont("Arial", 8)

        ' Slots 1 to 25 cover every column number this report totals.
        For i = 1 To 25
            TotOrdine(i) = 0
        Next

        _Font = New XFont("Arial", 7, XFontStyle.Bold)
        CurrentX = 50

        TextMeasurement = gfx2.MeasureString("OPERE", _Font)
        ' Each group heading is centred over the sum of its columns' widths. OPERE is centred at
        ' 50 + 87 / 2 = 93.5. The 1.4-point steps between groups place the headings near the
        ' Stampa column edges, though not exactly on them.
        gfx2.DrawString("OPERE", _Font, brush, CurrentX + (LCol(1) + LCol(2)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga = 50 + LCol(1) + LCol(2) - 3.5
        CurrentX = CurrentX + LCol(1) + LCol(2) + 1.4

        If CME = False Then
            TextMeasurement = gfx2.MeasureString("BUDGET", _Font)
            gfx2.DrawString("BUDGET", _Font, brush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        Else
            TextMeasurement = gfx2.MeasureString("CME", _Font)
            gfx2.DrawString("CME", _Font, brush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        End If
        LRiga += LCol(3) + LCol(4)

        CurrentX = CurrentX + LCol(3) + LCol(4) + 1.4

        TextMeasurement = gfx2.MeasureString("AUTORIZZAZIONI", _Font)
        gfx2.DrawString("AUTORIZZAZIONI", _Font, brush, CurrentX + (LCol(5) + LCol(6) + LCol(7)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(5) + LCol(6) + LCol(7)

        CurrentX = CurrentX + LCol(5) + LCol(6) + LCol(7) + 1.4
        TextMeasurement = gfx2.MeasureString("ORDINATO", _Font)
        gfx2.DrawString("ORDINATO", _Font, brush, CurrentX + (LCol(8) + LCol(9) + LCol(10)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(8) + LCol(9) + LCol(10)

        CurrentX = CurrentX + LCol(8) + LCol(9) + LCol(10)

        TextMeasurement = gfx2.MeasureString("ESEGUITO", _Font)
        gfx2.DrawString("ESEGUITO", _Font, brush, CurrentX + (LCol(11) + LCol(12) + LCol(13) + LCol(14)) / 2 - TextMeasurement.Width / 2, CurrentY)

        LRiga += LCol(11) + LCol(12) + LCol(13)

        CurrentX = CurrentX + LCol(11) + LCol(12) + LCol(13)

        CurrentX = CurrentX + LCol(14) + LCol(15) + 1.4

        gfx2.DrawString("FATTURATO IMPONIBILE", _Font, brush, CurrentX + LCol(16) + LCol(17), CurrentY)
        TextMeasurement = gfx2.MeasureString("FATTURATO IMPONIBILE", _Font)
        ' The box around FATTURATO IMPONIBILE is the heading's width plus 50 points on each side,
        ' and it is 4 points taller than the text.
        DisegnaBordo(gfx2, Penn2, CurrentX + LCol(16) + LCol(17) - 50, CurrentY - TextMeasurement.Height - 2, TextMeasurement.Width + 100, TextMeasurement.Height + 4, 0)

        LRiga += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21)

        CurrentX = CurrentX + LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 1.4

        TextMeasurement = gfx2.MeasureString("PAGATO", _Font)
        gfx2.DrawString("PAGATO", _Font, brush, CurrentX + (LCol(22) + LCol(23) + LCol(24)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(22) + LCol(23) + LCol(24)


        _Font = New XFont("Arial", 7, XFontStyle.Bold)

        CurrentY = CurrentY + TextMeasurement.Height + 7
        CurrentX = 50

        ' The two sub-heading rows use Stampa with the same margin of 50 as the data, so each
        ' label is centred over its own column.
        Stampa(gfx2, 7, 0, _Font, brush, "C", "Da", CurrentY, False, , False, 50)
        Stampa(gfx2, 10, 0, _Font, brush, "C", "Da", CurrentY, False, , False, 50)
        Stampa(gfx2, 11, 0, _Font, brush, "C", "SAL", CurrentY, False, , False, 50)

        Stampa(gfx2, 14, 0, _Font, brush, "C", "di cui", CurrentY, False, , False, 50)
        Stampa(gfx2, 16, 0, _Font, brush, "C", "Fatt.lordo", CurrentY, False, , False, 50)


        Stampa(gfx2, 18, 0, _Font, brush, "C", "Chiusura", CurrentY, False, , False, 50)
        Stampa(gfx2, 20, 0, _Font, brush, "C", "Svincolo", CurrentY, False, , False, 50)
        Stampa(gfx2, 21, 0, _Font, brush, "C", "Fatturato", CurrentY, False, , False, 50)

        CurrentY = CurrentY + TextMeasurement.Height + 3.5

        Stampa(gfx2, 2, 0, _Font, brush, "S", "Descrizione", CurrentY, False, , False, 50)

        ' The CME layout prints only a current-revision heading. Column 3 then has no title and
        ' receives no row values.
        If CME = True Then
            Stampa(gfx2, 4, 0, _Font, brush, "C", "Ultima rev.", CurrentY, False, , False, 50)
        Else
            Stampa(gfx2, 3, 0, _Font, brush, "C", "Iniziale", CurrentY, False, , False, 50)
            Stampa(gfx2, 4, 0, _Font, brush, "C", "Attuale", CurrentY, False, , False, 50)
        End If

        Stampa(gfx2, 5, 0, _Font, brush, "C", "Autorizzato", CurrentY, False, , False, 50)

        Stampa(gfx2, 7, 0, _Font, brush, "C", "autorizzare", CurrentY, False, , False, 50)
        Stampa(gfx2, 8, 0, _Font, brush, "C", "Ordinato", CurrentY, False, , False, 50)
        Stampa(gfx2, 10, 0, _Font, brush, "C", "ordinare", CurrentY, False, , False, 50)
        Stampa(gfx2, 11, 0, _Font, brush, "C", "Lordo", CurrentY, False, , False, 50)

        Stampa(gfx2, 14, 0, _Font, brush, "C", "TAG", CurrentY, False, , False, 50)
        Stampa(gfx2, 16, 0, _Font, brush, "C", "da SAL", CurrentY, False, , False, 50)

        Stampa(gfx2, 17, 0, _Font, brush, "C", "Acconto", CurrentY, False, , False, 50)
        Stampa(gfx2, 18, 0, _Font, brush, "C", "Acconto", CurrentY, False, , False, 50)
        Stampa(gfx2, 19, 0, _Font, brush, "C", "TAG", CurrentY, False, , False, 50)
        Stampa(gfx2, 20, 0, _Font, brush, "C", "TAG", CurrentY, False, , False, 50)
        Stampa(gfx2, 21, 0, _Font, brush, "C", "netto", CurrentY, False, , False, 50)
        _Font = New XFont("Arial", 6, XFontStyle.Bold)

        Stampa(gfx2, 22, 0, _Font, brush, "C", "Pagato", CurrentY, False, , False, 50)
        Stampa(gfx2, 23, 0, _Font, brush, "C", "Da pagare", CurrentY, False, , False, 50)

        _Font = New XFont("Calibri", 7, XFontStyle.Bold)

        CurrentY = CurrentY + TextMeasurement.Height + 7
        CurrentX = 35
        LRiga = 50 + LCol(1) + LCol(2) - 3.5

        Stampa(gfx2, 2, 0, _Font, brush, "S", "COSTI VARIABILI", CurrentY, True, , False, 50)

        ' After this shift the rule under the headings is at 134.1. The vertical rules at 134.6,
        ' 220.7, 312.4 and 397.1 fall near the group edges at 137, 221, 314 and 399.
        Y1 -= 8

        gfx2.DrawLine(System.Drawing.Pens.Black, 45, Y1 + 38.5, 822.5, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 134.6, Y1, 134.6, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 220.7, Y1, 220.7, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 312.4, Y1, 312.4, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 397.09999999999997, Y1, 397.09999999999997, Y1 + 38.5)
        YTesta = Y1 + 25.9

        _Font = New XFont("Calibri", 7, XFontStyle.Regular)
        TextMeasurement = gfx2.MeasureString("X", _Font)
        CurrentY = CurrentY + TextMeasurement.Height + 7

        Dim Comando As String = ""


        ' In both modes the query must return Attività, Contratti, Autorizzazioni, SAL, TAGx,
        ' Fatturato, ExtraFatturato, Acconti, ResoAcconti, TAG, ResoTAG and Pagato. The ordinary
        ' mode also reads Descrizione, Budget and Codice; the mode above 5000 also reads Budget
        ' and BudgetActual.
        RS.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        While RS.EOF = False


            ' In the mode above 5000, column 3 gets the initial budget and column 4 gets
            ' BudgetActual. Budget and Actual keep both values for the totals.
            If TipoStampa > 5000 Then
                Stampa(gfx2, 2, 0, _Font, brush, "S", RS.Fields("Attività").Value.ToString.ToUpper, CurrentY, False, , False, 50)


                Stampa(gfx2, 3, 0, _Font, brush, "D", Format(RS.Fields("Budget").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

                Stampa(gfx2, 4, 0, _Font, brush, "D", Format(RS.Fields("BudgetActual").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

                Budget = RS.Fields("Budget").Value
                Actual = RS.Fields("BudgetActual").Value
            Else


                ' Descriptions are drawn at 6 points so that more of them fits in the 86-point
                ' column; the amounts go back to 7 points.
                _Font = New XFont("Calibri", 6, XFontStyle.Regular)
                Stampa(gfx2, 2, 0, _Font, brush, "S", RS.Fields("Descrizione").Value.ToString.ToUpper, CurrentY, False, , False, 50)
                _Font = New XFont("Calibri", 7, XFontStyle.Regular)

                Budget = 0

                If CME = False Then
                    Stampa(gfx2, 4, 0, _Font, brush, "D", Format(RS.Fields("Budget").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
                    Budget = RS.Fields("Budget").Value
                Else

                    ' For a single job, the CME amount is taken for the cost centre in Codice. For
                    ' a group, the level-1 CME amounts of all jobs in the group are summed for
                    ' that cost centre.
                    If Gruppo = "" Then
                        Comando = "Select Importo from CC_CME as A" _
                                 & " Left Join CC_CentriDiCosto as B on A.Codice = B.CME" _
                                 & " where Commessa = '" & SqlTesto(CommCMEgruppo) & "'" _
                                 & " and B.Codice = '" & SqlTesto(RS.Fields("Codice").Value) & "'"

                    Else
                        Comando = "Select C.Codice, Sum(Importo) as Importo" _
                                & " from DorbeVan_Net.dbo.MA_Jobs as A" _
                                & " Left Join CC_CME as B on A.Job = B.Commessa" _
                                & " Left Join CC_CentriDiCosto as C on B.Codice = C.CME" _
                                & " where B.Livello = 1 and GroupCode = '" & SqlTesto(Gruppo) & "'" _
                                & " and C.Codice = '" & SqlTesto(RS.Fields("Codice").Value) & "'" _
                                & " Group By C.Codice"

                    End If

                    rs2.Open(Comando, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    ' Without a CME row the cell shows 0 and Budget stays 0, so the to-authorise
                    ' amount becomes minus Autorizzato.
                    If rs2.EOF = False Then
                        Budget = rs2.Fields("Importo").Value

                        rs2.Close()

                        ' For one fixed job, group and description, the taxable total of another
                        ' job's purchase order lines is subtracted from the CME budget.
                        If CommCMEgruppo = "CINIS-APP1" And RS.Fields("Descrizione").Value = "Strutture e accessori" And Gruppo = "" Then
                            Comando = "Select Sum(TaxableAmount) as BudgetCME from Briririo_Net.dbo.MA_PurchaseOrdDetails where Job = 'CINIS-ATF'"
                            rs2.Open(Comando, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                            Budget = Budget - rs2.Fields("BudgetCME").Value
                            rs2.Close()
                        End If
                        Stampa(gfx2, 4, 0, _Font, brush, "D", Format(Budget, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
                    Else
                        Stampa(gfx2, 4, 0, _Font, brush, "D", "0", CurrentY, True, , False, 50)
                        rs2.Close()
                    End If
                End If
            End If

            Dim Ordinato As Double = RS.Fields("Contratti").Value
            Dim Autorizzato As Double = RS.Fields("Autorizzazioni").Value

            ' Autorizzato is replaced by Contratti unless characters 6 to 15 of the upper-cased
            ' Attività read COSTRUZION. The 20 spaces added first keep Substring in range for
            ' short names: "01 - Costruzioni" yields COSTRUZION, while "01 - Impianti" yields
            ' IMPIANTI followed by two spaces.
            If (RS.Fields("Attività").Value.ToString.ToUpper + Space(20)).Substring(5, 10) <> "COSTRUZION" Then Autorizzato = RS.Fields("Contratti").Value


            'Autorizzato
            Stampa(gfx2, 5, 0, _Font, brush, "D", Format(Autorizzato, "#,##0;(#,##0)"), CurrentY, True, , False, 50)


            If Budget = 0 Then
                SalComm = "100%"

                If Budget = 0 And Autorizzato = 0 Then SalComm = ""
            Else
                Percentuale = Autorizzato / Budget * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If


            'autorizzare
            Stampa(gfx2, 7, 0, _Font, brush, "D", Format(Budget - Autorizzato, "#,##0;(#,##0)"), CurrentY, False, , False, 50)

            'Ordinato
            Stampa(gfx2, 8, 0, _Font, brush, "D", Format(Ordinato, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            If Autorizzato = 0 Then
                SalComm = "100%"
                If Autorizzato = 0 And Ordinato = 0 Then SalComm = ""
            Else
                Percentuale = Ordinato / Autorizzato * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            'ordinare
            Stampa(gfx2, 10, 0, _Font, brush, "D", Format(Autorizzato - Ordinato, "#,##0;(#,##0)"), CurrentY, False, , False, 50)

            'Eseguito Lordo...
            Stampa(gfx2, 11, 0, _Font, brush, "D", Format(RS.Fields("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)


            If Ordinato = 0 Then
                SalComm = "100%"
                If Ordinato = 0 And RS.Fields("SAL").Value = 0 Then SalComm = ""
            Else
                Percentuale = (RS.Fields("SAL").Value / Ordinato) * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            If Budget = 0 Then
                SalComm = "100%"
                If Budget = 0 And RS.Fields("SAL").Value = 0 Then SalComm = ""
            Else
                Percentuale = (RS.Fields("SAL").Value / Budget) * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If


            'TAG
            Stampa(gfx2, 14, 2, _Font, brush, "D", Format(RS.Fields("TAGx").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            If RS.Fields("SAL").Value = 0 Then
                SalComm = "100%"
                If RS.Fields("SAL").Value = 0 And RS.Fields("Fatturato").Value = 0 Then SalComm = ""
            Else
                Percentuale = ((RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value) / RS.Fields("SAL").Value) * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"

            End If

            'Faturato lordo
            Stampa(gfx2, 16, 0, _Font, brush, "D", Format(RS.Fields("Fatturato").Value + RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            Stampa(gfx2, 17, 0, _Font, brush, "D", Format(RS.Fields("Acconti").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
            Stampa(gfx2, 18, 0, _Font, brush, "D", Format(RS.Fields("ResoAcconti").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            Stampa(gfx2, 19, 0, _Font, brush, "D", Format(RS.Fields("TAG").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
            Stampa(gfx2, 20, 0, _Font, brush, "D", Format(RS.Fields("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            Stampa(gfx2, 21, 0, _Font, brush, "D", Format(RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value + RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
            ' For Ordinato 10,000, Pagato 6,000 and ExtraFatturato 500, Pagato shows 6,500 and the
            ' still-to-pay column shows 3,500.
            Stampa(gfx2, 22, 0, _Font, brush, "D", Format(RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)
            Stampa(gfx2, 23, 0, _Font, brush, "D", Format(Ordinato - RS.Fields("Pagato").Value - RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 50)

            ' Each total is kept in the slot equal to its column number, which lets the total row
            ' and the loop over columns 18 to 21 print TotOrdine(i) in column i.
            TotOrdine(22) += RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value
            TotOrdine(23) += (Ordinato - RS.Fields("Pagato").Value - RS.Fields("ExtraFatturato").Value)

            ' The ordinary report prints its only budget in column 4, and so does its total.
            TotOrdine(3) += If(TipoStampa > 5000, Budget, 0)
            TotOrdine(4) += If(TipoStampa > 5000, Actual, Budget)
            TotOrdine(5) += Autorizzato
            TotOrdine(7) += Budget - Autorizzato
            TotOrdine(8) += Ordinato
            TotOrdine(10) += Autorizzato - Ordinato
            TotOrdine(11) += RS.Fields("SAL").Value
            TotOrdine(14) += RS.Fields("TAGx").Value
            TotOrdine(16) += RS.Fields("Fatturato").Value + RS.Fields("ExtraFatturato").Value
            TotOrdine(17) += RS.Fields("Acconti").Value
            TotOrdine(18) += RS.Fields("ResoAcconti").Value
            TotOrdine(19) += RS.Fields("TAG").Value
            TotOrdine(20) += RS.Fields("ResoTAG").Value
            TotOrdine(21) += RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value + RS.Fields("ExtraFatturato").Value

            RS.MoveNext()

            TextMeasurement = gfx2.MeasureString("X", _Font)
            ' Rows step 12 points. No new page is ever added, so the query's rows must fit between
            ' the headings and the bottom of the page.
            CurrentY = CurrentY + 12
        End While

        Y2 += 17.5
        ' YY is a Long, so the rule under the last row is drawn at the cursor rounded to a whole
        ' point.
        Dim YY As Long = CurrentY
        gfx2.DrawLine(System.Drawing.Pens.Black, 45, YY, 822.5, YY)

        ' The total row sits 24.5 points below that rule, and the frame closes 14 points under it.
        CurrentY += 24.5
        CurrentX = 50


        _Font = New XFont("Calibri", 7, XFontStyle.Regular)
        gfx2.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, brush, CurrentX, CurrentY)

        Stampa(gfx2, 3, 0, _Font, brush, "D", Format(TotOrdine(3), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        Stampa(gfx2, 4, 0, _Font, brush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        Stampa(gfx2, 5, 0, _Font, brush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        If TotOrdine(4) = 0 Then
            SalComm = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(5) / TotOrdine(4) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        Stampa(gfx2, 7, 0, _Font, brush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False, , False, 50)

        Stampa(gfx2, 8, 0, _Font, brush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, , False, 50)


        If TotOrdine(5) = 0 Then
            SalComm = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then SalComm = ""

        Else
            Percentuale = TotOrdine(8) / TotOrdine(5) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        Stampa(gfx2, 10, 0, _Font, brush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False, , False, 50)

        Stampa(gfx2, 11, 0, _Font, brush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        If TotOrdine(8) = 0 Then
            SalComm = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(11) / TotOrdine(8) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        If TotOrdine(4) = 0 Then
            SalComm = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(11) / TotOrdine(4) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        'TAG
        Stampa(gfx2, 14, 0, _Font, brush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        If TotOrdine(11) = 0 Then
            SalComm = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then
                SalComm = ""
            End If
        Else
            Percentuale = TotOrdine(14) / TotOrdine(11) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        'Fatturato lordo
        Stampa(gfx2, 16, 0, _Font, brush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, , False, 50)

        Stampa(gfx2, 17, 0, _Font, brush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True, , False, 50)
        For i = 18 To 21
            Stampa(gfx2, i, 0, _Font, brush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, , False, 50)
        Next

        Stampa(gfx2, 22, 0, _Font, brush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True, , False, 50)
        For i = 23 To 23
            Stampa(gfx2, i, 0, _Font, brush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, , False, 50)
        Next

        YTesta = Y1 + 25.9


        Y2 = CurrentY + 14

        gfx2.DrawLine(System.Drawing.Pens.Black, 45, Y2, 822.5, Y2)
        gfx2.DrawLine(System.Drawing.Pens.Black, 45, Y1, 822.5, Y1)
        gfx2.DrawLine(System.Drawing.Pens.Black, 45, Y1, 45, Y2)

        ' These verticals separate the invoicing group (column 16 at 486) and the paid group
        ' (column 22 at 734) from their neighbours.
        gfx2.DrawLine(System.Drawing.Pens.Black, 485.65, Y1, 485.65, Y2)
        gfx2.DrawLine(System.Drawing.Pens.Black, 734.5999999999999, Y1, 734.5999999999999, Y2)

        gfx2.DrawLine(System.Drawing.Pens.Black, 822.5, Y1, 822.5, Y2)
        RS.Close()
        ' Frm_Attesa is closed before the file is written and opened.
        Frm_Attesa.Close()

        Dim m As Integer = 0
        Try
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
' The output loop behaves as in the progress report: numbered temp names, skipping any number
' whose file exists but cannot be saved or opened.
Ripeti:
        Try
            Dim nome As String = "C:\windows\temp\Temp_" & Format(m, "000") & ".pdf"

            Document.Save(nome)
            Process.Start("xdg-open", """" & nome & """")
        Catch ex As Exception
            If Not System.IO.File.Exists("C:\windows\temp\Temp_" & Format(m, "000") & ".pdf") Then Throw
            m += 1
            GoTo Ripeti
        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Prints one portrait A4 page for the job chosen in Frm_CommesseIntercompany, one line per
    ''' company row of QryElenco. Each line shows budget, authorised, ordered, executed (SAL), gross
    ''' invoiced and paid amounts, and a total row follows. The logo comes from the database: the
    ''' company flagged as client of the job stores it, and it passes through a numbered temp file
    ''' before it is drawn.
    ''' </summary>
    Sub RiepilogoFinanziarioDiCommessa_Committente(ByVal Gruppo As String)
        Dim Titolo As String = "Intestazione"
        Dim X1 As Single = 0
        Dim X2 As Single = 0

        Dim Percentuale As Double
        Dim rs2 As New ADODB.Recordset

        Dim Document As New PdfDocument

        Dim brush As Brush
        brush = Brushes.Black

        Dim XBrush As XBrush
        XBrush = XBrushes.LightGray

        Dim PenaL As New XPen(XColors.LightGray, 1.0)
        Dim PenaM As New XPen(XColors.Gray, 1.0)
        Dim Penn As New XPen(XColors.Black, 0.25)

        Dim page1 As PdfPage = Document.AddPage
        page1.Orientation = PageOrientation.Portrait
        page1.Size = PageSize.A4

        Dim gfx2 As XGraphics = XGraphics.FromPdfPage(page1)

        Dim Pen2I As New System.Drawing.Pen(Brushes.Yellow, 1)
        Dim brush2I As New SolidBrush(Color.Yellow)
        Dim brush2 As New SolidBrush(Color.FromArgb(240, 240, 240))
        Dim foreColor As Brush = Brushes.Black
        Dim SalComm As String = ""
        Dim P As String = ""
        Dim Penn1 As New XPen(XColors.Gray, 0.5)
        Dim Penn2 As New XPen(XColors.Black, 0.5)

        Dim PosTrat As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")
        Dim TipoCommessa As String = ""
        Dim Committente As String = ""


        _Font = New XFont("Arial", 11)
        ' The Logo column is read as binary and copied into an ADODB stream. A NULL logo leaves
        ' the stream empty.
        rs2.Open("Select Logo from AA_Aziende as A left Join CC_CommesseGruppo as B on A.Codice = B.Azienda and B.Committente = 1 where Commessa = '" & SqlTesto(Frm_CommesseIntercompany.ComboBox1.Text) & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        Dim ADOdbS As New ADODB.Stream
        ADOdbS.Type = ADODB.StreamTypeEnum.adTypeBinary
        ADOdbS.Open()
        If IsDBNull(rs2.Fields("Logo").Value) = False Then
            ADOdbS.Write(rs2.Fields("Logo").Value)
        End If
        rs2.Close()
        Dim pos As Integer = 0

        CurrentY = 105
        Y1 = 103.6

        ' The unused columns are 1 point wide, so the printed columns sit close together. With
        ' margin 30, column 22 starts at 477, and after the date box sets its width to 43, column
        ' 23 ends at 562, inside the right rule at 567.
        LCol(1) = 1
        LCol(2) = 86
        LCol(3) = 42
        LCol(4) = 42
        LCol(5) = 46
        LCol(6) = 1
        LCol(7) = 46
        LCol(8) = 46
        LCol(9) = 1
        LCol(10) = 38
        LCol(11) = 46
        LCol(12) = 1
        LCol(13) = 1
        LCol(14) = 1
        LCol(15) = 1
        LCol(16) = 43
        LCol(17) = 1
        LCol(18) = 1
        LCol(19) = 1
        LCol(20) = 1
        LCol(21) = 1
        LCol(22) = 46
        LCol(23) = 42
        LCol(24) = 0

' 2 is adSaveCreateOverWrite. Image.FromFile keeps its file locked while the image is alive, so a
' logo file from an earlier run can still be in use. A failed save of an existing file moves on
' to the next number.
Ripeti:
        Try
            ADOdbS.SaveToFile("C:\windows\temp\Logo_" & Format(pos, "000") & ".jpg", 2)
        Catch ex As Exception
            If Not System.IO.File.Exists("C:\windows\temp\Logo_" & Format(pos, "000") & ".jpg") Then Throw
            pos += 1
            GoTo Ripeti
        End Try

        Try
            ' A file that cannot be read as an image, for example the empty file saved from a NULL
            ' logo, is passed over by the empty Catch. The report then has no logo.
            PrintForm.PictureBox9.Image = Image.FromFile("C:\windows\temp\Logo_" & Format(pos, "000") & ".jpg")
            gfx2.DrawImage(PrintForm.PictureBox9.Image, 21, 21, 105, 56)
        Catch ex As Exception

        End Try


        _Font = New XFont("Arial", 13, XFontStyle.Bold)

        CurrentX = 210
        gfx2.DrawString("     QUADRO COMITTENTE - COMMESSA", _Font, brush, CurrentX, 77)

        Y2 = CurrentY + TextMeasurement.Height + 0.7
        DisegnaBordo(gfx2, Penn, 206, 62, 280, 18, 0)

        _Font = New XFont("Arial", 12, XFontStyle.Bold)

        TextMeasurement = gfx2.MeasureString(Format(Now, "dd/MM/yyyy"), _Font)
        LCol(22) = 88
        ' The date box is column 22 widened to 88 with margin 35, so it spans 482 to 570, with its
        ' frame starting at y 15.
        Stampa(gfx2, 22, 0, _Font, brush, "C", Format(Now, "dd/MM/yyyy"), 25, True, , False, 35)
        LCol(22) = 43

        _Font = New XFont("Arial", 13, XFontStyle.Bold)
        TextMeasurement = gfx2.MeasureString("Commessa: " & Frm_CommesseIntercompany.ComboBox1.Text, _Font)
        ' The job name ends 5 points inside the right rule at 567.
        gfx2.DrawString("Commessa: " & Frm_CommesseIntercompany.ComboBox1.Text, _Font, brush, 567 - TextMeasurement.Width - 5, 45)

        _Font = New XFont("Arial", 8)

        For i = 1 To 25
            TotOrdine(i) = 0
        Next

        _Font = New XFont("Arial", 7, XFontStyle.Bold)
        ' The group headings start from 21, while the rows use margin 30, so each group title is
        ' centred 9 points to the left of its columns.
        CurrentX = 21

        TextMeasurement = gfx2.MeasureString("OPERE", _Font)
        gfx2.DrawString("OPERE", _Font, brush, CurrentX + (LCol(1) + LCol(2)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga = 21 + LCol(1) + LCol(2) - 3.5
        CurrentX = CurrentX + LCol(1) + LCol(2) + 1.4

        TextMeasurement = gfx2.MeasureString("BUDGET", _Font)
        gfx2.DrawString("BUDGET", _Font, brush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(3) + LCol(4)

        CurrentX = CurrentX + LCol(3) + LCol(4) + 1.4

        TextMeasurement = gfx2.MeasureString("AUTORIZZAZIONI", _Font)
        gfx2.DrawString("AUTORIZZAZIONI", _Font, brush, CurrentX + (LCol(5) + LCol(6) + LCol(7)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(5) + LCol(6) + LCol(7)

        CurrentX = CurrentX + LCol(5) + LCol(6) + LCol(7) + 1.4
        TextMeasurement = gfx2.MeasureString("ORDINATO", _Font)
        gfx2.DrawString("ORDINATO", _Font, brush, CurrentX + (LCol(8) + LCol(9) + LCol(10)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(8) + LCol(9) + LCol(10)

        CurrentX = CurrentX + LCol(8) + LCol(9) + LCol(10)

        TextMeasurement = gfx2.MeasureString("ESEGUITO", _Font)
        gfx2.DrawString("ESEGUITO", _Font, brush, CurrentX + (LCol(11) + LCol(12) + LCol(13) + LCol(14)) / 2 - TextMeasurement.Width / 2, CurrentY)

        LRiga += LCol(11) + LCol(12) + LCol(13)

        CurrentX = CurrentX + LCol(11) + LCol(12) + LCol(13)

        CurrentX = CurrentX + LCol(14) + LCol(15) + 1.4
        ' No invoicing group title is printed here, but the cursor still moves past its columns so
        ' that PAGATO lands over columns 22 to 24.
        LRiga += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21)


        CurrentX = CurrentX + LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 1.4

        TextMeasurement = gfx2.MeasureString("PAGATO", _Font)

        gfx2.DrawString("PAGATO", _Font, brush, CurrentX + (LCol(22) + LCol(23) + LCol(24)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(22) + LCol(23) + LCol(24)

        _Font = New XFont("Arial", 7, XFontStyle.Bold)

        CurrentY = CurrentY + TextMeasurement.Height + 7
        CurrentX = 21

        Stampa(gfx2, 7, 0, _Font, brush, "C", "Da", CurrentY, False, , False, 30)
        Stampa(gfx2, 10, 0, _Font, brush, "C", "Da", CurrentY, False, , False, 30)
        Stampa(gfx2, 11, 0, _Font, brush, "C", "SAL", CurrentY, False, , False, 30)

        Stampa(gfx2, 16, 0, _Font, brush, "C", "Fatt.lordo", CurrentY, False, , False, 30)

        Stampa(gfx2, 23, 0, _Font, brush, "C", "Da pagare", CurrentY, False, , False, 30)

        CurrentY = CurrentY + TextMeasurement.Height + 3.5

        Stampa(gfx2, 2, 0, _Font, brush, "S", "Descrizione", CurrentY, False, , False, 30)
        Stampa(gfx2, 3, 0, _Font, brush, "C", "Iniziale", CurrentY, False, , False, 30)
        Stampa(gfx2, 4, 0, _Font, brush, "C", "Attuale", CurrentY, False, , False, 30)

        Stampa(gfx2, 5, 0, _Font, brush, "C", "Autorizzato", CurrentY, False, , False, 30)

        Stampa(gfx2, 7, 0, _Font, brush, "C", "autorizzare", CurrentY, False, , False, 30)
        Stampa(gfx2, 8, 0, _Font, brush, "C", "Ordinato", CurrentY, False, , False, 30)
        Stampa(gfx2, 10, 0, _Font, brush, "C", "ordinare", CurrentY, False, , False, 30)
        Stampa(gfx2, 11, 0, _Font, brush, "C", "Lordo", CurrentY, False, , False, 30)

        Stampa(gfx2, 16, 0, _Font, brush, "C", "da SAL", CurrentY, False, , False, 30)
        _Font = New XFont("Arial", 6, XFontStyle.Bold)

        Stampa(gfx2, 22, 0, _Font, brush, "C", "Pagato", CurrentY, False, , False, 30)
        Stampa(gfx2, 23, 0, _Font, brush, "C", "(su ordinato)", CurrentY, False, , False, 30)

        _Font = New XFont("Calibri", 7, XFontStyle.Bold)

        CurrentY = CurrentY + TextMeasurement.Height + 7
        CurrentX = 210
        LRiga = 30 + LCol(1) + LCol(2) - 3.5

        Stampa(gfx2, 2, 0, _Font, brush, "S", "COSTI VARIABILI", CurrentY, True, , False, 30)

        Y1 -= 8

        ' The verticals at 114.6, 200.7, 292.4 and 377.1 divide the heading groups, 20 points to
        ' the left of the landscape report's positions.
        gfx2.DrawLine(System.Drawing.Pens.Black, 25, Y1 + 38.5, 567, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 114.6, Y1, 114.6, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 200.7, Y1, 200.7, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 292.4, Y1, 292.4, Y1 + 38.5)
        gfx2.DrawLine(System.Drawing.Pens.Black, 377.09999999999997, Y1, 377.09999999999997, Y1 + 38.5)
        YTesta = Y1 + 25.9


        _Font = New XFont("Calibri", 7, XFontStyle.Regular)
        TextMeasurement = gfx2.MeasureString("X", _Font)
        CurrentY = CurrentY + TextMeasurement.Height + 7

        Dim Comando As String = ""


        RS.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        While RS.EOF = False


            _Font = New XFont("Calibri", 6, XFontStyle.Regular)
            ' The company name is looked up once per row by its Azienda code. The code must exist
            ' in AA_Aziende, because RagSociale is read without checking for an empty result.
            rs2.Open("Select * from AA_Aziende where Codice = '" & SqlTesto(RS.Fields("Azienda").Value) & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Stampa(gfx2, 2, 0, _Font, brush, "S", rs2.Fields("RagSociale").Value.ToString.ToUpper, CurrentY, False, , False, 30)
            rs2.Close()
            _Font = New XFont("Calibri", 7, XFontStyle.Regular)
            Stampa(gfx2, 3, 0, _Font, brush, "D", Format(RS.Fields("Budget").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 30)
            Stampa(gfx2, 4, 0, _Font, brush, "D", Format(RS.Fields("BudgetActual").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 30)
            Dim Budget As Double = RS.Fields("Budget").Value
            Dim Actual As Double = RS.Fields("BudgetActual").Value

            Dim Ordinato As Double = RS.Fields("Contratti").Value
            Dim Autorizzato As Double = RS.Fields("Autorizzazioni").Value

            'Autorizzato
            Stampa(gfx2, 5, 0, _Font, brush, "D", Format(Autorizzato, "#,##0;(#,##0)"), CurrentY, True, , False, 30)

            If Budget = 0 Then
                SalComm = "100%"

                If Budget = 0 And Autorizzato = 0 Then SalComm = ""
            Else
                Percentuale = Autorizzato / Budget * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            'autorizzare
            Stampa(gfx2, 7, 0, _Font, brush, "D", Format(Budget - Autorizzato, "#,##0;(#,##0)"), CurrentY, False, , False, 30)

            'Ordinato
            Stampa(gfx2, 8, 0, _Font, brush, "D", Format(Ordinato, "#,##0;(#,##0)"), CurrentY, True, , False, 30)

            If Autorizzato = 0 Then
                SalComm = "100%"
                If Autorizzato = 0 And Ordinato = 0 Then SalComm = ""
            Else
                Percentuale = Ordinato / Autorizzato * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            'ordinare
            Stampa(gfx2, 10, 0, _Font, brush, "D", Format(Autorizzato - Ordinato, "#,##0;(#,##0)"), CurrentY, False, , False, 30)

            'Eseguito Lordo...
            Stampa(gfx2, 11, 0, _Font, brush, "D", Format(RS.Fields("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 30)


            If Ordinato = 0 Then
                SalComm = "100%"
                If Ordinato = 0 And RS.Fields("SAL").Value = 0 Then SalComm = ""
            Else
                Percentuale = (RS.Fields("SAL").Value / Ordinato) * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            If Budget = 0 Then
                SalComm = "100%"
                If Budget = 0 And RS.Fields("SAL").Value = 0 Then SalComm = ""
            Else
                Percentuale = (RS.Fields("SAL").Value / Budget) * 100
                SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
            End If

            'Faturato lordo
            Stampa(gfx2, 16, 0, _Font, brush, "D", Format(RS.Fields("Fatturato").Value + RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 30)

            Stampa(gfx2, 22, 0, _Font, brush, "D", Format(RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value, "#,##0;(#,##0)"), CurrentY, True, , False, 30)
            ' Still-to-pay is Ordinato less paid and extra invoiced: 10,000 - (6,000 + 500) =
            ' 3,500.
            Stampa(gfx2, 23, 0, _Font, brush, "D", Format(Ordinato - (RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value), "#,##0;(#,##0)"), CurrentY, True, , False, 30)
            TotOrdine(22) += RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value
            TotOrdine(23) += Ordinato - (RS.Fields("Pagato").Value + RS.Fields("ExtraFatturato").Value)
            TotOrdine(24) += RS.Fields("Fatturato").Value - RS.Fields("Pagato").Value - RS.Fields("DaPagare").Value


            ' As in the landscape report, each total is kept in the slot of the column where the
            ' total row prints it.
            TotOrdine(3) += Budget
            TotOrdine(4) += Actual
            TotOrdine(5) += Autorizzato
            TotOrdine(7) += Budget - Autorizzato
            TotOrdine(8) += Ordinato
            TotOrdine(10) += Autorizzato - Ordinato
            TotOrdine(11) += RS.Fields("SAL").Value
            TotOrdine(16) += RS.Fields("Fatturato").Value + RS.Fields("ExtraFatturato").Value

            RS.MoveNext()

            TextMeasurement = gfx2.MeasureString("X", _Font)
            CurrentY = CurrentY + 12
        End While

        Y2 += 17.5
        Dim YY As Long = CurrentY
        ' The rule under the rows spans the portrait table from 25 to 567.
        gfx2.DrawLine(System.Drawing.Pens.Black, 25, YY, 567, YY)

        CurrentY += 24.5
        CurrentX = 30

        _Font = New XFont("Calibri", 7, XFontStyle.Regular)
        gfx2.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, brush, CurrentX, CurrentY)

        Stampa(gfx2, 3, 0, _Font, brush, "D", Format(TotOrdine(3), "#,##0;(#,##0)"), CurrentY, True, , False, 30)

        Stampa(gfx2, 4, 0, _Font, brush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, , False, 30)

        Stampa(gfx2, 5, 0, _Font, brush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, , False, 30)

        If TotOrdine(4) = 0 Then
            SalComm = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(5) / TotOrdine(4) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        Stampa(gfx2, 7, 0, _Font, brush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False, , False, 30)

        Stampa(gfx2, 8, 0, _Font, brush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, , False, 30)


        If TotOrdine(5) = 0 Then
            SalComm = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then SalComm = ""

        Else
            Percentuale = TotOrdine(8) / TotOrdine(5) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        Stampa(gfx2, 10, 0, _Font, brush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False, , False, 30)

        Stampa(gfx2, 11, 0, _Font, brush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, , False, 30)


        If TotOrdine(8) = 0 Then
            SalComm = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(11) / TotOrdine(8) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        If TotOrdine(4) = 0 Then
            SalComm = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then SalComm = ""
        Else
            Percentuale = TotOrdine(11) / TotOrdine(4) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        If TotOrdine(11) = 0 Then
            SalComm = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then
                SalComm = ""
            End If
        Else
            Percentuale = TotOrdine(14) / TotOrdine(11) * 100
            SalComm = Format(Percentuale, "#,##0;(#,##0)") & "%"
        End If

        'Fatturato lordo
        Stampa(gfx2, 16, 0, _Font, brush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, , False, 30)

        Stampa(gfx2, 22, 0, _Font, brush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True, , False, 30)
        For i = 23 To 23
            Stampa(gfx2, i, 0, _Font, brush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, , False, 30)
        Next

        YTesta = Y1 + 25.9

        Y2 = CurrentY + 14

        gfx2.DrawLine(System.Drawing.Pens.Black, 25, Y2, 567, Y2)
        gfx2.DrawLine(System.Drawing.Pens.Black, 25, Y1, 567, Y1)
        gfx2.DrawLine(System.Drawing.Pens.Black, 25, Y1, 25, Y2)
        ' This vertical sits just left of the paid columns, which begin at 477.
        gfx2.DrawLine(System.Drawing.Pens.Black, 474.4, Y1, 474.4, Y2)
        gfx2.DrawLine(System.Drawing.Pens.Black, 567, Y1, 567, Y2)
        RS.Close()
        Frm_Attesa.Close()

        Dim m As Integer = 0
        Try
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
' The label is named Ripeti1 because Ripeti already marks the logo loop in this method, and a
' label name can appear only once in a method.
Ripeti1:
        Try
            Dim nome As String = "C:\windows\temp\Temp_" & Format(m, "000") & ".pdf"

            Document.Save(nome)
            Process.Start("xdg-open", """" & nome & """")
        Catch ex As Exception
            If Not System.IO.File.Exists("C:\windows\temp\Temp_" & Format(m, "000") & ".pdf") Then Throw
            m += 1
            GoTo Ripeti1
        End Try

        Cursor.Current = Cursors.Default

    End Sub

End Module
