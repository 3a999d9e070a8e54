' Builds PDF reports with PdfSharp from ADODB queries on the shared Db connection, saves each to a
' numbered temp file and opens it with xdg-open. Each report procedure asks for a year, draws its
' pages with XGraphics, then passes the finished document to CreaPDF. CreaPDF and CreaFilePDF
' first delete earlier Temp*.pdf files, then save under the first name that works and record that
' path in the shared UltimoPDF. CreaFilePDF also returns the path and can skip opening the viewer.
' Both reports use the logo from PrintForm, and the commesse report also rewrites the shared
' QryElenco text before running it.
Partial Module Mod_Stampa

    Public Sub CreaPDF(ByVal document As PdfSharp.Pdf.PdfDocument)
        ' ***** Genera un file temporaneo ed apre il pdf *****
        Dim xIndice As Integer = 0
        ' tento di cancellare file temporanei precedenti
        Try
            ' Clears every earlier Temp*.pdf in the folder. The error raised when a file is still
            ' in use, or when no file matches, is swallowed so that the save below still runs.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
        ' The loop ends after both Save and Process.Start succeed. An exception on a name whose file
        ' exists (still open in a viewer, or saved but not opened) moves to the next name; any other
        ' is passed on. Index 7 gives Temp_007.pdf; from 1000 on the name gets four digits.
        Do While True
            Try
                ' Names run Temp_000.pdf, Temp_001.pdf and so on. The same expression is rebuilt
                ' in the Catch block because xTemp exists only inside the Try.
                Dim xTemp As String = "C:\windows\temp\Temp_" & Format(xIndice, "000") & ".pdf"
                document.Save(xTemp)
                ' The path is wrapped in double quotes so that a path containing spaces reaches
                ' xdg-open as one argument.
                Process.Start("xdg-open", """" & xTemp & """")
                ' UltimoPDF is set only after both calls return, so it names a file that was saved
                ' and handed to the viewer.
                UltimoPDF = xTemp
                Exit Do
            Catch ex As Exception
                If Not IO.File.Exists("C:\windows\temp\Temp_" & Format(xIndice, "000") & ".pdf") Then Throw
                xIndice += 1
            End Try
        Loop

    End Sub


    ''' <summary>
    ''' Works like CreaPDF, but returns the saved path and opens the viewer only when Visualizza is
    ''' True. With no As clause the result is an Object holding the path string, and Visualizza is
    ''' only read, never changed.
    ''' </summary>
    Public Function CreaFilePDF(ByVal document As PdfSharp.Pdf.PdfDocument, Optional ByRef Visualizza As Boolean = True)
        ' ***** Genera un file temporaneo *****
        Dim xIndice As Integer = 0
        ' tento di cancellare file temporanei precedenti
        Try
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try
        ' Follows the same retry rule as CreaPDF. When Visualizza is False, only Save can fail, so
        ' only a failed save moves on to the next name.
        Do While True
            Try
                Dim xTemp As String = "C:\windows\temp\Temp_" & Format(xIndice, "000") & ".pdf"
                document.Save(xTemp)
                If Visualizza = True Then
                    Process.Start("xdg-open", """" & xTemp & """")
                End If
                ' The path becomes both the return value and the shared UltimoPDF, so callers can
                ' use either one.
                CreaFilePDF = xTemp
                UltimoPDF = xTemp
                Exit Do
            Catch ex As Exception
                If Not IO.File.Exists("C:\windows\temp\Temp_" & Format(xIndice, "000") & ".pdf") Then Throw
                xIndice += 1
            End Try
        Loop
        Return CreaFilePDF
    End Function


    ''' <summary>
    ''' Prints one row per record of QryElenco for the chosen year, with a subtotal after each run
    ''' of equal Commessa values and grand totals at the end. A subtotal is written on every change
    ''' of value, so the query must return rows grouped by Commessa for the subtotals to make sense.
    ''' </summary>
    Public Sub StampaReportCommesseOperative()
        Dim RsElenco As New ADODB.Recordset
        Dim RsTemp As New ADODB.Recordset
        Dim RsCommessa As New ADODB.Recordset
        Dim RsTotale As New ADODB.Recordset

        Dim MyDoc As PdfSharp.Pdf.PdfDocument = New PdfSharp.Pdf.PdfDocument
        ' crea la pagina	
        MyDoc.Info.Title = "Report Commesse Operative"

        Dim MyPage As PdfSharp.Pdf.PdfPage = MyDoc.AddPage
        Dim XGFX As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(MyPage)
        Dim XPen As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.Black.ToArgb()))

        MyPage.Orientation = PdfSharp.PageOrientation.Portrait
        MyPage.Size = PdfSharp.PageSize.A4

        Dim IntestazioneTabella As Boolean = True
        Dim PrimoPasso As Boolean
        Dim NumPagina As Integer = 0
        Dim sfondogrigio As New System.Drawing.SolidBrush(Color.FromArgb(240, 240, 245))
        Dim CG As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 0.5)
        Dim sottile As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.LightGray, 0.5)
        ' Only indexes 1 to 3 are used: the running subtotal of the current Commessa for the
        ' budget, current-year and previous-year amounts.
        Dim RigheSelezionate(3) As Double
        ' Holds the same three columns summed over every row and never reset. These sums feed the
        ' final Totali line.
        Dim RigTotali(3) As Double

        ' DoEvents lets the wait cursor repaint before the query and drawing block the UI thread.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim Totale(10) As Double
        Dim xCommessa As String = ""
        Dim xCliFor As String = ""
        Dim AltezzaRiga As Single

        Dim FontBold As New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Bold)
        Dim FontNormal As New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)
        Dim y As Double = 20
        Dim Anno As Integer

        ' InputBox returns text: Cancel or an empty answer ends the report.
        Dim AnnoTesto As String = InputBox("Anno....", "Situazione commesse a reddito", Year(Now))
        If AnnoTesto = "" Then Exit Sub
        ' A non-numeric answer makes this implicit conversion to Integer throw.
        Anno = AnnoTesto

        ' Every occurrence of the literal 2023 in the shared query text becomes the typed year,
        ' for example 2024. QryElenco itself is changed, not a copy.
        QryElenco = QryElenco.Replace("2023", Anno.ToString)

        ' ***** Disegna intestazione tabella *****
        Dim NumRiga As Integer
        Dim Commessa As String = ""
        Dim Dipendente As String = ""
        Dim Importo As Double = 0
        Dim x As Integer = 0
        ' Prima stays True until the first row is printed, so no subtotal appears before any data.
        Dim Prima As Boolean = True

        y += 30
        FontNormal = New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)
        ' A read-only snapshot that is walked forward once.
        RsElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not RsElenco.EOF
            x = 50
            ' On A4, which is 842 points high, a new page starts once y passes 817, leaving room
            ' for one 25-point band. y restarts at 20 and the header is drawn again.
            If y + 25 > MyPage.Height Then
                ' *****  crea pagina *****
                y = 20
                MyPage = MyDoc.AddPage
                MyPage.Orientation = PdfSharp.PageOrientation.Portrait
                MyPage.Size = PdfSharp.PageSize.A4
                XGFX = PdfSharp.Drawing.XGraphics.FromPdfPage(MyPage)
                IntestazioneTabella = True
            End If

            ' The header draws the logo at half size, the title, two lines of column labels and a
            ' frame. NumRiga restarts at 1, so every page's shading pattern begins the same way.
            If IntestazioneTabella Then
                ' stampa eventuale intestazione pagina
                XGFX.DrawImage(PrintForm.PictureBox8.Image, x, y, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
                y += (PrintForm.PictureBox8.Height * 0.5)

                IntestazioneTabella = False

                x = 200
                y += 13
                NumPagina += 1

                ' disegna intestazione tabella 1
                FontNormal = New PdfSharp.Drawing.XFont("Calibri", 12, PdfSharp.Drawing.XFontStyle.Regular)
                XGFX.DrawString("Situazione commesse a reddito anno " & Anno.ToString, FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y)

                FontNormal = New PdfSharp.Drawing.XFont("Calibri", 8, PdfSharp.Drawing.XFontStyle.Regular)

                y += 13
                y += 13
                x = 50
                XGFX.DrawString("Commessa", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y)

                x = 100
                ScriviStringa(XGFX, MyPage, "Mese", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 50, "D")

                x = 150
                ScriviStringa(XGFX, MyPage, "Imp.budget", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                x = 250
                ScriviStringa(XGFX, MyPage, "Incassato", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                x = 350
                ScriviStringa(XGFX, MyPage, "Incassato", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")

                y += 10
                x = 250
                ScriviStringa(XGFX, MyPage, "anno corrente", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                x = 350
                ScriviStringa(XGFX, MyPage, "anno precedente", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")

                ' The frame runs from 33 points above to 5 points below the second label line,
                ' boxing both label lines.
                XGFX.DrawRectangle(CG, 45, y - 33, 400, 38)

                y += 13
                NumRiga = 1
            End If

            x = 50
            NumRiga += 1

            '  pari o dispari
            If Int(NumRiga / 2) * 2 <> NumRiga Then
                XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
            End If

            ' On a change of Commessa after the first row, the finished group's subtotal goes on
            ' the current line, one spacer line follows, and the new row goes below it. The
            ' subtotals are printed before this row's amounts are added further down, so they
            ' cover the previous group only. For example, subtotal at y 300, spacer at 310, new
            ' row at 320.
            If RsElenco.Fields("Commessa").Value <> xCommessa And Not Prima Then
                If Not Prima Then
                    x = 50
                    If Int(NumRiga / 2) * 2 <> NumRiga Then
                        XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
                    End If

                    ' A rule over the three amount columns marks the line as a subtotal.
                    XGFX.DrawLine(CG, 160, y - 7, 430, y - 7)

                    x = 150
                    ScriviStringa(XGFX, MyPage, RigheSelezionate(1).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                    ' Each column is cleared right after printing, so the next group starts from
                    ' zero.
                    RigheSelezionate(1) = 0
                    x = 250
                    ScriviStringa(XGFX, MyPage, RigheSelezionate(2).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                    RigheSelezionate(2) = 0
                    x = 350
                    ScriviStringa(XGFX, MyPage, RigheSelezionate(3).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
                    RigheSelezionate(3) = 0

                    y += 10

                    x = 50
                    NumRiga += 1

                    '  pari o dispari
                    If Int(NumRiga / 2) * 2 <> NumRiga Then
                        XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
                    End If

                End If

                ' ***** Commessa *****
                y += 10
                x = 50
                NumRiga += 1

                '  pari o dispari
                If Int(NumRiga / 2) * 2 <> NumRiga Then
                    XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
                End If

            End If

            ' ***** Riempie campi *****
            x = 50
            ' Commessa is drawn directly at x 50, while the other columns go through ScriviStringa
            ' with a width.
            XGFX.DrawString(RsElenco.Fields("Commessa").Value, FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y)

            x = 100
            ' Mese is converted to Double and printed without decimals.
            ScriviStringa(XGFX, MyPage, Convert.ToDouble(RsElenco.Fields("Mese").Value).ToString("0"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 50, "D")
            x = 150
            ScriviStringa(XGFX, MyPage, Convert.ToDouble(RsElenco.Fields("ImportoBdg").Value).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
            ' Each amount is added both to the group subtotal and to the grand total.
            RigheSelezionate(1) += RsElenco.Fields("ImportoBdg").Value
            RigTotali(1) += RsElenco.Fields("ImportoBdg").Value
            x = 250
            ScriviStringa(XGFX, MyPage, Convert.ToDouble(RsElenco.Fields("ImportoAC").Value).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
            RigheSelezionate(2) += RsElenco.Fields("ImportoAC").Value
            RigTotali(2) += RsElenco.Fields("ImportoAC").Value
            x = 350
            ScriviStringa(XGFX, MyPage, Convert.ToDouble(RsElenco.Fields("ImportoAP").Value).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
            RigheSelezionate(3) += RsElenco.Fields("ImportoAP").Value
            RigTotali(3) += RsElenco.Fields("ImportoAP").Value

            Prima = False

            y += 10

            ' Saved so that the next record can detect a change of Commessa.
            xCommessa = RsElenco.Fields("Commessa").Value
            RsElenco.MoveNext()
        Loop
        RsElenco.Close()

        ' The closing subtotal and the totals take three rows: when they would pass the bottom
        ' edge, they go on a new page, as a data row does.
        If y + 45 > MyPage.Height Then
            y = 20
            MyPage = MyDoc.AddPage
            MyPage.Orientation = PdfSharp.PageOrientation.Portrait
            MyPage.Size = PdfSharp.PageSize.A4
            XGFX = PdfSharp.Drawing.XGraphics.FromPdfPage(MyPage)
        End If

        ' Prints the closing subtotal for the last group, which the loop never prints because it
        ' only does so on a change. With no records at all, no header is drawn and this line and
        ' the totals show zeros at y 50 on the first page.
        x = 50
        NumRiga += 1

        '  pari o dispari
        If Int(NumRiga / 2) * 2 <> NumRiga Then
            XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
        End If

        XGFX.DrawLine(CG, 160, y - 7, 430, y - 7)

        x = 150
        ScriviStringa(XGFX, MyPage, RigheSelezionate(1).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(1) = 0
        x = 250
        ScriviStringa(XGFX, MyPage, RigheSelezionate(2).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(2) = 0
        x = 350
        ScriviStringa(XGFX, MyPage, RigheSelezionate(3).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(3) = 0
        y += 10

        ' Leaves one spacer line between the last subtotal and the totals.
        x = 50
        NumRiga += 1

        '  pari o dispari
        If Int(NumRiga / 2) * 2 <> NumRiga Then
            XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
        End If

        y += 10
        x = 50
        NumRiga += 1

        '  pari o dispari
        If Int(NumRiga / 2) * 2 <> NumRiga Then
            XGFX.DrawRectangle(sfondogrigio, x - 5, y - 7, 400, 9)
        End If

        ' Two rules 2 points apart form a double line over the totals.
        XGFX.DrawLine(CG, 160, y - 9, 430, y - 9)
        XGFX.DrawLine(CG, 160, y - 7, 430, y - 7)

        x = 50
        XGFX.DrawString("Totali", FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y)
        x = 150
        ScriviStringa(XGFX, MyPage, RigTotali(1).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(1) = 0

        x = 250
        ScriviStringa(XGFX, MyPage, RigTotali(2).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(2) = 0
        x = 350
        ScriviStringa(XGFX, MyPage, RigTotali(3).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, x, y, 70, "D")
        RigheSelezionate(3) = 0


        ' CreaPDF saves and opens the document and records its path in UltimoPDF.
        CreaPDF(MyDoc)

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' For one year, sums TaxableAmount of purchase document lines for two account codes in five
    ''' company databases, split by blank Packing against Packing 'ST'. It prints one block per
    ''' company plus a grand total.
    ''' </summary>
    Public Sub StampaReportSpeseStraordinarie()
        Dim RsElenco As New ADODB.Recordset
        Dim RsTemp As New ADODB.Recordset
        Dim RsCommessa As New ADODB.Recordset
        Dim RsTotale As New ADODB.Recordset

        Dim MyDoc As PdfSharp.Pdf.PdfDocument = New PdfSharp.Pdf.PdfDocument
        ' crea la pagina	
        MyDoc.Info.Title = "Spese straordinarie"

        Dim MyPage As PdfSharp.Pdf.PdfPage = MyDoc.AddPage
        Dim XGFX As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(MyPage)
        Dim XPen As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(Color.Black.ToArgb()))

        MyPage.Orientation = PdfSharp.PageOrientation.Portrait
        MyPage.Size = PdfSharp.PageSize.A4

        Dim IntestazioneTabella As Boolean = True
        Dim PrimoPasso As Boolean
        Dim NumPagina As Integer = 0
        Dim sfondogrigio As New System.Drawing.SolidBrush(Color.FromArgb(240, 240, 245))
        Dim CG As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 0.5)
        Dim sottile As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.LightGray, 0.5)

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Dim Totale(10) As Double
        Dim AltezzaRiga As Single

        Dim FontBold As New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Bold)
        Dim FontNormal As New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)
        Dim y As Double = 20
        Dim yy As Double
        Dim Anno As Integer
        Dim n As Integer

        ' stampa logo
        XGFX.DrawImage(PrintForm.PictureBox8.Image, 50, y, PrintForm.PictureBox8.Width * 0.5, PrintForm.PictureBox8.Height * 0.5)
        y += (PrintForm.PictureBox10.Height * 0.5)

        Anno = 2022
        Dim AnnoTesto As String = InputBox("Anno di riferimento", "Report spese straordinarie", Year(Now))
        ' An empty answer, including Cancel, exits. A non-numeric one throws on the conversion
        ' below.
        If AnnoTesto = "" Then Exit Sub
        Anno = AnnoTesto

        Dim NumRiga As Integer
        Dim myQuery As String
        Dim CodAzienda As String = ""
        Dim NomeDb As String = ""
        Dim Importo As Double = 0

        y += 30

        Dim xTitolo As String = "ORDINARIO VS STRAORDINARIO – ANNO " & Anno
        FontNormal = New PdfSharp.Drawing.XFont("Arial", 12, PdfSharp.Drawing.XFontStyle.Bold)
        ScriviStringa(XGFX, MyPage, xTitolo, FontNormal, PdfSharp.Drawing.XBrushes.Blue, 50, y, 280, "S", True, True)

        FontNormal = New PdfSharp.Drawing.XFont("Calibri", 10, PdfSharp.Drawing.XFontStyle.Regular)

        ' Each pass picks a company code and the database name used as the prefix of the
        ' three-part table name in the queries.
        For n = 1 To 5
            Select Case n
                Case 1
                    CodAzienda = "OL"
                    NomeDb = "Briririo_Net"
                Case 2
                    CodAzienda = "IE"
                    NomeDb = "DorbeVan_Net"
                Case 3
                    CodAzienda = "RE"
                    NomeDb = "Dallarix_Net"
                Case 4
                    CodAzienda = "CH"
                    NomeDb = "NorneDex_Net"
                Case 5
                    CodAzienda = "MO"
                    NomeDb = "ZensaRo_Net"
            End Select


            ' Company blocks sit 68 points apart from header to header: 20 points before the
            ' header and 12 before each of the four amount lines. Nothing here checks y against
            ' the page height.
            y += 20 ' salto riga
            ScriviStringa(XGFX, MyPage, "Azienda: " & CodAzienda, FontNormal, PdfSharp.Drawing.XBrushes.Blue, 50, y, 280, "S")
            y += 12

            ' Because of isNull(Sum(...), 0), a single row with 0 comes back when nothing matches,
            ' so Importo is read without a check. Blank Packing feeds the lines labelled
            ' ordinario, and 'ST' feeds those labelled straordinario.
            myQuery = "Select '" & CodAzienda & "' as Azienda, isNull(Sum(TaxableAmount), 0) as Importo from " & NomeDb & ".dbo.MA_PurchaseDocDetail where OffSet = 'CB0709040052' and Year(DocumentDate) = " & Anno & " and Packing = ''"
            ' One Recordset object is reused for all twenty queries. ADODB refuses to open a
            ' recordset that is already open, hence the Close after each read.
            RsElenco.Open(myQuery, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ScriviStringa(XGFX, MyPage, "Conto CB0709040052 ordinario", FontNormal, PdfSharp.Drawing.XBrushes.Black, 50, y, 280, "S")
            Importo = RsElenco.Fields("Importo").Value
            ScriviStringa(XGFX, MyPage, Importo.ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, 250, y, 80, "D")
            ' Totale(0) gathers all twenty amounts, ordinary and extraordinary across the five
            ' companies, into a single grand total. The other slots of Totale stay zero.
            Totale(0) += RsElenco.Fields("Importo").Value
            RsElenco.Close()

            y += 12
            myQuery = "Select '" & CodAzienda & "' as Azienda, isNull(Sum(TaxableAmount), 0) as Importo from " & NomeDb & ".dbo.MA_PurchaseDocDetail where OffSet = 'CB0701010010' and Year(DocumentDate) = " & Anno & " and Packing = ''"

            RsElenco.Open(myQuery, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ScriviStringa(XGFX, MyPage, "Conto CB0701010010 ordinario", FontNormal, PdfSharp.Drawing.XBrushes.Black, 50, y, 280, "S")
            Importo = RsElenco.Fields("Importo").Value
            ScriviStringa(XGFX, MyPage, Importo.ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, 250, y, 80, "D")
            Totale(0) += RsElenco.Fields("Importo").Value
            RsElenco.Close()

            y += 12

            myQuery = "Select '" & CodAzienda & "' as Azienda, isNull(Sum(TaxableAmount), 0) as Importo from " & NomeDb & ".dbo.MA_PurchaseDocDetail where OffSet = 'CB0709040052' and Year(DocumentDate) = " & Anno & " and Packing = 'ST'"
            RsElenco.Open(myQuery, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ScriviStringa(XGFX, MyPage, "Conto CB0709040052 straordinario", FontNormal, PdfSharp.Drawing.XBrushes.Black, 50, y, 280, "S")
            Importo = RsElenco.Fields("Importo").Value
            ScriviStringa(XGFX, MyPage, Importo.ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, 250, y, 80, "D")
            Totale(0) += RsElenco.Fields("Importo").Value
            RsElenco.Close()

            y += 12

            myQuery = "Select '" & CodAzienda & "' as Azienda, isNull(Sum(TaxableAmount), 0) as Importo from " & NomeDb & ".dbo.MA_PurchaseDocDetail where OffSet = 'CB0701010010' and Year(DocumentDate) = " & Anno & " and Packing = 'ST'"
            RsElenco.Open(myQuery, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ScriviStringa(XGFX, MyPage, "Conto CB0701010010 straordinario", FontNormal, PdfSharp.Drawing.XBrushes.Black, 50, y, 280, "S")
            Importo = RsElenco.Fields("Importo").Value
            ScriviStringa(XGFX, MyPage, Importo.ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, 250, y, 80, "D")
            Totale(0) += RsElenco.Fields("Importo").Value
            RsElenco.Close()

        Next

        y += 30

        ' A rule over the amount column separates the company blocks from the grand total.
        XGFX.DrawLine(CG, 250, y, 330, y)

        y += 10

        ScriviStringa(XGFX, MyPage, "Totale generale", FontNormal, PdfSharp.Drawing.XBrushes.Black, 50, y, 280, "S")

        ScriviStringa(XGFX, MyPage, Totale(0).ToString("#,##0.00"), FontNormal, PdfSharp.Drawing.XBrushes.Black, 250, y, 80, "D")

        ' The finished single-page document goes to CreaPDF to be saved and opened.
        CreaPDF(MyDoc)

        Cursor.Current = Cursors.Default

    End Sub

End Module
