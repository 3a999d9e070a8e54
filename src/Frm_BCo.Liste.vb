Imports ADODB

''' <summary>
''' Caricamento della finestra BCo: aziende, anni e mesi, commesse, conti del budget (ListView1),
''' voci del conto (ListView2), mesi della voce (ListView3), movimenti da associare (ListView4) e
''' movimenti associati (ListView5). Le colonne seguono le letture dei gestori: la colonna 0 è
''' vuota (riempio_elenco_Fisso), la colonna k della query è SubItems(k + 1).
''' </summary>
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>Importi Dare/Avere scritti come 1.234,56, come nelle liste di CancellaRisconti.</summary>
    Private Const DareAvere As String = "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Dare, " &
        "Replace(Replace(Replace((CAST(CONVERT(varchar, CAST(Cast(Case When TblA.DebitCreditSign = 4980737 then Abs(Amount) else 0 End as Decimal(15,2)) AS money), 1) AS varchar)),',','/'),'.',','),'/','.') as Avere, "

    Private Sub Frm_BCo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Rs As New Recordset

        ' Le aziende sono scritte "Codice - Descrizione": i gestori leggono il codice con Substring(0, 2).
        Rs.Open("Select Codice, Descrizione from AA_Aziende where SequenzaReport >= 0 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            ComboBox1.Items.Add(Rs.Fields("Codice").Value & " - " & Rs.Fields("Descrizione").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()

        For Anno As Integer = 2010 To 2040
            ComboBox3.Items.Add(Anno.ToString)
            ComboBoxModificaAC.Items.Add(Anno.ToString)
            ComboBoxModificaAF.Items.Add(Anno.ToString)
        Next
        For Mese As Integer = 1 To 12
            ComboBoxModificaMF.Items.Add(Mese.ToString)
            ComboBoxMeseInizio.Items.Add(Mese.ToString)
            ComboBoxMeseFine.Items.Add(Mese.ToString)
            ComboBoxConsuntiva.Items.Add(Mese.ToString)
        Next
        ComboBox3.Text = Year(Now).ToString
        Inizio = False
    End Sub

    ''' <summary>
    ''' Legge dall'anagrafica il database ERP e il flag BC dell'azienda scelta, poi carica
    ''' commesse e conti.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "" Then Exit Sub
        Dim Rs As Recordset = ComandoSql("Select DatabaseName, BC from AA_Aziende where Codice = ?", ComboBox1.Text.Substring(0, 2)).Execute()
        nDataBase = Rs.Fields("DatabaseName").Value & ""
        BC = Rs.Fields("BC").Value <> 0
        Rs.Close()
        CaricaCommesse()
    End Sub

    ''' <summary>
    ''' Commesse con budget dell'azienda nell'anno scelto (ComboBox2), quindi i loro conti.
    ''' </summary>
    Private Sub CaricaCommesse()
        If ComboBox1.Text = "" OrElse Val(ComboBox3.Text) = 0 Then Exit Sub
        Dim Rs As Recordset = ComandoSql("Select Commessa from BCO_MovBudgetRD where Azienda = ? and Anno = ? Group By Commessa Order By Commessa", ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text)).Execute()
        ComboBox2.Items.Clear()
        ComboBox2.Text = ""
        Do While Not Rs.EOF
            ComboBox2.Items.Add(Rs.Fields("Commessa").Value & "")
            Rs.MoveNext()
        Loop
        Rs.Close()
        If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = 0
        CaricaLista(TextBox2.Text)
    End Sub

    ''' <summary>
    ''' ListView1, conti a budget di azienda, commessa (di tutte con "Tutte le commesse", CheckBox2)
    ''' e anno il cui codice o descrizione contiene Filtro: 1 Conto, 2 Descrizione, 3 BudgetIniziale,
    ''' 4 Budget (somma dei mesi delle voci).
    ''' </summary>
    Private Sub CaricaLista(Filtro As String)
        Dim Valori As New List(Of Object)
        Dim Sql As String

        For Each Lista As ListView In New ListView() {ListView1, ListView2, ListView3, ListView4, ListView5}
            Lista.Items.Clear()
        Next
        If ComboBox1.Text = "" OrElse Val(ComboBox3.Text) = 0 Then Exit Sub

        Sql = "Select A.PdC as Conto, Max(P.Description) as Descrizione, Cast(Sum(A.ImportoBGTInizio) as Decimal(15,2)) as BudgetIniziale, " &
              "Cast(Sum(Coalesce((Select Sum(T.ImportoBudget) from BCO_MovBudgetRDVoci as V inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov " &
              "where V.Azienda = A.Azienda and V.Commessa = A.Commessa and V.Anno = A.Anno and V.PdC = A.PdC), 0)) as Decimal(15,2)) as Budget from BCO_MovBudgetRD as A "
        If BC = False Then
            Sql &= "Left Join " & nDataBase & ".dbo.MA_ChartOfAccounts as P on A.PdC = P.Account "
        Else
            Sql &= "Left Join (Select Conto as Account, Max(Descri) as Description from BCO_ZRiclassifica_PDC_DB where Id_AZ = ? Group By Conto) as P on A.PdC = P.Account "
            Valori.Add(ComboBox1.Text.Substring(0, 2))
        End If
        Sql &= "where A.Azienda = ? and (A.Commessa = ? or ? = 1) and A.Anno = ? and (A.PdC like ? or P.Description like ?) Group By A.PdC Order By A.PdC"
        Valori.AddRange(New Object() {ComboBox1.Text.Substring(0, 2), ComboBox2.Text, If(CheckBox2.Checked, 1, 0), CInt(ComboBox3.Text), "%" & Filtro & "%", "%" & Filtro & "%"})

        RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView1, "")
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' ListView2, voci del conto scelto in ListView1: 1 IdMov, 2 CliFor, 3 Descri, 4 TipoManFin,
    ''' 5 SpostaMesi, 6 PercIVA, 7 Budget (somma dei mesi). Torna selezionata la voce
    ''' UltimoIdMovCreato. Ricarica anche ListView4, i movimenti del conto da associare la cui
    ''' nota (RadioButton1) o riferimento (RadioButton2) contiene TextBox1.
    ''' </summary>
    Private Sub SelezionaConto()
        Dim Valori As New List(Of Object)
        Dim Sql As String

        For Each Lista As ListView In New ListView() {ListView2, ListView3, ListView4, ListView5}
            Lista.Items.Clear()
        Next
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)
        Dim Conto As String = ListView1.SelectedItems(0).SubItems(1).Text

        Sql = "Select V.IdMov, V.CliFor, V.Descri, V.TipoManFin, V.SpostaMesi, V.PercIVA, Cast(Coalesce(Sum(T.ImportoBudget), 0) as Decimal(15,2)) as Budget " &
              "from BCO_MovBudgetRDVoci as V Left Join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where V.Azienda = ? and V.Commessa = ? and V.Anno = ? and V.PdC = ? " &
              "Group By V.IdMov, V.CliFor, V.Descri, V.TipoManFin, V.SpostaMesi, V.PercIVA Order By V.IdMov"
        RSElenco.Open(ComandoSql(Sql, Azienda, ComboBox2.Text, CInt(ComboBox3.Text), Conto), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView2, "")
        RSElenco.Close()
        For Each Voce As ListViewItem In ListView2.Items
            If Voce.SubItems(1).Text = CStr(UltimoIdMovCreato) Then Voce.Selected = True
        Next

        ' Movimenti del conto, della commessa e dell'anno non ancora associati: EntryId è SubItems(9).
        Sql = "Select Case when TblA.CodeType = 7995394 then 'P' else 'C' End as TP, TblB.CustSupp, TblA.AccrualDate as DtaComp, RefNo as NrRif, Perc, " & DareAvere &
              "Case when TblA.Notes <> '' then TblA.Notes else TblB.Notes End as NoteSTD, TblA.EntryId, TblA.Line " & Fonte(Valori) &
              "LEFT JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna And TblA.Line = TblC.Riga and TblC.Azienda = ? and Anno = ? " &
              "where TblA.Account = ? and TblA.Job = ? and Year(TblA.AccrualDate) = ? and IdMovAna is Null and TblA.CodeType <> 7995392 " &
              "and Coalesce(" & If(RadioButton2.Checked, "RefNo", "Case when TblA.Notes <> '' then TblA.Notes else TblB.Notes End") & ", '') like ? order by TblA.AccrualDate"
        Valori.AddRange(New Object() {Azienda, CInt(ComboBox3.Text), Conto, ComboBox2.Text, CInt(ComboBox3.Text), "%" & TextBox1.Text & "%"})
        RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView4, "")
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' ListView3, mesi della voce scelta in ListView2: 1 AnnoComp, 2 MeseComp, 3 AnnoFin, 4 MeseFin,
    ''' 5 Budget, 6 Consuntivo, 7 Differenza; ListView5, movimenti associati alla voce (EntryId è
    ''' SubItems(9)).
    ''' </summary>
    Private Sub SelezionaVoce()
        Dim Valori As New List(Of Object)
        Dim Sql As String

        ListView3.Items.Clear()
        ListView5.Items.Clear()
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)
        Dim IdMov As Long = CLng(ListView2.SelectedItems(0).SubItems(1).Text)

        Sql = "Select AnnoComp, MeseComp, AnnoFin, MeseFin, Cast(ImportoBudget as Decimal(15,2)) as Budget, Cast(0 as Decimal(15,2)) as Consuntivo, " &
              "Cast(ImportoBudget as Decimal(15,2)) as Differenza from BCO_MovBudgetRDVociTempi where IdMov = ? Order By MeseComp"
        RSElenco.Open(ComandoSql(Sql, IdMov), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView3, "")
        RSElenco.Close()

        ' Consuntivo per mese dei movimenti associati (segni come in CancellaRisconti).
        Sql = "Select -Sum(Cast(Case When TblA.DebitCreditSign = 4980736 then Amount else 0 End as Decimal(15,2))) " & If(BC, "-", "+") &
              " Sum(Cast(Case When TblA.DebitCreditSign = 4980737 then Amount else 0 End as Decimal(15,2))) as Importo, Month(TblA.AccrualDate) as Mese " & Fonte(Valori) &
              "INNER JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and TblC.Anno = ? " &
              "WHERE TblC.Azienda = ? and TblA.CodeType <> 7995392 and TblC.IdMov = ? Group By Month(TblA.AccrualDate)"
        Valori.AddRange(New Object() {CInt(ComboBox3.Text), Azienda, IdMov})
        RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Valori.Clear()
        Do While Not RSElenco.EOF
            For Each Mese As ListViewItem In ListView3.Items
                If Val(Mese.SubItems(2).Text) = RSElenco("Mese").Value Then
                    Mese.SubItems(6).Text = Format(RSElenco("Importo").Value, "#,##0.00")
                    Mese.SubItems(7).Text = Format(CDbl(Mese.SubItems(5).Text) - RSElenco("Importo").Value, "#,##0.00")
                End If
            Next
            RSElenco.MoveNext()
        Loop
        RSElenco.Close()

        Sql = "Select TP, Centro, DtaComp, NrRif, Perc, Dare, Avere, NoteSTD, EntryId FROM (Select Case when TblA.CodeType = 7995394 then 'P' else 'C' End as TP, " &
              "CostCenter as Centro, TblA.AccrualDate as DtaComp, RefNo as NrRif, Cast(Perc as Decimal(10,2)) as Perc, " & DareAvere &
              "Case when TblA.Notes <> '' then TblA.Notes else TblB.Notes End as NoteSTD, TblA.EntryId " & Fonte(Valori) &
              "INNER JOIN BCO_MovBudgetRDVociMovAnaR as TblC on TblA.EntryId = TblC.IdMovAna and TblA.Line = TblC.Riga and TblC.Anno = ? and TblC.Azienda = ? " &
              "WHERE TblA.Job = ? and TblC.IdMov = ? and TblA.CodeType <> 7995392) as TblX Group by TP, Centro, DtaComp, NrRif, Perc, Dare, Avere, NoteSTD, EntryId Order by DtaComp"
        Valori.AddRange(New Object() {CInt(ComboBox3.Text), Azienda, ComboBox2.Text, IdMov})
        RSElenco.Open(ComandoSql(Sql, Valori.ToArray()), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco_Fisso(Me, "", ListView5, "")
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' FROM delle righe di analitica dell'azienda come TblA (EntryId, Line, Job, Account, CodeType,
    ''' CostCenter, AccrualDate, RefNo, Perc, Notes, DebitCreditSign, Amount) e TblB (Notes,
    ''' CustSupp): dal database ERP, o per le aziende BC dai movimenti industriali. Aggiunge a
    ''' Valori i parametri che usa.
    ''' </summary>
    Private Function Fonte(Valori As List(Of Object)) As String
        If BC = False Then
            Return "FROM " & nDataBase & ".dbo.MA_CostAccEntriesDetail as TblA LEFT JOIN " & nDataBase & ".dbo.MA_CostAccEntries as TblB on TblA.EntryId = TblB.EntryId "
        End If
        Valori.AddRange(New Object() {ComboBox2.Text, ComboBox1.Text.Substring(0, 2), ComboBox1.Text.Substring(0, 2)})
        Return "FROM (SELECT *, Id AS EntryId, 0 AS Line, ? AS Job, 0 AS CodeType, '' AS CostCenter, ValueDate AS AccrualDate, Id AS RefNo, 0 AS Perc, NoteSTD AS Notes FROM " &
               "BC_MovimentiIndustriale as A LEFT JOIN (SELECT Azienda as Aziendax, Id AS IdCOGEx, Descrizione AS NoteSTD FROM BC_MovimentiCoGe) AS B ON A.IdCOGE = B.IdCOGEx and A.Azienda = B.Aziendax WHERE Azienda = ?) AS TblA " &
               "Left Join (Select Id, '' as Notes, '' as CustSupp from BC_MovimentiIndustriale where Azienda = ?) as TblB on TblA.Id = TblB.Id "
    End Function

End Class
