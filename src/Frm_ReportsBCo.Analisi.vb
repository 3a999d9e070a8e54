Imports ADODB

Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    ' The analyses of the window that list their rows in Frmelenco (or export them to Excel): the
    ' archive by job, the consolidated reclassified detail, the account balances, the movements and
    ' interest of the intragroup statement (Button24), the customers' statements; and the rate of
    ' the statement, kept in AA_Parametri 16. Values go in as parameters or session variables.

    ' Lists QryElenco, or the command given, in Frmelenco.
    Private Sub Elenca(ByVal Titolo As String, Optional ByVal Cmd As Command = Nothing)
        If Cmd Is Nothing Then RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly) Else RSElenco.Open(Cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, Titolo, 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    ' "Analisi dati per commessa": the archive of "Data riferimento" of the company by Ordine, Liv0,
    ' Descri and job ('' general, 'C' job) of BCO_ZAggregaCosti_Commesse; its sample date and
    ' company become @Data1 and @Azienda, its table the archive of that date (01/01: the budget).
    Private Sub Button26_Click(sender As Object, e As EventArgs) Handles Button26.Click
        If ControllaAzienda() = False Then Exit Sub
        Variabili(ComboDataTrim.Text, "")
        QryElenco = QryAnalisiPerCommessa().Replace("'31/10/2023'", "@Data1").Replace("'IE'", "@Azienda").Replace("BCO_ArchivioBudgetDinamico", Archivio(ComboDataTrim.Text))
        Elenca("Analisi dati per commessa")
    End Sub

    ' "Dettaglio consolidato riclassificato": EsportaAXls on the archive of "Data riferimento", one
    ' row per account, one amount column per group company (SequenzaReport from 1, in that order).
    ' EsportaAXls subtotals each time field 0 changes (here the number of the group Liv0/RiclAgg)
    ' and totals each category of field 2 (DescriLivo of BCO_ZAggregaCosti: "COSTI VARIABILI" …).
    Private Sub Button29_Click(sender As Object, e As EventArgs) Handles Button29.Click
        Dim Imposta As String = "Set @Data1 = CONVERT(VARCHAR, ?, 103)"
        Dim Valori As New List(Of Object) From {ComboDataTrim.Text}
        Dim Colonne As String = ""
        Dim Rs As New Recordset
        Rs.Open("Select Codice from AA_Aziende where SequenzaReport >= 1 Order By SequenzaReport", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            Valori.Add(Rs!Codice.Value)
            Imposta &= ", @A" & Valori.Count & " = ?"
            Colonne &= ", SUM(CASE WHEN A.Azienda = @A" & Valori.Count & " THEN A.ImportoBudget ELSE 0 END) AS [" & Rs!Codice.Value & "]"
            Rs.MoveNext()
        Loop
        Rs.Close()
        Comando(Imposta, Valori.ToArray()).Execute()
        EsportaAXls("SELECT DENSE_RANK() OVER (ORDER BY D.Liv0, B.RiclAgg) AS Gruppo, ISNULL(D.Liv0, '') AS Liv0, ISNULL(D.DescriLivo, '') AS DescriLivo, " &
            "B.RiclAgg AS DescriLiv, B.Riclassifica, A.Pdc, MAX(B.Descri) AS Descri" & Colonne & " FROM " & Archivio(ComboDataTrim.Text) & " AS A " &
            "JOIN AA_Aziende AS Z ON A.Azienda = Z.Codice JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az AND A.Pdc = B.Conto " &
            "LEFT JOIN BCO_ZAggregaCosti AS D ON B.Riclassifica = D.Liv2 " &
            "WHERE CONVERT(VARCHAR, A.DataArchiviazione, 103) = @Data1 AND Z.SequenzaReport >= 1 AND B.RiclAgg <> 'ZZ' " &
            "GROUP BY D.Liv0, D.DescriLivo, B.RiclAgg, B.Riclassifica, A.Pdc ORDER BY 1, B.Riclassifica, A.Pdc")
    End Sub

    ' "Saldi conti contabili": the balances of "Genera bilancio per PROFIS" (Frm_BCo), actual entries
    ' only, for the year of "Data riferimento" up to "Mese fine".
    Private Sub Button28_Click(sender As Object, e As EventArgs) Handles Button28.Click
        If ControllaAzienda() = False Then Exit Sub
        QryElenco = Frm_BCo.SaldiPerConto(ComboBox1.Text.Substring(0, 2), CInt(ComboDataTrim.Text.Substring(6, 4)), CInt(ComboBoxMeseFine.Text), "and Nature <> '9306113' ")
        Elenca("Saldi conti contabili")
    End Sub

    ' "Check movimenti": the movements the statement (Button24) reads for the account and year, the
    ' company's ERP journal or, for AB and SL as there, BC_MovimentiCoGe.
    Private Sub Button32_Click(sender As Object, e As EventArgs) Handles Button32.Click
        If ControllaAzienda() = False Then Exit Sub
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)
        Dim Sql As String = "Select FORMAT(ValueDate, 'dd-MM-yyyy') as DataValuta, " &
            "Cast(Case when DebitCreditSign = 4980736 then Amount else 0 End as Decimal(10,2)) as Dare, " &
            "Cast(Case when DebitCreditSign = 4980737 then Amount else 0 End as Decimal(10,2)) as Avere, "
        Dim Valori As New List(Of Object) From {CInt(Val(ComboBox4.Text)), ComboBox3.Text.Substring(0, 12)}
        If Azienda = "AB" Or Azienda = "SL" Then
            Sql &= "Id, Descrizione from BC_MovimentiCoGe where Year(ValueDate) = ? and Account = ? and Azienda = ?"
            Valori.Add(Azienda)
        Else
            Sql &= "JournalEntryId as Id, Notes as Descrizione from " & NDataBase & ".dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = ? and Account = ?"
        End If
        Elenca("Movimenti del conto " & ComboBox3.Text, Comando(Sql & " Order By ValueDate, Id", Valori.ToArray()))
    End Sub

    ' "Calcola": the interest of the statement (account, year, rate, "Calcola Budget") totalled per
    ' month. The statement's closing ORDER BY is dropped: SQL Server takes none in a derived table.
    Private Sub Button23_Click(sender As Object, e As EventArgs) Handles Button23.Click
        Dim Qry As String = QryEstrattoConto()
        If Qry = "" Then Exit Sub
        Qry = Qry.Substring(0, InStrRev(Qry, "Order By", , CompareMethod.Text) - 1)
        QryElenco = "Select Mese, Sum(Interessi) as Interessi from (" & Qry & ") as Tbl where Mese <> 0 Group By Mese Order By Mese"
        Elenca("Interessi per mese " & ComboBox3.Text)
    End Sub

    ' "Analisi dei crediti da clienti": the rows of the customers' payment schedules (CustSuppType
    ' 3211264, as FrmMDI reads them) in the company's ERP that are still open, i.e. whose
    ' instalments and collections (Dare/Avere by DebitCreditSign) do not balance.
    Private Function CreditiClienti(ByVal Colonne As String, ByVal Fine As String) As String
        Return "Select A.CustSupp as Cliente, ISNULL(C.CompanyName, '') as RagioneSociale, " & Colonne & " from " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A " &
            "Left Join " & NDataBase & ".dbo.MA_PyblsRcvbls as P on A.PymtSchedId = P.PymtSchedId " &
            "Left Join " & NDataBase & ".dbo.MA_CustSupp as C on A.CustSupp = C.CustSupp and C.CustSuppType = 3211264 " &
            "where A.CustSuppType = 3211264 and A.PymtSchedId in (Select PymtSchedId from " & NDataBase & ".dbo.MA_PyblsRcvblsDetails " &
            "where CustSuppType = 3211264 Group By PymtSchedId having Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) <> 0) " & Fine
    End Function

    Private Const Dare As String = "Cast(Case when A.DebitCreditSign = 4980736 then A.Amount else 0 End as Decimal(15,2))"
    Private Const Avere As String = "Cast(Case when A.DebitCreditSign = 4980737 then A.Amount else 0 End as Decimal(15,2))"

    ' "Estratto conto dettagliato": each instalment and collection of the open schedules.
    Private Sub Button31_Click(sender As Object, e As EventArgs) Handles Button31.Click
        If ControllaAzienda() = False Then Exit Sub
        QryElenco = CreditiClienti("A.PymtSchedId as Partita, FORMAT(P.DocumentDate, 'dd-MM-yyyy') as DataDocumento, FORMAT(A.InstallmentDate, 'dd-MM-yyyy') as Scadenza, " &
            Dare & " as Dare, " & Avere & " as Avere", "Order By A.CustSupp, A.PymtSchedId, A.InstallmentDate")
        Elenca("Estratto conto dettagliato clienti")
    End Sub

    ' "Estratto conto sintetico" (hidden): the same, one row per customer with its balance.
    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click
        If ControllaAzienda() = False Then Exit Sub
        QryElenco = CreditiClienti("Sum(" & Dare & ") as Dare, Sum(" & Avere & ") as Avere, Sum(" & Dare & " - " & Avere & ") as Saldo",
            "Group By A.CustSupp, C.CompanyName Order By A.CustSupp")
        Elenca("Estratto conto sintetico clienti")
    End Sub

    ' The rate "Tasso" of the statement, which the Load reads from AA_Parametri 16: a rate typed in
    ' the field (not the designer's or the Load's text) is kept there as the Load reads it back (a
    ' number in the current culture).
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        Dim Tasso As Double
        If Not TextBox2.Focused OrElse Not Double.TryParse(TextBox2.Text, Tasso) Then Exit Sub
        Comando("Update AA_Parametri set Valore = ? where Id = 16", CStr(Tasso)).Execute()
    End Sub

End Class
