' Prints the pages of a purchase-order authorization request from the shared ADO recordset RS, one
' call per PrintPage event. Each pass advances _currentPage and draws the company header. It then
' draws a QR code built from the company code, order number and account. When PrimaRigaOrdine is
' True it adds a budget summary queried for the row's job, account and year. Detail rows follow
' until the account changes, RS ends or the page fills. Static locals and class fields
' (PrimaRigaOrdine, OldConto, TotOrdine, DaAutorizzare, FuoriBudget) carry the running state from
' one page to the next, so RS must already be positioned on the first row. SqlTesto escapes every
' text value placed inside the SQL strings.
Imports ADODB
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports QRCoder.QRCode
Imports QRCoder

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call leaves RS on the first row not yet printed, and sets e.HasMorePages, so the next
    ''' PrintPage event continues from there.
    ''' </summary>
    Private Sub StampaApprovazioneOrdineAcquisto(e As PrintPageEventArgs)
        ' Static, so the shortfall survives across pages of the same account; it is reset only
        ' when a new summary block is printed, and the totals footer reads it to decide on the
        ' warning.
        Static FuoriBudget As Double
        ' Reused by both pending-amount queries below; it holds whichever sum was read last and is
        ' what each "Da autorizz." cell prints.
        Dim DaAutorizzareEscluso As Double
        Dim LA_Money As Boolean = False

        Dim StringaSql As String
        Dim Fatturato As Double
        Dim Autorizzato As Double
        Dim TotDaAutorizzare As Double

        ' LA_Money decides whether the "BUDGET / Iniziale" column is shown and whether the
        ' out-of-budget warning includes the amount.
        If ModVariabili.Abil_GH_Budget Or ModVariabili.TipoUtente = 0 Or ModVariabili.TipoUtente = 3 Then
            LA_Money = True
        End If

        ' The loop draws a page; pages before FromPage are wiped and redrawn on the same Graphics,
        ' so skipped pages consume rows without producing output.
        Do
            _currentPage += 1

            Dim margins As MarginInfo
            Dim LeftMargin As Single
            Dim RightMargin As Single
            Dim ScaledTopMargin As Single
            Dim ScaledBottomMargin As Single
            Dim ScaledPageHeight As Single
            Dim prevHDC As IntPtr

            LeftMargin = 0.0
            RightMargin = 0.0
            ScaledTopMargin = 0.0
            ScaledBottomMargin = 0.0
            ScaledPageHeight = 0.0

            ' MarginInfo needs the raw device context; the Finally releases it even if the
            ' constructor throws, because GDI+ drawing on this Graphics fails while the HDC is
            ' held.
            prevHDC = e.Graphics.GetHdc
            Try
                margins = New MarginInfo(prevHDC.ToInt32)
            Finally
                e.Graphics.ReleaseHdc(prevHDC)
            End Try
            ' Hundredths of an inch match the units of e.MarginBounds, so the hard-coded
            ' coordinates below (760 wide, 1120 down) are in 1/100 inch.
            e.Graphics.PageUnit = GraphicsUnit.Inch
            e.Graphics.PageScale = 0.01F

            ' Shifts the origin by the printer's physical margins. The skip branch near the end
            ' undoes this before the loop applies it again, keeping the offset from piling up.
            e.Graphics.TranslateTransform(-margins.Left, -margins.Top)

            'Imposta colori penne e pennelli standard
            Dim GrayBrush As Brush = Brushes.LightGray
            Dim pen As New Pen(Brushes.Black, 1.0F)
            pen.DashStyle = DashStyle.Dot
            Dim Barcode3of9Brush As Brush = Brushes.Black

            Dim rs_Aziende As New Recordset
            Static MyHeaderString As String = String.Empty
            Static DaAutorizzare As Double = 0

            'setta i margini
            '-----------------------------------------------------------------------------------
            'Area eseguibile
            '-----------------------------------------------------------------------------------
            LeftMargin = e.MarginBounds.Left   'Calcola margine sinistro del foglio
            RightMargin = e.MarginBounds.Right   'Calcola margine destro del foglio
            ' The top is taken relative to the physical margin, because the origin was already
            ' moved by margins.Top.
            ScaledTopMargin = e.MarginBounds.Top - margins.Top   ' Calcola margine superiore
            ScaledBottomMargin = e.MarginBounds.Bottom
            ScaledPageHeight = ScaledBottomMargin - ScaledTopMargin
            pageWidth = RightMargin - LeftMargin

            Dim wHeadPrintAreaPixelHei As Single
            wHeadPrintAreaPixelHei = _headerFont.GetHeight(e.Graphics)
            Dim wFootPrintAreaPixelHei As Single
            wFootPrintAreaPixelHei = _bodyFont.GetHeight(e.Graphics)
            '-----------------------------------------------------------------------------------

            Dim wHeadPrintAreaBounds As New RectangleF(LeftMargin, ScaledTopMargin, pageWidth, wHeadPrintAreaPixelHei)
            Dim wBodyPrintAreaBounds As New RectangleF(LeftMargin, wHeadPrintAreaBounds.Bottom, pageWidth, ScaledPageHeight - wHeadPrintAreaBounds.Height - wFootPrintAreaPixelHei)
            Dim wFootPrintAreaBounds As New RectangleF(LeftMargin, wBodyPrintAreaBounds.Bottom, pageWidth, wFootPrintAreaPixelHei * 2)

            Dim AutorizziAZC1 As Boolean = False

            Dim PercSconto As Double
            ' A value with a comma goes through CDbl, which follows the current culture; otherwise
            ' Val is used, which reads only a dot as decimal. Either way the percentage becomes a
            ' fraction, e.g. "12,5" gives 0.125.
            If Frm_Operativo.TextBox1.Text.Contains(",") Then PercSconto = CDbl(Frm_Operativo.TextBox1.Text) / 100 Else PercSconto = Val(Frm_Operativo.TextBox1.Text) / 100

            e.Graphics.FillRectangle(LightGrayBrush, 50, 40, 760, 2)

            '----- AZIENDA CHE EMETTE IL DOCUMENTO  -----------------------------------------------------------------------------------------------------------------------------------------------------------
            _Font = New Font("Arial", 14, GraphicsUnit.World)
            Dim d As New Font("Arial", 100, GraphicsUnit.World)

            ' The issuing company's name is looked up by the current database name and printed
            ' centred at the top.
            rs_Aziende.Open("select RagSociale From AA_Aziende where DatabaseName = '" & SqlTesto(NDataBase) & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            StampaIntestazione(e, 50, 250, _Font, _defaultBrushRed, "C", rs_Aziende.Fields(0).Value, 55, True, Nothing, True)
            rs_Aziende.Close()

            '-----numero autorizzazione da stampare nel QRCode
            Dim NumeroAutorizzazione As String = RS.Fields("InternalOrdNo").Value
            ' The first two characters of the selected company entry form the company code, so the
            ' combo text needs at least two characters or Substring throws.
            Dim AZC As String = Frm_AutorizzaOrdini.ComboBox1.Text.ToString.Substring(0, 2)

            ' Payload is code-ORD-order-account; e.g. code "CD", order 1234, account 5001 give
            ' "CD-ORD-1234-5001". For code "AB" with that LineType value it becomes "-AUT-", and
            ' AutorizziAZC1 then suppresses the out-of-budget markers.
            Dim QRCode As String = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2) & "-ORD-" & NumeroAutorizzazione & "-" & RS.Fields("Conto").Value
            If AZC = "AB" And RS.Fields("LineType").Value = 3538946 Then
                QRCode = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2) & "-AUT-" & NumeroAutorizzazione & "-" & RS.Fields("Conto").Value
                AutorizziAZC1 = True
            End If

            '----- CREA IL QRCODE PER L'AUTORIZZAZIONE  ---------------------------------------------------------------
            Dim QRCodeGen As QRCoder.QRCodeGenerator = New QRCoder.QRCodeGenerator()
            ' ECC level Q lets the code still be read with part of it damaged.
            Dim QRCodeData = QRCodeGen.CreateQrCode(QRCode, QRCoder.QRCodeGenerator.ECCLevel.Q)
            Dim QRCodeGraphic As QRCoder.QRCode = New QRCoder.QRCode(QRCodeData)

            Dim OldQRImage As Image = PicQRCode.Image
            ' GetGraphic(6) renders 6 pixels per module. The previous bitmap is disposed only
            ' after the swap, so the PictureBox never points at a disposed image.
            PicQRCode.Image = QRCodeGraphic.GetGraphic(6)
            If OldQRImage IsNot Nothing Then OldQRImage.Dispose()

            ' The QR code appears on the first page only, except for company "AB", where it is
            ' repeated on every page.
            If _currentPage = 1 Or AZC = "AB" Then
                e.Graphics.DrawImage(PicQRCode.Image, 50, 80, 70, 70)
            End If

            ' For a reprint, a large light-grey "RISTAMPA" is drawn rotated 45 degrees;
            ' Save/Restore returns the transform so later drawing is not rotated.
            If Frm_AutorizzaOrdini.CheckGiaStampati.Checked Then
                Dim gstate = e.Graphics.Save()
                e.Graphics.RotateTransform(45)
                e.Graphics.DrawString("RISTAMPA", d, Brushes.LightGray, 500, 70)
                e.Graphics.Restore(gstate)
            End If

            _Font = New Font("Arial", 18, FontStyle.Bold + FontStyle.Italic, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString("RICHIESTA DI AUTORIZZAZIONE", _Font)
            ' Right-aligns the title box. With a measured width of 300, CurrentX is 480 and the
            ' framed box spans 460 to 800. The two black bars offset 10 units right and down act
            ' as a drop shadow.
            CurrentX = 830 - TextMeasurement.Width - 50
            Dim Width As Integer = TextMeasurement.Width
            Dim posiz As Integer = CurrentX - 20
            e.Graphics.DrawRectangle(Pens.Gray, posiz, 55, Width + 40, 80)
            e.Graphics.FillRectangle(Brushes.Black, posiz + 10, 137, Width + 35, 4)
            e.Graphics.FillRectangle(Brushes.Black, posiz + Width + 42, 61, 4, 80)

            e.Graphics.DrawString("RICHIESTA DI AUTORIZZAZIONE", _Font, Brushes.DarkBlue, CurrentX, 60)

            posiz = CurrentX
            e.Graphics.DrawLine(Pens.LightGray, posiz - 3, 80, posiz + Width + 6, 80)
            e.Graphics.DrawLine(Pens.LightGray, posiz - 3, 81, posiz + Width + 6, 81)

            _Font = New Font("Arial", 14, FontStyle.Bold + FontStyle.Italic, GraphicsUnit.World)
            CurrentY = 60 + TextMeasurement.Height + 10
            ' The title width is split into four cells: "N°" (1/6), the order number (1/3), "DEL"
            ' (1/6) and the date (1/3), starting at 0, 1/6, 1/2 and 4/6 of the width.
            StampaIntestazione(e, CurrentX, Width / 6, _Font, Brushes.DarkBlue, "S", "  N°", CurrentY, False, Nothing, False)
            StampaIntestazione(e, CurrentX + Width / 6, Width / 3, _Font, Brushes.DarkBlue, "C", RS.Fields("InternalOrdNo").Value, CurrentY, True, Nothing, False)
            StampaIntestazione(e, CurrentX + Width / 2, Width / 6, _Font, Brushes.DarkBlue, "C", "DEL", CurrentY, False, Nothing, False)
            StampaIntestazione(e, CurrentX + Width / 6 * 4, Width / 3, _Font, Brushes.DarkBlue, "C", Format(RS.Fields("OrderDate").Value, "dd-MMM-yy"), CurrentY, True, Nothing, False)

            'stampo linea grigia
            CurrentY = CurrentY + TextMeasurement.Height + 38
            Dim posizY As Integer = CurrentY
            e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)
            ' The summary block prints only on the first page of an account. FuoriBudget and the
            ' notes text are reset here, so values from a previous account are not carried over.
            If PrimaRigaOrdine = True Then
                FuoriBudget = 0
                MyHeaderString = String.Empty

                If IsDBNull(RS.Fields("Notes").Value) = False Then
                    MyHeaderString = RS.Fields("Notes").Value
                End If
                e.Graphics.DrawRectangle(Pens.Black, 50, posizY + 8, 760, 40)
                _Font = New Font("Arial", 12, GraphicsUnit.World)
                e.Graphics.DrawString("Commessa:  ", _Font, Brushes.Black, 60, posizY + 20)
                _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
                StampaIntestazione(e, 130, 200, _Font, Brushes.Black, "S", RS.Fields("Job").Value & " - " & RS.Fields("JobDescription").Value, posizY + 20, False, Nothing, False)

                _Font = New Font("Arial", 12, GraphicsUnit.World)
                e.Graphics.DrawString("Conto:  ", _Font, Brushes.Black, 375, posizY + 20)
                _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
                StampaIntestazione(e, 415, 400, _Font, Brushes.Black, "S", RS.Fields("DescrConto").Value, posizY + 20, False, Nothing, False)

                e.Graphics.DrawRectangle(Pens.Gray, 50, posizY + 55 + TextMeasurement.Height + 2, 760, 45)

                CurrentY += 55 + TextMeasurement.Height + 5

                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

                ' Column settings for the summary rows; they are overwritten with the detail
                ' layout further down, so the two layouts must be set in this order.
                LCol(1) = 7
                LCol(2) = 250
                LCol(3) = 3
                LCol(4) = 55
                LCol(5) = 60
                LCol(6) = 65
                LCol(7) = 60
                LCol(8) = 124
                LCol(9) = 1
                LCol(10) = 65
                LCol(11) = 60

                posizY = CurrentY + 4

                If LA_Money Then
                    StampaIntestazione(e, 365, 60, _Font, Brushes.DarkBlue, "C", "BUDGET", posizY, True, Color.FromArgb(240, 240, 240), False)
                End If
                StampaIntestazione(e, 430, 120, _Font, Brushes.DarkBlue, "C", "AUTORIZZAZIONI", posizY, True, Color.FromArgb(240, 240, 240), False)
                StampaIntestazione(e, 555, 119, _Font, Brushes.DarkBlue, "C", "ORDINATO", posizY, True, Color.FromArgb(240, 240, 240), False)
                StampaIntestazione(e, 680, 120, _Font, Brushes.DarkBlue, "C", "FATTURATO", posizY, True, Color.FromArgb(240, 240, 240), False)
                posizY = CurrentY + 20
                If LA_Money Then
                    Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", "Iniziale", posizY, True, Nothing, False)
                End If
                Stampa(e, 6, 5, _Font, Brushes.DarkBlue, "C", "Autorizzato", posizY, True, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", "Da autorizz.", posizY, True, Nothing, False)
                Stampa(e, 8, 5, _Font, Brushes.DarkBlue, "C", "Ordinato", posizY, True, Nothing, False)
                Stampa(e, 10, 5, _Font, Brushes.DarkBlue, "C", "Fatturato", posizY, True, Nothing, False)
                Stampa(e, 11, 0, _Font, Brushes.DarkBlue, "C", "Da Fatt.", posizY, True, Nothing, False)

                Dim Budget As Double = 0
                Dim codJob As String = RS.Fields("Job").Value
                Autorizzato = 0

                ' Initial budget for company, account, job and the order-date year. The stored
                ' figure is negated; with no matching row, Budget stays 0.
                StringaSql = "Select ImportoBGTInizio from BCo_BudgetRD where Azienda = '" & SqlTesto(AZC) & "' and PdC = '" & SqlTesto(RS.Fields("Conto").Value) & "' and Commessa = '" & SqlTesto(codJob) & "' and Anno = " & Year(RS.Fields("OrderDate").Value)
                rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not rs_Aziende.EOF Then
                    Budget = -rs_Aziende.Fields("ImportoBGTInizio").Value
                End If
                rs_Aziende.Close()

                Fatturato = 0
                TotDaAutorizzare = 0
                posizY = CurrentY + 50
                Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Già autorizzati", posizY, False, Nothing, False)
                If LA_Money Then
                    Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(Budget, "#,##0"), posizY, True, Nothing, False)
                End If

                ' DaAutorizzare starts from the budget. It is reduced by authorized amounts, by
                ' other pending orders and by each printed detail row. Being Static, the remainder
                ' continues across pages of the same account.
                DaAutorizzare = Budget

                ' Authorized total: lines of this job and account already marked 'OK', with
                ' delivery in the order-date year. GROUP BY/HAVING returns no row when nothing
                ' matches, hence the EOF test.
                StringaSql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("OrderDate").Value) & " and ReferenceDocNo = 'OK' and Job = '" & SqlTesto(codJob) & "' Group By OffSet Having OffSet = '" & SqlTesto(RS.Fields("Conto").Value) & "'"
                rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                If Not rs_Aziende.EOF Then
                    Autorizzato = rs_Aziende.Fields("Importo").Value
                    DaAutorizzare -= Autorizzato
                End If
                rs_Aziende.Close()

                Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(Autorizzato, "#,##0"), posizY, True, Nothing, False)
                ' Already-authorized amounts have nothing left to authorize, so that cell is a
                ' fixed 0.
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(0, "#,##0"), posizY, True, Nothing, False)
                Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(Autorizzato, "#,##0"), posizY, True, Nothing, False)

                ' Invoiced total from cost-accounting entries: one DebitCreditSign value adds the
                ' amount and every other value subtracts it. An aggregate without GROUP BY always
                ' returns one row, so NULL is tested instead of EOF.
                StringaSql = "Select Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) as Fatturato from " & NDataBase & ".dbo.MA_CostAccEntriesDetail as A where Year(A.PostingDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) & " and Job = '" & SqlTesto(codJob) & "' and Account = '" & SqlTesto(RS.Fields("Conto").Value) & "' and CodeType = 7995393"
                rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                If IsDBNull(rs_Aziende.Fields("Fatturato").Value) = False Then
                    Fatturato = rs_Aziende.Fields("Fatturato").Value
                Else
                    Fatturato = 0
                End If
                rs_Aziende.Close()

                Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(Fatturato, "#,##0"), posizY, True, Nothing, False)
                ' Still to invoice = authorized minus invoiced, e.g. 10,000 - 4,000 prints 6,000.
                Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(Autorizzato - Fatturato, "#,##0"), posizY, True, Nothing, False)

                posizY += 17

                Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Da autorizzare (escluso questo)", posizY, False, Nothing, False)
                ' Other orders still pending on the same job and account: not 'OK' and not this
                ' PurchaseOrdId. Their sum is added to the pending total and taken off the
                ' remaining budget.
                StringaSql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) & " and ReferenceDocNo <> 'OK' and Job = '" & SqlTesto(codJob) & "' and PurchaseOrdId <> " & RS.Fields("PurchaseOrdId").Value & " Group By OffSet Having OffSet = '" & SqlTesto(RS.Fields("Conto").Value) & "'"
                rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                If Not rs_Aziende.EOF Then
                    DaAutorizzareEscluso = rs_Aziende.Fields("Importo").Value
                    TotDaAutorizzare += DaAutorizzareEscluso
                    DaAutorizzare -= DaAutorizzareEscluso
                End If
                rs_Aziende.Close()

                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(DaAutorizzareEscluso, "#,##0"), posizY, False, Nothing, False)

                ' For companies other than "AB", this order counts in full. For "AB", only its
                ' lines not yet 'OK' count, matching the per-row rule in the detail loop.
                If AZC <> "AB" Then

                    posizY += 17

                    Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Questa autorizzazione", posizY, False, Nothing, False)

                    StringaSql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) & " and Job = '" & SqlTesto(codJob) & "' and PurchaseOrdId = " & RS.Fields("PurchaseOrdId").Value & "Group By OffSet Having OffSet = '" & SqlTesto(RS.Fields("Conto").Value) & "'"
                    rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                    If Not rs_Aziende.EOF Then
                        ' DaAutorizzare is not reduced here, because this order's lines are
                        ' subtracted one by one in the detail loop.
                        DaAutorizzareEscluso = rs_Aziende.Fields("Importo").Value
                        TotDaAutorizzare += DaAutorizzareEscluso
                    End If
                    rs_Aziende.Close()

                    Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(DaAutorizzareEscluso, "#,##0"), posizY, False, Nothing, False)

                Else

                    posizY += 17

                    Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Questa autorizzazione", posizY, False, Nothing, False)

                    StringaSql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) & " and ReferenceDocNo <> 'OK' and Job = '" & SqlTesto(codJob) & "' and PurchaseOrdId = " & RS.Fields("PurchaseOrdId").Value & "Group By OffSet Having OffSet = '" & SqlTesto(RS.Fields("Conto").Value) & "'"
                    rs_Aziende.Open(StringaSql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                    If Not rs_Aziende.EOF Then
                        DaAutorizzareEscluso = rs_Aziende.Fields("Importo").Value
                        TotDaAutorizzare += DaAutorizzareEscluso
                    End If
                    rs_Aziende.Close()

                    Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(DaAutorizzareEscluso, "#,##0"), posizY, False, Nothing, False)

                End If

                posizY += 22

                Stampa(e, 2, 0, _Font, Brushes.Black, "S", "T O T A L E:", posizY, False, Nothing, False)
                If LA_Money Then
                    Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(Budget, "#,##0"), posizY, True, Nothing, False)
                End If
                Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(Autorizzato, "#,##0"), posizY, True, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(TotDaAutorizzare, "#,##0"), posizY, True, Nothing, False)
                Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(Autorizzato, "#,##0"), posizY, True, Nothing, False)

                Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(Fatturato, "#,##0"), posizY, True, Nothing, False)
                Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(Autorizzato - Fatturato, "#,##0"), posizY, True, Nothing, False)
                e.Graphics.DrawLine(Pens.LightGray, 50, posizY - 7, 810, posizY - 7)

                ' Out of budget when Budget - Autorizzato - TotDaAutorizzare is negative, unless
                ' it is an "AB" authorization. E.g. 10,000 - 7,000 - 4,500 = -1,500 draws the icon
                ' and stores -1,500, which the footer prints as 1,500.
                If Not (Budget - Autorizzato - TotDaAutorizzare >= 0 Or AutorizziAZC1) Then
                    e.Graphics.DrawImage(PictureBox12.Image, 360, 60, 75, 75)
                    FuoriBudget = Budget - Autorizzato - TotDaAutorizzare
                End If

                posizY += 20
                e.Graphics.DrawLine(Pens.LightGray, 50, posizY, 810, posizY)

                posizY += 5
                e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)

                posizY += 10

                posizY += 10

                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

                StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "FORNITORE", posizY, True, Nothing, False)
                ' Supplier code in a box, then the company name with line feeds replaced by dashes
                ' so it stays on one line.
                StampaIntestazione(e, 180, 80, _Font, Brushes.Black, "C", RS.Fields("Supplier").Value, posizY, True, Nothing, False)
                e.Graphics.DrawString(Replace(RS.Fields("CompanyName").Value, vbLf, "-"), _Font, Brushes.Black, 270, posizY)

                posizY += 20
                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
                StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "CondPagamento", posizY, True, Nothing, False)
                If IsDBNull(RS.Fields("PaymentDescription").Value) = False Then
                    e.Graphics.DrawString(RS.Fields("PaymentDescription").Value, _Font, Brushes.Black, 190, posizY)
                End If
                posizY += 25

                e.Graphics.DrawLine(Pens.LightGray, 50, posizY, 810, posizY)
                ' Left True so the first detail row skips the account-change test; the loop clears
                ' it after that row.
                PrimaRigaOrdine = True

            End If

            ' Detail-row column layout, replacing the summary one; the Stampa calls in the loop
            ' use column numbers 1 to 7.
            LCol(1) = 360
            LCol(2) = 70
            LCol(3) = 50
            LCol(4) = 50
            LCol(5) = 70
            LCol(6) = 70
            LCol(7) = 80

            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            posizY += 20
            StampaIntestazione(e, 50, 150, _Font, Brushes.DarkBlue, "C", "Dettaglio Autorizzazione", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 410, 70, _Font, Brushes.DarkBlue, "C", "D.CONS.", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 480, 50, _Font, Brushes.DarkBlue, "C", "STATO", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 530, 50, _Font, Brushes.DarkBlue, "C", "U.M.", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 580, 70, _Font, Brushes.DarkBlue, "C", "QUANTITA'", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 650, 70, _Font, Brushes.DarkBlue, "C", "PZO UNIT.", posizY, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 720, 80, _Font, Brushes.DarkBlue, "C", "IMPORTO", posizY, True, Color.FromArgb(240, 240, 240), False)

            ' A non-zero GiaAutorizzato is forced to 2; zero is left unchanged.
            If GiaAutorizzato = 0 Then
            Else
                GiaAutorizzato = 2
            End If

            Dim CodConto As String = ""
            ' Prints detail rows until RS ends, until the account differs from the previous row's,
            ' or until a row has been printed below y = 950.
            While (RS.EOF = False)

                CodConto = RS.Fields("Conto").Value

                If CodConto <> OldConto And PrimaRigaOrdine = False Then
                    Exit While
                End If

                _Font = New Font("Arial", 10, GraphicsUnit.World)
                TextMeasurement = e.Graphics.MeasureString("X", _Font)

                posizY += TextMeasurement.Height + 5

                ' StampaMultilinea's return value becomes posizY, so the date, unit and amounts
                ' are drawn at the Y it hands back.
                posizY = StampaMultilinea(e, 1, 0, _Font, Brushes.Black, "S", RS.Fields("ITEMDescription").Value, posizY, False, Nothing, False)
                Stampa(e, 2, 0, _Font, Brushes.Black, "C", RS.Fields("ExpectedDeliveryDate").Value, posizY, False, Nothing, False)
                Stampa(e, 4, 0, _Font, Brushes.Black, "C", RS.Fields("UoM").Value, posizY, False, Nothing, False)

                Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(RS.Fields("Qty").Value, "#,##0.00"), posizY, False, Nothing, False)

                Stampa(e, 6, 0, _Font, Brushes.Black, "D", Format(RS.Fields("UnitValue").Value, "#,##0.00"), posizY, False, Nothing, False)
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(RS.Fields("TaxableAmount").Value, "#,##0.00"), posizY, False, Nothing, False)

                ' Running order total for the current account, printed in the footer. It is reset
                ' only when the next page starts a new account.
                TotOrdine(1) += RS.Fields("TaxableAmount").Value

                ' Each row lowers the remaining budget. For "AB", rows already 'OK' are skipped,
                ' since the authorized sum above already counted them.
                If AZC <> "AB" Then
                    DaAutorizzare -= RS.Fields("TaxableAmount").Value
                Else
                    If IsDBNull(RS.Fields("ReferenceDocNo").Value) OrElse RS.Fields("ReferenceDocNo").Value <> "OK" Then
                        DaAutorizzare -= RS.Fields("TaxableAmount").Value
                    End If
                End If

                ' The status column shows "OK" while the remainder is non-negative. E.g. a
                ' remainder of 500 and a row of 800 give -300, so the row gets the warning icon,
                ' and so does every later row unless the remainder rises.
                If DaAutorizzare >= 0 Then
                    Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", "OK", posizY, False, Nothing, False)
                Else
                    e.Graphics.DrawImage(PictureBox7.Image, 500, posizY - 1, 12, 12)
                End If

                PrimaRigaOrdine = False
                OldConto = CodConto

                ' MoveNext comes before the page-full test, so the next page starts with the
                ' following row instead of repeating this one.
                RS.MoveNext()
                If posizY > 950 Then
                    Exit While
                End If
            End While

            ' The footer prints only when the account's rows are finished: RS ended, or the loop
            ' stopped on an account change. A page that stopped because it was full gets no
            ' totals.
            If RS.EOF = True Or CodConto <> OldConto Then
                posizY += 25
                e.Graphics.DrawLine(Pens.LightGray, 50, posizY, 810, posizY)
                posizY += 15
                e.Graphics.DrawString("Totale Autorizzazione", _Font, Brushes.DarkBlue, 565, posizY)
                StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0.00"), posizY, True, Color.LightYellow, True)
                ' CLng rounds, so a shortfall of less than half a unit does not trigger the
                ' warning.
                If CLng(FuoriBudget) <> 0 And Not AutorizziAZC1 Then
                    _Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)
                    posizY += 15
                    If LA_Money Then
                        e.Graphics.DrawString("ATTENZIONE!! VOCE DI SPESA E' FUORI BUDGET DI " & Format(-FuoriBudget, "#,##0.00") & " € !!!", _Font, Brushes.Black, 50, posizY)
                    Else
                        e.Graphics.DrawString("ATTENZIONE!! VOCE DI SPESA E' FUORI BUDGET !!!", _Font, Brushes.Black, 50, posizY)
                    End If
                End If

                posizY += 30
                e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)

                ' The notes, signature and footer sections sit at fixed positions from 890 to
                ' 1120, whatever Y the detail rows reached.
                e.Graphics.DrawLine(Pens.LightGray, 50, 890, 810, 890)

                posizY = 895

                e.Graphics.DrawString("     NOTE:", _Font, Brushes.DarkBlue, 50, posizY)
                e.Graphics.DrawLine(Pens.LightGray, 50, posizY + 10, 50 + 70, posizY + 10 + 1)

                posizY = 910
                e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)

                LCol(1) = 10
                LCol(2) = 700

                _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
                ' The order notes captured with the summary block are printed in the NOTE area,
                ' even on a later page of the same account.
                Dim Hei As Double = StampaMultilinea(e, 2, 20, _Font, _defaultBrush, "S", MyHeaderString, posizY + 5, False, Nothing, False)

                _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
                posizY = 920
                e.Graphics.DrawRectangle(Pens.LightGray, 50, posizY, 760, 100)

                e.Graphics.DrawLine(Pens.LightGray, 60, posizY + 25, 800, posizY + 25)
                e.Graphics.DrawLine(Pens.LightGray, 60, posizY + 50, 800, posizY + 50)
                e.Graphics.DrawLine(Pens.LightGray, 60, posizY + 75, 800, posizY + 75)

                posizY = 1025

                e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)

                posizY = 1040

                StampaIntestazione(e, 200, 150, _Font, Brushes.DarkBlue, "C", "Richiedente", posizY, False, Nothing, False)
                StampaIntestazione(e, 350, 150, _Font, Brushes.DarkBlue, "C", "Persona autorizzata", posizY, False, Nothing, False)
                StampaIntestazione(e, 500, 150, _Font, Brushes.DarkBlue, "C", "Autorizzazione", posizY, False, Nothing, False)
                StampaIntestazione(e, 650, 150, _Font, Brushes.DarkBlue, "C", "Data", posizY, False, Nothing, False)

                e.Graphics.DrawRectangle(Pens.LightGray, 200, posizY - 2, 150, 18)
                e.Graphics.DrawRectangle(Pens.LightGray, 350, posizY - 2, 150, 18)
                e.Graphics.DrawRectangle(Pens.LightGray, 500, posizY - 2, 150, 18)
                e.Graphics.DrawRectangle(Pens.LightGray, 650, posizY - 2, 150, 18)

                posizY += 16
                e.Graphics.DrawRectangle(Pens.LightGray, 200, posizY - 2, 150, 40)
                e.Graphics.DrawRectangle(Pens.LightGray, 350, posizY - 2, 150, 40)
                e.Graphics.DrawRectangle(Pens.LightGray, 500, posizY - 2, 150, 40)
                e.Graphics.DrawRectangle(Pens.LightGray, 650, posizY - 2, 150, 40)
                Dim d0 As Font = New Font("Arial", 11, FontStyle.Italic)
                Dim rsUtenti As New Recordset
                ' The requester cell shows the current user's name from AA_Utenti and the print
                ' time, not data from the order.
                rsUtenti.Open("Select * from AA_Utenti where Codice = '" & SqlTesto(ModVariabili.NomeUtente) & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                e.Graphics.DrawString(rsUtenti.Fields("Nome").Value, d0, _defaultBrush, 205, posizY)
                e.Graphics.DrawString(Format(Now, "dd/MM/yyyy HH:mm"), _Font, _defaultBrush, 205, posizY + 15)
                rsUtenti.Close()

                posizY = 1050

                _Font = New Font("Arial", 12, FontStyle.Bold + FontStyle.Italic, GraphicsUnit.World)
                TextMeasurement = e.Graphics.MeasureString("FIRME", _Font)

                Width = TextMeasurement.Width
                ' Centres the "FIRME" box on x = 125, using the same shadowed-frame layout as the
                ' title box.
                CurrentX = 125 - Width / 2

                posiz = CurrentX - 20
                e.Graphics.DrawRectangle(Pens.Gray, posiz, posizY, Width + 40, 25)
                e.Graphics.FillRectangle(Brushes.Black, posiz + 10, posizY + 27, Width + 35, 4)
                e.Graphics.FillRectangle(Brushes.Black, posiz + Width + 42, posizY + 4, 4, 27)

                e.Graphics.DrawString("FIRME", _Font, Brushes.DarkBlue, CurrentX, posizY + 5)

                posizY = 1110

                e.Graphics.FillRectangle(Brushes.LightGray, 50, posizY, 760, 4)

                _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)

                e.Graphics.DrawString(Format(Now, "dddd dd MMMM yyyy"), _Font, Brushes.DarkBlue, 80, 1120)

                TextMeasurement = e.Graphics.MeasureString("Report ad esclusivo uso interno", _Font)
                Width = TextMeasurement.Width
                ' Centres the internal-use notice on x = 455.
                CurrentX = 455 - Width / 2

                e.Graphics.DrawString("Report ad esclusivo uso interno", _Font, Brushes.DarkBlue, CurrentX, 1120)

                ' NPagina counts only pages that reach the footer; the " di N" suffix is added
                ' only when UltimaPaginaDI is non-zero.
                NPagina += 1
                Dim Testo = "Pagina " & NPagina
                If UltimaPaginaDI <> 0 Then
                    Testo = Testo & " di " & UltimaPaginaDI
                End If
                TextMeasurement = e.Graphics.MeasureString(Testo, _Font)
                Width = TextMeasurement.Width
                CurrentX = 810 - Width
                e.Graphics.DrawString(Testo, _Font, Brushes.DarkBlue, CurrentX, 1120)

            End If

            ' With ToPage 0, each pass records the page count so far and shows it in Label1 as
            ' "Pagina 1 di N".
            If _PDoc.PrinterSettings.ToPage = 0 Then

                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina

                PaginaCorrente = 1

            End If

            ' At end of data the document ends here, closing RS, and the ToPage check below is
            ' skipped.
            If RS.EOF = True Then
                e.HasMorePages = False
                RS.Close()
                Exit Sub
            End If

            ' A page before FromPage is cleared and its translation undone, and the loop draws the
            ' next page on the same Graphics.
            If _currentPage < _PDoc.PrinterSettings.FromPage Then
                e.Graphics.Clear(Color.White)
                e.Graphics.TranslateTransform(margins.Left, margins.Top)
            Else
                Exit Do
            End If
        Loop

        ' When the requested last page is reached, printing stops and RS is closed even if rows
        ' remain.
        If _currentPage = _PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()

            PaginaCorrente = 1
        Else
            ' RS cannot be at EOF here, because EOF returned earlier, so reading Conto below is
            ' valid.
            e.HasMorePages = True
            ' When a new account starts, the next page prints the summary block again, and its order total starts from 0.
            If RS.Fields("Conto").Value <> OldConto Then
                PrimaRigaOrdine = True
                TotOrdine(1) = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Joining with "" turns the value into text before each apostrophe is doubled for a SQL
    ''' literal, e.g. l'ordine becomes l''ordine.
    ''' </summary>
    Private Shared Function SqlTesto(ByVal Valore As Object) As String
        Return Replace(CStr(Valore & ""), "'", "''")
    End Function

End Class
