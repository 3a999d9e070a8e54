' Prints two one-page letters onto a PrintPageEventArgs page: a bank transfer authorization and a
' request to issue an invoice. Each routine draws PictureBox6's background image, switches the
' page to hundredths of an inch offset by the margins that MarginInfo reads from the printer's
' device context, and then reads its data with ADODB recordsets. It lays out lines with
' StampaIntestazione and StampaMultilinea, moving down the page through the shared Y1 cursor. Both
' routines share form state (Y1, LCol, _Font, pageWidth, PaginaCorrente, UltimaPagina, Label1) and
' always end with HasMorePages False and the label "Pagina 1 di 1".
Imports ADODB
Imports System.Data.SqlTypes
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Math

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the transfer letter. RadioButton2 on frm_Pagamenti picks the source: checked reads a
    ''' 'GC' journal entry and takes the beneficiary bank from the same database; unchecked reads a
    ''' 'PAG' entry and takes the beneficiary bank from the NDataBase2 database.
    ''' </summary>
    Private Sub StampaMandatoPagamento(ByVal e As PrintPageEventArgs)

        ' The background is drawn before PageUnit, PageScale and the translation change, so its
        ' fixed 810x1150 box is not moved by the margin offset applied later.
        If PictureBox6.Image IsNot Nothing Then e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)
        e.HasMorePages = False
        PaginaCorrente = 1

        _currentPage = _currentPage + 1
        Dim blockName As String = "Intestazione"

        Dim marginLeft As Single = 0
        Dim marginRight As Single = 0
        Dim marginTop As Single = 0
        Dim marginBottom As Single = 0
        Dim printHeight As Single = 0

        ' The device context is needed only to build MarginInfo. It is released in Finally because
        ' the Graphics object cannot be drawn on while its HDC is held.
        Dim DC As IntPtr = e.Graphics.GetHdc
        Dim marg As MarginInfo
        Try
            marg = New MarginInfo(DC.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(DC)
        End Try

        ' Inch with scale 0.01 makes one page unit a hundredth of an inch. The translation then
        ' shifts every later coordinate by MarginInfo's Left and Top values.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01
        e.Graphics.TranslateTransform(-marg.Left, -marg.Top)

        Dim HeaderBrush As Brush = Brushes.LightGray
        Dim RowPen As New Pen(Brushes.Black, 1)
        RowPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim DefaultBrush As Brush = Brushes.Black

        Dim RS As New ADODB.Recordset
        marginLeft = e.MarginBounds.Left
        marginRight = e.MarginBounds.Right
        ' With MarginBounds.Top 100 and marg.Top 25, marginTop is 75, and printHeight is
        ' MarginBounds.Bottom minus 75. pageWidth is a class field, so the width is kept after
        ' this method returns.
        marginTop = e.MarginBounds.Top - marg.Top
        marginBottom = e.MarginBounds.Bottom
        printHeight = marginBottom - marginTop
        pageWidth = marginRight - marginLeft

        Dim headerHeight As Single
        headerHeight = _headerFont.GetHeight(e.Graphics)

        Dim bodyHeight As Single
        bodyHeight = _bodyFont.GetHeight(e.Graphics)

        Dim headerRect As RectangleF = New RectangleF(marginLeft, marginTop, pageWidth, headerHeight)
        Dim bodyRect As RectangleF = New RectangleF(marginLeft, headerRect.Bottom, pageWidth, printHeight - (headerRect.Height + bodyHeight))

        Dim footerRect As RectangleF = New RectangleF(marginLeft, bodyRect.Bottom, pageWidth, bodyHeight * 2)

        Dim lineHeight As Single = bodyHeight
        ' The body area is the print height minus the header and one body line. With a body height
        ' of 900 and a line height of 20 this gives CInt(45) - 1 = 44 rows.
        Dim rowsPerPage As Integer = (CInt(bodyRect.Height / lineHeight)) - 1

        ' These literals are what the letter prints whenever the queries below do not replace
        ' them.
        Dim Banca As String = "BANCO BPM SPA"

        Dim _BancaAgenzia As String = "Via Santa Margherita, 5"
        Dim _BancaCap As String = "20121"
        Dim _BancaCitta As String = "MILANO"
        Dim _BancaProvincia As String = "MI"

        Dim sAzienda As String = "Servizi Nautici Esempio S.r.l."
        Dim sImporto As String = "€ " & Format(50000, "#,##0.00")
        Dim sValuta As String = "15/03/2019"
        Dim sBanca As String = "BANCA NON CODIFICATA......."
        Dim sAgenzia As String = "MILANO"
        Dim sIban As String = "IT00X0000000000000000000000"
        Dim sAbi As String = "000000000000"
        Dim sMittente As String = "Società Esempio S.p.A."
        Dim sNominativo As String = "L'Amministratore Delegato"
        Dim sTestoTesoreria As String = "a valere su cc improprio"

        If frm_Pagamenti.RadioButton2.Checked = True Then
            ' The selected document number from ComboBox3 has each single quote doubled, so the
            ' text stays inside the SQL string literal.
            Dim Qry As String = "Select Description, Address, ZIPCode, City, County, PreferredCA, TblB.Amount, TblB.AccrualDate, TblB.Notes " &
                            "from " & ModVariabili.NDataBase & ".dbo.MA_JournalEntries as TblA " &
                            "Left Join  " & ModVariabili.NDataBase & ".dbo.MA_JournalEntriesGLDetail as TblB On TblA.JournalEntryId = TblB.JournalEntryId " &
                            "Left Join " & ModVariabili.NDataBase & ".dbo.MA_Banks as TblC on TblB.Account = TblC.Account " &
                            "where AccTpl = 'GC' and TblA.DocNo = '" & Replace(frm_Pagamenti.ComboBox3.Text, "'", "''") & "' and DebitCreditSign = 4980737"
            RS.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' Fields are read straight from the first row, so the document must match at least one
            ' row. On an empty result ADODB raises an error when a field is read.
            Banca = RS.Fields("Description").Value
            _BancaAgenzia = RS.Fields("Address").Value
            _BancaCap = RS.Fields("ZIPCode").Value
            _BancaCitta = RS.Fields("City").Value
            _BancaProvincia = RS.Fields("County").Value
            sAbi = RS.Fields("PreferredCA").Value
            sImporto = "€ " & Format(RS.Fields("Amount").Value, "#,##0.00")
            sValuta = Format(RS.Fields("AccrualDate").Value, "dd/MM/yyyy")
            sTestoTesoreria = RS.Fields("Notes").Value
            RS.Close()

            ' The beneficiary account is limited to bank accounts whose code starts with 'AC04'
            ' and to entries accrued in the current calendar year, taken from Year(Now).
            Qry = "Select Description, City, IBAN, TblB.Notes " &
                            "from " & ModVariabili.NDataBase & ".dbo.MA_JournalEntries as TblA " &
                            "Left Join  " & ModVariabili.NDataBase & ".dbo.MA_JournalEntriesGLDetail as TblB On TblA.JournalEntryId = TblB.JournalEntryId " &
                            "Left Join " & ModVariabili.NDataBase & ".dbo.MA_Banks as TblC on TblB.Account = TblC.Account " &
                            "Left Join " & ModVariabili.NDataBase & ".dbo.MA_BanksAccounts as TblD on TblC.Bank = TblD.Bank " &
                            "where TblA.DocNo = '" & Replace(frm_Pagamenti.ComboBox3.Text, "'", "''") & "' and DebitCreditSign = 4980736 and TblD.Account Like 'AC04%' " &
                            " and Year(TblA.AccrualDate) = " & Year(Now)
            RS.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' The beneficiary fields change only when a row is found. Otherwise the placeholder
            ' bank, city and IBAN set above are printed.
            If RS.EOF = False Then
                sBanca = RS.Fields("Description").Value
                sAgenzia = RS.Fields("City").Value
                sIban = RS.Fields("IBAN").Value
            End If
            RS.Close()

            RS.Open("Select * from " & ModVariabili.NDataBase & ".dbo.MA_Company", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            sMittente = RS.Fields("CompanyName").Value
            ' In this branch the ordering company and the beneficiary company are the same
            ' company, read from MA_Company.
            sAzienda = sMittente
            RS.Close()

        Else
            ' Same bank and amount query as the other branch, but for 'PAG' entries. Here the
            ' current-year filter is on the detail row's AccrualDate.
            Dim Qry As String = "Select Description, Address, ZIPCode, City, County, PreferredCA, TblB.Amount, TblB.AccrualDate, TblB.Notes " &
                            "from " & ModVariabili.NDataBase & ".dbo.MA_JournalEntries as TblA " &
                            "Left Join  " & ModVariabili.NDataBase & ".dbo.MA_JournalEntriesGLDetail as TblB On TblA.JournalEntryId = TblB.JournalEntryId " &
                            "Left Join " & ModVariabili.NDataBase & ".dbo.MA_Banks as TblC on TblB.Account = TblC.Account " &
                            "where AccTpl = 'PAG' and TblA.DocNo = '" & Replace(frm_Pagamenti.ComboBox3.Text, "'", "''") & "' and DebitCreditSign = 4980737 " &
                            " and Year(TblB.AccrualDate) = " & Year(Now)
            RS.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Banca = RS.Fields("Description").Value
            _BancaAgenzia = RS.Fields("Address").Value
            _BancaCap = RS.Fields("ZIPCode").Value
            _BancaCitta = RS.Fields("City").Value
            _BancaProvincia = RS.Fields("County").Value
            sAbi = RS.Fields("PreferredCA").Value
            sImporto = "€ " & Format(RS.Fields("Amount").Value, "#,##0.00")
            sValuta = Format(RS.Fields("AccrualDate").Value, "dd/MM/yyyy")
            sTestoTesoreria = RS.Fields("Notes").Value

            RS.Close()

            ' The bank code is the last " - " part of ComboBox2's text: "X - Y - 07" gives "07".
            ' Text without the separator is used whole.
            Dim Nome = Split(frm_Pagamenti.ComboBox2.Text, " - ")
            ' This query runs over the same Db connection but names the NDataBase2 database, and
            ' it skips bank accounts with an empty account code.
            Qry = "Select * from " & ModVariabili.NDataBase2 & ".dbo.MA_Banks as TblC " &
                            "Left Join " & ModVariabili.NDataBase2 & ".dbo.MA_BanksAccounts as TblD on TblC.Bank = TblD.Bank " &
                            "where TblC.Bank = '" & Replace(Nome(UBound(Nome)), "'", "''") & "' and TblD.Account <> ''"
            RS.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If RS.EOF = False Then
                sBanca = RS.Fields("Description").Value
                sAgenzia = RS.Fields("City").Value
                sIban = RS.Fields("IBAN").Value
            End If
            RS.Close()

            ' The sender comes from NDataBase's company and the beneficiary from NDataBase2's
            ' company. The letter therefore orders a transfer from the first company to the
            ' second.
            RS.Open("Select * from " & ModVariabili.NDataBase & ".dbo.MA_Company", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            sMittente = RS.Fields("CompanyName").Value
            RS.Close()


            RS.Open("Select * from " & ModVariabili.NDataBase2 & ".dbo.MA_Company", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            sAzienda = RS.Fields("CompanyName").Value
            RS.Close()

        End If

        ' The signer's name always comes from ComboBox4 and replaces the default in both branches.
        sNominativo = frm_Pagamenti.ComboBox4.Text

        ' _Font is a shared field, so the previous font is disposed before it is replaced.
        ' _FontCorpo stays local and is disposed at the end.
        If _Font IsNot Nothing Then _Font.Dispose()
        _Font = New Font("Arial", 13, GraphicsUnit.World)
        Dim _FontCorpo As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)

        ' Y1 is the vertical cursor passed to every drawing call. After each line it is advanced
        ' by a fixed step: 15 for address lines, 20 for body lines, and 50 or 100 for gaps.
        Y1 = 250

        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", "Milano, " & Now.ToString("dd/MM/yyyy"), Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "Spettabile", Y1, False, Nothing, False)
        Y1 += 15
        ' Line feeds in the bank description become dashes so the name prints on one line.
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", Replace(Banca, vbLf, "-"), Y1, False, Nothing, False)
        Y1 += 15
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", _BancaAgenzia, Y1, False, Nothing, False)
        Y1 += 15
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", _BancaCap & " " & _BancaCitta & " " & _BancaProvincia, Y1, False, Nothing, False)

        Y1 += 100
        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", "OGGETTO: Bonifico - " & sAzienda, Y1, False, Nothing, False)
        Y1 += 15

        ' The column values are written to the shared LCol array right before the multi-line call,
        ' which receives column index 2.
        LCol(0) = 1000
        LCol(1) = 140
        LCol(2) = 300
        If frm_Pagamenti.RadioButton2.Checked = True Then
            ' StampaMultilinea returns the Y position reached after the wrapped notes. The amount
            ' below therefore lands at that height, however many lines the notes take.
            Y1 = StampaMultilinea(e, 2, 0, _Font, _defaultBrush, "S", sTestoTesoreria, Y1, False, Nothing, False)
        Else
            Y1 = StampaMultilinea(e, 2, 0, _Font, _defaultBrush, "S", sTestoTesoreria, Y1, False, Nothing, False)
        End If
        StampaIntestazione(e, 600, 500, _Font, _defaultBrush, "S", sImporto, Y1, False, Nothing, False)
        Y1 += 50

        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "Con la presente Vi autorizziamo a bonificare per nostro ordine e conto, con valuta di addebito al " & sValuta, Y1, False, Nothing, False)
        Y1 += 20

        StampaIntestazione(e, 120, 500, _FontCorpo, _defaultBrush, "S", "Euro   " & sImporto & ".=", Y1, False, Nothing, False)
        Y1 += 20

        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "a favore del c/c intestato a " & sAzienda & " intrattenuto presso: ", Y1, False, Nothing, False)
        Y1 += 50

        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", Replace(sBanca, vbLf, "-"), Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", sAgenzia, Y1, False, Nothing, False)
        Y1 += 20

        StampaIntestazione(e, 120, 500, _FontCorpo, _defaultBrush, "S", "IBAN: " & sIban, Y1, False, Nothing, False)
        Y1 += 50

        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "In attesa di regolare addebito sul nostro c/c n. " & sAbi & ", porgiamo distinti saluti", Y1, False, Nothing, False)
        Y1 += 50

        StampaIntestazione(e, 550, 500, _Font, _defaultBrush, "S", sMittente, Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 550, 500, _Font, _defaultBrush, "S", sNominativo, Y1, False, Nothing, False)

        ' The letter is always a single page: HasMorePages False ends the print job, and the label
        ' and page counters are set to 1 of 1.
        UltimaPagina = 1
        Label1.Text = "Pagina 1 di 1"
        PaginaCorrente = 1
        e.HasMorePages = False

        ' _Font is not disposed here because it is the shared field that the next page or letter
        ' reuses.
        _FontCorpo.Dispose()
        RowPen.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a one-page request asking the administration office to issue an invoice. All data
    ''' comes from the first row of ModVariabili.QryElenco through the shared RS recordset, and the
    ''' letter ends with a signature image taken from the AA_Firme table.
    ''' </summary>
    Private Sub StampaRichiestaEmissioneFattura(ByVal e As PrintPageEventArgs)

        If PictureBox6.Image IsNot Nothing Then e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)
        e.HasMorePages = False
        PaginaCorrente = 1

        Dim ImgNr As Integer = 0

        _currentPage = _currentPage + 1
        Dim blockName As String = "Intestazione"

        Dim marginLeft As Single = 0
        Dim marginRight As Single = 0
        Dim marginTop As Single = 0
        Dim marginBottom As Single = 0
        Dim printHeight As Single = 0

        Dim DC As IntPtr = e.Graphics.GetHdc
        Dim marg As MarginInfo
        Try
            marg = New MarginInfo(DC.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(DC)
        End Try

        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01
        e.Graphics.TranslateTransform(-marg.Left, -marg.Top)

        Dim HeaderBrush As Brush = Brushes.LightGray
        Dim RowPen As New Pen(Brushes.Black, 1)
        RowPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim DefaultBrush As Brush = Brushes.Black

        Dim RSTmp As New ADODB.Recordset
        marginLeft = e.MarginBounds.Left
        marginRight = e.MarginBounds.Right
        marginTop = e.MarginBounds.Top - marg.Top
        marginBottom = e.MarginBounds.Bottom
        printHeight = marginBottom - marginTop
        pageWidth = marginRight - marginLeft

        Dim headerHeight As Single
        headerHeight = _headerFont.GetHeight(e.Graphics)

        Dim bodyHeight As Single
        bodyHeight = _bodyFont.GetHeight(e.Graphics)

        Dim headerRect As RectangleF = New RectangleF(marginLeft, marginTop, pageWidth, headerHeight)
        Dim bodyRect As RectangleF = New RectangleF(marginLeft, headerRect.Bottom, pageWidth, printHeight - (headerRect.Height + bodyHeight))

        Dim footerRect As RectangleF = New RectangleF(marginLeft, bodyRect.Bottom, pageWidth, bodyHeight * 2)

        Dim lineHeight As Single = bodyHeight
        Dim rowsPerPage As Integer = (CInt(bodyRect.Height / lineHeight)) - 1

        ' RS is shared and may still be open from an earlier print. An ADODB recordset cannot be
        ' opened again while it is open.
        If RS.State <> ADODB.ObjectStateEnum.adStateClosed Then RS.Close()
        RS.Open(ModVariabili.QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim Titolare As String = "Direzione Amministrativa"
        ' The first row must supply TaxableAmount, CompanyName, Address, City, TaxIdNumber,
        ' Description, Payment, PaymentDescription, DescrBanca and IBAN, because RS stays open and
        ' is read until the end of the letter.
        Dim sImporto As String = "€ " & Format(RS.Fields("TaxableAmount").Value, "#,##0.00") & ".="
        Dim sAzienda As String = RS.Fields("CompanyName").Value
        Dim sIndirizzo As String = RS.Fields("Address").Value & " - " & RS.Fields("City").Value
        Dim sMittente As String = "L'Ufficio Tesoreria"
        Dim sOggetto As String = "richiesta emissione fattura"

        ' Only indexes 1 to 3 are set here, so LCol(0) keeps whatever value an earlier routine
        ' left in it.
        LCol(1) = 70
        LCol(2) = 650
        LCol(3) = 600

        _Font = New Font("Arial", 13, GraphicsUnit.World)
        Dim _FontCorpo As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)

        Y1 = 250

        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", "Milano, " & Now.ToString("dd/MM/yyyy"), Y1, False, Nothing, False)
        Y1 += 70
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "Spettabile", Y1, False, Nothing, False)
        Y1 += 15
        StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", Titolare, Y1, False, Nothing, False)
        Y1 += 100
        StampaIntestazione(e, 120, 500, _Font, _defaultBrush, "S", "OGGETTO: " & sOggetto, Y1, False, Nothing, False)
        Y1 += 50
        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "Con la presente Vi autorizziamo " & "ad emettere documento fiscale a:", Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 120, 700, _FontCorpo, _defaultBrush, "S", Replace(sAzienda, vbLf, "-"), Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 120, 700, _FontCorpo, _defaultBrush, "S", Replace(sIndirizzo, vbLf, "-"), Y1, False, Nothing, False)
        Y1 += 20

        StampaIntestazione(e, 120, 700, _FontCorpo, _defaultBrush, "S", "Partita IVA: " & RS.Fields("TaxIdNumber").Value, Y1, False, Nothing, False)
        Y1 += 40
        Dim Diff As Long
        ' Line feeds in the description become spaces so it wraps as one paragraph. The returned
        ' position, plus 40, becomes the next Y1.
        Diff = StampaMultilinea(e, 2, 0, _Font, _defaultBrush, "S", "Per: " & Replace(CStr(RS.Fields("Description").Value), vbLf, " "), Y1, False, Nothing, False)

        Y1 = Diff + 40

        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "Per un imponibile complessivo di: " & sImporto, Y1, False, Nothing, False)
        Y1 += 20

        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "Cond.pagamento: " & RS.Fields("Payment").Value & " - " & RS.Fields("PaymentDescription").Value, Y1, False, Nothing, False)
        Y1 += 30
        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "Banca: " & RS.Fields("DescrBanca").Value, Y1, False, Nothing, False)
        Y1 += 20
        StampaIntestazione(e, 120, 700, _Font, _defaultBrush, "S", "IBAN: " & RS.Fields("IBAN").Value, Y1, False, Nothing, False)
        Y1 += 50

        Try
            ' Removes signature files left from earlier prints in the temp folder. Errors, such as
            ' no matching file or a file still in use, are ignored.
            Kill("c:\windows\temp\Firma*.jpg")
        Catch ex As System.Exception

        End Try

        ' A failure on a file that exists moves on to the next file name (Firma_000.jpg, then
        ' Firma_001.jpg, and so on). This skips a file still locked because Image.FromFile keeps
        ' its file open while the image exists.
        Do

            Try

                ' The signature bytes are written from the Firma field of AA_Firme row Id 1 into a
                ' binary ADODB stream, then saved to the numbered file. Save option 2 is
                ' adSaveCreateOverWrite, so an existing file with that name is replaced.
                Dim BinaryStream As New ADODB.Stream
                Try
                    BinaryStream.Type = ADODB.StreamTypeEnum.adTypeBinary
                    BinaryStream.Open()
                    ModVariabili.RSElenco.Open("Select * from AA_Firme where Id = 1", ModVariabili.Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    BinaryStream.Write(ModVariabili.RSElenco.Fields("Firma").Value)
                    ModVariabili.RSElenco.Close()
                    BinaryStream.SaveToFile("C:\windows\temp\Firma_" & Format(ImgNr, "000") & ".jpg", 2)
                Finally
                    ' Both objects are closed whether or not the save worked, so the next attempt
                    ' can open RSElenco again.
                    If ModVariabili.RSElenco.State <> ADODB.ObjectStateEnum.adStateClosed Then ModVariabili.RSElenco.Close()
                    If BinaryStream.State <> ADODB.ObjectStateEnum.adStateClosed Then BinaryStream.Close()
                End Try

                ' The new image is assigned before the old one is disposed, so the PictureBox
                ' never holds a disposed image. Disposing the old image also releases the earlier
                ' file.
                Dim OldImg As Image = PictureBox13.Image
                PictureBox13.Image = Image.FromFile("C:\windows\temp\Firma_" & Format(ImgNr, "000") & ".jpg")
                If OldImg IsNot Nothing Then OldImg.Dispose()
                ' The size is 30 percent of the PictureBox13 control, not of the image: a 300x100
                ' control gives a 90x30 signature. It is drawn 50 units above Y1, so it sits just
                ' above the sender line.
                Dim w As Integer = PictureBox13.Width * 0.3
                Dim h As Integer = PictureBox13.Height * 0.3

                e.Graphics.DrawImage(PictureBox13.Image, 500, Y1 - 50, w, h)

            Catch ex As System.Exception
                ' Otherwise, a signature that cannot be read or saved, the letter goes on without it.
                If Not IO.File.Exists("C:\windows\temp\Firma_" & Format(ImgNr, "000") & ".jpg") Then Exit Do
                ImgNr += 1
                Continue Do
            End Try
            ' Reached only when the signature was drawn. Only the Catch path repeats the loop.
            Exit Do
        Loop

        ' The sender line prints at the Y1 reached after the bank details, below the signature
        ' drawn above it.
        StampaIntestazione(e, 550, 500, _Font, _defaultBrush, "S", sMittente, Y1, False, Nothing, False)

        ' RS is closed only here, because the field reads earlier in the letter need the recordset
        ' open.
        RS.Close()

        UltimaPagina = 1
        Label1.Text = "Pagina 1 di 1"
        PaginaCorrente = 1
        e.HasMorePages = False

    End Sub
End Class
