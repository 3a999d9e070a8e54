Imports ADODB
Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ' Last invoice printed under a SAL on the Direzione Cantieri ordered/executed list, so an
    ' invoice repeated on several rows (one per advance or TAG line) is printed once.
    Private OldFatturaCantiere As String

    ''' <summary>
    ''' Command on Db with positional ? parameters, all text, as Frm_BCo.Risconti's ComandoSql builds them.
    ''' </summary>
    Private Function ComandoDirezione(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = Db
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = Sql
        For Each Valore As Object In Valori
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, CStr(Valore).Length), Valore))
        Next
        Return cmd
    End Function

    ' Share of Valore on Base as RiepilogoFinanziarioDiCommessa_A4 prints it: a zero base gives
    ' "100%", or a blank when the value is zero too.
    Private Function PercDi(ByVal Valore As Double, ByVal Base As Double) As String
        If Base = 0 Then Return If(Valore = 0, "", "100%")
        Return Format(Valore / Base * 100, "#,##0;(#,##0)") & "%"
    End Function

    ''' <summary>
    ''' Sets the column widths and prints the headings: the first Sinistra columns left-aligned, the
    ''' others (amounts) right-aligned, then a rule. Leaves CurrentY on the first row.
    ''' </summary>
    Private Sub IntestaColonne(ByVal e As PrintPageEventArgs, ByVal Larghezze() As Integer, ByVal Titoli() As String, ByVal Sinistra As Integer)
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        For c = 1 To Larghezze.Length
            LCol(c) = Larghezze(c - 1)
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, If(c <= Sinistra, "S", "D"), Titoli(c - 1), CurrentY, False, Nothing, False)
        Next
        CurrentY += 18
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 5
    End Sub

    ' Heading of a cost centre on the Direzione Cantieri lists.
    Private Sub TestaCdC(ByVal e As PrintPageEventArgs, ByVal CdC As String, ByVal Descrizione As String)
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        Stampa(e, 1, 0, _Font, _defaultBrush, "S", CdC, CurrentY, False, Nothing, False)
        StampaIntestazione(e, 50 + LCol(1), 560, _Font, _defaultBrush, "S", Descrizione, CurrentY)
        OldCostCenter = CdC
        OldCostCenterDescr = Descrizione
    End Sub

    ' Grand total of columns 6, 7, 6 - 7 and 9 after the last cost centre's subtotal.
    Private Sub TotaleGeneraleCdC(ByVal e As PrintPageEventArgs)
        If OldCostCenter <> "" Then SubtotaleCdC(e)
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
        CurrentY += 5
        Stampa(e, 4, 0, _Font, _defaultBrush, "S", "TOTALE GENERALE", CurrentY, False, Nothing, False)
        Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(6)), CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(7)), CurrentY, False, Nothing, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(6) - TotFornitore(7)), CurrentY, False, Nothing, False)
        Stampa(e, 9, 0, _Font, _defaultBrush, "D", ImportoTxt(TotFornitore(9)), CurrentY, False, Nothing, False)
    End Sub

    ''' <summary>
    ''' TipoStampa 3302. For the job of Frm_Operativo (or every job of Gruppo): customer contract
    ''' (MA_CustQuotasDetail), work executed by suppliers (SAL 9830400, cost centres below 700),
    ''' the revenue it has earned at the mark-up Frm_Operativo.TextBox1 %, the active SAL already
    ''' issued (3407873 on CA010201) and so the active SAL still to issue; totals at the end.
    ''' Load opens no RS for this code, so the first page opens it.
    ''' </summary>
    Private Sub PrevisioneSALAttivi(ByVal e As PrintPageEventArgs, ByVal Gruppo As String)
        If _currentPage = 0 Then
            Dim Tabelle As String = NDataBase & ".dbo."
            Dim Sql As String = "SELECT J.Job, J.Description, " &
                "ISNULL((SELECT Sum(C.TaxableAmount) FROM " & Tabelle & "MA_CustQuotasDetail AS C WHERE C.Job = J.Job), 0) AS Contratto, " &
                "ISNULL((SELECT Sum(P.TaxableAmount) FROM " & Tabelle & "MA_PurchaseDocDetail AS P WHERE P.Job = J.Job AND P.DocumentType = 9830400 AND P.CostCenter < '700'), 0) AS SALPassivi, " &
                "ISNULL((SELECT Sum(S.TaxableAmount) FROM " & Tabelle & "MA_SaleDocDetail AS S WHERE S.Job = J.Job AND S.DocumentType = 3407873 AND S.OffSet LIKE 'CA010201%'), 0) AS SALAttivi " &
                "FROM " & Tabelle & "MA_Jobs AS J WHERE " & If(Gruppo = "", "J.Job", "J.GroupCode") & " = ? ORDER BY J.Job"
            RS.Open(ComandoDirezione(Sql, If(Gruppo = "", Split(Frm_Operativo.ComboBox1.Text, " - ")(0), Gruppo)))
        End If
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "PREVISIONE SAL ATTIVI", If(Gruppo = "", Frm_Operativo.ComboBox1.Text, "Gruppo " & Gruppo))
        Dim Ricarico As Double = Val(Frm_Operativo.TextBox1.Text)
        IntestaColonne(e, {90, 250, 110, 110, 110, 110, 110, 110}, {"Commessa", "Descrizione", "Contratto", "Eseguito (SAL passivi)", "Maturato +" & Ricarico & "%", "SAL attivi emessi", "SAL da emettere", "Residuo contratto"}, 2)

        Dim Normale As New Font("Arial", 9, GraphicsUnit.World)
        Do While Not RS.EOF And CurrentY < Fondo - 40
            Dim Contratto As Double = ImportoDi(RS("Contratto").Value)
            Dim Emessi As Double = ImportoDi(RS("SALAttivi").Value)
            Dim Maturato As Double = ImportoDi(RS("SALPassivi").Value) * (1 + Ricarico / 100)
            Dim V() As Double = {Contratto, ImportoDi(RS("SALPassivi").Value), Maturato, Emessi, Maturato - Emessi, Contratto - Emessi}
            Stampa(e, 1, 0, Normale, _defaultBrush, "S", TestoDi(RS("Job").Value), CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, Normale, _defaultBrush, "S", TestoDi(RS("Description").Value), CurrentY, False, Nothing, False)
            For c = 3 To 8
                Stampa(e, c, 0, Normale, _defaultBrush, "D", ImportoTxt(V(c - 3)), CurrentY, False, Nothing, False)
                TotOrdine(c) += V(c - 3)
            Next
            CurrentY += Normale.GetHeight(e.Graphics) + 4
            RS.MoveNext()
        Loop

        If RS.EOF Then
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 5
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", "TOTALE", CurrentY, False, Nothing, False)
            For c = 3 To 8
                Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(c)), CurrentY, False, Nothing, False)
            Next
        End If
        ChiudiPagina(e)
    End Sub

    ' TipoStampa 3500, 3501, 3502: Grand Hotel reports on QryElenco, which no window of these
    ' sources sets; printed as a plain list of its columns.
    Private Sub Report_GrandHotel_Direzionale(ByVal e As PrintPageEventArgs)
        StampaElencoGenerico(e, "GRAND HOTEL - REPORT DIREZIONALE")
    End Sub

    Private Sub Report_GrandHotel_1(ByVal e As PrintPageEventArgs)
        StampaElencoGenerico(e, "GRAND HOTEL - REPORT")
    End Sub

    Private Sub Report_GrandHotel_ControlloGestione(ByVal e As PrintPageEventArgs)
        StampaElencoGenerico(e, "GRAND HOTEL - CONTROLLO DI GESTIONE")
    End Sub

    ' TipoStampa 7002, 7003, 7004: list of the deadlines in QryElenco (no caller in these sources).
    Private Sub StampaElencoScadenze(ByVal e As PrintPageEventArgs)
        StampaElencoGenerico(e, "ELENCO SCADENZE")
    End Sub

    ''' <summary>
    ''' TipoStampa 4000. Payment certificate on the company letterhead (PictureBox6, chosen by
    ''' NDataBase in Load) for the order Frm_Certificati.TextBox1 and its SAL number TextBox2: the
    ''' order, the SAL up to this one, the work executed to date less earlier certificates, the
    ''' guarantee retention (PercTAG % of the SAL) and the amount of this certificate. Load opens
    ''' no RS for this code, so the first page reads the SAL of the order itself.
    ''' </summary>
    Private Sub StampaCertificato(ByVal e As PrintPageEventArgs)
        If _currentPage = 0 Then
            Dim Tabelle As String = NDataBase & ".dbo."
            Dim Sql As String = "SELECT O.InternalOrdNo, O.OrderDate, O.Job, J.Description, O.Supplier, S.CompanyName, S.Address, S.ZIPCode, S.City, S.County, " &
                "ISNULL(T.Ordinato, 0) AS Ordinato, D.DocNo, D.DocumentDate, Sum(DD.TaxableAmount) AS Eseguito, ISNULL(Max(Sh.NetWeight), 0) AS PercTAG " &
                "FROM " & Tabelle & "MA_PurchaseOrd AS O " &
                "LEFT JOIN (SELECT PurchaseOrdId, Sum(TaxableAmount) AS Ordinato FROM " & Tabelle & "MA_PurchaseOrdDetails GROUP BY PurchaseOrdId) AS T ON O.PurchaseOrdId = T.PurchaseOrdId " &
                "INNER JOIN " & Tabelle & "MA_PurchaseDocDetail AS DD ON O.PurchaseOrdId = DD.PurchaseOrdId AND DD.DocumentType = 9830400 " &
                "INNER JOIN " & Tabelle & "MA_PurchaseDoc AS D ON DD.PurchaseDocId = D.PurchaseDocId " &
                "LEFT JOIN " & Tabelle & "MA_PurchaseDocShipping AS Sh ON D.PurchaseDocId = Sh.PurchaseDocId " &
                "LEFT JOIN " & Tabelle & "MA_CustSupp AS S ON O.Supplier = S.CustSupp AND S.CustSuppType = 3211265 " &
                "LEFT JOIN " & Tabelle & "MA_Jobs AS J ON O.Job = J.Job " &
                "WHERE O.InternalOrdNo = ? " &
                "GROUP BY O.InternalOrdNo, O.OrderDate, O.Job, J.Description, O.Supplier, S.CompanyName, S.Address, S.ZIPCode, S.City, S.County, T.Ordinato, D.DocNo, D.DocumentDate " &
                "ORDER BY D.DocNo, D.DocumentDate"
            RS.Open(ComandoDirezione(Sql, Frm_Certificati.TextBox1.Text))
        End If
        e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)
        Dim Fondo As Single = ImpostaPagina(e)
        Dim Grassetto As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
        _Font = New Font("Arial", 11, GraphicsUnit.World)
        ' The SALs after this one are left out, SAL 10 after SAL 9 too (a text comparison in the
        ' query would put it before).
        Do While Not RS.EOF AndAlso ConfrontaSAL(TestoDi(RS("DocNo").Value), Frm_Certificati.TextBox2.Text) > 0
            RS.MoveNext()
        Loop
        If RS.EOF Then
            StampaIntestazione(e, 80, 660, Grassetto, _defaultBrush, "C", "Nessun SAL " & Frm_Certificati.TextBox2.Text & " per l'ordine " & Frm_Certificati.TextBox1.Text, 300)
            ChiudiPagina(e)
            Exit Sub
        End If

        Y1 = 200
        StampaIntestazione(e, 480, 320, _Font, _defaultBrush, "S", "Spett.le", Y1)
        For Each Riga As String In {TestoDi(RS("CompanyName").Value), TestoDi(RS("Address").Value), TestoDi(RS("ZIPCode").Value) & " " & TestoDi(RS("City").Value) & " " & TestoDi(RS("County").Value)}
            Y1 += 15
            StampaIntestazione(e, 480, 320, Grassetto, _defaultBrush, "S", Riga, Y1)
        Next
        Y1 += 50
        StampaIntestazione(e, 80, 660, Grassetto, _defaultBrush, "C", "CERTIFICATO DI PAGAMENTO N. " & Frm_Certificati.TextBox2.Text & If(Frm_Certificati.CheckBox5.Checked, " - FINALE", ""), Y1, True)
        Y1 += 40
        LCol(1) = 230
        LCol(2) = 500
        Dim Ordinato As Double = ImportoDi(RS("Ordinato").Value)
        For Each Voce As String() In {New String() {"Commessa", TestoDi(RS("Job").Value) & " - " & TestoDi(RS("Description").Value)},
                                     New String() {"Ordine", TestoDi(RS("InternalOrdNo").Value) & " del " & TestoDi(RS("OrderDate").Value)},
                                     New String() {"Fornitore", TestoDi(RS("Supplier").Value)},
                                     New String() {"Importo ordine", ImportoTxt(Ordinato)}}
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", Voce(0), Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", Voce(1), Y1)
            Y1 += 17
        Next

        Y1 += 20
        LCol(1) = 80 : LCol(2) = 150 : LCol(3) = 150 : LCol(4) = 150
        Stampa(e, 2, 0, Grassetto, Brushes.DarkBlue, "S", "SAL n.", Y1)
        Stampa(e, 3, 0, Grassetto, Brushes.DarkBlue, "S", "Data", Y1)
        Stampa(e, 4, 0, Grassetto, Brushes.DarkBlue, "D", "Importo", Y1)
        Y1 += 18
        e.Graphics.DrawLine(Pens.Black, 130, Y1, 580, Y1)
        Y1 += 4
        Dim Precedenti As Double = 0
        Dim Attuale As Double = 0
        Dim PercTAG As Double = 0
        ' The certificate is one page: every SAL is added up, those past the room left are not listed.
        Do While Not RS.EOF
            If ConfrontaSAL(TestoDi(RS("DocNo").Value), Frm_Certificati.TextBox2.Text) > 0 Then RS.MoveNext() : Continue Do
            Dim Eseguito As Double = ImportoDi(RS("Eseguito").Value)
            If Y1 < Fondo - 330 Then
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", TestoDi(RS("DocNo").Value), Y1)
                Stampa(e, 3, 0, _Font, _defaultBrush, "S", TestoDi(RS("DocumentDate").Value), Y1)
                Stampa(e, 4, 0, _Font, _defaultBrush, "D", ImportoTxt(Eseguito), Y1)
                Y1 += 15
            End If
            ' The certificate's own SAL is the one numbered TextBox2; all lower numbers are earlier
            ' certificates.
            If TestoDi(RS("DocNo").Value) = Frm_Certificati.TextBox2.Text Then
                Attuale += Eseguito
                PercTAG = ImportoDi(RS("PercTAG").Value)
            Else
                Precedenti += Eseguito
            End If
            RS.MoveNext()
        Loop

        Y1 += 25
        LCol(1) = 450 : LCol(2) = 200
        Dim Ritenuta As Double = Attuale * PercTAG / 100
        For Each Voce As Object() In {New Object() {"Lavori eseguiti a tutto il presente SAL", Precedenti + Attuale},
                                     New Object() {"A dedurre certificati precedenti", -Precedenti},
                                     New Object() {"Importo del presente SAL", Attuale},
                                     New Object() {"Ritenuta a garanzia " & Format(PercTAG, "0.##") & "%", -Ritenuta},
                                     New Object() {"IMPORTO DEL CERTIFICATO (IVA esclusa)", Attuale - Ritenuta},
                                     New Object() {"Residuo dell'ordine da eseguire", Ordinato - Precedenti - Attuale}}
            Dim F As Font = If(CStr(Voce(0)).StartsWith("IMPORTO"), Grassetto, _Font)
            Stampa(e, 1, 30, F, _defaultBrush, "S", Voce(0), Y1)
            Stampa(e, 2, 0, F, _defaultBrush, "D", ImportoTxt(Voce(1)), Y1)
            Y1 += 18
        Next
        If Frm_Certificati.CheckBox1.Checked Then
            Y1 += 10
            StampaIntestazione(e, 80, 660, New Font("Arial", 10, FontStyle.Italic, GraphicsUnit.World), _defaultBrush, "S", "(*) Con riserva di applicazione delle penali contrattuali", Y1)
        End If

        Y1 += 40
        StampaIntestazione(e, 80, 300, _Font, _defaultBrush, "S", "Milano, " & Format(Now, "dd/MM/yyyy"), Y1)
        Y1 += 60
        e.Graphics.DrawLine(Pens.Black, 80, Y1, 300, Y1)
        e.Graphics.DrawLine(Pens.Black, 500, Y1, 720, Y1)
        StampaIntestazione(e, 80, 220, _Font, _defaultBrush, "C", "La Direzione Lavori", Y1 + 4)
        StampaIntestazione(e, 500, 220, _Font, _defaultBrush, "C", "L'impresa", Y1 + 4)
        ChiudiPagina(e)
    End Sub

    ''' <summary>
    ''' TipoStampa 7013 (A3). List of the policies on the deadlines register as shown in
    ''' Frm_Scadenze_Atti's grid: its visible columns by their headings, numeric columns totalled.
    ''' Load opens no RS for this code and clears UltimoR, the next grid row to print.
    ''' </summary>
    Private Sub StampaElencoPolizze(ByVal e As PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "ELENCO POLIZZE", "Situazione al " & Format(Now, "dd/MM/yyyy"))
        Dim Griglia As DataGridView = Frm_Scadenze_Atti.DataGridView1
        Dim Colonne As List(Of DataGridViewColumn) = Griglia.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Take(30).ToList()
        Dim NCol As Integer = Math.Max(Colonne.Count, 1)
        Dim Numerica As Func(Of Integer, Boolean) = Function(c) Colonne(c - 1).ValueType Is GetType(Double) OrElse Colonne(c - 1).ValueType Is GetType(Decimal) OrElse Colonne(c - 1).ValueType Is GetType(Single)
        Dim Corpo As New Font("Arial", If(NCol > 14, 8, 10), GraphicsUnit.World)
        _Font = New Font(Corpo, FontStyle.Bold)
        For c = 1 To Colonne.Count
            LCol(c) = (e.PageBounds.Width - 90) \ NCol
            Stampa(e, c, 0, _Font, Brushes.DarkBlue, "C", Colonne(c - 1).HeaderText, CurrentY, False, Nothing, False)
        Next
        CurrentY += Corpo.GetHeight(e.Graphics) + 4
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), e.PageBounds.Width - 39, CInt(CurrentY))
        CurrentY += 4

        Do While UltimoR < Griglia.Rows.Count And CurrentY < Fondo - 30
            If Not Griglia.Rows(UltimoR).IsNewRow Then
                For c = 1 To Colonne.Count
                    Dim v As Object = Griglia.Rows(UltimoR).Cells(Colonne(c - 1).Index).Value
                    If Numerica(c) Then
                        TotOrdine(c) += ImportoDi(v)
                        Stampa(e, c, 0, Corpo, _defaultBrush, "D", ImportoTxt(ImportoDi(v)), CurrentY, False, Nothing, False)
                    Else
                        Stampa(e, c, 0, Corpo, _defaultBrush, "S", " " & TestoDi(v), CurrentY, False, Nothing, False)
                    End If
                Next
                CurrentY += Corpo.GetHeight(e.Graphics) + 3
            End If
            UltimoR += 1
        Loop

        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & CStr(UltimaPagina)
        If UltimoR < Griglia.Rows.Count Then
            e.HasMorePages = True
            Exit Sub
        End If
        e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), e.PageBounds.Width - 39, CInt(CurrentY))
        CurrentY += 5
        Stampa(e, 1, 0, _Font, _defaultBrush, "S", "TOTALE", CurrentY, False, Nothing, False)
        For c = 1 To Colonne.Count
            If Numerica(c) Then Stampa(e, c, 0, _Font, _defaultBrush, "D", ImportoTxt(TotOrdine(c)), CurrentY, False, Nothing, False)
        Next
        ' The grid stays as it is, so a new print starts again from its first row.
        UltimoR = 0
        e.HasMorePages = False
        PaginaCorrente = 1
    End Sub

    ' TipoStampa 8005 and 8008, on the rows of Frm_Operativo's Da_Ordinato_A_Fatturato_SAL_Cantiere.
    Private Sub StampaAutorizzatoOrdinato_DirezioneCantieri(ByVal e As PrintPageEventArgs)
        StampaCantiere(e, False)
    End Sub

    Private Sub StampaOrdinatoEseguito_DirezioneCantieri(ByVal e As PrintPageEventArgs)
        StampaCantiere(e, True)
    End Sub

    ''' <summary>
    ''' Direzione Cantieri lists per cost centre, where quote, order and SAL lines are matched on the
    ''' 5-character CME key in Notes. Autorizzato/Ordinato (Eseguito False): quote line with its
    ''' authorised amount, its orders and SAL. Ordinato/Eseguito (True): orders, their SAL and the
    ''' invoices of each SAL. Amounts repeat on the rows below them, so each is printed and counted
    ''' where its key first appears; subtotals per cost centre (SubtotaleCdC) and a grand total.
    ''' </summary>
    Private Sub StampaCantiere(ByVal e As PrintPageEventArgs, ByVal Eseguito As Boolean)
        Dim Fondo As Single = ImpostaPagina(e)
        If Eseguito Then
            TestataPagina(e, "DIREZIONE CANTIERI - ORDINATO / ESEGUITO", Frm_Operativo.ComboBox1.Text)
            IntestaColonne(e, {40, 80, 70, 250, 240, 100, 100, 100, 100}, {"CME", "Numero", "Data", "Fornitore", "Oggetto / SAL", "Ordinato", "Eseguito (SAL)", "Da eseguire", "Fatturato"}, 5)
        Else
            TestataPagina(e, "DIREZIONE CANTIERI - AUTORIZZATO / ORDINATO", Frm_Operativo.ComboBox1.Text)
            IntestaColonne(e, {40, 80, 70, 250, 240, 100, 100, 100, 100}, {"CME", "Numero", "Data", "Fornitore", "Oggetto", "Autorizzato", "Ordinato", "Da ordinare", "Eseguito (SAL)"}, 5)
        End If
        Dim ColOrdinato As Integer = If(Eseguito, 6, 7)
        Dim ColSAL As Integer = If(Eseguito, 7, 9)
        Dim Normale As New Font("Arial", 9, GraphicsUnit.World)
        Dim Grassetto As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        Dim Riga As Single = Normale.GetHeight(e.Graphics) + 4
        ' The group branch of the query has no Notes column.
        Dim ConCME As Boolean = False
        For c = 0 To RS.Fields.Count - 1
            If RS.Fields(c).Name = "Notes" Then ConCME = True
        Next

        Do While Not RS.EOF And CurrentY < Fondo - 90
            Dim CME As String = If(ConCME, TestoDi(RS("Notes").Value), "")
            Dim CdC As String = TestoDi(RS("CostCenter").Value)
            If CdC <> OldCostCenter Then
                If OldCostCenter <> "" Then SubtotaleCdC(e)
                TestaCdC(e, CdC, TestoDi(RS("CCDescription").Value))
                CurrentY += Riga + 2
                OldOfferta = ""
                OldOrdine = ""
            End If
            If Not Eseguito And TestoDi(RS("SuppQuotaId").Value) & "|" & CME <> OldOfferta Then
                OldOfferta = TestoDi(RS("SuppQuotaId").Value) & "|" & CME
                OldOrdine = ""
                Stampa(e, 1, 0, Grassetto, _defaultBrush, "S", CME, CurrentY, False, Nothing, False)
                Stampa(e, 2, 0, Grassetto, _defaultBrush, "S", TestoDi(RS("QuotationNo").Value), CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, Grassetto, _defaultBrush, "S", TestoDi(RS("QuotationDate").Value), CurrentY, False, Nothing, False)
                Stampa(e, 4, 0, Grassetto, _defaultBrush, "S", TestoDi(RS("Supplier").Value) & " " & TestoDi(RS("CompanyName").Value), CurrentY, False, Nothing, False)
                Stampa(e, 6, 0, Grassetto, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Autorizzato").Value)), CurrentY, False, Nothing, False)
                TotOrdine(6) += ImportoDi(RS("Autorizzato").Value)
                CurrentY += Riga
            End If
            Dim Ordine As String = TestoDi(RS("InternalOrdNo").Value)
            If Ordine <> "" And Ordine & "|" & CME <> OldOrdine Then
                OldOrdine = Ordine & "|" & CME
                OldNDocSAL = ""
                Dim F As Font = If(Eseguito, Grassetto, Normale)
                If Eseguito Then Stampa(e, 1, 0, F, _defaultBrush, "S", CME, CurrentY, False, Nothing, False)
                Stampa(e, 2, If(Eseguito, 0, 10), F, _defaultBrush, "S", Ordine, CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, F, _defaultBrush, "S", TestoDi(RS("DtaOrdine").Value), CurrentY, False, Nothing, False)
                Stampa(e, 4, If(Eseguito, 0, 10), F, _defaultBrush, "S", TestoDi(RS("SupplierOrdine").Value) & " " & TestoDi(RS("Fornitore").Value), CurrentY, False, Nothing, False)
                Stampa(e, 5, 0, F, _defaultBrush, "S", TestoDi(RS("OurReference").Value), CurrentY, False, Nothing, False)
                Stampa(e, ColOrdinato, 0, F, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Ordinato").Value)), CurrentY, False, Nothing, False)
                TotOrdine(ColOrdinato) += ImportoDi(RS("Ordinato").Value)
                CurrentY += Riga
            End If
            Dim SAL As String = TestoDi(RS("NDocSAL").Value)
            If SAL <> "" And SAL & "|" & CME <> OldNDocSAL Then
                OldNDocSAL = SAL & "|" & CME
                OldFatturaCantiere = ""
                Stampa(e, 2, 20, Normale, Brushes.DimGray, "S", "SAL " & TestoDi(RS("BillOfLadingNo").Value), CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, Normale, Brushes.DimGray, "S", TestoDi(RS("DocSALDate").Value), CurrentY, False, Nothing, False)
                Stampa(e, 5, 0, Normale, Brushes.DimGray, "S", TestoDi(RS("Description").Value), CurrentY, False, Nothing, False)
                Stampa(e, ColSAL, 0, Normale, Brushes.DimGray, "D", ImportoTxt(ImportoDi(RS("SAL").Value)), CurrentY, False, Nothing, False)
                TotOrdine(ColSAL) += ImportoDi(RS("SAL").Value)
                CurrentY += Riga
            End If
            Dim Fattura As String = TestoDi(RS("DocNo").Value)
            If Eseguito And SAL <> "" And Fattura <> "" And Fattura <> OldFatturaCantiere Then
                OldFatturaCantiere = Fattura
                Stampa(e, 2, 30, Normale, Brushes.DimGray, "S", "Fatt. " & Fattura, CurrentY, False, Nothing, False)
                Stampa(e, 3, 0, Normale, Brushes.DimGray, "S", TestoDi(RS("FATTDettDate").Value), CurrentY, False, Nothing, False)
                Stampa(e, 9, 0, Normale, Brushes.DimGray, "D", ImportoTxt(ImportoDi(RS("FatturatoDett").Value)), CurrentY, False, Nothing, False)
                TotOrdine(9) += ImportoDi(RS("FatturatoDett").Value)
                CurrentY += Riga
            End If
            RS.MoveNext()
        Loop

        If RS.EOF Then TotaleGeneraleCdC(e)
        ChiudiPagina(e)
    End Sub

    ''' <summary>
    ''' TipoStampa 9002. Quadro economico - operativo di commessa for the site management, one row
    ''' per cost centre of QryElenco (Frm_Operativo's RiepilogoFinanziario columns): level-1 CME
    ''' budget (CC_CME), ordered, executed and net invoiced with their shares, what is still to order
    ''' and to execute; no authorisations and no payments. Totals on the last page.
    ''' </summary>
    Private Sub RiepilogoFinanziarioDiCommessa_A4_DirezioneCantieri(ByVal e As PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "QUADRO ECONOMICO - OPERATIVO DI COMMESSA (DIREZIONE CANTIERI)", Frm_Operativo.ComboBox1.Text)
        Dim CodiceCommessa As String = Split(Frm_Operativo.ComboBox1.Text, " - ")(0)
        IntestaColonne(e, {60, 200, 90, 90, 45, 90, 90, 45, 45, 90, 90, 45}, {"Codice", "Descrizione", "CME", "Ordinato", "% CME", "Da ordinare", "Eseguito", "% Ord", "% CME", "Da eseguire", "Fatturato", "% Es."}, 2)

        Dim Normale As New Font("Calibri", 10, GraphicsUnit.World)
        Do While Not RS.EOF And CurrentY < Fondo - 60
            Dim RsCME As Recordset = ComandoDirezione("Select ISNULL(Sum(Importo), 0) as Budget from CC_CME as A left Join CC_CentriDiCosto as B on A.Codice = B.CME where B.Codice = ? and Livello = 1 and Commessa = ?", TestoDi(RS("Codice").Value), CodiceCommessa).Execute()
            Dim Budget As Double = If(RsCME.EOF, 0, ImportoDi(RsCME("Budget").Value))
            RsCME.Close()
            Dim Ordinato As Double = ImportoDi(RS("Contratti").Value)
            Dim SAL As Double = ImportoDi(RS("SAL").Value)
            Dim Fatturato As Double = ImportoDi(RS("Fatturato").Value) + ImportoDi(RS("Acconti").Value) + ImportoDi(RS("ResoAcconti").Value) + ImportoDi(RS("TAG").Value) + ImportoDi(RS("ResoTAG").Value)
            TotOrdine(3) += Budget
            TotOrdine(4) += Ordinato
            TotOrdine(7) += SAL
            TotOrdine(11) += Fatturato
            Stampa(e, 1, 0, Normale, _defaultBrush, "S", TestoDi(RS("Codice").Value), CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, Normale, _defaultBrush, "S", TestoDi(RS("Descrizione").Value).ToUpper, CurrentY, False, Nothing, False)
            RigaQuadroCantiere(e, Normale, Budget, Ordinato, SAL, Fatturato)
            CurrentY += Normale.GetHeight(e.Graphics) + 5
            RS.MoveNext()
        Loop

        If RS.EOF Then
            Dim Totale As New Font("Calibri", 10, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawLine(Pens.Black, 45, CInt(CurrentY), 1130, CInt(CurrentY))
            CurrentY += 8
            Stampa(e, 2, 0, Totale, _defaultBrush, "S", "TOTALE COSTI VARIABILI", CurrentY, False, Nothing, False)
            RigaQuadroCantiere(e, Totale, TotOrdine(3), TotOrdine(4), TotOrdine(7), TotOrdine(11))
        End If
        ChiudiPagina(e)
    End Sub

    ' Columns 3-12 of the 9002 layout for one cost centre or for the totals.
    Private Sub RigaQuadroCantiere(ByVal e As PrintPageEventArgs, ByVal F As Font, ByVal Budget As Double, ByVal Ordinato As Double, ByVal SAL As Double, ByVal Fatturato As Double)
        Dim Testi() As String = {ImportoTxt(Budget), ImportoTxt(Ordinato), PercDi(Ordinato, Budget), ImportoTxt(Budget - Ordinato), ImportoTxt(SAL), PercDi(SAL, Ordinato), PercDi(SAL, Budget), ImportoTxt(Ordinato - SAL), ImportoTxt(Fatturato), PercDi(Fatturato, SAL)}
        For c = 3 To 12
            Stampa(e, c, 0, F, _defaultBrush, "D", Testi(c - 3), CurrentY, False, Nothing, False)
        Next
    End Sub

    ''' <summary>
    ''' TipoStampa 9010. CME/Autorizzato on the rows of Frm_Operativo's Budget_AutorizzatoCantiere:
    ''' per cost centre its budget (Amount, repeated on each row, counted once) and the authorised
    ''' quote lines with their CME key; subtotal budget / authorised / still to authorise per cost
    ''' centre and a grand total.
    ''' </summary>
    Private Sub StampaBudgetAutorizzato_DirezioneCantieri(ByVal e As PrintPageEventArgs)
        Dim Fondo As Single = ImpostaPagina(e)
        TestataPagina(e, "DIREZIONE CANTIERI - CME / AUTORIZZATO", Frm_Operativo.ComboBox1.Text)
        IntestaColonne(e, {40, 80, 70, 250, 240, 100, 100, 100, 100}, {"CME", "Offerta", "Data", "Fornitore", "Descrizione", "Budget", "Autorizzato", "Da autorizzare", ""}, 5)
        Dim Normale As New Font("Arial", 9, GraphicsUnit.World)
        Dim Riga As Single = Normale.GetHeight(e.Graphics) + 4
        Do While Not RS.EOF And CurrentY < Fondo - 90
            Dim CdC As String = TestoDi(RS("CostCenter").Value)
            If CdC <> OldCostCenter Then
                If OldCostCenter <> "" Then SubtotaleCdC(e)
                TestaCdC(e, CdC, TestoDi(RS("CCDescription").Value))
                Stampa(e, 6, 0, _Font, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("Amount").Value)), CurrentY, False, Nothing, False)
                TotOrdine(6) += ImportoDi(RS("Amount").Value)
                CurrentY += Riga + 2
            End If
            Stampa(e, 1, 0, Normale, _defaultBrush, "S", TestoDi(RS("CME").Value), CurrentY, False, Nothing, False)
            Stampa(e, 2, 0, Normale, _defaultBrush, "S", TestoDi(RS("QuotationNo").Value), CurrentY, False, Nothing, False)
            Stampa(e, 3, 0, Normale, _defaultBrush, "S", TestoDi(RS("QuotationDate").Value), CurrentY, False, Nothing, False)
            Stampa(e, 4, 0, Normale, _defaultBrush, "S", TestoDi(RS("Supplier").Value) & " " & TestoDi(RS("CompanyName").Value), CurrentY, False, Nothing, False)
            Stampa(e, 5, 0, Normale, _defaultBrush, "S", TestoDi(RS("Description").Value), CurrentY, False, Nothing, False)
            Stampa(e, 7, 0, Normale, _defaultBrush, "D", ImportoTxt(ImportoDi(RS("TaxableAmount").Value)), CurrentY, False, Nothing, False)
            TotOrdine(7) += ImportoDi(RS("TaxableAmount").Value)
            CurrentY += Riga
            RS.MoveNext()
        Loop

        If RS.EOF Then TotaleGeneraleCdC(e)
        ChiudiPagina(e)
    End Sub

End Class
