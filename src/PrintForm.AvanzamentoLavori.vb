' Draws one printed page of a work-progress report from the ADODB recordset RS, whose records are
' read in order and grouped by their Line field. Each PrintPage pass picks up at the record where
' the previous pass left the cursor. StampaAvanzamentoLavori draws a header from the current
' record and a ruled table of 14 columns. It then prints a detail row for each document whose
' DocNo does not come after the certificate number in Frm_Certificati.TextBox2, using ConfrontaSAL
' for the comparison, and a summary row whenever Line changes. Subtotals and grand totals live in
' the shared TotOrdine array, and only the page where RS runs out prints the grand totals and the
' final penalty; the end of the method sets e.HasMorePages against FromPage and ToPage and closes
' RS when printing stops.
Imports ADODB
Imports System.Drawing.Printing
Imports System.io
Imports System.Drawing.Imaging
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called once per PrintPage event. It can loop back to NuovaPagina within one call to throw
    ''' away pages before the printer's FromPage, so one call may count several pages in
    ''' _currentPage.
    ''' </summary>
    Private Sub StampaAvanzamentoLavori(ByVal e As PrintPageEventArgs)

        ' Line value of the previous record. It starts at 0 on every call, so the first record of
        ' a page always counts as a change of Line.
        Dim RiferimentoNumerico As Integer
        ' RigaPrecedente, PrzUnit and Descrizione hold the previous record's Line, Ordinato and
        ' DescrizioneOrdine, so a group's summary row can be printed after the cursor has moved
        ' past that group.
        Dim RigaPrecedente As Integer
        Dim PrzUnit As Double

NuovaPagina:

        ' Counts every page laid out, including pages drawn and then cleared because they come
        ' before FromPage.
        _currentPage += 1

        'Stampa intestazione
        Dim Intestazione As String = "Intestazione"

        Dim RB As MarginInfo
        Dim margineDestro As Single = 0
        Dim margineSuperiore As Single = 0
        Dim margineInferiore As Single = 0
        Dim pageHeight As Single = 0

        Dim NumColonne As Integer = ColonneCF

        If NumColonne = 27 Then
            NumColonne = 12
        End If

        ' GetHdc locks the Graphics object. ReleaseHdc in the Finally must run before any drawing
        ' call below, even when the MarginInfo constructor throws.
        Dim grphX As IntPtr = e.Graphics.GetHdc
        '----------GetRectMarginsInfo

        Dim d As Double = 0

        Try
            RB = New MarginInfo(grphX.ToInt32)

        Finally
            e.Graphics.ReleaseHdc(grphX)

        End Try

        '-------

        Dim defaultBrush As Brush = Brushes.LightGray
        Dim defaultPen As New Pen(Brushes.LightGray, 1)
        defaultPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Dim evidenziaPen As New Pen(Brushes.Gray, 1)

        Dim giallobrush As New Pen(Brushes.Yellow, 1)
        Dim brusha As New SolidBrush(Color.Yellow)
        Dim brushaGrigio As New SolidBrush(Color.FromArgb(240, 240, 240))

        ' The date of this certificate is the reference date for the final penalty.
        Dim DataScadenza As String = DataSAL

        Dim AreaIntesta As RectangleF
        Dim AreaCorpo As RectangleF
        Dim AreaPiePagina As RectangleF


        ' All coordinates from here on are in hundredths of an inch, so a 450 here means 4.5
        ' inches on paper.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 0.01
        ' Shifts the origin by the RB offsets. The NuovaPagina loop undoes this shift before it
        ' jumps back, so the shifts never pile up.
        e.Graphics.TranslateTransform(-RB.Left, -RB.Top)

        _Font = New Font("Arial", 10, GraphicsUnit.World)

        'Ridimensionamento delle colonne
        LCol(1) = 32
        ' The widths of LCol(2) to LCol(15) match the widths of the header boxes drawn further
        ' down, so changing a width means changing both places.
        LCol(2) = 40
        LCol(3) = 240
        LCol(4) = 80
        LCol(5) = 25
        LCol(6) = 50
        LCol(7) = 60
        LCol(8) = 80
        LCol(9) = 80
        LCol(10) = 80

        LCol(11) = 60
        LCol(12) = 60
        LCol(13) = 60
        LCol(14) = 25
        LCol(15) = 100


        '------------------------------------------------------
        '-------------INTESTAZIONE SENZA FUNZIONI--------------
        '------------------------------------------------------

        Iniz = True

        Dim Descrizione As String = ""

        ' Margins are moved into the shifted coordinate space. leftMargin and pageWidth are class
        ' fields, not locals.
        leftMargin = e.MarginBounds.Left - RB.Left
        margineDestro = e.MarginBounds.Right
        margineSuperiore = e.MarginBounds.Top - RB.Top
        margineInferiore = e.MarginBounds.Bottom
        pageHeight = margineInferiore - margineSuperiore
        pageWidth = margineDestro - leftMargin

        'Misuriamo l'altezza in pixel dell'intestazione
        Dim HeaderHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim FooterHeight As Single = _bodyFont.GetHeight(e.Graphics)

        'Dividiamo la pagina in aree
        '--Area intestazione
        AreaIntesta = New RectangleF(leftMargin, margineSuperiore, pageWidth, HeaderHeight)

        '--Area corpo
        AreaCorpo = New RectangleF(leftMargin, AreaIntesta.Bottom, pageWidth, pageHeight - AreaIntesta.Height - FooterHeight)

        '--Area piè di pagina
        AreaPiePagina = New RectangleF(leftMargin, AreaCorpo.Bottom, pageWidth, FooterHeight * 2)


        Dim DescrCert As String = NumeroSAL
        Dim DataCert As String = DataSAL

        Dim SS As String 'ragione sociale
        Dim NomeOpera As String
        ' The radio button picks the issuing company name SS, which is printed at the top right
        ' and under the left signature line.
        If Frm_Operativo.RadioButton1.Checked = True Then
            SS = "Costruzioni Alfa Srl"
            NomeOpera = "CA"
        Else
            SS = "Gamma Holding"
            NomeOpera = "GH"
        End If


        ' Header data comes from whichever record RS is on when the page starts. On later pages
        ' that is the first record not yet printed.
        Dim Azienda As String = RS.Fields("CompanyName").Value
        Dim Indirizzo As String = RS.Fields("Address").Value
        Dim Citta As String = RS.Fields("ZipCode").Value & "  " & RS.Fields("City").Value & "   " & RS.Fields("County").Value
        Dim Fornitore As String = RS.Fields("Supplier").Value


        Dim Commessa As String = RS.Fields("Job").Value
        Dim DescrizioneCommessa As String = RS.Fields("Description").Value


        Dim Ordine As String = RS.Fields("InternalOrdNo").Value
        ' Format gives the order date as day/month/year; the same pattern is used for every date
        ' in the table.
        Dim DataOrdine As String = Format(RS.Fields("OrderDate").Value, "dd/MM/yyyy")


        CurrentY = margineSuperiore
        CurrentX = leftMargin


        Dim LargoFont As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        e.Graphics.DrawString("Stato Avanzamento Lavori", LargoFont, _defaultBrush, CurrentX, CurrentY)

        CurrentX += 180
        e.Graphics.DrawString("N°    " & DescrCert, _Font, _defaultBrush, CurrentX, CurrentY)

        ' Boxes the certificate number. CheckBox5 adds the word FINALE under the box.
        DisegnaBordo(e, _defaultPen, CurrentX - 2, CurrentY - 2, 70, 17, 10)

        If Frm_Certificati.CheckBox5.Checked = True Then
            e.Graphics.DrawString("FINALE", _Font, _defaultBrush, CurrentX + 10, CurrentY + 17)
        End If


        CurrentX += 100
        e.Graphics.DrawString("del: " & DataCert, _Font, _defaultBrush, CurrentX, CurrentY)

        Dim FontAzienda As Font

        FontAzienda = New Font("Arial", 12, FontStyle.Italic, GraphicsUnit.World)
        CurrentX += 200
        e.Graphics.DrawString(SS, FontAzienda, _defaultBrush, CurrentX, CurrentY)

        CurrentX += 250
        e.Graphics.DrawString("Codice Fornitore:                           " & Fornitore, _Font, _defaultBrush, CurrentX + 20, CurrentY)
        LCol(1) = CurrentX + 20 - 50
        LCol(2) = 280
        Dim AltezzaAzienda As Long = StampaMultilinea(e, 2, 0, _Font, _defaultBrush, "S", Azienda, CurrentY + 30, False, Nothing, False)
        e.Graphics.DrawString(Indirizzo, FontAzienda, _defaultBrush, CurrentX + 20, CurrentY + 60)

        e.Graphics.DrawString(Citta, FontAzienda, _defaultBrush, CurrentX + 20, CurrentY + 90)
        ' Frames the supplier block: 300 wide and 120 high, drawn from 10 above the first header
        ' line.
        DisegnaBordo(e, _defaultPen, CurrentX - 2, CurrentY - 10, 300, 120, 10)


        LCol(1) = 32 : LCol(2) = 40 : LCol(3) = 240
        LCol(4) = 80 : LCol(5) = 25 : LCol(6) = 50
        LCol(7) = 60 : LCol(8) = 80 : LCol(9) = 80
        LCol(10) = 80 : LCol(11) = 60 : LCol(12) = 60
        LCol(13) = 60 : LCol(14) = 25 : LCol(15) = 100


        CurrentX = leftMargin
        CurrentY += 30

        e.Graphics.DrawString("Codice: ", _Font, _defaultBrush, CurrentX, CurrentY)

        CurrentX += 50
        e.Graphics.DrawString(Commessa, FontAzienda, _defaultBrush, CurrentX, CurrentY)
        CurrentX += 100
        e.Graphics.DrawString("Commessa: ", FontAzienda, _defaultBrush, CurrentX, CurrentY)
        CurrentX += 75
        e.Graphics.DrawString(DescrizioneCommessa, FontAzienda, _defaultBrush, CurrentX, CurrentY)

        CurrentY += 30
        CurrentX = leftMargin
        e.Graphics.DrawString(" IdOrdine                   " & Ordine, _Font, _defaultBrush, CurrentX, CurrentY)
        DisegnaBordo(e, _defaultPen, CurrentX - 2, CurrentY - 2, 150, 17, 10)
        CurrentX += 200
        e.Graphics.DrawString("del:", _Font, _defaultBrush, CurrentX, CurrentY)
        CurrentX += 25
        e.Graphics.DrawString(DataOrdine, FontAzienda, _defaultBrush, CurrentX, CurrentY)

        CurrentY += 70
        CurrentX = 83

        ' CalcoloTop is the y of the totals row, 450 below the column titles. It also bounds how
        ' far the record loop may print down the page.
        Dim ConteggioY As Integer = 450
        Dim CalcoloTop As Integer = CurrentY + ConteggioY
        ' Each column gets a 20-high title cell and a 450-high body box drawn from the same
        ' corner. Starting at x 83, the columns begin at 83, 123, 363, 443, 468, 518, 578, 658,
        ' 738, 818, 878, 938, 998 and 1023.
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 40, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 40, ConteggioY, 0)
        e.Graphics.DrawString("N°", _Font, _defaultBrush, CurrentX + 19, CurrentY + 5)
        CurrentX += 40
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 240, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 240, ConteggioY, 0)
        e.Graphics.DrawString("Descrizione", _Font, _defaultBrush, CurrentX + 50, CurrentY + 5)

        CurrentX += 240
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, ConteggioY, 0)
        e.Graphics.DrawString("Importo", _Font, _defaultBrush, CurrentX + 30, CurrentY + 5)

        CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 25, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 25, ConteggioY, 0)
        e.Graphics.DrawString("Div.", _Font, _defaultBrush, CurrentX + 1, CurrentY + 5)

        CurrentX += 25
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 50, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 50, ConteggioY, 0)
        e.Graphics.DrawString("SAL N°", _Font, _defaultBrush, CurrentX + 4, CurrentY + 5)
        CurrentX += 50
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, ConteggioY, 0)
        e.Graphics.DrawString("Data SAL", _Font, _defaultBrush, CurrentX + 4, CurrentY + 5)

        CurrentX += 60
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, ConteggioY, 0)
        e.Graphics.DrawString("Precedente", _Font, _defaultBrush, CurrentX + 20, CurrentY + 5)
        CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, ConteggioY, 0)
        e.Graphics.DrawString("Parziale", _Font, _defaultBrush, CurrentX + 30, CurrentY + 5)
        CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 80, ConteggioY, 0)
        e.Graphics.DrawString("Progressivo", _Font, _defaultBrush, CurrentX + 20, CurrentY + 5)
        CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, ConteggioY, 0)
        e.Graphics.DrawString("Scadenza", _Font, _defaultBrush, CurrentX + 2, CurrentY + 5)
        CurrentX += 60
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, ConteggioY, 0)
        e.Graphics.DrawString("Raggiunto", _Font, _defaultBrush, CurrentX + 2, CurrentY + 5)
        CurrentX += 60
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 60, ConteggioY, 0)
        e.Graphics.DrawString("GG Ritardo", _Font, _defaultBrush, CurrentX + 2, CurrentY + 5)

        CurrentX += 60
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 25, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 25, ConteggioY, 0)
        CurrentX += 25
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 100, 20, 0)
        DisegnaBordo(e, _defaultPen, CurrentX, CurrentY, 100, ConteggioY, 0)
        e.Graphics.DrawString("ImpPenale", _Font, _defaultBrush, CurrentX + 30, CurrentY + 5)

        CurrentX += 100


        ' The first row sits 25 below the titles, clear of the 20-high title cells.
        CurrentY += 25

        Dim GrassettoCorsivo As New Font("Arial", 10, FontStyle.Bold + FontStyle.Italic, GraphicsUnit.World)
        Dim HTot As Integer
        Dim NDoc As String


        '-------------------------------------------------------
        '-------------CORPO DELLE DISTRINTE---- ---------------
        '--------------------------------------------------------


        While Not RS.EOF

            '----------MESSIAMO QUI IL CICLO NEGHI SCORRIMENTI-----------


            If ((RS.Fields("Line").Value) <> RiferimentoNumerico) And Not Iniz Then

                ' Closes the previous group before the new record's details. It prints the saved
                ' Line, description and ordered amount, adds that amount to the grand total
                ' TotOrdine(4), and shows the group's previous and partial sums plus their total
                ' under Progressivo.
                Stampa(e, 2, 0, _Font, _defaultBrush, "D", RigaPrecedente, CurrentY, False, Nothing, False)
                HTot = StampaMultilinea(e, 3, 5, GrassettoCorsivo, _defaultBrush, "S", Descrizione, CurrentY, False, Nothing, False)
                Stampa(e, 4, 0, GrassettoCorsivo, _defaultBrush, "D", Format(PrzUnit, "#,##0.00"), CurrentY, False, Nothing, False)


                TotOrdine(4) += PrzUnit
                Stampa(e, 5, 0, GrassettoCorsivo, _defaultBrush, "D", "€", CurrentY, False, Nothing, False)

                Stampa(e, 8, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(1), "#,##0.00"), CurrentY, False, Nothing, False)
                Stampa(e, 9, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(2), "#,##0.00"), CurrentY, False, Nothing, False)

                Stampa(e, 10, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(1) + TotOrdine(2), "#,##0.00"), CurrentY, False, Nothing, False)


                ' The next row starts 27 below the value StampaMultilinea returned, so a
                ' description that wraps pushes the following rows down.
                CurrentY = HTot + 27

                ' Only the per-group sums are cleared. Slots 4, 8, 9, 10, 15 and 20 keep adding up
                ' for the whole report.
                TotOrdine(1) = 0
                TotOrdine(2) = 0
            End If

            ' A record that starts a new Line passes here too, but a record is only listed when its
            ' DocNo is not empty and at most the certificate number in TextBox2.
            If ((ConfrontaSAL(RS.Fields("DocNo").Value, Frm_Certificati.TextBox2.Text) <= 0) And (RS.Fields("DocNo").Value <> "")) Or (RS.Fields("Line").Value <> RiferimentoNumerico) Then
                ' Records that enter only because their Line changed are not listed. They still
                ' update the saved group data below, so a line with no listed documents still gets
                ' its summary row.
                If RS.Fields("DocNo").Value <> "" AndAlso ConfrontaSAL(RS.Fields("DocNo").Value, Frm_Certificati.TextBox2.Text) <= 0 Then

                    Stampa(e, 6, 0, _Font, _defaultBrush, "D", RS.Fields("DocNo").Value, CurrentY, False, Nothing, False)
                    Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(RS.Fields("DocumentDate").Value, "dd/MM/yyyy"), CurrentY, False, Nothing, False)

                    ' With TextBox2 set to 5, DocNo 3 goes to Precedente (column 8), DocNo 5 goes
                    ' to Parziale (column 9), and DocNo 6 is never listed.
                    If ConfrontaSAL(RS.Fields("DocNo").Value, Frm_Certificati.TextBox2.Text) < 0 Then
                        'Precedente
                        Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Eseguito").Value, "#,##0.00"), CurrentY, False, Nothing, False)
                        TotOrdine(1) += RS.Fields("Eseguito").Value
                        TotOrdine(8) += RS.Fields("Eseguito").Value
                    Else
                        'Due certificati nello stesso mese
                        Stampa(e, 9, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Eseguito").Value, "#,##0.00"), CurrentY, False, Nothing, False)
                        TotOrdine(2) += RS.Fields("Eseguito").Value
                        TotOrdine(9) += RS.Fields("Eseguito").Value
                    End If
                    ' Progressivo shows the row's own amount. Its grand total TotOrdine(10) equals
                    ' TotOrdine(8) plus TotOrdine(9).
                    Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Eseguito").Value, "#,##0.00"), CurrentY, False, Nothing, False)
                    TotOrdine(10) += RS.Fields("Eseguito").Value


                    Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Scadenza").Value, "dd/MM/yyyy"), CurrentY, False, Nothing, False)
                    Stampa(e, 12, 0, _Font, _defaultBrush, "D", Format(RS.Fields("DocumentDate").Value, "dd/MM/yyyy"), CurrentY, False, Nothing, False)

                    Dim giorniRitardo As Integer
                    ' Days from due date to document date. Due 10/03 and document 15/03 gives 5; a
                    ' document on or before the due date gives 0 or less, and no delay is printed.
                    giorniRitardo = DateDiff("d", RS.Fields("Scadenza").Value, RS.Fields("DocumentDate").Value)

                    If giorniRitardo > 0 Then
                        Stampa(e, 13, 0, _Font, _defaultBrush, "D", giorniRitardo, CurrentY, False, Nothing, False)
                    End If


                    ' CheckBox1 prints each row's DepartMent mark in column 14 and also turns on
                    ' the footnote explaining the asterisk.
                    If Frm_Certificati.CheckBox1.Checked = True Then
                        Stampa(e, 14, 0, _Font, _defaultBrush, "C", RS.Fields("DepartMent").Value, CurrentY, False, Nothing, False)
                    End If


                    ' Applies only to rows marked "*", with CheckBox3 checked and a positive
                    ' delay. Column 14 is printed again here, so the mark shows even without
                    ' CheckBox1.
                    If RS.Fields("DepartMent").Value = "*" And Frm_Certificati.CheckBox3.Checked = True Then
                        If giorniRitardo > 0 Then
                            Stampa(e, 14, 0, _Font, _defaultBrush, "C", RS.Fields("DepartMent").Value, CurrentY, False, Nothing, False)
                            Dim ImportoPenaleIntermedio As Double
                            ' Eseguito 10,000 with PenaliIntermedie 0.1 and 5 days late gives
                            ' 10,000 × 0.1 / 100 × 5 = 50.
                            ImportoPenaleIntermedio = ((RS.Fields("Eseguito").Value * RS.Fields("PenaliIntermedie").Value) / 100) * giorniRitardo
                            Stampa(e, 15, 0, _Font, _defaultBrush, "D", Format(ImportoPenaleIntermedio, "#,##0.00"), CurrentY, False, Nothing, False)
                            TotOrdine(15) += ImportoPenaleIntermedio
                        End If
                    End If

                    ' CheckBox4 turns on the final penalty. That penalty is only added up in
                    ' TotOrdine(20) and is printed in the footer of the last page.
                    If Frm_Certificati.CheckBox4.Checked = "1" And (ConfrontaSAL(RS.Fields("DocNo").Value, Frm_Certificati.TextBox2.Text) <= 0) And (RS.Fields("DocNo").Value <> "") And (RS.Fields("DepartMent").Value = "*") Then
                        ' This reuses giorniRitardo, measured here against the certificate date
                        ' in DataScadenza. It must stay after the intermediate penalty, which needs
                        ' the value from the document date.
                        giorniRitardo = DateDiff("d", RS.Fields("Scadenza").Value, DataScadenza)
                        If giorniRitardo > 0 Then
                            Dim ImportoPenaleFinale As Double
                            ' Same formula as the intermediate penalty, but with PenaliFinali and
                            ' the days up to the certificate date.
                            ImportoPenaleFinale = ((RS.Fields("Eseguito").Value * RS.Fields("PenaliFinali").Value) / 100) * giorniRitardo
                            TotOrdine(20) += ImportoPenaleFinale
                        End If
                    End If
                    ' Each listed document takes 15 units (0.15 inch). Unlisted records add no
                    ' height.
                    CurrentY += 15
                End If

            End If

            '------------------ RISCANSIONI------------
            '---------------------------------------------
            RiferimentoNumerico = RS.Fields("Line").Value
            ' From here on a change of Line closes a group. That holds only within this page,
            ' because Iniz is set back to True at the start of each pass.
            Iniz = False


            ' Saved after the record is printed, so when the group closes, these values come from
            ' its last record.
            RigaPrecedente = RS.Fields("Line").Value
            Descrizione = RS.Fields("DescrizioneOrdine").Value
            PrzUnit = RS.Fields("Ordinato").Value
            NDoc = RS.Fields("DocNo").Value

            ' The cursor moves before the space check. A record already handled is never read
            ' again on the next page.
            RS.MoveNext()

            ' Stops when less than one inch is left above the totals row. That leaves room for a
            ' closing summary row, including one whose description wraps.
            If (CurrentY + 100) > CalcoloTop Then
                Exit While


            End If


        End While


        ' The last group's summary goes on this page only if the data has ended or the next record
        ' starts a new Line. Otherwise the group carries on over the page, and its sums carry over
        ' in TotOrdine(1) and TotOrdine(2).
        Dim stampaFine As Boolean = False
        If RS.EOF = False Then
            If RS.Fields("Line").Value <> RiferimentoNumerico Then
                stampaFine = True
            End If
        End If

        If RS.EOF = True Or stampaFine Then


            Stampa(e, 2, 0, _Font, _defaultBrush, "D", RigaPrecedente, CurrentY, False, Nothing, False)
            HTot = StampaMultilinea(e, 3, 5, GrassettoCorsivo, _defaultBrush, "S", Descrizione, CurrentY, False, Nothing, False)
            Stampa(e, 4, 0, GrassettoCorsivo, _defaultBrush, "D", Format(PrzUnit, "#,##0.00"), CurrentY, False, Nothing, False)
            TotOrdine(4) += PrzUnit
            Stampa(e, 5, 0, GrassettoCorsivo, _defaultBrush, "D", "€", CurrentY, False, Nothing, False)

            Stampa(e, 8, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(1), "#,##0.00"), CurrentY, False, Nothing, False)
            Stampa(e, 9, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(2), "#,##0.00"), CurrentY, False, Nothing, False)

            Stampa(e, 10, 0, GrassettoCorsivo, _defaultBrush, "D", Format(TotOrdine(1) + TotOrdine(2), "#,##0.00"), CurrentY, False, Nothing, False)

            CurrentY += 27


            TotOrdine(1) = 0
            TotOrdine(2) = 0
            CurrentX = 83
        End If

        '-------------------------------------------------
        '-------------------------------------------------
        '-------------ANALISI RIGHI STAMPATI---- ---------------
        '-------------------------------------------------
        '-------------------------------------------------
        CurrentX = 83
        ' Steps past N° and Descrizione to reach Importo at x 363. The 215 skips Importo, Div.,
        ' SAL N° and Data SAL to reach Precedente at 578. The 205 skips Scadenza, Raggiunto, GG
        ' Ritardo and the 25-wide column to reach ImpPenale at 1023.
        CurrentX += 40
        CurrentX += 240
        DisegnaBordo(e, _defaultPen, CurrentX, CalcoloTop, 80, 20, 0) : CurrentX += 215
        DisegnaBordo(e, _defaultPen, CurrentX, CalcoloTop, 80, 20, 0) : CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CalcoloTop, 80, 20, 0) : CurrentX += 80
        DisegnaBordo(e, _defaultPen, CurrentX, CalcoloTop, 80, 20, 0) : CurrentX += 80
        CurrentX += 205
        DisegnaBordo(e, _defaultPen, CurrentX, CalcoloTop, 100, 20, 0)


        ' Grand totals are printed only on the page where the recordset ended, since only then are
        ' they complete.
        If RS.EOF Then
            CurrentY = CalcoloTop + 3
            Stampa(e, 4, 0, LargoFont, _defaultBrush, "D", Format(TotOrdine(4), "#,##0.00"), CurrentY, False, Nothing, False)
            Stampa(e, 8, 0, LargoFont, _defaultBrush, "D", Format(TotOrdine(8), "#,##0.00"), CurrentY, False, Nothing, False)
            Stampa(e, 9, 0, LargoFont, _defaultBrush, "D", Format(TotOrdine(9), "#,##0.00"), CurrentY, False, Nothing, False)
            Stampa(e, 10, 0, LargoFont, _defaultBrush, "D", Format(TotOrdine(10), "#,##0.00"), CurrentY, False, Nothing, False)
            Stampa(e, 15, 0, LargoFont, _defaultBrush, "D", Format(TotOrdine(15), "#,##0.00"), CurrentY, False, Nothing, False)

            'Stampa la differenza tra l'imponibile e il totale
            e.Graphics.DrawString("A chiudere ordine: " & Format(TotOrdine(4) - TotOrdine(10), "#,##0.00"), LargoFont, _defaultBrush, 760, CurrentY + 20)
        End If

        ' The footer starts half an inch below the totals row, whatever the rows above used.
        CurrentY = CalcoloTop + 50
        CurrentX = leftMargin

        ' The amount appears only on the last page. Other pages print the label alone, because
        ' TotOrdine(20) is still growing.
        If Frm_Certificati.CheckBox4.Checked = "1" Then
            If RS.EOF Then


                e.Graphics.DrawString("Importo penale finale: " & Format(TotOrdine(20), "#,##0.00"), _Font, _defaultBrush, CurrentX, CurrentY)
            Else
                e.Graphics.DrawString("Importo penale finale: ", _Font, _defaultBrush, CurrentX, CurrentY)
            End If
        Else
            e.Graphics.DrawString("Importo penale finale", _Font, _defaultBrush, CurrentX, CurrentY)

        End If


        CurrentX += 400

        If Frm_Certificati.CheckBox1.Checked = True Then
            e.Graphics.DrawString("(*) Con riserva di applicazione delle penali contrattuali", GrassettoCorsivo, _defaultBrush, CurrentX, CurrentY)

        End If

        CurrentY += 15
        CurrentX = leftMargin

        ' Signature lines: one at the left, then a pair 40 lower at the left and 800 to its right,
        ' with the names printed just below that pair.
        DrawLine(e.Graphics, _defaultPen, CurrentX, CurrentY, CurrentX + 200, CurrentY)

        CurrentY += 40

        DrawLine(e.Graphics, _defaultPen, CurrentX, CurrentY, CurrentX + 200, CurrentY)
        CurrentX += 800
        DrawLine(e.Graphics, _defaultPen, CurrentX, CurrentY, CurrentX + 200, CurrentY)
        CurrentY += 4
        CurrentX = leftMargin
        e.Graphics.DrawString(SS, GrassettoCorsivo, _defaultBrush, CurrentX + 25, CurrentY)
        CurrentX += 800
        e.Graphics.DrawString("L'impresa", GrassettoCorsivo, _defaultBrush, CurrentX + 75, CurrentY)

        ' Frees the pens, brushes and fonts created during this pass; each pass creates new ones.
        defaultPen.Dispose()
        evidenziaPen.Dispose()
        giallobrush.Dispose()
        brusha.Dispose()
        brushaGrigio.Dispose()
        LargoFont.Dispose()
        FontAzienda.Dispose()
        GrassettoCorsivo.Dispose()


        ' The label counts pages laid out so far, so on each pass it shows the number reached up
        ' to this page.
        UltimaPagina = _currentPage
        Me.Label1.Text = "Pagina 1 di " & UltimaPagina
        PaginaCorrente = 1
        If _PDoc.PrinterSettings.ToPage = Nothing Then
            UltimaPagina = _currentPage
            Me.Label1.Text = "Pagina 1 di " & UltimaPagina
        End If
        ' Once the data has run out, printing stops whatever ToPage says.
        If RS.EOF = True Then
            GoTo Usciamo
        End If

        If _currentPage < _PDoc.PrinterSettings.FromPage Then
            e.Graphics.Clear(Color.White)
            e.Graphics.TranslateTransform(RB.Left, RB.Top)
            GoTo NuovaPagina
        End If

        ' Reaching ToPage ends the job and closes RS, even if records remain.
        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()

        Else
            e.HasMorePages = True
        End If

        ' Keeps the normal path from falling into Usciamo.
        Exit Sub

Usciamo:
        ' Closing RS ends this report; another print run needs RS opened and positioned again.
        e.HasMorePages = False
        RS.Close()
        '-----fine



    End Sub

    ''' <summary>
    ''' Compares two SAL numbers: as numbers when both are numbers, so 9 comes before 10, otherwise
    ''' as text, so SAL2 comes before SAL3.
    ''' </summary>
    Private Shared Function ConfrontaSAL(ByVal NumeroA As String, ByVal NumeroB As String) As Integer
        ' VB's And evaluates both IsNumeric calls. Only the sign of the result matters to callers,
        ' who test < 0 and <= 0. Numeric: "9" against "10" gives a negative. Otherwise
        ' CompareOrdinal compares character codes, so "SAL10" comes before "SAL9" and any mixed
        ' pair is compared as text.
        If IsNumeric(NumeroA) And IsNumeric(NumeroB) Then Return Val(NumeroA).CompareTo(Val(NumeroB))
        Return String.CompareOrdinal(NumeroA, NumeroB)
    End Function
End Class
