Imports ADODB
Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ' Per column of the generic list: True once a Double/Decimal value was seen, so the column is
    ' an amount, printed right-aligned and totalled in TotOrdine.
    Private ReadOnly ColonneImporto(30) As Boolean
    ' PurchaseDocId of the last invoice counted on the supplier sheet, so an invoice repeated on
    ' several rows (one per advance or TAG line) is counted once.
    Private OldFattura As String

    ''' <summary>
    ''' Common page set-up of the routines in this file, as their siblings do it: counts the page,
    ''' reads the hard margins from the device context, works in hundredths of an inch from the
    ''' paper edge and writes the footer. Returns the y below which rows must not go.
    ''' </summary>
    Private Function ImpostaPagina(ByVal e As PrintPageEventArgs) As Single
        _currentPage += 1
        Dim hDC As IntPtr = e.Graphics.GetHdc
        Dim mi As MarginInfo
        Try
            mi = New MarginInfo(hDC.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hDC)
        End Try
        e.Graphics.PageUnit = GraphicsUnit.Inch
        e.Graphics.PageScale = 1 / 100
        e.Graphics.TranslateTransform(-mi.Left, -mi.Top)

        _Font = New Font("Arial", 10, GraphicsUnit.World)
        e.Graphics.DrawString("Ufficio controllo gestione - " & Format(Now, "dd/MM/yyyy HH:mm:ss") & "   -   Pagina " & _currentPage, _Font, Brushes.DarkBlue, 50, e.PageBounds.Height - 40)
        Return e.PageBounds.Height - 80
    End Function

    ''' <summary>
    ''' Logo of the open company, Didascalia right-aligned at the top, Titolo centred in a box.
    ''' Leaves CurrentY below the box.
    ''' </summary>
    Private Sub TestataPagina(ByVal e As PrintPageEventArgs, ByVal Titolo As String, ByVal Didascalia As String)
        Dim Destra As Single = e.PageBounds.Width - 39
        If NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If
        _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString(Didascalia, _Font)
        CurrentX_D = Destra - TextMeasurement.Width
        e.Graphics.DrawString(Didascalia, _Font, Brushes.DarkBlue, CurrentX_D, 50)

        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString(Titolo, _Font)
        CurrentX = (Destra + 50) / 2 - TextMeasurement.Width / 2
        e.Graphics.DrawString(Titolo, _Font, Brushes.Red, CurrentX, 80)
        DisegnaBordo(e, _defaultPen, CInt(CurrentX - 5), 78, CInt(TextMeasurement.Width + 15), 25, 0)
        CurrentY = 120
    End Sub

    ' Null reads as 0 / "", so LEFT JOIN gaps print as blanks.
    Private Function ImportoDi(ByVal v As Object) As Double
        If IsDBNull(v) OrElse v Is Nothing Then Return 0
        Return CDbl(v)
    End Function

    Private Function TestoDi(ByVal v As Object) As String
        If IsDBNull(v) OrElse v Is Nothing Then Return ""
        If TypeOf v Is Date Then Return Format(v, "dd/MM/yyyy")
        Return CStr(v)
    End Function

    ' Zero prints blank, negatives in brackets.
    Private Function ImportoTxt(ByVal x As Double) As String
        If x = 0 Then Return ""
        Return Format(x, "#,##0.00;(#,##0.00)")
    End Function

    ''' <summary>
    ''' Ends a page the way the siblings do: another page while RS has rows, otherwise RS is
    ''' closed (it must be reopened by QuerySet before printing again).
    ''' </summary>
    Private Sub ChiudiPagina(ByVal e As PrintPageEventArgs)
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & CStr(UltimaPagina)
        If Not RS.EOF Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
        End If
    End Sub

    ''' <summary>
    ''' List of any RS: one column per field (at most 30) sharing the page width, headed by the
    ''' field names; dates as dd/MM/yyyy, Double/Decimal fields as amounts with a grand total at the
    ''' end. Used by the reports that no window of the program feeds yet.
    ''' </summary>
    Private Sub StampaElencoGenerico(ByVal e As PrintPageEventArgs, ByVal Titolo As String)
        Dim Fondo As Single = ImpostaPagina(e)
        If _currentPage = 1 Then Array.Clear(ColonneImporto, 0, ColonneImporto.Length)
        TestataPagina(e, Titolo, Frm_Operativo.ComboBox1.Text)
        If RS.EOF Then
            ChiudiPagina(e)
            Exit Sub
        End If
        Dim NCol As Integer = Math.Min(RS.Fields.Count, 30)
        Dim c As Integer
        For c = 1 To NCol
            LCol(c) = (e.PageBounds.Width - 90) \ NCol
        Next
        Dim Corpo As Font = New Font("Arial", If(NCol > 14, 7, 9), GraphicsUnit.World)
        _Font = New Font(Corpo, FontStyle.Bold)
        For c = 1 To NCol
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, "C", RS.Fields(c - 1).Name, CurrentY, False, Nothing, False)
        Next
        CurrentY += e.Graphics.MeasureString("X", Corpo).Height + 4
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), e.PageBounds.Width - 39, CInt(CurrentY))
        CurrentY += 4

        Do While Not RS.EOF And CurrentY < Fondo - 30
            For c = 1 To NCol
                Dim v As Object = RS.Fields(c - 1).Value
                If TypeOf v Is Double Or TypeOf v Is Decimal Or TypeOf v Is Single Then
                    ColonneImporto(c) = True
                    TotOrdine(c) += CDbl(v)
                    Stampa(e, c, 0, Corpo, _defaultBrush, "D", ImportoTxt(CDbl(v)), CurrentY, False, Nothing, False)
                Else
                    Stampa(e, c, 0, Corpo, _defaultBrush, "S", " " & TestoDi(v), CurrentY, False, Nothing, False)
                End If
            Next
            RS.MoveNext()
            CurrentY += e.Graphics.MeasureString("X", Corpo).Height + 3
        Loop

        If RS.EOF Then
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), e.PageBounds.Width - 39, CInt(CurrentY))
            CurrentY += 5
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", "TOTALE", CurrentY, False, Nothing, False)
            For c = 1 To NCol
                If ColonneImporto(c) Then Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(c)), CurrentY, False, Nothing, False)
            Next
        End If
        ChiudiPagina(e)
    End Sub

    ''' <summary>
    ''' TipoStampa 1001. Sheet of one supplier per page run, on the rows of
    ''' Da_Ordinato_A_Fatturato_SAL called with a supplier (quote, order, SAL, invoice, advances,
    ''' TAG, payment-schedule total): the order, its SAL with the TAG they retain, the invoicing
    ''' broken down, the paid amount and, in the total, what is still to pay on the ordered amount.
    ''' A change of supplier ends the page, so every supplier gets its own header and total.
    ''' </summary>
    Private Sub StampaSchedaFornitore(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        If _currentPage = 1 Then OldFattura = ""
        If Not RS.EOF Then
            SupplierTesta = TestoDi(RS("SupplierOrdine").Value)
            CompanyNameTesta = TestoDi(RS("Fornitore").Value)
        End If
        IntestazioneSchedaFornitore(e, SupplierTesta, CompanyNameTesta)
        _Font = New Font("Arial", 9, GraphicsUnit.World)
        CurrentY = YTesta + 8

        Do While Not RS.EOF And CurrentY < Fondo - 40
            If TestoDi(RS("SupplierOrdine").Value) <> SupplierTesta Then Exit Do
            ' Ordinato repeats on every SAL row of the order, SAL on every invoice row of the SAL:
            ' each is counted when it first appears.
            If TestoDi(RS("InternalOrdNo").Value) <> OldOrdine Then
                OldOrdine = TestoDi(RS("InternalOrdNo").Value)
                OldNDocSAL = ""
                Stampa(e, 1, 0, _Font, _defaultBrush, "S", OldOrdine & "  " & TestoDi(RS("DtaOrdine").Value), CurrentY, False, Nothing, False)
                Stampa(e, 2, 0, _Font, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Ordinato").Value)), CurrentY, False, Nothing, False)
                TotOrdine(2) += ImportoDi(RS("Ordinato").Value)
            End If
            If TestoDi(RS("NDocSAL").Value) <> "" And TestoDi(RS("NDocSAL").Value) <> OldNDocSAL Then
                OldNDocSAL = TestoDi(RS("NDocSAL").Value)
                Dim SAL As Double = ImportoDi(RS("SAL").Value)
                Dim TAGdaSAL As Double = SAL * ImportoDi(RS("PercTAG").Value) / 100
                Stampa(e, 3, 0, _Font, _defaultBrush, "D", ImportoTxt(SAL), CurrentY, False, Nothing, False)
                Stampa(e, 4, 0, _Font, _defaultBrush, "D", ImportoTxt(TAGdaSAL), CurrentY, False, Nothing, False)
                TotOrdine(3) += SAL
                TotOrdine(4) += TAGdaSAL
            End If
            Dim Voci() As Double = {0, 0, 0, 0, 0, ImportoDi(RS("Acconti").Value), ImportoDi(RS("ResoAcconti").Value), ImportoDi(RS("TAG").Value), ImportoDi(RS("ResoTAG").Value), 0, 0, 0}
            If TestoDi(RS("PurchaseDocId").Value) <> OldFattura Then
                OldFattura = TestoDi(RS("PurchaseDocId").Value)
                Voci(4) = ImportoDi(RS("FatturatoDett").Value)
                Voci(10) = ImportoDi(RS("TotPartita").Value)
            End If
            ' Fatturato netto = invoiced from SAL + advances + their closing + TAG + its release.
            Voci(9) = Voci(4) + Voci(5) + Voci(6) + Voci(7) + Voci(8)
            For c = 5 To 11
                Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(Voci(c - 1)), CurrentY, False, Nothing, False)
                TotOrdine(c) += Voci(c - 1)
            Next
            RS.MoveNext()
            CurrentY += e.Graphics.MeasureString("X", _Font).Height + 4
        Loop

        If RS.EOF OrElse TestoDi(RS("SupplierOrdine").Value) <> SupplierTesta Then
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 5
            _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", "TOTALE " & CompanyNameTesta, CurrentY, False, Nothing, False)
            For c = 2 To 11
                Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(c)), CurrentY, False, Nothing, False)
            Next
            Stampa(e, 12, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(2) - TotOrdine(11)), CurrentY, False, Nothing, False)
            For c = 0 To 30
                TotOrdine(c) = 0
            Next
            OldOrdine = ""
        End If
        ChiudiPagina(e)
    End Sub

    ''' <summary>
    ''' TipoStampa 1004/3004 (Frm_Operativo Button6). One line per supplier
    ''' (SupplierOrdine, Fornitore) with the sums of the job up to the date limit: ordered, SAL,
    ''' TAG retained on SAL, invoiced from SAL, advances and their closing, TAG and its release,
    ''' net invoiced and VAT; totals at the end. Gruppo set (3004) heads the page with the group
    ''' and its jobs (GruppoX).
    ''' </summary>
    Private Sub StampaEconomicoFinanziarioPerFornitore_New(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Gruppo As String)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "ECONOMICO / FINANZIARIO PER FORNITORE", Frm_Operativo.ComboBox1.Text)
        _Font = New Font("Arial", 10, GraphicsUnit.World)
        Dim Sotto As String = "Documenti al " & Frm_Operativo.DataLimite.Text
        If Gruppo <> "" Then Sotto = "Gruppo " & Gruppo & " (commesse " & GruppoX & ")   -   " & Sotto
        e.Graphics.DrawString(Sotto, _Font, Brushes.DarkBlue, 50, 118)

        LCol(1) = 60
        LCol(2) = 220
        For c = 3 To 12
            LCol(c) = 80
        Next
        CurrentY = 140
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Dim Titoli() As String = {"Codice", "Fornitore", "Ordinato", "SAL", "TAG su SAL", "Fatt.da SAL", "Acconti", "Chius.acconti", "TAG", "Svincolo TAG", "Fatt.netto", "IVA"}
        For c = 1 To 12
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, If(c < 3, "S", "D"), Titoli(c - 1), CurrentY, False, Nothing, False)
        Next
        CurrentY += 18
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 5

        Dim Colonne() As String = {"Ordinato", "SAL", "TAGdaSAL", "FatturatoDett", "Acconti", "ResoAcconti", "TAG", "ResoTAG"}
        _Font = New Font("Arial", 9, GraphicsUnit.World)
        Do While Not RS.EOF And CurrentY < Fondo - 40
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", TestoDi(RS("SupplierOrdine").Value), CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", Replace(TestoDi(RS("Fornitore").Value), vbLf, "-"), CurrentY, False, Nothing, False)
            Dim Netto As Double = 0
            For c = 3 To 10
                Dim v As Double = ImportoDi(RS(Colonne(c - 3)).Value)
                Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(v), CurrentY, False, Nothing, False)
                TotOrdine(c) += v
                If c >= 6 Then Netto += v
            Next
            Stampa(e, 11, 0, _Font, _defaultBrush, "D", ImportoTxt(Netto), CurrentY, False, Nothing, False)
            Stampa(e, 12, 0, _Font, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("TaxAmount").Value)), CurrentY, False, Nothing, False)
            TotOrdine(11) += Netto
            TotOrdine(12) += ImportoDi(RS("TaxAmount").Value)
            RS.MoveNext()
            CurrentY += e.Graphics.MeasureString("X", _Font).Height + 4
            e.Graphics.DrawLine(Pens.LightGray, 45, CInt(CurrentY - 2), 1130, CInt(CurrentY - 2))
        Loop

        If RS.EOF Then
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 5
            _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", "TOTALE", CurrentY, False, Nothing, False)
            For c = 3 To 12
                Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(c)), CurrentY, False, Nothing, False)
            Next
        End If
        ChiudiPagina(e)
    End Sub

    ''' <summary>
    ''' TipoStampa 1005 (Frm_Operativo Button7). The rows of Da_Ordinato_A_Fatturato_SAL
    ''' ordered by CostCenter, SuppQuotaId, InternalOrdNo, BillOfLadingNo: per cost centre each
    ''' authorisation (quote) with its amount, under it the orders with the ordered amount and
    ''' under those the SAL with the executed amount; a subtotal per cost centre with what is
    ''' still to order, and a grand total.
    ''' </summary>
    Private Sub StampaAutorizzatoOrdinato(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "AUTORIZZATO / ORDINATO", Frm_Operativo.ComboBox1.Text)

        LCol(1) = 40
        LCol(2) = 80
        LCol(3) = 70
        LCol(4) = 250
        LCol(5) = 240
        LCol(6) = 100
        LCol(7) = 100
        LCol(8) = 100
        LCol(9) = 100
        CurrentY = 130
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Dim Titoli() As String = {"", "Numero", "Data", "Fornitore", "Oggetto", "Autorizzato", "Ordinato", "Da ordinare", "Eseguito (SAL)"}
        For c = 2 To 9
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, If(c < 6, "S", "D"), Titoli(c - 1), CurrentY, False, Nothing, False)
        Next
        CurrentY += 18
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 5

        Dim Normale As Font = New Font("Arial", 9, GraphicsUnit.World)
        Dim Riga As Single = e.Graphics.MeasureString("X", Normale).Height + 4
        Do While Not RS.EOF And CurrentY < Fondo - 90
            Dim CdC As String = TestoDi(RS("CostCenter").Value)
            If CdC <> OldCostCenter Then
                If OldCostCenter <> "" Then SubtotaleCdC(e)
                _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
                Stampa(e, 1, 0, _Font, _defaultBrush, "S", CdC, CurrentY, False, Nothing, False)
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", TestoDi(RS("CCDescription").Value), CurrentY, False, Nothing, False)
                CurrentY += Riga + 2
                OldCostCenter = CdC
                OldCostCenterDescr = TestoDi(RS("CCDescription").Value)
                OldOfferta = ""
            End If
            ' Authorised, ordered and SAL amounts repeat on the rows below them: each is printed
            ' and counted where its key first appears.
            If TestoDi(RS("SuppQuotaId").Value) <> OldOfferta Then
                OldOfferta = TestoDi(RS("SuppQuotaId").Value)
                OldOrdine = ""
                _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", TestoDi(RS("QuotationNo").Value), CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, _Font, _defaultBrush, "S", TestoDi(RS("QuotationDate").Value), CurrentY, False, Nothing, False)
                Stampa(e, 4, 0, _Font, _defaultBrush, "S", TestoDi(RS("Supplier").Value) & " " & TestoDi(RS("CompanyName").Value), CurrentY, False, Nothing, False)
                Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Autorizzato").Value)), CurrentY, False, Nothing, False)
                TotOrdine(6) += ImportoDi(RS("Autorizzato").Value)
                CurrentY += Riga
            End If
            If TestoDi(RS("InternalOrdNo").Value) <> "" And TestoDi(RS("InternalOrdNo").Value) <> OldOrdine Then
                OldOrdine = TestoDi(RS("InternalOrdNo").Value)
                OldNDocSAL = ""
                Stampa(e, 2, 10, Normale, _defaultBrush, "S", OldOrdine, CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, Normale, _defaultBrush, "S", TestoDi(RS("DtaOrdine").Value), CurrentY, False, Nothing, False)
                Stampa(e, 4, 10, Normale, _defaultBrush, "S", TestoDi(RS("SupplierOrdine").Value) & " " & TestoDi(RS("Fornitore").Value), CurrentY, False, Nothing, False)
                Stampa(e, 5, 0, Normale, _defaultBrush, "S", TestoDi(RS("OurReference").Value), CurrentY, False, Nothing, False)
                Stampa(e, 7, 0, Normale, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Ordinato").Value)), CurrentY, False, Nothing, False)
                TotOrdine(7) += ImportoDi(RS("Ordinato").Value)
                CurrentY += Riga
            End If
            If TestoDi(RS("NDocSAL").Value) <> "" And TestoDi(RS("NDocSAL").Value) <> OldNDocSAL Then
                OldNDocSAL = TestoDi(RS("NDocSAL").Value)
                Stampa(e, 2, 20, Normale, Brushes.DimGray, "S", "SAL " & TestoDi(RS("BillOfLadingNo").Value), CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, Normale, Brushes.DimGray, "S", TestoDi(RS("DocSALDate").Value), CurrentY, False, Nothing, False)
                Stampa(e, 5, 0, Normale, Brushes.DimGray, "S", TestoDi(RS("Description").Value), CurrentY, False, Nothing, False)
                Stampa(e, 9, 0, Normale, Brushes.DimGray, "D", ImportoTxt(ImportoDi(RS("SAL").Value)), CurrentY, False, Nothing, False)
                TotOrdine(9) += ImportoDi(RS("SAL").Value)
                CurrentY += Riga
            End If
            RS.MoveNext()
        Loop

        If RS.EOF Then
            If OldCostCenter <> "" Then SubtotaleCdC(e)
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 5
            Stampa(e, 4, 0, _Font, _defaultBrush, "S", "TOTALE GENERALE", CurrentY, False, Nothing, False)
            Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(6)), CurrentY, False, Nothing, False)
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(7)), CurrentY, False, Nothing, False)
            Stampa(e, 8, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(6) - TotFornitore(7)), CurrentY, False, Nothing, False)
            Stampa(e, 9, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(9)), CurrentY, False, Nothing, False)
        End If
        ChiudiPagina(e)
    End Sub

    ' Subtotal of the cost centre just ended (TotOrdine), carried into the grand total
    ' (TotFornitore).
    Private Sub SubtotaleCdC(ByVal e As PrintPageEventArgs)
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawLine(Pens.LightGray, 500, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 3
        Stampa(e, 5, 0, _Font, _defaultBrush, "S", "Totale " & OldCostCenterDescr, CurrentY, False, Nothing, False)
        Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(6)), CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(7)), CurrentY, False, Nothing, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(6) - TotOrdine(7)), CurrentY, False, Nothing, False)
        Stampa(e, 9, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(9)), CurrentY, False, Nothing, False)
        For Each c In {6, 7, 9}
            TotFornitore(c) += TotOrdine(c)
            TotOrdine(c) = 0
        Next
        CurrentY += e.Graphics.MeasureString("X", _Font).Height + 12
    End Sub

    ''' <summary>
    ''' TipoStampa 5014 (Frm_Operativo Button24). One line per active-side job row (Job,
    ''' Description, GroupCode, Notes) with budget, contract value, SAL issued to the customer,
    ''' the share of the contract already in SAL and what remains to bill; totals at the end.
    ''' </summary>
    Private Sub StampaEconomicoFinanziarioAttivoElencoSAL(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "ECONOMICO / FINANZIARIO ATTIVO - ELENCO SAL", "Commesse ATTIVO - " & NDataBase)

        LCol(1) = 90
        LCol(2) = 260
        LCol(3) = 80
        LCol(4) = 140
        LCol(5) = 110
        LCol(6) = 110
        LCol(7) = 110
        LCol(8) = 50
        LCol(9) = 110
        CurrentY = 130
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Dim Titoli() As String = {"Commessa", "Descrizione", "Gruppo", "Note", "Budget", "Contratto", "SAL attivo", "%", "Da fatturare"}
        For c = 1 To 9
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, If(c < 5, "S", "D"), Titoli(c - 1), CurrentY, False, Nothing, False)
        Next
        CurrentY += 18
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 5

        _Font = New Font("Arial", 9, GraphicsUnit.World)
        Do While Not RS.EOF And CurrentY < Fondo - 40
            Dim Budget As Double = ImportoDi(RS("Budget").Value)
            Dim Contratto As Double = ImportoDi(RS("Contratto").Value)
            Dim SAL As Double = ImportoDi(RS("SALAttivo").Value)
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", TestoDi(RS("Job").Value), CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", TestoDi(RS("Description").Value), CurrentY, False, Nothing, False)
            Stampa(e, 3, 0, _Font, _defaultBrush, "S", TestoDi(RS("GroupCode").Value), CurrentY, False, Nothing, False)
            Stampa(e, 4, 0, _Font, _defaultBrush, "S", TestoDi(RS("Notes").Value), CurrentY, False, Nothing, False)
            Stampa(e, 5, 0, _Font, _defaultBrush, "D", ImportoTxt(Budget), CurrentY, False, Nothing, False)
            Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(Contratto), CurrentY, False, Nothing, False)
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", ImportoTxt(SAL), CurrentY, False, Nothing, False)
            If Contratto <> 0 Then Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(SAL / Contratto * 100, "#,##0") & "%", CurrentY, False, Nothing, False)
            Stampa(e, 9, 0, _Font, _defaultBrush, "D", ImportoTxt(Contratto - SAL), CurrentY, False, Nothing, False)
            TotOrdine(5) += Budget
            TotOrdine(6) += Contratto
            TotOrdine(7) += SAL
            RS.MoveNext()
            CurrentY += e.Graphics.MeasureString("X", _Font).Height + 4
            e.Graphics.DrawLine(Pens.LightGray, 45, CInt(CurrentY - 2), 1130, CInt(CurrentY - 2))
        Loop

        If RS.EOF Then
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 5
            _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", "TOTALE", CurrentY, False, Nothing, False)
            Stampa(e, 5, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(5)), CurrentY, False, Nothing, False)
            Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(6)), CurrentY, False, Nothing, False)
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(7)), CurrentY, False, Nothing, False)
            If TotOrdine(6) <> 0 Then Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(TotOrdine(7) / TotOrdine(6) * 100, "#,##0") & "%", CurrentY, False, Nothing, False)
            Stampa(e, 9, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(6) - TotOrdine(7)), CurrentY, False, Nothing, False)
        End If
        ChiudiPagina(e)
    End Sub

    ' Reports that no window of the program sets yet: the generic list of their QryElenco.
    Private Sub StampaCheckPagato(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "CHECK PAGATO FORNITORE")
    End Sub

    Private Sub StampaOrdinatoEseguito(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ORDINATO / ESEGUITO")
    End Sub

    Private Sub StampaEseguitoFatturato(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ESEGUITO / FATTURATO")
    End Sub

    Private Sub StampaBudgetAutorizzato(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "BUDGET / AUTORIZZATO")
    End Sub

    Private Sub StampaEconomicoFinanziarioAttivo(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ECONOMICO / FINANZIARIO ATTIVO")
    End Sub

    Private Sub StampaEconomicoFinanziarioAttivoRiepilogo(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ECONOMICO / FINANZIARIO ATTIVO - RIEPILOGO")
    End Sub

    Private Sub StampaEconomicoFinanziarioPassivo(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ECONOMICO / FINANZIARIO PASSIVO")
    End Sub

    Private Sub StampaEconomicoFinanziarioAttivoVer2(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        StampaElencoGenerico(e, "ECONOMICO / FINANZIARIO ATTIVO")
    End Sub

End Class
