' Builds a one-page A4 PDF that asks for an invoice to be issued, and hands it to CreaPDF. A
' letterhead image is chosen by the first two characters of the company picked in
' Frm_RichiestaFatture and drawn across the whole page. The recipient, subject, customer data,
' description, amount, payment terms and bank details from the QryElenco record are then written
' at fixed positions, followed by a signature image and the signatory line. Each image goes from a
' database field through one shared ADODB binary stream to a numbered temp JPEG, and then into a
' PictureBox on PrintForm. RSElenco is module-level state that is opened and closed twice in turn,
' so it must be closed when this runs.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Net.Security
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Security.Cryptography.X509Certificates

Partial Module Mod_Stampa


    Public Sub StampaRichiestaEmissioneFattura()
        Dim Pdf As New PdfSharp.Pdf.PdfDocument
        Pdf.Info.Title = "Richiesta emissione fattura"

        'Aggiunge la prima pagina
        Dim Pagina As PdfSharp.Pdf.PdfPage = Pdf.AddPage
        Pagina.Orientation = PdfSharp.PageOrientation.Portrait
        Pagina.Size = PdfSharp.PageSize.A4

        Dim Gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(Pagina)
        Dim Txt As String = "Intestazione"
        Dim SizeFont As Single = 0
        Dim SizeMargini As Single = 0
        Dim SizeFontTitoli As Single = 0
        Dim ColoreBg As Brush = Brushes.LightGray
        Dim Penna As New Pen(Brushes.Black, 1)
        Dim A As Integer
        Dim CoordinataY As Integer
        Penna.DashStyle = Drawing.Drawing2D.DashStyle.Dot
        Dim ColoreFont As Brush = Brushes.Black
        Dim size2 As Single = 0
        Dim size As Single = 0
        Dim rst As New ADODB.Recordset
        Dim st As ADODB.Stream
        st = New ADODB.Stream
        ' Binary, so the image field is written to disk as raw bytes.
        st.Type = ADODB.StreamTypeEnum.adTypeBinary
        '02/12/2019
        '---------------------------------
        'Apertura del file di stream
        '--------------------------------
        With st
            ' The stream is opened empty; Write appends to it, so its content is exactly the
            ' letterhead field until it is reopened below.
            .Open()
        End With
        ' This throws if the combo text is shorter than two characters; for example "01 Sede"
        ' selects code "01".
        CartaAzienda = Frm_RichiestaFatture.ComboBox1.Text.Substring(0, 2)

        With RSElenco
            ' Quotes are doubled so a code containing an apostrophe still forms valid SQL. Only
            ' the first matching row is read, and if no row matches, reading Fields fails.
            .Open("Select * from AA_Aziende_Lettere where Codice = '" & Replace(CartaAzienda, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            st.Write(.Fields("Lettera").Value)
        End With
        A = 0
        Try
            ' Letterhead files from earlier runs are removed first; any failure, such as no match
            ' or a locked file, is ignored, and the numbered retry below copes with the locked
            ' case.
            Kill("c:\windows\temp\lettera*.jpg")
        Catch ex As Exception

        End Try
        ' SaveToFile with option 2 overwrites, but it throws if the file is still held open, for
        ' example by an image loaded on an earlier run; the counter then moves to the next name,
        ' Lettera_001.jpg and so on. A failure with no such file is passed on.
        Do
            Try
                st.SaveToFile("C:\windows\temp\Lettera_" & Format(A, "000") & ".jpg", 2)
            Catch ex As Exception
                If Not IO.File.Exists("C:\windows\temp\Lettera_" & Format(A, "000") & ".jpg") Then Throw
                A = A + 1
                Continue Do
            End Try
            Exit Do
        Loop
        RSElenco.Close()

        ' The bytes are read into memory so the Image does not keep the temp file open, which lets
        ' the next run delete or overwrite it.
        PrintForm.PictureBox6.Image = System.Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes("C:\windows\temp\Lettera_" & Format(A, "000") & ".jpg")))
        ' The letterhead is stretched over the full page size in points, so it forms the page
        ' background and all text is drawn over it.
        Gfx.DrawImage(PrintForm.PictureBox6.Image, 0, 0, Pagina.Width, Pagina.Height)
        ' Only the current row of the query result is used; an empty result makes the field reads
        ' below fail.
        rst.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim IntestazioneCentrale As String = "Direzione Amministrativa"
        ' The number uses the current culture's separators; with Italian settings 1234.5 becomes
        ' "€ 1.234,50.=".
        Dim Pagamento As String = "€ " & Format(rst.Fields("TaxableAmount").Value, "#,##0.00") & ".="
        Dim RagSociale As String = rst.Fields("CompanyName").Value
        Dim Indirizzo As String = rst.Fields("Address").Value & " - " & rst.Fields("City").Value
        Dim Sezione1 As String = "L'Ufficio Tesoreria"
        Dim Oggetto As String = "richiesta emissione fattura"

        Dim Tipofont As New PdfSharp.Drawing.XFont("Arial", 13, PdfSharp.Drawing.XFontStyle.Regular)
        Dim Tipofont14 As New PdfSharp.Drawing.XFont("Arial", 14, PdfSharp.Drawing.XFontStyle.Bold)
        ' CoordinataY is an Integer, so each fractional step is rounded: 207 plus 44.4 gives 251,
        ' and adding 14.8 gives 266. The date line alone is drawn at 207 × 0.74 = 153.18.
        CoordinataY = 207
        ScriviStringa(Gfx, Pagina, "Milano, " & Now.ToString("dd/MM/yyyy"), Tipofont, PdfSharp.Drawing.XBrushes.Black, 370, CoordinataY * 0.74, 500, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 44.4
        ScriviStringa(Gfx, Pagina, "Spettabile", Tipofont, PdfSharp.Drawing.XBrushes.Black, 370, CoordinataY, 500, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 14.8
        ScriviStringa(Gfx, Pagina, IntestazioneCentrale, Tipofont, PdfSharp.Drawing.XBrushes.Black, 370, CoordinataY, 500, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 88.8
        ScriviStringa(Gfx, Pagina, "OGGETTO: " & Oggetto, Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 500, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 59.2
        ScriviStringa(Gfx, Pagina, "Con la presente Vi autorizziamo ad emettere documento fiscale a:", Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ' Line feeds are turned into hyphens so a multi-line name prints on one line.
        ScriviStringa(Gfx, Pagina, Replace(RagSociale, vbLf, "-"), Tipofont14, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ScriviStringa(Gfx, Pagina, Replace(Indirizzo, vbLf, "-"), Tipofont14, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ScriviStringa(Gfx, Pagina, "Partita IVA: " & rst.Fields("TaxIdNumber").Value, Tipofont14, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ScriviStringa(Gfx, Pagina, "Cod.Fiscale: " & rst.Fields("FiscalCode").Value, Tipofont14, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 37
        ' Line feeds become spaces, and the text wraps within 450 points starting at the current
        ' Y.
        Dim NumeroRighe As Long = StampaMultilinea(Gfx, Pagina, "Per: " & Replace(rst.Fields("Description").Value, vbLf, " "), Tipofont, 88.8, CoordinataY, 450, False, False)
        ' The value returned by StampaMultilinea is used as a vertical position, so the next line
        ' starts 37 below the wrapped text.
        CoordinataY = NumeroRighe + 37
        ScriviStringa(Gfx, Pagina, "Per un imponibile complessivo di: " & Pagamento, Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ScriviStringa(Gfx, Pagina, "Cond.pagamento: " & rst.Fields("Payment").Value & " - " & rst.Fields("PaymentDescription").Value, Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 25.9
        ScriviStringa(Gfx, Pagina, "Banca: " & rst.Fields("DescrBanca").Value, Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        CoordinataY = CoordinataY + 18.5
        ScriviStringa(Gfx, Pagina, "IBAN: " & rst.Fields("IBAN").Value, Tipofont, PdfSharp.Drawing.XBrushes.Black, 88.8, CoordinataY, 700, "S", False, False, 0, 1, False)
        ' This Y is the baseline of the signatory line; the signature is drawn 51.8 points above
        ' it.
        CoordinataY = CoordinataY + 50
        'Inerisco la firma
        '----------------------------------------------
        Try
            Kill("c:\windows\temp\Firma*.jpg")
        Catch ex As Exception

        End Try
        A = 0
        Do
            Try
                ' Closing and reopening empties the stream, which still holds the letterhead
                ' bytes. Otherwise the signature would be appended to them.
                st.Close()
                st.Open()
                ' The signature row is fetched again on each retry, so RSElenco is closed again
                ' before the next pass opens it.
                RSElenco.Open("Select * from AA_Firme where Id = 1", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                st.Write(RSElenco.Fields("Firma").Value)
                RSElenco.Close()
                st.SaveToFile("C:\windows\temp\Firma_" & Format(A, "000") & ".jpg", 2)
                PrintForm.PictureBox13.Image = System.Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes("C:\windows\temp\Firma_" & Format(A, "000") & ".jpg")))
                ' The size comes from the PictureBox, not the image, and is scaled by 0.3 and then
                ' by 0.74 when drawn.
                Dim W As Integer = PrintForm.PictureBox13.Width * 0.3
                Dim H As Integer = PrintForm.PictureBox13.Height * 0.3
                Gfx.DrawImage(PrintForm.PictureBox13.Image, 370, CoordinataY - 51.8, W * 0.74, H * 0.74)
            Catch ex As Exception
                ' A signature that cannot be read or saved: the letter goes on without it.
                If Not IO.File.Exists("C:\windows\temp\Firma_" & Format(A, "000") & ".jpg") Then Exit Do
                A = A + 1
                Continue Do
            End Try
            Exit Do
        Loop
        'Scrivo il firmatario
        '--------------------------
        ScriviStringa(Gfx, Pagina, Sezione1, Tipofont, PdfSharp.Drawing.XBrushes.Black, 407, CoordinataY, 500, "S", False, False, 0, 1, False)

        ' The letter record is released only after every field has been read.
        rst.Close()
        A = 0
        CreaPDF(Pdf)

        ' The default cursor is restored once the PDF has been handed off.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub


End Module
