' Builds PDF reports with PdfSharp. StampaOrdine draws one purchase order on a portrait A4 page
' from the rows of a query passed in by the caller, then hands the document to CreaFilePDF.
' StampaOrdiniGHAD reads QryElenco through the ADODB connection Db and prints a landscape list of
' orders. That list gets a subtotal row each time OffSet or the delivery month changes, and a new
' page each time OffSet changes or the page fills. Both methods lay out text through
' ScriviStringa, set the wait cursor at the start and restore it at the end.
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module Mod_Stampa


    ''' <summary>
    ''' The first row of the query result supplies every header value: company footer, supplier
    ''' address, order number, date, payment terms, approval flag and e-mail. Every row, including
    ''' the first, becomes one item line, so an empty result fails at the first Rows(0) access.
    ''' </summary>
    Public Sub StampaOrdine(ByVal Sql As String, Azienda As String, Tipo As Integer, Visualizza As Boolean)
        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the drawing work blocks the UI thread.
        Application.DoEvents()
        Dim xFontN As New XFont("Calibri", 12, XFontStyle.Regular)
        Dim xFontB As New XFont("Calibri", 12, XFontStyle.Bold)
        Dim xFontI As New XFont("Calibri", 12, XFontStyle.Underline)
        Dim xFontT As New XFont("Calibri", 15, XFontStyle.Bold Or XFontStyle.Underline)
        Dim xFontG As New XFont("Calibri", 15, XFontStyle.Bold)
        Dim xFontP As New XFont("Calibri", 8, XFontStyle.Regular)
        Dim xFontPB As New XFont("Calibri", 8, XFontStyle.Bold)
        Dim xFontPI As New XFont("Calibri", 10, XFontStyle.Underline)
        Dim xFontP1 As New XFont("Calibri", 14, XFontStyle.Regular)
        ' Xlarg(0) is the left margin, and Xlarg(1) to Xlarg(4) are the widths of the description,
        ' quantity, unit price and total columns. Each column starts at the sum of the earlier
        ' ones plus 2 points per column, e.g. quantity at 22+300+2=324, unit price at
        ' 22+300+80+4=406 and total at 22+300+80+80+6=488.
        Dim Xlarg(100) As Double

        Dim Y As Double
        Dim NomeFile As String
        Dim Indirizzo As String
        Dim Citta As String
        Dim Cap As String
        Dim TotOrdine As Double

        Dim Testo As String

        Xlarg(0) = 22
        Xlarg(1) = 300
        Xlarg(2) = 80
        Xlarg(3) = 80
        Xlarg(4) = 80
        Xlarg(5) = 620
        Xlarg(6) = 680

        Dim document As New PdfDocument()
        document.Info.Title = "Lista Partite Fornitori"

        ' ---------------------------- Creo la prima pagina
        Dim page As PdfPage = document.AddPage()
        page.Orientation = PageOrientation.Portrait
        page.Size = PageSize.A4

        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)


        Dim XpenR As New XPen(XColor.FromArgb(Color.Black.ToArgb()))
        Dim dt1 As DataTable
        ' Single quotes in Azienda are doubled so the code stays inside the SQL string literal;
        ' the first row's first column must hold the logo bytes.
        dt1 = CreaDataTable("Select Logo from AA_Aziende where Codice = '" & Replace(Azienda, "'", "''") & "'")

        ' The ADODB stream serves as a binary buffer so the logo bytes can be written to a file
        ' with SaveToFile.
        Dim fs As New ADODB.Stream
        fs.Type = ADODB.StreamTypeEnum.adTypeBinary
        fs.Open()
        fs.Write(dt1.Rows(0)(0))
        dt1.Dispose()


        Dim Conta As Integer
        Conta = 0
        ' SaveToFile throws while an earlier Logo_NNN.jpg is still locked, for example by an image
        ' loaded in a previous print, so the counter moves on to Logo_001, Logo_002 and so on. A
        ' failure with no such file is passed on; Conta names the file that was written.
        Do
            Try
                fs.SaveToFile("C:\windows\temp\Logo_" & Format(Conta, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Exit Do
            Catch ex As Exception
                If Not System.IO.File.Exists("C:\windows\temp\Logo_" & Format(Conta, "000") & ".jpg") Then Throw
                Conta = Conta + 1
            End Try
        Loop
        Dim Largh As Long
        ' The logo's pixel size is read back from the file just written, the one whose name
        ' carries the final value of Conta.
        Largh = Image.FromFile("C:\windows\temp\Logo_" & Format(Conta, "000") & ".jpg").Width
        Dim Altez As Long
        Altez = Image.FromFile("C:\windows\temp\Logo_" & Format(Conta, "000") & ".jpg").Height
        Dim Ratio As Double
        ' The logo is scaled to 180 points wide with its aspect ratio kept, then shrunk again if
        ' taller than 150. For example, 600x400 gives ratio 0.3, so 180x120 with no cap. 300x600
        ' gives 180x360, then ratio 150/360 makes it 75x150.
        Ratio = 180 / Largh
        Altez = CLng(Altez * Ratio)
        Largh = 180
        If Altez > 150 Then
            Ratio = 150 / Altez
            Altez = 150
            Largh = CLng(Largh * Ratio)
        End If

        Dim PosizH As Double
        PosizH = 10

        PosizH = page.Width
        ' Centres the logo horizontally; on an A4 page 595 points wide, a 180-point logo starts at
        ' (595-180)/2 = 207.5.
        PosizH = (PosizH - Largh) / 2

        ' The logo's top is at y 50; the address block below is placed from this 50 plus Altez.
        gfx.DrawImage(Image.FromFile("C:\windows\temp\Logo_" & Format(Conta, "000") & ".jpg"), PosizH, 50, Largh, Altez)


        Dim dt As DataTable
        dt = CreaDataTable(Sql)

        Y = page.Height

        Dim Rif As Integer
        Dim Ss As XSize

        Y -= 70
        gfx.DrawLine(XpenR, 20, Y - 15, Decimal.Parse(page.Width) - 20, Y - 15)
        Ss = gfx.MeasureString(dt.Rows(0).Item("AziendaNome").ToString, xFontPB)
        Rif = page.Width
        ' Rif is an Integer, so each centred footer line's x is rounded to a whole point.
        Rif = (Rif - Ss.Width) / 2
        gfx.DrawString(dt.Rows(0).Item("AziendaNome").ToString, xFontPB, XBrushes.Black, Rif, Y)

        Y += 10
        Ss = gfx.MeasureString(dt.Rows(0).Item("AziendaIndirizzo").ToString, xFontPB)
        Rif = page.Width
        Rif = (Rif - Ss.Width) / 2
        gfx.DrawString(dt.Rows(0).Item("AziendaIndirizzo").ToString, xFontPB, XBrushes.Black, Rif, Y)

        Y += 10
        Ss = gfx.MeasureString(dt.Rows(0).Item("AziendaCitta").ToString, xFontPB)
        Rif = page.Width
        Rif = (Rif - Ss.Width) / 2
        gfx.DrawString(dt.Rows(0).Item("AziendaCitta").ToString, xFontPB, XBrushes.Black, Rif, Y)

        Y += 10
        Ss = gfx.MeasureString("Partita IVA:" & dt.Rows(0).Item("AziendaTaxIdNumber").ToString, xFontPB)
        Rif = page.Width
        Rif = (Rif - Ss.Width) / 2
        gfx.DrawString("Partita IVA:" & dt.Rows(0).Item("AziendaTaxIdNumber").ToString, xFontPB, XBrushes.Black, Rif, Y)

        Rif = 20
        ' The addressee block starts 30 points below the logo's bottom edge, so a taller logo
        ' pushes all the following content down.
        Y = 50 + Altez + 30
        gfx.DrawString("Spettabile", xFontN, XBrushes.Black, Rif, Y)
        Y += 16
        gfx.DrawString(dt.Rows(0).Item("CompanyName").ToString, xFontG, XBrushes.Black, Rif, Y)
        Y += 14
        gfx.DrawString(dt.Rows(0).Item("Address").ToString, xFontN, XBrushes.Black, Rif, Y)
        Y += 14
        gfx.DrawString(dt.Rows(0).Item("ZIPCode").ToString & " " & dt.Rows(0).Item("City").ToString & " " & dt.Rows(0).Item("County").ToString, xFontI, XBrushes.Black, Rif, Y)


        Y += 40
        Rif = 20
        ' OrderDate is parsed from its string form with the current culture and reprinted as
        ' dd/MM/yyyy.
        gfx.DrawString("Ordine numero: " & dt.Rows(0).Item("InternalOrdNo").ToString & "  del " & Date.Parse(dt.Rows(0).Item("OrderDate").ToString).ToString("dd/MM/yyyy"), xFontB, XBrushes.Black, Rif, Y)

        Y += 30
        ' The payment terms text is given the combined width of the description and quantity
        ' columns.
        ScriviStringa(gfx, page, "Termini pagamento: " & dt.Rows(0).Item("Pagamento"), xFontB, XBrushes.Black, Xlarg(0), Y, Xlarg(1) + Xlarg(2), "S", False, False, 0, 1, True)

        Y += 35
        ScriviStringa(gfx, page, "Descrizione", xFontN, XBrushes.Black, Xlarg(0), Y, Xlarg(1), "S", True)
        ScriviStringa(gfx, page, "Qtà", xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + 2, Y, Xlarg(2), "D", True)
        ScriviStringa(gfx, page, "Pzzo unitario", xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + Xlarg(2) + 4, Y, Xlarg(3), "D", True)
        ScriviStringa(gfx, page, "Pzzo Totale", xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + Xlarg(2) + Xlarg(3) + 6, Y, Xlarg(4), "D", True)
        Dim Indice As Integer
        Indice = 0
        TotOrdine = 0

        Dim YInit As Double
        ' YInit marks the top edge of the item frame, just under the heading row.
        YInit = Y + 2
        ' Each item row moves down 15 points. StampaMultilinea draws the wrapped description and
        ' returns a Y, and the three numeric cells are drawn at that returned Y.
        Do Until Indice > dt.Rows.Count - 1
            Y += 15
            Y = StampaMultilinea(gfx, page, dt.Rows(Indice).Item("Descrizione").ToString, xFontN, Xlarg(0), Y, Xlarg(1), False, False)
            ScriviStringa(gfx, page, Decimal.Parse(dt.Rows(Indice).Item("Qty")).ToString("0.00"), xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + 2, Y, Xlarg(2), "D")
            ScriviStringa(gfx, page, dt.Rows(Indice).Item("UnitValue").ToString, xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + Xlarg(2) + 4, Y, Xlarg(3), "D")
            ScriviStringa(gfx, page, Decimal.Parse(dt.Rows(Indice).Item("TaxableAmount")).ToString("0.00"), xFontN, XBrushes.Black, Xlarg(0) + Xlarg(1) + Xlarg(2) + Xlarg(3) + 6, Y, Xlarg(4), "D")
            ' TotOrdine sums TaxableAmount as parsed with the current culture; a value that is not
            ' a number stops the print with an exception.
            TotOrdine += Decimal.Parse(dt.Rows(Indice).Item("TaxableAmount").ToString)
            Indice = Indice + 1
        Loop

        Y += 40
        ScriviStringa(gfx, page, "Totale ordine (imponibile)", xFontB, XBrushes.Black, Xlarg(0), Y, Xlarg(1) + Xlarg(2) + Xlarg(3) + 4, "S")
        ScriviStringa(gfx, page, TotOrdine.ToString("#,##0.00"), xFontB, XBrushes.Black, Xlarg(0) + Xlarg(1) + Xlarg(2) + Xlarg(3), Y, Xlarg(4), "D", True, True)
        ' The outer frame runs from YInit to 10 points below the total line. Its width is
        ' 22+300+80+80+80+6-20 = 548, from x 20 to 568; the second rectangle boxes only the total
        ' row, 30 points high.
        gfx.DrawRectangle(XpenR, Xlarg(0) - 2, YInit, (Xlarg(0) + Xlarg(1) + Xlarg(2) + Xlarg(3) + Xlarg(4) + 6) - 20, Y + 10 - YInit)
        gfx.DrawRectangle(XpenR, Xlarg(0) - 2, Y - 20, (Xlarg(0) + Xlarg(1) + Xlarg(2) + Xlarg(3) + Xlarg(4) + 6) - 20, 30)

        Y += 40
        Testo = "ATTENZIONE!! Nella fattura elettronica riportare correttamente il numero dell'ordine (" & dt.Rows(0).Item("InternalOrdNo").ToString & ") "
        gfx.DrawString(Testo, xFontP1, XBrushes.Black, 20, Y)
        Y += 14
        Testo = "e la data (" & Date.Parse(dt.Rows(0).Item("OrderDate").ToString).ToString("dd/MM/yyyy") & ") nei campi <IdDocumento> e <Data> della sezione <DatiOrdineAcquisto>."
        gfx.DrawString(Testo, xFontP1, XBrushes.Black, 20, Y)
        Y += 18
        Testo = "La mancanza di tale dato potrebbe generare un ritardo nei pagamenti"
        gfx.DrawString(Testo, xFontPI, XBrushes.Black, 20, Y)


        ' The watermark is drawn unless ReferenceDocNo is exactly "OK".
        If dt.Rows(0).Item("ReferenceDocNo").ToString <> "OK" Then
            Dim Ps As PointF
            Ps = New PointF(-350, 500)
            ' RotateTransform turns the coordinate system for everything drawn afterwards on gfx,
            ' which is why the watermark is the last thing drawn on the page.
            gfx.RotateTransform(-45)
            Testo = "Ordine non ancora approvato"
            xFontT = New XFont("Calibri", 40, XFontStyle.Regular)
            gfx.DrawString(Testo, xFontT, XBrushes.Gray, Ps)
        End If

        ' --------------------- Crea il file PDF ----------------
        Dim NomeAllegato As String
        ' The finished document goes to CreaFilePDF together with the Visualizza flag, and the
        ' name it returns is kept in NomeAllegato.
        NomeAllegato = CreaFilePDF(document, Visualizza)
        Dim EMail As String
        EMail = dt.Rows(0).Item("EMail").ToString

        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Takes no parameters: the rows come from QryElenco, the company code from the first two
    ''' characters of Frm_ReportGH.ComboBox1 and the year label from ComboBox2. Breaks are found
    ''' only by comparing each row with the one before, so a group prints whole only if the query
    ''' returns its rows together.
    ''' </summary>
    Public Sub StampaOrdiniGHAD()
        Dim RsElenco As New ADODB.Recordset
        Dim rs As New ADODB.Recordset
        Dim Primavolta As Boolean
        Dim PageNumber As Integer
        Dim PrecPROF As String
        Dim Primoconto As Boolean
        ' Sommatoria(0) to Sommatoria(2) accumulate Ordinato, Eseguito and Delta for the current
        ' group and are reset after each subtotal.
        Dim Sommatoria(3) As Double
        Dim IndSomma As Integer
        Dim PrecMese As Integer

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Dim xFontP As New XFont("Calibri", 9, XFontStyle.Regular)

        Dim Xlarg(100) As Double

        ' Here Xlarg holds the absolute x position of each column, not a width.
        Xlarg(0) = 30
        Xlarg(1) = 80
        Xlarg(2) = 140
        Xlarg(3) = 190
        Xlarg(4) = 560
        Xlarg(5) = 620
        Xlarg(6) = 680


        Dim Y As Double

        Dim document As New PdfDocument()
        document.Info.Title = "Lista Partite Fornitori"

        ' ---------------------------- Creo la prima pagina
        Dim page As PdfPage = document.AddPage()
        page.Orientation = PageOrientation.Landscape
        page.Size = PageSize.A4
        Dim gfx As XGraphics = XGraphics.FromPdfPage(page)

        Dim XpenR As New XPen(XColor.FromArgb(Color.Black.ToArgb()))

        ' ---------------------- Stampa riga intestazione
        Y = 20
        PageNumber = 0
        Primavolta = True
        PrecPROF = ""
        Primoconto = True


        RsElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do Until RsElenco.EOF


            ' Controlla se bisogna andare a capo per la pagina successiva 
            Y += 10
            ' A subtotal is printed before the current row when its OffSet or its delivery month
            ' number differs from the previous row. Primoconto skips this on the first row, when
            ' nothing has been summed yet.
            If (PrecPROF <> RsElenco.Fields("OffSet").Value Or Month(RsElenco.Fields("ExpectedDeliveryDate").Value) <> PrecMese) And Not Primoconto Then
                Y += 5
                ScriviStringa(gfx, page, Format(Sommatoria(0), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(4), Y, 58, "D", True)
                ScriviStringa(gfx, page, Format(Sommatoria(1), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(5), Y, 58, "D", True)
                ScriviStringa(gfx, page, Format(Sommatoria(2), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(6), Y, 58, "D", True)
                Sommatoria(0) = 0
                Sommatoria(1) = 0
                Sommatoria(2) = 0
                Y += 20
            End If

            ' A new page starts when fewer than 40 points remain (A4 landscape is 595 high) or
            ' when OffSet changes, so each OffSet group begins on its own page. Setting Primavolta
            ' makes that page get a full header.
            If (Y + 40 > page.Height Or PrecPROF <> RsElenco.Fields("OffSet").Value) And Not Primoconto Then
                Y = 30
                page = document.AddPage()
                page.Orientation = PageOrientation.Landscape
                page.Size = PageSize.A4
                gfx = XGraphics.FromPdfPage(page)
                Primavolta = True
            End If

            If Primavolta Then

                ' The header's company name is read fresh for each new page, with quotes in the
                ' code doubled.
                rs.Open("Select * From AA_Aziende where Codice = '" & Replace(Frm_ReportGH.ComboBox1.Text.Substring(0, 2), "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ScriviStringa(gfx, page, rs.Fields("RagSociale").Value, xFontP, XBrushes.Black, Xlarg(0), Y, 200, "C", True, True)
                rs.Close()
                Primavolta = False
                Y += 40
                PageNumber += 1
                ' The title names the current row's OffSet and Description, so each page is
                ' labelled with the group that begins on it.
                gfx.DrawString("Lista ordini dell'anno " & Frm_ReportGH.ComboBox2.Text & " del Conto " & RsElenco.Fields("OffSet").Value & " - " & RsElenco.Fields("Description").Value, xFontP, XBrushes.Black, Xlarg(0), Y)
                gfx.DrawString("Pagina " & PageNumber, xFontP, XBrushes.Black, 500, Y)
                Y += 15

                gfx.DrawString("N.Ordine", xFontP, XBrushes.Black, Xlarg(0), Y)
                gfx.DrawString("Data consegna", xFontP, XBrushes.Black, Xlarg(1), Y)
                gfx.DrawString("Cod.Forn.", xFontP, XBrushes.Black, Xlarg(2), Y)
                gfx.DrawString("Fornitore", xFontP, XBrushes.Black, Xlarg(3), Y)
                ScriviStringa(gfx, page, "Ordinato", xFontP, XBrushes.Black, Xlarg(4), Y, 60, "D")
                ScriviStringa(gfx, page, "Eseguito", xFontP, XBrushes.Black, Xlarg(5), Y, 60, "D")
                ScriviStringa(gfx, page, "Delta", xFontP, XBrushes.Black, Xlarg(6), Y, 60, "D")
                ' An 800-point box framed around the column headings, starting at x 27.
                gfx.DrawRectangle(XpenR, 27, Y - 10, 800, 13)
                Y += 13

            End If

            gfx.DrawString(RsElenco.Fields("InternalOrdNo").Value, xFontP, XBrushes.Black, Xlarg(0), Y)
            gfx.DrawString(RsElenco.Fields("ExpectedDeliveryDate").Value, xFontP, XBrushes.Black, Xlarg(1), Y)
            gfx.DrawString(RsElenco.Fields("Supplier").Value, xFontP, XBrushes.Black, Xlarg(2), Y)
            gfx.DrawString(RsElenco.Fields("CompanyName").Value, xFontP, XBrushes.Black, Xlarg(3), Y)

            ScriviStringa(gfx, page, Format(RsElenco.Fields("Ordinato").Value, "#,##0.00"), xFontP, XBrushes.Black, Xlarg(4), Y, 60, "D")
            ScriviStringa(gfx, page, Format(RsElenco.Fields("Eseguito").Value, "#,##0.00"), xFontP, XBrushes.Black, Xlarg(5), Y, 60, "D")
            ScriviStringa(gfx, page, Format(RsElenco.Fields("Delta").Value, "#,##0.00"), xFontP, XBrushes.Black, Xlarg(6), Y, 60, "D")

            ' The OffSet and month saved here are what the next row is compared against for its
            ' group and page breaks.
            PrecPROF = RsElenco.Fields("OffSet").Value

            Sommatoria(0) += RsElenco.Fields("Ordinato").Value
            Sommatoria(1) += RsElenco.Fields("Eseguito").Value
            Sommatoria(2) += RsElenco.Fields("Delta").Value
            PrecMese = Month(RsElenco.Fields("ExpectedDeliveryDate").Value)
            Primoconto = False
            RsElenco.MoveNext()

        Loop
        RsElenco.Close()

        ' The last group never meets a break inside the loop, so its subtotal is printed after it.
        Y += 15
        ScriviStringa(gfx, page, Format(Sommatoria(0), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(4), Y, 58, "D", True)
        ScriviStringa(gfx, page, Format(Sommatoria(1), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(5), Y, 58, "D", True)
        ScriviStringa(gfx, page, Format(Sommatoria(2), "#,##0.00"), xFontP, XBrushes.Black, Xlarg(6), Y, 58, "D", True)

        ' Moving the origin to (22, Y) and rotating by 270 degrees makes the credit line run
        ' vertically upward from the left margin.
        gfx.TranslateTransform(22, Y)
        gfx.RotateTransform(270)
        gfx.DrawString("© www.softwarehouse.example", xFontP, Brushes.Black, 0, 0)

        Sommatoria(0) = 0
        Sommatoria(1) = 0
        Sommatoria(2) = 0

        ' ------------------ Cerca se ci sono altri file temporanei precedentemente creati e prova a cancellarli --------
        Try
            ' Deletes earlier Temp*.pdf files; any failure is ignored, for example when a file is
            ' still open in a viewer or none is found, and the loop below still works.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception

        End Try

        Dim NomeFile As String
        Dim Conta As Integer

        Conta = 0
        ' Tries Temp_000.pdf, Temp_001.pdf and so on. A failure in either Save or Process.Start on
        ' a file that exists moves to the next name. Process.Start opens the file with the default
        ' PDF program.
        Do
            Try
                NomeFile = "C:\windows\temp\Temp_" & Format(Conta, "000") & ".pdf"
                document.Save(NomeFile)
                Process.Start("xdg-open", """" & NomeFile & """")
                Exit Do
            Catch ex As Exception
                If Not System.IO.File.Exists(NomeFile) Then Throw
                Conta += 1
            End Try
        Loop
        ' The default cursor comes back only when the save and open succeed; an exception passed
        ' on from the loop leaves the wait cursor set.
        Cursor.Current = Cursors.Default

    End Sub

End Module
