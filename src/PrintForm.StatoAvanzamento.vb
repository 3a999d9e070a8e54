Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ' Most print commands take a position as the top-left corner
    '   of an item (text, line, brush, geometric shape).
    ' When printing a page, we will usually print just within the 
    '   margin boundaries.

    Private Sub creaStatoAvanzamentoLavori(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim cn As String = "Intestazione"

        Dim marginBounds As MarginInfo

        Dim rightMargin As Single = 0.0
        Dim topMargin As Single = 0.0
        Dim bottomMargin As Single = 0.0
        Dim usablePageHeight As Single = 0.0

        Dim colonne As Integer = ColonneCF
        ' The widest layout, 27 columns, is drawn with 12 columns.
        If colonne = 27 Then
            colonne = 12
        End If

        Dim hDC As IntPtr = e.Graphics.GetHdc

        Dim m As Double = 0.0
        Try
            ' ReleaseHdc sits in Finally so the handle is returned even if this constructor
            ' throws; Graphics drawing calls fail while the handle is held.
            marginBounds = New MarginInfo(hDC.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hDC)
        End Try

        Dim bkgBrush As Brush = Brushes.LightGray
        Dim brdPen As New Pen(Brushes.LightGray, 1) ' Line stile
        brdPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Dim brdPen2 As New Pen(Brushes.Gray, 1) ' Line stile
        Dim brdPen3 As New Pen(Brushes.Yellow, 1) ' Line stile
        Dim sb As New SolidBrush(Color.Yellow)
        Dim sg As New SolidBrush(Color.FromArgb(240, 240, 240))

        ' Page units become hundredths of an inch, the same unit as e.MarginBounds, so the margin
        ' values below can be used as drawing coordinates directly.
        e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01F

        ' Shifts every later drawing left and up by marginBounds.Left and marginBounds.Top.
        e.Graphics.TranslateTransform(-1 * marginBounds.Left, -1 * marginBounds.Top)

        ' Normal margins        
        leftMargin = e.MarginBounds.Left - marginBounds.Left
        rightMargin = e.MarginBounds.Right
        topMargin = e.MarginBounds.Top - marginBounds.Top
        bottomMargin = e.MarginBounds.Bottom

        usablePageHeight = bottomMargin - topMargin
        pageWidth = rightMargin - leftMargin

        ' Calculate the heights of the font.
        Dim header_height As Single = _headerFont.GetHeight(e.Graphics)
        Dim body_height As Single = _bodyFont.GetHeight(e.Graphics)

        ' Calculate the area for the column headers and data.
        Dim header_rect As New RectangleF(leftMargin, topMargin, pageWidth, header_height)
        Dim data_rect As New RectangleF(leftMargin, header_rect.Bottom, pageWidth, usablePageHeight - header_rect.Height - body_height)

        Dim data_rect2 As New RectangleF(leftMargin, data_rect.Bottom, pageWidth, body_height * 2)

        Dim mytext As String = ""
        Dim PrintNewPage As Boolean = True
        Dim mytextFY As String

        Dim fontArg As System.Drawing.Font

        Dim rowPerPage As Integer = 2

        Dim boxHeigth As Single


        boxHeigth = body_height
        Dim rowForPage As Integer
        ' CInt rounds to the nearest integer, so a data height of 865 and row height of 15 give 58
        ' - 1 = 57 rows.
        rowForPage = CInt(data_rect.Height / boxHeigth) - 1

        Dim daty As Double = 0
        Dim riga As Integer = 1
        Dim mytextTmp As String = ""
        Dim Lf As String = ""
        Dim UsaDatiGantt As Boolean
        Dim num_riga As Integer = 0
        Dim top As Double = 0

        ' World units follow the page settings above, so size 10 here means 0.1 inch.
        fontArg = New Font("Arial", 10, GraphicsUnit.World)

        ' The grid of FrmCashFlow as it stands (the same source and column count as StampaFORECASH):
        ' row 0 holds the column headings and is repeated on every page, then rowForPage rows a
        ' page, label in the first 160 units and colonne columns right-aligned, bracketed
        ' (negative) values in red.
        _currentPage += 1
        ' Rows are spaced by the measured text, from y 90 down to the bottom margin.
        boxHeigth = e.Graphics.MeasureString("X", fontArg).Height + 3
        rowForPage = CInt((e.MarginBounds.Bottom - 90) / boxHeigth) - 1
        Dim tabella = FrmCashFlow.Grd1
        Dim larghezza As Single = If(colonne < 14, 70, 75)
        Dim primaRiga As Integer = (_currentPage - 1) * rowForPage + 1
        Dim ultimaRiga As Integer = Math.Min(primaRiga + rowForPage - 1, tabella.RowCount - 1)
        Dim cella As String
        Using Titolo As New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString("STATO AVANZAMENTO LAVORI", Titolo, _defaultBrush, 50, 40)
        End Using
        e.Graphics.DrawString("Milano, " & Format(Now, "dd/MM/yyyy HH:mm:ss") & "   -   Pagina " & _currentPage, fontArg, Brushes.DarkBlue, 850, 50)
        daty = 90
        e.Graphics.FillRectangle(sg, 45, CSng(daty), 165 + colonne * larghezza, boxHeigth)
        For riga = 0 To ultimaRiga
            If riga = 0 Or riga >= primaRiga Then
                e.Graphics.DrawString(tabella.Cell(riga, 0).Text, fontArg, _defaultBrush, 50, CSng(daty))
                For col = 1 To colonne
                    cella = tabella.Cell(riga, col).Text
                    e.Graphics.DrawString(cella, fontArg, If(cella.Contains("("), _defaultBrushRed, _defaultBrush), 210 + col * larghezza - e.Graphics.MeasureString(cella, fontArg).Width, CSng(daty))
                Next
                DrawLine(e.Graphics, If(riga Mod 2 = 0, brdPen, brdPen2), 45, daty + boxHeigth, 210 + colonne * larghezza, daty + boxHeigth)
                daty += boxHeigth
            End If
        Next
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & UltimaPagina
        e.HasMorePages = ultimaRiga < tabella.RowCount - 1
        fontArg.Dispose()
        sg.Dispose()
        sb.Dispose()
        brdPen3.Dispose()
        brdPen2.Dispose()
        brdPen.Dispose()

    End Sub


End Class
