' Draws one page of a SAL listing, then sends the document to a PDF printer and fills the printer
' and preview controls. ListaSAL reads the shared recordset RS from its current row and draws a
' logo, a title, column headers and the data rows grouped by cost center, each group closed by a
' subtotal line. When a job changes or RS runs out, it draws a closing block whose amounts use the
' percentage typed in Frm_Operativo.TextBox1. Form fields (OldCommessa, OldCostCenter,
' OldCostCenterDescr, Iniz, TotOrdine, TotFornitore) outlive each call, so every PrintPage call
' carries on from where the previous page stopped. ScriviPDF and Button11_Click print _PDoc into a
' numbered temporary PDF, and Button11_Click first runs QuerySet and then offers to save a copy.
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one page per call and counts it in _currentPage. RS must be open and positioned on
    ''' the first row not yet printed.
    ''' </summary>
    Private Sub ListaSAL(e As PrintPageEventArgs)
        _currentPage += 1
        Dim _headerText As String = "Intestazione"
        Dim marginLeft As Single = 0
        Dim marginRight As Single = 0
        Dim marginTop As Single = 0
        Dim marginBottom As Single = 0
        Dim pageHeight As Single = 0

        ' GetHdc locks the Graphics object until ReleaseHdc, so the release sits in Finally.
        ' MarginInfo is built from the device context before any drawing happens.
        Dim hdc As IntPtr = e.Graphics.GetHdc()
        Dim i As MarginInfo
        Dim fullPage As Boolean = False
        Try
            i = New MarginInfo(hdc.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try

        ' PageUnit and PageScale set drawing units to hundredths of an inch, the same units as
        ' MarginBounds. The translation shifts the origin by the MarginInfo Left and Top values.
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 1 / 100
        e.Graphics.TranslateTransform(-i.Left, -i.Top)

        Dim _headerBrush As Brush = Brushes.LightGray
        Dim _dottedPen As Pen = New Pen(Brushes.Black, 1)
        _dottedPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim _boldFontBrush As Brush = Brushes.Black

        ' Determine the boundaries of various elements of the page
        marginLeft = e.MarginBounds.Left
        marginRight = e.MarginBounds.Right
        marginTop = e.MarginBounds.Top - i.Top
        marginBottom = e.MarginBounds.Bottom

        pageHeight = marginBottom - marginTop
        pageWidth = marginRight - marginLeft

        ' Get the height of the font being used for the body text and the header
        Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)

        ' Create rectangles where the header and body will be printed
        Dim headerRectangle As New RectangleF(marginLeft, marginTop, pageWidth, headerHeight)
        Dim bodyRectangle As New RectangleF(marginLeft, headerRectangle.Bottom, pageWidth, pageHeight - headerRectangle.Height - bodyHeight)
        Dim footerRectangle As New RectangleF(marginLeft, bodyRectangle.Bottom, pageWidth, bodyHeight * 2)

        ' Store the height of the body text
        Dim lineHeight As Single = bodyHeight

        ' Determine how many lines of text can be displayed on the page
        Dim linesPerPage As Integer = Convert.ToInt32(bodyRectangle.Height / lineHeight) - 1

        Dim Perce As Double
        ' When the text contains a comma, CDbl parses it with the current culture, so "12,5" under
        ' a comma-decimal culture gives 0.125. Otherwise Val reads leading digits with a dot as
        ' the decimal mark: "10" gives 0.10, and empty or non-numeric text gives 0.
        If Frm_Operativo.TextBox1.Text.Contains(",") Then
            Perce = CDbl(Frm_Operativo.TextBox1.Text) / 100
        Else
            Perce = Val(Frm_Operativo.TextBox1.Text) / 100
        End If
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        ' The logo image depends on NDataBase. Either image goes in the same 150 by 80 box at (50,
        ' 30).
        If NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If

        _Font.Dispose()
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)

        TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
        ' Right-aligns the ComboBox1 text so it ends at x = 800. For example, a text 120 wide
        ' starts at 680.
        CurrentX_D = (800 - TextMeasurement.Width)
        e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, Brushes.DarkBlue, CurrentX_D, 50)

        _Font.Dispose()
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 300
        TextMeasurement = e.Graphics.MeasureString("LISTA SAL   -   " & Frm_Operativo.ComboBox4.Text & " " & Frm_Operativo.ComboBox3.Text, _Font)
        e.Graphics.DrawString("LISTA SAL   -   " & Frm_Operativo.ComboBox4.Text & " " & Frm_Operativo.ComboBox3.Text, _Font, Brushes.Red, CurrentX, 100)

        Y2 = CurrentY + TextMeasurement.Height + 1
        ' Draws the title frame 5 units left of and 2 units above the text. The frame is 15 units
        ' wider than the measured title.
        DisegnaBordo(e, _defaultPen, 295, 98, CInt(TextMeasurement.Width + 15), 25, 0)

        _Font.Dispose()
        _Font = New Font("Arial", 10, GraphicsUnit.World)
        ' This footer with the current date and time is drawn at y = 1100 on every page.
        e.Graphics.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 1100)
        _Font.Dispose()
        _Font = New Font("Arial", 8, GraphicsUnit.World)

        CurrentY = 120
        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

        ' Impostiamo le ampiezze delle colonne
        LCol(1) = 10
        LCol(2) = 50
        LCol(3) = 270
        LCol(4) = 60
        LCol(5) = 150
        LCol(6) = 50
        LCol(7) = 80
        LCol(8) = 80
        _Font.Dispose()
        _Font = New Font("Arial", 11, GraphicsUnit.World)
        ' TextMeasurement still holds the size of the 18-unit title, so the vertical steps through
        ' the header section are based on that height.
        CurrentY += TextMeasurement.Height + 10

        CurrentX = 50
        Y1 = CurrentY - 10

        StampaIntestazione(e, 50, 530, _Font, Brushes.DarkBlue, "C", "SAL SU CONTRATTI NORDEST COSTRUZIONI S.R.L.", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 590, 220, _Font, Brushes.DarkBlue, "C", "SAL", CurrentY, True, Nothing, False)

        CurrentY += TextMeasurement.Height + 7
        StampaIntestazione(e, 50, 330, _Font, Brushes.DarkBlue, "C", "Fornitore", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 380, 60, _Font, Brushes.DarkBlue, "C", "Nr Ordine", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 440, 140, _Font, Brushes.DarkBlue, "C", "Oggetto", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 590, 60, _Font, Brushes.DarkBlue, "C", "Nr", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 650, 80, _Font, Brushes.DarkBlue, "C", "Data", CurrentY, True, Nothing, False)
        StampaIntestazione(e, 730, 80, _Font, Brushes.DarkBlue, "C", "Importo", CurrentY, True, Nothing, False)
        CurrentY += TextMeasurement.Height + 25
        StampaIntestazione(e, 50, 250, _Font, Brushes.DarkBlue, "S", "COSTI VARIABILI", CurrentY, True, Nothing, True)

        CurrentY += TextMeasurement.Height + 10
        _Font.Dispose()
        _Font = New Font("Arial", 11, GraphicsUnit.World)

        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += TextMeasurement.Height + 10
        Dim OSorp As Double
        OSorp = 0
        ' Rows are drawn until CurrentY comes within 200 units of the MarginInfo page height, or
        ' until RS has no more rows.
        Do While CurrentY < i.PageH - 200 And Not RS.EOF

            ' A change of job, on any row but the first, ends the page: the row is not consumed and
            ' starts the next page, and the summary block below closes the current job. Iniz stops
            ' this check, and the subtotal below, from firing before any row of a job is printed.
            If OldCommessa <> RS.Fields("Job").Value And Not Iniz Then
                fullPage = True
                Iniz = True
                Exit Do
            End If
            ' A new cost-center heading is drawn when the cost center changes, or on the first row
            ' of a job (Iniz true).
            If RS.Fields("CostCenter").Value <> OldCostCenter Or Iniz Then
                ' The subtotal is skipped on a job's first row because no group of that job is
                ' open yet.
                If Not Iniz Then
                    _Font.Dispose()
                    _Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.World)
                    ' Riga totale sul CDC appena finito
                    Stampa(e, 5, 0, _Font, _defaultBrush, "S", "TOTALE " & OldCostCenterDescr, CurrentY, False, Nothing, False)
                    ' This format puts negative amounts in parentheses. For example, -1234.5
                    ' prints as (1,234.50), with the separators of the current culture.
                    Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(TotOrdine(1), "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
                    TotOrdine(1) = 0
                    CurrentY += 25
                    ' A subtotal near the bottom ends the page. The current row has not been read
                    ' yet, so it stays in RS for the next call.
                    If CurrentY > i.PageH - 30 Then Exit Do
                End If
                _Font.Dispose()
                _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
                ' Nuovo Blocco CostCenter
                Stampa(e, 2, 0, _Font, _defaultBrush, "D", CStr(RS.Fields("CostCenter").Value), CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, _Font, _defaultBrush, "S", " " & RS.Fields("Description").Value, CurrentY, False, Nothing, False)
                CurrentY += 18
            End If

            ' These values from the row just started are compared against the next row to detect
            ' cost-center and job changes.
            OldCostCenter = RS.Fields("CostCenter").Value
            OldCostCenterDescr = RS.Fields("Description").Value
            OldCommessa = RS.Fields("Job").Value

            ' Clearing Iniz after the first drawn row turns on job-change detection and subtotals
            ' for the rows that follow.
            Iniz = False

            _Font.Dispose()
            _Font = New Font("Arial", 11, GraphicsUnit.World)
            Stampa(e, 2, 0, _Font, _defaultBrush, "C", CStr(RS.Fields("Supplier").Value), CurrentY, True, Nothing, False)
            Stampa(e, 3, 0, _Font, _defaultBrush, "S", " " & Replace(RS.Fields("CompanyName").Value, vbLf, "-"), CurrentY, False, Nothing, False)
            Stampa(e, 4, 0, _Font, _defaultBrush, "C", CStr(RS.Fields("InternalOrdNo").Value), CurrentY, True, Nothing, False)
            Stampa(e, 5, 0, _Font, _defaultBrush, "S", " " & RS.Fields("OurReference").Value, CurrentY, False, Nothing, False)
            Stampa(e, 6, 0, _Font, _defaultBrush, "C", CStr(RS.Fields("DocNo").Value), CurrentY, True, Nothing, False)
            Stampa(e, 7, 10, _Font, _defaultBrush, "C", Format(RS.Fields("DocumentDate").Value, "dd-MMM-yyyy"), CurrentY, False, Nothing, False)
            Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(RS.Fields("Importo").Value, "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
            ' TotOrdine(1) is the running cost-center total and is reset at each subtotal.
            ' TotFornitore(1) sums the whole job and is reset only after the closing block.
            TotOrdine(1) += RS.Fields("Importo").Value
            TotFornitore(1) += RS.Fields("Importo").Value
            ' The cursor advances only after the row is drawn, so a page break found by the checks
            ' above never skips a row.
            RS.MoveNext()
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            CurrentY += TextMeasurement.Height + 8
        Loop
        Y2 += 25
        ' The closing block runs only when the data is finished or a job change ended the page. If
        ' the loop stopped only for lack of space, both totals carry over to the next page.
        If RS.EOF Or fullPage Then
            _Font.Dispose()
            _Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.World)
            ' Riga totale sul C.Costo
            Stampa(e, 5, 0, _Font, _defaultBrush, "S", "TOTALE " & OldCostCenterDescr, CurrentY, False, Nothing, False)
            Stampa(e, 8, 10, _Font, _defaultBrush, "D", Format(TotOrdine(1), "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)
            TotOrdine(1) = 0
            CurrentY += 25
            Y1 = CurrentY
            ' Short rule under the amount column, separating the last subtotal from the job total
            ' printed below it.
            e.Graphics.DrawLine(Pens.Black, 710, Y1, 805, Y1)

            _Font.Dispose()
            _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)

            CurrentY += 10

            CurrentX = 50
            Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(TotFornitore(1), "#,##0.00;(#,##0.00)"), CurrentY, True, Nothing, False)

            CurrentY += 10
            Y1 = CurrentY + 10
            e.Graphics.DrawLine(Pens.LightGray, 45, Y1, 820, Y1)
            CurrentY += 20
            StampaIntestazione(e, 250, 420, _Font, Brushes.DarkBlue, "C", "RICHIESTA AUTORIZZAZIONE FATTURAZIONE ATTIVA", CurrentY, True, Nothing, True)
            CurrentY += 25

            StampaIntestazione(e, 50, 330, _Font, Brushes.DarkBlue, "C", "Quota ribaltamento SAL", CurrentY, True, Nothing, False)
            StampaIntestazione(e, 650, 70, _Font, Brushes.DarkBlue, "D", "€", CurrentY, False, Nothing, False)
            ' The recharge share is the whole job total, TotFornitore(1), taken unchanged.
            StampaIntestazione(e, 720, 80, _Font, _defaultBrush, "D", Format(TotFornitore(1), "#,##0.00;(#,##0.00)"), CurrentY, True, Nothing, False)
            CurrentY += 25

            StampaIntestazione(e, 50, 330, _Font, Brushes.DarkBlue, "C", "Quota competenza x Gestione Commessa", CurrentY, True, Nothing, False)
            StampaIntestazione(e, 390, 100, _Font, _defaultBrush, "S", Frm_Operativo.TextBox1.Text & "%     di ", CurrentY, False, Nothing, False)
            StampaIntestazione(e, 490, 80, _Font, _defaultBrush, "S", Format(TotFornitore(1), "#,##0.00;(#,##0.00)"), CurrentY, False, Nothing, False)

            StampaIntestazione(e, 650, 70, _Font, Brushes.DarkBlue, "D", "€", CurrentY, False, Nothing, False)
            ' The management share is the job total times Perce. For example, 10,000 with TextBox1
            ' set to "5" gives 10,000 × 0.05 = 500.00.
            StampaIntestazione(e, 720, 80, _Font, _defaultBrush, "D", Format(TotFornitore(1) * Perce, "#,##0.00;(#,##0.00)"), CurrentY, True, Nothing, False)
            CurrentY += 15
            Y1 = CurrentY + 10
            e.Graphics.DrawLine(Pens.Black, 45, Y1, 820, Y1)

            CurrentY += 30
            StampaIntestazione(e, 50, 325, _Font, Brushes.DarkBlue, "S", "TOTALE FATTURA DA EMETTERE - COMPETENZA:", CurrentY, True, Nothing, False)
            StampaIntestazione(e, 380, 120, _Font, Brushes.Red, "S", " " & Frm_Operativo.ComboBox4.Text & " " & Frm_Operativo.ComboBox3.Text, CurrentY, True, Nothing, False)
            StampaIntestazione(e, 650, 70, _Font, Brushes.DarkBlue, "D", "€", CurrentY, False, Nothing, False)
            ' The invoice total is the job total plus the management share. With the example
            ' above, 10,000 × 1.05 = 10,500.00.
            StampaIntestazione(e, 720, 80, _Font, _defaultBrush, "D", Format(TotFornitore(1) * (1 + Perce), "#,##0.00;(#,##0.00)"), CurrentY, True, Nothing, False)

            _Font.Dispose()
            _Font = New Font("Arial", 9, GraphicsUnit.World)
            e.Graphics.DrawString("Data _________________________________", _Font, Brushes.DarkBlue, 50, CurrentY + 60)
            e.Graphics.DrawString("Firma CC _____________________________________________________", _Font, Brushes.DarkBlue, 500, CurrentY + 60)
            ' Resetting here lets the next job's closing block start from zero.
            TotFornitore(1) = 0
        End If
        Y2 = CurrentY + 15
        _dottedPen.Dispose()
        ' UltimaPagina grows with each page drawn, so the label shows the page count reached so
        ' far.
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & CStr(UltimaPagina)

        ' Further pages are needed as long as the recordset still has rows
        If Not RS.EOF Then
            e.HasMorePages = True

        Else
            e.HasMorePages = False
            ' RS is closed once all rows are printed, so printing again needs RS opened anew.
            RS.Close()
            PaginaCorrente = 1
        End If
    End Sub

    ''' <summary>
    ''' Lists every installed printer except those whose name contains StampanteDW. InStr returns 0
    ''' when the substring is absent.
    ''' </summary>
    Private Sub PopulateInstalledPrintersCombo()
        ' Add list of installed printers found to the combo box.
        ' The NomeStampante string will be used to provide the display string.
        Dim i As Integer
        Dim NomeStampante As String

        Dim UltimaStampante As Integer = PrinterSettings.InstalledPrinters.Count - 1
        For i = 0 To UltimaStampante
            NomeStampante = PrinterSettings.InstalledPrinters.Item(i)
            If InStr(NomeStampante, StampanteDW) = 0 Then

                Combo2.Items.Add(NomeStampante)
                ' Set the combobox text to the default printer configured for the OS

                If _PDoc.PrinterSettings.IsDefaultPrinter Then
                    Combo2.Text = _PDoc.PrinterSettings.PrinterName
                End If

            End If
        Next i
    End Sub


    ''' <summary>
    ''' Prints _PDoc to a temporary PDF file and stores the path of the file written in UltimoPDF.
    ''' </summary>
    Private Sub ScriviPDF()
        'Roba generica in pdf

        Dim sName As String
        Dim DialogPrint As New PrintDialog

        Dim Pdf As Integer = 0

        'cancello tutti i pdf .OK era temp.pdf
        Try
            ' Deletes earlier temporary PDFs matching the pattern. Errors, such as no matching
            ' file, are ignored.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception
        End Try

        Try
AltroNome:
            ' The counter is padded to three digits: Pdf = 0 gives Temp_000.pdf, and Pdf = 1 gives
            ' Temp_001.pdf.
            sName = "C:\windows\temp\" & "Temp_" & Format(Pdf, "000") & ".pdf" '  "Temp_000.pdf"
            _PDoc.PrinterSettings.PrintFileName = sName
            _PDoc.PrinterSettings.PrintToFile = True
            _PDoc.PrinterSettings.PrinterName = "Microsoft Print to PDF"

            ' StandardPrintController prints without the progress dialog that the default
            ' controller shows.
            _PDoc.PrintController = New Printing.StandardPrintController
            _PDoc.Print()
            ' UltimoPDF is set only after Print returns without an exception, so it names the file
            ' actually written.
            UltimoPDF = sName
        Catch ex As Exception
            ' If Print fails while the file exists, for example because it is locked, it retries
            ' with the next number; otherwise it reports the error and stops.
            If Not File.Exists(sName) Then
                MsgBox(ex.Message)
                Exit Sub
            End If
            Pdf += 1
            GoTo AltroNome
        End Try
    End Sub

    ''' <summary>
    ''' Resets NPagina and calls QuerySet before printing, then writes the same numbered temporary
    ''' PDF as ScriviPDF.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If TipoStampa = 1 Then
            Dim A3 As New PaperSize("A3", 1169, 1654)
        End If
        NPagina = 0
        QuerySet()

        Dim sName As String
        Dim DialogPrint As New PrintDialog

        Dim Pdf As Integer = 0

        'cancello tutti i pdf .OK era temp.pdf
        Try
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception
        End Try

        Try
AltroNome:
            sName = "C:\windows\temp\" & "Temp_" & Format(Pdf, "000") & ".pdf" '  "Temp_000.pdf"
            _PDoc.PrinterSettings.PrintFileName = sName
            _PDoc.PrinterSettings.PrintToFile = True
            _PDoc.PrinterSettings.PrinterName = "Microsoft Print to PDF"

            _PDoc.PrintController = New Printing.StandardPrintController
            _PDoc.Print()
            UltimoPDF = sName
        Catch ex As Exception
            ' If Print fails while the file exists, the next number is tried. Otherwise the error
            ' is shown and the handler stops before the save dialog.
            If Not File.Exists(sName) Then
                MsgBox(ex.Message)
                Exit Sub
            End If
            Pdf += 1
            GoTo AltroNome
        End Try

        ' Permetto il salvataggio anche senza pressare il tasto Save Pdf
        Dim salva As Object = New SaveFileDialog

        salva.Filter = "File PDF(*.pdf)|*.pdf;"
        salva.FileName = ""

        ' Any file already at the chosen path is deleted first, because File.Copy without
        ' overwrite throws when the target exists.
        If salva.ShowDialog = DialogResult.OK Then
            Try
                Kill(salva.FileName)
            Catch ex As Exception
            End Try
            Try
                ' Copies the temporary file recorded in UltimoPDF to the path the user chose.
                File.Copy(UltimoPDF, salva.FileName)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A right click moves Combo1 to the next item and any other button moves it back. The bounds
    ''' checks keep the index within the list.
    ''' </summary>
    Private Sub PrintPreviewControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles PrintPreviewControl1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Combo1.SelectedIndex < Combo1.Items.Count - 1 Then
                Combo1.SelectedIndex += 1
            End If
        Else
            If Combo1.SelectedIndex > 0 Then
                Combo1.SelectedIndex -= 1
            End If
        End If
    End Sub
End Class
