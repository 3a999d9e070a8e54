' Builds a PDF project sheet from the values on the Frm_Progetti_SZ form and passes the finished
' document to CreaPDF. StampaSchedaProgetto_SZ draws from top to bottom using one running vertical
' position, Riga, measured in points. The sheet holds two logos, then a summary block whose left
' and right columns start on the same row, then a financing block. After those come a revenue grid
' and six numbered cost grids, each with a heading row and rows copied from a form grid. Column x
' positions are kept in vetX and overwritten between blocks, so each drawing call reads the layout
' that was set last. ControllaFinePagina receives the page, the graphics object and Riga by
' reference, so after it adds a page the caller keeps drawing on that new page.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Internal


Partial Module Mod_Stampa

  ''' <summary>
  ''' The sheet starts on an A4 page. Before each grid heading and row, Riga is compared with the page
  ''' height and a new A4 page is added when the bottom is reached.
  ''' </summary>
  Public Sub StampaSchedaProgetto_SZ()
    Dim myDoc As PdfDocument
    Dim myPage As PdfPage
    ' Every printed value comes from the controls and grids of this form's default instance, read
    ' through the With block below.
    Dim myFormSZ As Frm_Progetti_SZ = Frm_Progetti_SZ

    Dim rec As New ADODB.Recordset
    Dim rs As New ADODB.Recordset
    Dim Quanti As Integer
    Dim stringa As String
    Dim nuovaPag As Boolean = True
    Dim nuovaRiga As Boolean = True
    Dim X As Double() = New Double(3) {}
    Dim I As Integer, App_Y As Double
    Dim x1, Y, Col, Rig As Integer
    Dim Riga As Double
    Dim FontS As XFont = New XFont("Calibri", 9, XFontStyle.Regular)
    Dim FontN As XFont = New XFont("Calibri", 9, XFontStyle.Bold)
    Dim FontPiccolo As XFont = New XFont("Calibri", 6, XFontStyle.Regular)

    Dim vetX As Double()
    ' Only indices 0 to 8 are used. The first layout sets 0 to 6, and the grid layout later adds 7
    ' and 8.
    ReDim vetX(0 To 100)
    ' First layout, in points from the left edge. Left labels start at 30 and their values at 180.
    ' Right labels start at 400 and amounts run from 480 to 560. A cell's width is the gap between
    ' two neighbours, for example vetX(1) - vetX(0) = 150.
    vetX(0) = 30
    vetX(1) = 180
    vetX(2) = 350
    vetX(3) = 400
    vetX(4) = 480
    vetX(5) = 560
    ' vetX(6) is only read after the financing shift below, where 260 + 120 = 380 becomes the
    ' right edge of the financing amounts.
    vetX(6) = 260

    ' DoEvents lets the UI process pending messages so the wait cursor appears before the drawing
    ' starts. The cursor is set back to Default after CreaPDF.
    Cursor.Current = Cursors.WaitCursor
    Application.DoEvents()

    myDoc = New PdfDocument
    myDoc.Info.Title = "Scheda progetto (SZ)"
    myPage = myDoc.AddPage

    ' ControllaFinePagina sets the same orientation and size, so every page of the sheet is
    ' portrait A4, 595 by 842 points.
    myPage.Orientation = PdfSharp.PageOrientation.Portrait
    myPage.Size = PdfSharp.PageSize.A4

    ' ControllaFinePagina can dispose gfxPage and replace both it and myPage. Later drawing must
    ' therefore go through these variables and never through an earlier copy.
    Dim gfxPage As XGraphics = XGraphics.FromPdfPage(myPage)
    ' This 0.2-point black pen draws every rule in the sheet, both in the summary blocks and under
    ' the grid totals.
    Dim Brush1 As New XPen(XColors.Black, 0.2)

    ' Riga is the top of the current line, in points from the top of the page. It starts at 20,
    ' the same margin ControllaFinePagina uses on each new page.
    Riga = 20
    Quanti = 0
    nuovaPag = True
    stringa = ""


    With myFormSZ

      nuovaRiga = True

      ' This logo is right-aligned at 30% of its PictureBox size. For a box 200 points wide, the
      ' image is 60 wide and starts at 595 - 30 - 60 = 505.
      gfxPage.DrawImage(.PictureBox1.Image, gfxPage.PageSize.Width - 30 - .PictureBox1.Width * 0.3, Riga, .PictureBox1.Width * 0.3, .PictureBox1.Height * 0.3)

      ' The second logo uses the same 30% scale, placed at the left margin of 30.
      gfxPage.DrawImage(.PictureBox2.Image, 30, Riga, .PictureBox2.Width * 0.3, .PictureBox2.Height * 0.3)

      ' Only PictureBox2's scaled height moves Riga down, so the text below starts under the left
      ' logo.
      Riga += .PictureBox2.Height * 0.3

      Riga += 25
      'commessa
      ScriviStringa(gfxPage, myPage, "Commessa", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ' The ComboBox1 text fills the value cell from 180 to 350 on the same row as its label.
      ScriviStringa(gfxPage, myPage, .ComboBox1.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", True, True, 0, 1, False)

      ' The small-font note starts at 520, inside the right amount column, on the Commessa row.
      ScriviStringa(gfxPage, myPage, "Importi in €/000", FontPiccolo, XBrushes.Black, vetX(4) + 40, Riga, vetX(5) - vetX(4), "S", False, False, 0, 1, False)

      Riga += 20
      ' The caption over the right amount column depends on RadioButton4. The longer budget
      ' caption starts 50 points further left and is 50 points wider, so it spans 430 to 560 and
      ' keeps the 560 right edge.
      If .RadioButton4.Checked Then
        ScriviStringa(gfxPage, myPage, "Locazione", FontS, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4), "C", True, False, 0, 1, False)

      Else
        ScriviStringa(gfxPage, myPage, "Budget (Valore di mercato)", FontS, XBrushes.Black, vetX(4) - 50, Riga, vetX(5) - vetX(4) + 50, "C", True, False, 0, 1, False)
      End If

      ' commitente

      Riga += 15
      ScriviStringa(gfxPage, myPage, "Committente", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, .TextBox1.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)


      Riga += 10
      'budget
      Y = Riga
      ' Y holds the row where the budget lines start, so the right-hand totals can later be drawn
      ' from that same row.
      ScriviStringa(gfxPage, myPage, "Budget inizio (Mese / anno)", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, .ComboBox3.Text + "/" + .ComboBox2.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)

      Riga += 10
      ScriviStringa(gfxPage, myPage, "Budget aggiornamento (Mese / anno)", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, .ComboBox5.Text + "/" + .ComboBox4.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)

      'date

      Riga += 10
      ScriviStringa(gfxPage, myPage, "Data inizio lavori", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, .TextBox2.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)

      Riga += 10
      ScriviStringa(gfxPage, myPage, "Data prevista fine lavori", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, .TextBox3.Text, FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)

      'slp

      Riga += 15

      ScriviStringa(gfxPage, myPage, "Volumetria: ", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)

      Riga += 10
      ScriviStringa(gfxPage, myPage, "SLP TOTALE ", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ' CDbl cannot convert an empty string, so an empty box leaves the value cell blank.
      ' Otherwise the amount is printed with grouped thousands and no decimals. For example,
      ' 1234567.8 becomes 1,234,568 under an English culture, and the separators follow the
      ' current culture.
      If .TextBox18.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox18.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1), "S", False, False, 0, 1, False)
      End If
      ' Rig keeps the row where the left column ended, which is Y + 55 (10 + 10 + 10 + 15 + 10). Y
      ' and Rig are Integer, so a fractional Riga, possible after the 0.3 logo scale, is rounded
      ' when it is stored.
      Rig = Riga
      ' Riga goes back up to the budget row, so the right-hand totals are drawn beside the left
      ' column instead of below it.
      Riga = Y

      'ricavi totali
      ScriviStringa(gfxPage, myPage, "RICAVI totali", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3), "S", False, False, 0, 1, False)
      If .TextBox4.Text <> "" Then
        ' Right-column amounts use the "D" mode in the 480 to 560 cell. Their labels use "S" at
        ' 400.
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox4.Text), "#,##0"), FontS, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4), "D", False, False, 0, 1, False)
      End If

      Riga += 10
      'costi totali 
      ScriviStringa(gfxPage, myPage, "COSTI totali", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3), "S", False, False, 0, 1, False)
      If .TextBox5.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox5.Text), "#,##0"), FontS, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4), "D", False, False, 0, 1, False)
      End If

      Riga += 15
      ' This rule sits 8 points above the new row, which is 7 points below the COSTI row, and
      ' spans the amount column from 480 to 560.
      gfxPage.DrawLine(Brush1, vetX(4), Riga - 8, vetX(5), Riga - 8)
      'margine
      ScriviStringa(gfxPage, myPage, "MARGINE", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3), "S", False, False, 0, 1, False)
      If .TextBox6.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox6.Text), "#,##0"), FontS, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4), "D", False, False, 0, 1, False)
      End If

      Riga += 15
      ' The same kind of rule is drawn again, between MARGINE and % MARGINE.
      gfxPage.DrawLine(Brush1, vetX(4), Riga - 8, vetX(5), Riga - 8)
      '% margine
      ScriviStringa(gfxPage, myPage, "% MARGINE", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3), "S", False, False, 0, 1, False)
      ' TextBox7 is printed exactly as typed, with no CDbl or Format, so it needs no empty check.
      ScriviStringa(gfxPage, myPage, .TextBox7.Text, FontS, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4), "D", False, False, 0, 1, False)


      ' Financing layout: labels start at 200, and values run from 180 + 120 = 300 to 260 + 120 =
      ' 380, giving a width of 80. vetX(2) to vetX(5) are left unchanged here because this block
      ' does not read them.
      vetX(0) = 200
      vetX(1) = vetX(1) + 120
      vetX(6) = vetX(6) + 120
      ' The right column ends at Y + 40, above Rig = Y + 55. Resuming 30 points under Rig
      ' therefore clears both columns.
      Riga = Rig + 30



      'copertura finanziaria
      ScriviStringa(gfxPage, myPage, "Copertura finanziaria", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", True, False, 0, 1, False)
      ' Mezzi propri is a sub-heading with no value of its own.
      Riga += 20
      ScriviStringa(gfxPage, myPage, "Mezzi propri:", FontS, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      Riga += 10
      ScriviStringa(gfxPage, myPage, "Copertura O.F.", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      ' Like the boxes around it, TextBox10 is converted only when it is not empty.
      If .TextBox10.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox10.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(6) - vetX(1), "D", False, False, 0, 1, False)
      End If
      Riga += 10
      ScriviStringa(gfxPage, myPage, "sui costi totali", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      If .TextBox13.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox13.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(6) - vetX(1), "D", False, False, 0, 1, False)
      End If

      Riga += 15
      ' This rule spans the value column from 300 to 380, above the Tot.mezzi propri amount.
      gfxPage.DrawLine(Brush1, vetX(1), Riga - 8, vetX(1) + 80, Riga - 8)
      ScriviStringa(gfxPage, myPage, "Tot.mezzi propri", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      If .TextBox14.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox14.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(6) - vetX(1), "D", False, False, 0, 1, False)
      End If
      ' The TextBox11 text goes right after the value column, at 380 with a fixed width of 40
      ' points. It is printed without any conversion.
      ScriviStringa(gfxPage, myPage, .TextBox11.Text, FontS, XBrushes.Black, vetX(1) + 80, Riga, 40, "D", False, False, 0, 1, False)
      Riga += 10
      ScriviStringa(gfxPage, myPage, "Banca", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)
      If .TextBox15.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox15.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(6) - vetX(1), "D", False, False, 0, 1, False)
      End If
      ' TextBox12 takes the same 40-point cell at 380 on the Banca row.
      ScriviStringa(gfxPage, myPage, .TextBox12.Text, FontS, XBrushes.Black, vetX(1) + 80, Riga, 40, "D", False, False, 0, 1, False)
      Riga += 15
      ' The last financing row has no label. It holds only the TextBox16 amount and the TextBox17
      ' text, under a second rule.
      gfxPage.DrawLine(Brush1, vetX(1), Riga - 8, vetX(1) + 80, Riga - 8)
      If .TextBox16.Text <> "" Then
        ScriviStringa(gfxPage, myPage, Format(CDbl(.TextBox16.Text), "#,##0"), FontS, XBrushes.Black, vetX(1), Riga, vetX(6) - vetX(1), "D", False, False, 0, 1, False)
      End If
      ScriviStringa(gfxPage, myPage, .TextBox17.Text, FontS, XBrushes.Black, vetX(1) + 80, Riga, 40, "D", False, False, 0, 1, False)


      'ricavi
      Riga += 20

      ' The grid layout is rebuilt from x = 30 by adding widths: 30, 55, 205, 245, 295, 355, 415,
      ' 485, 565. Column c spans vetX(c) to vetX(c + 1), so the TOTALI column runs from 485 to
      ' 565.
      vetX(0) = 30
      vetX(1) = vetX(0) + 25
      vetX(2) = vetX(1) + 150
      vetX(3) = vetX(2) + 40 'u.m.
      vetX(4) = vetX(3) + 50
      vetX(5) = vetX(4) + 60
      vetX(6) = vetX(5) + 60
      vetX(7) = vetX(6) + 70
      vetX(8) = vetX(7) + 80

      ' The section title has no page check of its own. The check comes after the 12-point step,
      ' before the heading row.
      ScriviStringa(gfxPage, myPage, "RICAVI", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)

      Riga += 12
      ' If Riga + 15 goes past the limit, the heading row starts a new page at Riga 20.
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ' Each heading cell is 2 points narrower than its column, which leaves a gap between
      ' neighbours. Heading cells are drawn in bold and pass True where body cells pass False.
      ScriviStringa(gfxPage, myPage, "1", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "VENDITE / LOCAZIONI", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Canone/mq.", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Locazione", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Capitalizzazione", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      ' The heading row takes 15 points and each body row takes 12.
      Riga += 15
      ' App_Y adds up the grid's column 7 for the total printed after the rows.
      App_Y = 0
      With .Grd1
        ' Row 0 of the grid is not printed. A grid with only row 0 prints its heading and, for
        ' this revenue grid, a total of 0.
        For x1 = 1 To .RowCount - 1
          ' The page check runs before every row, so a row that would cross the bottom margin
          ' moves to a new page.
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6
            If Col = 0 Then
              ' Column 0 gets the section number as a prefix. A cell holding 3 prints as 1.3,
              ' matching the 1 in the heading.
              ScriviStringa(gfxPage, myPage, "1." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 1 Or Col = 2 Then
              ' Columns 1 and 2 are printed as plain text. Columns 3 to 6 go through CDbl and
              ' Format.
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ' Revenue column 4 keeps four decimals, so 12.5 prints as 12.5000.
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0.0000"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            ElseIf Col = 6 Then
              ' The percent sign is appended after formatting, so the value is not multiplied by
              ' 100. For example, 7.5 prints as 7.50%.
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0.00") & "%", FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ' Revenue columns 3 and 5 keep two decimals, so 1234.5 prints as 1,234.50.
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0.00"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If
          Next Col
          ' After Next, Col equals 7. This call therefore writes the grid's column 7 into the
          ' TOTALI cell, from vetX(7) to vetX(8) - 2.
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          ' The sum uses the unrounded values. Two rows of 1.4 each print as 1 and 1, but their
          ' total prints as 3.
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
      End With
      ' The revenue total is always printed, even when App_Y is 0. A rule 80 points wide at the
      ' start of the TOTALI column sits above it.
      gfxPage.DrawLine(Brush1, vetX(7), Riga - 5, vetX(7) + 80, Riga - 5)
      ' The total sits 7 points below the last row step. The cost grids below use 2 points
      ' instead.
      Riga += 7
      ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
      ' App_Y is reset so the first cost grid starts its sum from zero.
      App_Y = 0

      Riga += 5
      ' This check makes sure the COSTI title is not drawn past the bottom margin.
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "COSTI", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0), "S", False, False, 0, 1, False)

      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ' In the cost headings, columns 5 and 6 are blank. Their body cells still print numbers.
      ScriviStringa(gfxPage, myPage, "1", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "COSTRUZIONE", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)

      Riga += 15
      ' Each cost grid repeats the revenue pattern: a section prefix in column 0, text in columns
      ' 1 and 2, and numbers in columns 3 to 7.
      With .Grd2
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6
            If Col = 0 Then
              ScriviStringa(gfxPage, myPage, "1." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)

            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ' In Grd2, column 4 keeps four decimals. Every other numeric column, column 6
              ' included, is rounded to a whole number.
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0.0000"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If
          Next Col
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        ' A cost grid prints its total only when the sum is nonzero. This also applies when the
        ' rows cancel out to 0, and App_Y is then already 0 for the next grid.
        If App_Y <> 0 Then
          ' The rule sits 8 points above the new Riga, and the total follows 2 points lower.
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If
      End With

      ' Each cost section starts 12 points below the last row or total, after a page check.
      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "2", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "URBANIZZAZIONI", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      Riga += 15
      With .Grd3
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 Or Col = 1 To 6
            If Col = 0 Then
              ' The prefix 2 matches the URBANIZZAZIONI heading number.
              ScriviStringa(gfxPage, myPage, "2." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)

            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ' From Grd3 on, column 4 is rounded to a whole number, like the other numeric
              ' columns.
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If

          Next Col
          ' Here too the loop leaves Col at 7, so this row's column 7 goes into the TOTALI cell.
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        If App_Y <> 0 Then
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If
      End With

      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "3", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "COSTO DEL TERRENO", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      Riga += 15
      With .Grd4
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6

            If Col = 0 Then
              ' The prefix 3 matches the COSTO DEL TERRENO heading number.
              ScriviStringa(gfxPage, myPage, "3." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)

            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If

          Next Col
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        If App_Y <> 0 Then
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If
      End With

      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "4", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "ONERI E TASSE COMUNALI", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      Riga += 15
      With .Grd5
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6
            If Col = 0 Then
              ' The prefix 4 matches the ONERI E TASSE COMUNALI heading number.
              ScriviStringa(gfxPage, myPage, "4." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)

            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If
          Next Col
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        If App_Y <> 0 Then
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If
      End With
      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "5", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "COSTI DIVERSI", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      Riga += 15
      With .Grd6
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6
            If Col = 0 Then
              ' The prefix 5 matches the COSTI DIVERSI heading number.
              ScriviStringa(gfxPage, myPage, "5." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If

          Next Col
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        If App_Y <> 0 Then
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If
      End With

      Riga += 12
      ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
      ScriviStringa(gfxPage, myPage, "6", FontN, XBrushes.Black, vetX(0), Riga, vetX(1) - vetX(0) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "ONERI FINANZIARI", FontN, XBrushes.Black, vetX(1), Riga, vetX(2) - vetX(1) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "U.M.", FontN, XBrushes.Black, vetX(2), Riga, vetX(3) - vetX(2) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Q.tà", FontN, XBrushes.Black, vetX(3), Riga, vetX(4) - vetX(3) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "Prezzo", FontN, XBrushes.Black, vetX(4), Riga, vetX(5) - vetX(4) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(5), Riga, vetX(6) - vetX(5) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, " ", FontN, XBrushes.Black, vetX(6), Riga, vetX(7) - vetX(6) - 2, "C", True, False, 0, 1, False)
      ScriviStringa(gfxPage, myPage, "TOTALI", FontN, XBrushes.Black, vetX(7), Riga, vetX(8) - vetX(7) - 2, "C", True, False, 0, 1, False)
      Riga += 15
      With .Grd7
        For x1 = 1 To .RowCount - 1
          ControllaFinePagina(myDoc, myPage, gfxPage, Riga)
          For Col = 0 To 6

            If Col = 0 Then
              ' The prefix 6 matches the ONERI FINANZIARI heading number.
              ScriviStringa(gfxPage, myPage, "6." & .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 1 Or Col = 2 Then
              ScriviStringa(gfxPage, myPage, .Cell(x1, Col).Text, FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "S", False, False, 0, 1, False)
            ElseIf Col = 4 Then
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)

            Else
              ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, Col).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
            End If

          Next Col
          ScriviStringa(gfxPage, myPage, Format(CDbl(.Cell(x1, 7).Text), "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y += CDbl(.Cell(x1, 7).Text)
          Riga += 12
        Next x1
        If App_Y <> 0 Then
          gfxPage.DrawLine(Brush1, vetX(7), Riga - 8, vetX(7) + 80, Riga - 8)
          Riga += 2
          ScriviStringa(gfxPage, myPage, Format(App_Y, "#,##0"), FontS, XBrushes.Black, vetX(Col), Riga, vetX(Col + 1) - vetX(Col) - 2, "D", False, False, 0, 1, False)
          App_Y = 0
        End If

      End With

    End With

    ' This clears only the local reference. The form itself stays as it is.
    myFormSZ = Nothing

    ' Pages added by ControllaFinePagina already belong to myDoc, so the whole sheet is passed on
    ' in this one call.
    CreaPDF(myDoc)
    'stampa pa pdf per creare un file di anteprima

    Cursor.Current = Cursors.Default
  End Sub

  ''' <summary>
  ''' Starts a new portrait A4 page when a 15-point line at Riga would reach past 20 points above
  ''' the bottom edge. myPage, gfxPage and Riga are ByRef, so the caller's variables end up pointing
  ''' at the new page and its top margin. myDoc is only added to. When no new page is needed,
  ''' nothing changes.
  ''' </summary>
  Private Sub ControllaFinePagina(ByVal myDoc As PdfDocument, ByRef myPage As PdfPage, ByRef gfxPage As XGraphics, ByRef Riga As Double)
    ' On A4, 842 points high, the limit is 822. Riga = 800 gives 815 and stays on the page, while
    ' Riga = 810 gives 825 and moves to a new page.
    If Riga + 15 > gfxPage.PageSize.Height - 20 Then
      ' The old graphics object is disposed before the page change, and the caller's reference is
      ' replaced by the new one a few lines below.
      gfxPage.Dispose()
      myPage = myDoc.AddPage
      myPage.Orientation = PdfSharp.PageOrientation.Portrait
      myPage.Size = PdfSharp.PageSize.A4
      ' The new graphics object is tied to the new page, so all drawing after the call lands
      ' there.
      gfxPage = XGraphics.FromPdfPage(myPage)
      ' The new page uses the same 20-point top margin as the first page.
      Riga = 20
    End If
  End Sub

End Module
