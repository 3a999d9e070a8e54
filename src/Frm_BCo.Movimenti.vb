Imports ADODB

''' <summary>
''' Gestori di Frm_BCo sui movimenti contabili e sulle liste di controllo: risconto e competenze
''' della riga di ListView4, associazione per ID, mesi allineati al consuntivo, manifestazioni
''' finanziarie ricalcolate, liste dei menu Check(s) e BC, righe BCo per la contabilità BC,
''' movimenti dell'home banking, note dei movimenti sotto il mouse e tasti di liste e campi.
''' </summary>
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' La riga di primanota (MA_JournalEntriesGLDetail) del movimento scelto in ListView4 (EntryId
    ''' SubItems(9)), dal suo movimento analitico (CRRefId/CRRefSubId), con il periodo d'uso e lo
    ''' stato del risconto (BCO_PNotaRGenRisc). Nothing, detto il perché, se manca.
    ''' </summary>
    Private Function RigaPrimanota() As Recordset
        If ListView4.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la riga......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Return Nothing
        End If
        If BC Then
            MsgBox("Operazione non consentita per gli alberghi......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Return Nothing
        End If
        Dim Rs As Recordset = ComandoSql("Select A.CRRefId, A.CRRefSubId, B.StartingOfUseDate, B.EndingOfUseDate, C.Stato from " & nDataBase & ".dbo.MA_CostAccEntries as A " &
                                         "inner join " & nDataBase & ".dbo.MA_JournalEntriesGLDetail as B on A.CRRefId = B.JournalEntryId and A.CRRefSubId = B.SubId " &
                                         "left join BCO_PNotaRGenRisc as C on A.CRRefId = C.IdPNota and A.CRRefSubId = C.Riga and C.Azienda = ? where A.EntryId = ?",
                                         ComboBox1.Text.Substring(0, 2), CLng(ListView4.SelectedItems(0).SubItems(9).Text)).Execute()
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Riga senza primanota......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Return Nothing
        End If
        Return Rs
    End Function

    ''' <summary>Una data d'uso della primanota come gg/mm/aaaa; "" se manca (vuota o dell'anno 1799).</summary>
    Private Shared Function DataUso(Valore As Object) As String
        If IsDBNull(Valore) OrElse Year(CDate(Valore)) = 1799 Then Return ""
        Return Format(CDate(Valore), "dd/MM/yyyy")
    End Function

    ''' <summary>
    ''' Risconta: il risconto (GeneraRisconti, come la creazione automatica dei risconti) della riga
    ''' di primanota del movimento scelto in ListView4, se ha il periodo d'uso e non è già
    ''' riscontata; poi ricarica le liste. "Cancella risconti" (Button25) fa il contrario.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Dim Rs As Recordset = RigaPrimanota()
        If Rs Is Nothing Then Exit Sub
        Dim IdPNota As Long = Rs("CRRefId").Value
        Dim SubId As Integer = Rs("CRRefSubId").Value
        Dim Messaggio As String = ""
        If Rs("Stato").Value & "" = "OK" Then
            Messaggio = "Riga già riscontata......"
        ElseIf DataUso(Rs("StartingOfUseDate").Value) = "" Or DataUso(Rs("EndingOfUseDate").Value) = "" Then
            Messaggio = "Assegnare prima le competenze della riga......"
        End If
        Rs.Close()
        If Messaggio <> "" Then
            MsgBox(Messaggio, MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        GeneraRisconti(ComboBox1.Text.Substring(0, 2), nDataBase, IdPNota, SubId, ComboBox1.Text.Substring(0, 2) & "-" & ComboBox3.Text)
        Button23_Click(sender, e)
    End Sub

    ''' <summary>Genera risconti provvisori: la creazione automatica dei risconti per la sola azienda scelta.</summary>
    Private Sub GeneraRiscontiProvvisoriToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GeneraRiscontiProvvisoriToolStripMenuItem.Click
        If nDataBase = "" Then
            MsgBox("Scegliere l'azienda su cui operare!")
            ComboBox1.Focus()
            Exit Sub
        End If
        ToolStripMenuItem8_Click_1(sender, e)
    End Sub

    ''' <summary>
    ''' Assegna/Gestisci competenze (e il pulsante nascosto Button16): chiede inizio e fine del
    ''' periodo di competenza del movimento scelto in ListView4 e li scrive sulla sua riga di
    ''' primanota (StartingOfUseDate/EndingOfUseDate, che leggono i risconti e i controlli delle date).
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click, Button16.Click
        Dim Rs As Recordset = RigaPrimanota()
        If Rs Is Nothing Then Exit Sub
        Dim IdPNota As Long = Rs("CRRefId").Value
        Dim SubId As Integer = Rs("CRRefSubId").Value
        Dim Dal As String = DataUso(Rs("StartingOfUseDate").Value)
        Dim Al As String = DataUso(Rs("EndingOfUseDate").Value)
        Rs.Close()
        Dal = InputBox("Data inizio competenza (gg/mm/aaaa):", "Assegna competenze", Dal)
        If Dal = "" Then Exit Sub
        Al = InputBox("Data fine competenza (gg/mm/aaaa):", "Assegna competenze", Al)
        If Not IsDate(Dal) Or Not IsDate(Al) OrElse CDate(Al) < CDate(Dal) Then
            MsgBox("Periodo non valido", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ComandoSql("Update " & nDataBase & ".dbo.MA_JournalEntriesGLDetail set StartingOfUseDate = ?, EndingOfUseDate = ? where JournalEntryId = ? and SubId = ?",
                   Format(CDate(Dal), "yyyy-MM-dd"), Format(CDate(Al), "yyyy-MM-dd"), IdPNota, SubId).Execute()
        MsgBox("Operazione terminata")
    End Sub

    ''' <summary>
    ''' Associa per ID (e Servizi › "Associa scritture per numero ID"): chiede il numero del
    ''' movimento analitico (EntryId; per le aziende BC l'Id del movimento industriale) e ne
    ''' associa tutte le righe alla voce scelta in ListView2, come "Associa righe".
    ''' </summary>
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click, ToolStripMenuItem14.Click
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare la voce a cui associare le righe.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        Dim Id As String = InputBox("Inserire il numero identificativo (ID) del movimento da associare", "Associa scritture per numero ID", 0)
        If Val(Id) = 0 Then Exit Sub
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        AssociaRighe(CLng(Val(Id)))
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>
    ''' Allinea costi: i mesi della voce scelta fino a "Consuntiva al mese" prendono come budget e
    ''' consuntivo l'importo dei movimenti associati (la colonna Consuntivo di ListView3, quello che
    ''' il "Test di spalma automatico" confronta col budget); poi ricarica.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If ListView2.SelectedItems.Count = 0 Or Val(ComboBoxConsuntiva.Text) < 1 Then
            MsgBox("Selezionare la voce e il mese fino a cui consuntivare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        SelezionaVoce()
        For Each Mese As ListViewItem In ListView3.Items
            If Val(Mese.SubItems(2).Text) <= Val(ComboBoxConsuntiva.Text) Then
                Dim Importo As String = Str(CDbl(Mese.SubItems(6).Text))
                ComandoSql("Update BCO_MovBudgetRDVociTempi set ImportoBudget = ?, ImportoCons = ? where IdMov = ? and MeseComp = ?",
                           Importo, Importo, UltimoIdMovCreato, CInt(Mese.SubItems(2).Text)).Execute()
            End If
        Next
        SelezionaConto()
        SelezionaVoce()
    End Sub

    ''' <summary>
    ''' Ricalcola manifestazioni finanziarie: anno e mese finanziario di ogni mese della voce scelta
    ''' tornano la competenza spostata di "Sposta mesi" della voce, come li scrive Genera.
    ''' </summary>
    Private Sub CmdManFin_Click(sender As Object, e As EventArgs) Handles CmdManFin.Click
        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una ""Voce"" da ricalcolare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        UltimoIdMovCreato = CLng(ListView2.SelectedItems(0).SubItems(1).Text)
        Dim Sposta As Integer = CInt(Val(ListView2.SelectedItems(0).SubItems(5).Text))
        SelezionaVoce()
        For Each Mese As ListViewItem In ListView3.Items
            Dim Fin As Date = New Date(CInt(Mese.SubItems(1).Text), CInt(Mese.SubItems(2).Text), 1).AddMonths(Sposta)
            ComandoSql("Update BCO_MovBudgetRDVociTempi set AnnoFin = ?, MeseFin = ? where IdMov = ? and MeseComp = ?",
                       Fin.Year, Fin.Month, UltimoIdMovCreato, CInt(Mese.SubItems(2).Text)).Execute()
        Next
        SelezionaVoce()
    End Sub

    ''' <summary>L'anno delle liste e dei lavori su tutte le aziende: il parametro 19.</summary>
    Private Function AnnoBCo() As Integer
        Dim Rs As Recordset = ComandoSql("Select Valore from AA_Parametri where Id = 19").Execute()
        AnnoBCo = CInt(Rs("Valore").Value)
        Rs.Close()
    End Function

    ''' <summary>Le righe del comando in Frmelenco.</summary>
    Private Sub MostraElenco(Comando As Command)
        Cursor.Current = Cursors.WaitCursor
        RSElenco.Open(Comando, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()
    End Sub

    ''' <summary>
    ''' Elenco scritture senza analitica: per ogni azienda ERP (come il confronto analitica →
    ''' primanota) le righe di primanota dell'anno (parametro 19) sui conti di costo e ricavo che
    ''' nessun movimento analitico richiama (CRRefId/CRRefSubId).
    ''' </summary>
    Private Sub ElencoScrittureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScrittureToolStripMenuItem.Click
        Dim Anno As Integer = AnnoBCo()
        Dim Valori As New List(Of Object)
        Dim Sql As String = ""
        Dim Rs As Recordset = ComandoSql("Select Codice, DatabaseName from AA_Aziende where BC = 0 and SequenzaReport >= 0 order By Codice").Execute()
        Do While Not Rs.EOF
            If Sql <> "" Then Sql &= " Union all "
            Sql &= "Select ? as Azienda, A.JournalEntryId, A.Line, A.Account, A.PostingDate, A.DebitCreditSign, Cast(A.Amount as Decimal(15,2)) as Amount, A.Notes " &
                   "from " & Rs("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail as A Left Join " & Rs("DatabaseName").Value & ".dbo.MA_CostAccEntries as C " &
                   "on A.JournalEntryId = C.CRRefId and A.SubId = C.CRRefSubId where Year(A.PostingDate) = ? and A.Account > 'C' and C.EntryId is Null"
            Valori.AddRange({Rs("Codice").Value & "", Anno})
            Rs.MoveNext()
        Loop
        Rs.Close()
        If Sql <> "" Then MostraElenco(ComandoSql(Sql & " Order By Azienda, PostingDate", Valori.ToArray()))
    End Sub

    ''' <summary>
    ''' Elenco scritture non associabili (analitica → Voci del BCo): le righe analitiche non
    ''' associate dell'anno che l'associazione automatica lascia (senza voce singola/unica, o
    ''' da 100.000 in su).
    ''' </summary>
    Private Sub ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem.Click
        MostraElenco(ComandoSql(QueryAssociazione("NOT " & Associabili) & " ORDER BY AziendaXX, Account, DtaComp"))
    End Sub

    ''' <summary>
    ''' Elenco scritture non associabili per mancanza Voce nel BCo: le righe che l'associazione
    ''' automatica prenderebbe, ma il cui conto e commessa non hanno una voce nel BCo.
    ''' </summary>
    Private Sub ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem.Click
        MostraElenco(ComandoSql("Select * from (" & QueryAssociazione(Associabili) & ") as Q where IdMov is Null ORDER BY AziendaXX, Account, DtaComp"))
    End Sub

    ''' <summary>
    ''' Elenco Voci/Tempi da "spalmare": le voci dell'anno (parametro 19) il cui importo non è
    ''' distribuito sui mesi: senza mesi, o con i mesi che non fanno l'importo della voce.
    ''' </summary>
    Private Sub ElencoVociTempiDaspalmareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoVociTempiDaspalmareToolStripMenuItem.Click
        MostraElenco(ComandoSql("Select V.Azienda, V.Commessa, V.PdC, V.IdMov, V.Descri, Cast(V.Importo as Decimal(15,2)) as Importo, Count(T.IdMov) as Mesi, " &
                                "Cast(Coalesce(Sum(T.ImportoBudget), 0) as Decimal(15,2)) as ImportoMesi from BCO_MovBudgetRDVoci as V Left Join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov " &
                                "where V.Anno = ? Group By V.Azienda, V.Commessa, V.PdC, V.IdMov, V.Descri, V.Importo " &
                                "having Count(T.IdMov) = 0 or Round(Coalesce(Sum(T.ImportoBudget), 0), 2) <> Round(Coalesce(V.Importo, 0), 2) Order By V.Azienda, V.Commessa, V.PdC, V.IdMov", AnnoBCo()))
    End Sub

    ''' <summary>L'azienda scelta è BC (un albergo), come chiedono i lavori sui suoi movimenti; se no lo dice.</summary>
    Private Function AziendaBC() As Boolean
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
        ElseIf BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
        End If
        Return ComboBox1.Text <> "" And BC
    End Function

    ''' <summary>
    ''' Confronto CoGe → Industriale: i movimenti di contabilità generale dell'azienda BC nell'anno,
    ''' sui conti economici, il cui importo differisce dalla somma dei movimenti industriali che li
    ''' richiamano (IdCOGE), come il confronto analitica → primanota delle aziende ERP.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        If Not AziendaBC() Then Exit Sub
        MostraElenco(ComandoSql("Select G.Id, G.ValueDate as Data, G.Account as Conto, G.Descrizione, Cast(G.Amount as Decimal(15,2)) as CoGe, " &
                                "Cast(Coalesce(Sum(I.Amount), 0) as Decimal(15,2)) as Industriale from BC_MovimentiCoGe as G " &
                                "Left Join BC_MovimentiIndustriale as I on I.IdCOGE = G.Id and I.Azienda = G.Azienda where G.Azienda = ? and Year(G.ValueDate) = ? and G.Account > 'CA' " &
                                "Group By G.Id, G.ValueDate, G.Account, G.Descrizione, G.Amount having Round(G.Amount, 2) <> Round(Coalesce(Sum(I.Amount), 0), 2) Order By G.Account, G.ValueDate",
                                ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text)))
    End Sub

    ''' <summary>
    ''' Analisi riclassifica report P&amp;L: i movimenti industriali dell'azienda BC nell'anno chiesto
    ''' per riga del report P&amp;L (BC_Riclassifiche_P&amp;L per conto e centro di costo), conto,
    ''' centro di costo e mese; senza riga quelli che nessuna riga riclassifica.
    ''' </summary>
    Private Sub AnalisiRiclassificaReportPLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnalisiRiclassificaReportPLToolStripMenuItem.Click
        If Not AziendaBC() Then Exit Sub
        Dim Anno As String = InputBox("Anno da analizzare.....", "Analisi riclassifica report P&L", AnnoBCo())
        If Val(Anno) = 0 Then Exit Sub
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)
        MostraElenco(ComandoSql("Select B.Riga, B.DescrizioneRiga, A.Account as Conto, D.Descri as DescrizioneConto, A.CentroDiCosto, C.Descrizione as DescrizioneCentroDiCosto, " &
                                "Month(A.ValueDate) as Mese, Cast(Sum(A.Amount) as Decimal(15,2)) as Importo from BC_MovimentiIndustriale as A " &
                                "Left Join [BC_Riclassifiche_P&L] as B on (A.CentroDiCosto between B.CCDa and B.CCA) and (A.Account between B.ContoDa and B.ContoA) " &
                                "Left Join BC_CentriDiCosto as C on C.Azienda = A.Azienda and C.Codice = A.CentroDiCosto " &
                                "Left Join (Select Conto, Descri from BCO_ZRiclassifica_PDC_DB where Id_AZ = ? and RiclAgg <> 'ZZ') as D on A.Account = D.Conto " &
                                "where A.Azienda = ? and Year(A.ValueDate) = ? and A.Account > 'CA' " &
                                "Group By B.Riga, B.DescrizioneRiga, A.Account, D.Descri, A.CentroDiCosto, C.Descrizione, Month(A.ValueDate) Order By B.Riga, A.Account, A.CentroDiCosto, Month(A.ValueDate)",
                                Azienda, Azienda, CInt(Val(Anno))))
    End Sub

    ''' <summary>
    ''' Generazione automatica righe in BCo per contabilità BC: per ogni azienda BC, i conti dei
    ''' movimenti industriali dell'anno (parametro 19) senza riga di budget nella commessa su cui
    ''' l'associazione automatica li porta (ABIDO002, LOTM4001 per SL) prendono la riga, una voce e
    ''' la voce singola; poi l'associazione automatica vi lega i movimenti (e dà alle voci i mesi).
    ''' </summary>
    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        Dim Anno As Integer = AnnoBCo()
        Dim Conti As New List(Of String())
        Dim Rs As Recordset = ComandoSql("Select Codice from AA_Aziende where BC = 1 and SequenzaReport >= 0 order By Codice").Execute()
        Do While Not Rs.EOF
            Dim Commessa As String = If(Rs("Codice").Value & "" = "SL", "LOTM4001", "ABIDO002")
            Dim RsConti As Recordset = ComandoSql("Select I.Account, Coalesce(Max(P.Descri), I.Account) as Descri from BC_MovimentiIndustriale as I " &
                                                  "Left Join BCO_ZRiclassifica_PDC_DB as P on P.Id_AZ = I.Azienda and P.Conto = I.Account where I.Azienda = ? and Year(I.ValueDate) = ? " &
                                                  "and not exists (Select * from BCO_MovBudgetRD as R where R.Azienda = I.Azienda and R.Commessa = ? and R.PdC = I.Account and R.Anno = ?) Group By I.Account",
                                                  Rs("Codice").Value & "", Anno, Commessa, Anno).Execute()
            Do While Not RsConti.EOF
                Conti.Add({Rs("Codice").Value & "", Commessa, RsConti("Account").Value & "", RsConti("Descri").Value & ""})
                RsConti.MoveNext()
            Loop
            RsConti.Close()
            Rs.MoveNext()
        Loop
        Rs.Close()

        Db.BeginTrans()
        Try
            Rs = ComandoSql("Select Coalesce(Max(IdMov), 0) as IdMov from BCO_MovBudgetRDVoci").Execute()
            UltimoIdMovCreato = Rs("IdMov").Value
            Rs.Close()
            For Each Conto As String() In Conti
                UltimoIdMovCreato += 1
                ComandoSql("Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values (?, ?, ?, ?, 0, 0)", Conto(0), Conto(1), Conto(2), Anno).Execute()
                ComandoSql("Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, TipoCliFor, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA, DataAgg, Utente) " &
                           "values (?, ?, ?, ?, ?, 0, '', ?, '', 0, 0, 0, Now(), ?)", UltimoIdMovCreato, Conto(0), Conto(1), Conto(2), Anno, Conto(3), NomeUtente & "").Execute()
                ComandoSql("Insert into BCO_MovBudgetRDVociSingole (Azienda, Anno, Pdc, Commessa, CliFor) values (?, ?, ?, ?, '')", Conto(0), Anno, Conto(2), Conto(1)).Execute()
            Next
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        MsgBox("Generate " & Conti.Count & " riga/e nel BCo")
        AssociazioneScrittureAnaliticaAToolStripMenuItem_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Movimenti banca (da Home banking): il primo foglio del file Excel dell'home banking (in
    ''' prima riga le intestazioni "Data Contabile", "Descrizioni Aggiuntive", "Dare", "Avere")
    ''' sostituisce le righe di HomeBanking, che il confronto con la primanota della banca legge
    ''' (la data come gg.mm.aaaa).
    ''' </summary>
    Private Sub MovimentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MovimentToolStripMenuItem.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
        OpenFileDialog1.Title = "Importazione movimenti banca da home banking"
        OpenFileDialog1.ShowDialog()
        Dim Percorso As String = OpenFileDialog1.FileName
        If Percorso = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione movimenti banca")
            Exit Sub
        End If
        If MsgBox("Procedo con l'elaborazione del file " & Percorso & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Importazione movimenti banca") = MsgBoxResult.No Then Exit Sub

        Dim xlApp As Object = CreateObject("Excel.Application")
        Try
            xlApp.Workbooks.Open(Percorso)
        Catch
            xlApp.Quit()
            Throw
        End Try
        Dim Celle As Microsoft.Office.Interop.Excel.Range = xlApp.ActiveWorkbook.Worksheets(1).UsedRange
        Dim Colonne As New Dictionary(Of String, Integer)
        For Colonna As Integer = 1 To 50
            If Celle.Cells(1, Colonna).Value IsNot Nothing Then Colonne(Trim(CStr(Celle.Cells(1, Colonna).Value))) = Colonna
        Next
        Dim Campi() As String = {"Data Contabile", "Descrizioni Aggiuntive", "Dare", "Avere"}
        Dim Fatto As Boolean = False
        If Campi.All(Function(Campo) Colonne.ContainsKey(Campo)) Then
            Db.BeginTrans()
            Try
                Db.Execute("Delete from HomeBanking")
                Dim Riga As Integer = 2
                Do While Celle.Cells(Riga, Colonne("Data Contabile")).Value IsNot Nothing
                    Dim Data As Object = Celle.Cells(Riga, Colonne("Data Contabile")).Value
                    Dim Dare As Object = Celle.Cells(Riga, Colonne("Dare")).Value
                    Dim Avere As Object = Celle.Cells(Riga, Colonne("Avere")).Value
                    ComandoSql("Insert into HomeBanking ([Data Contabile], [Descrizioni Aggiuntive], Dare, Avere) values (?, ?, ?, ?)",
                               If(TypeOf Data Is Date, Format(Data, "dd.MM.yyyy"), CStr(Data)), CStr(Celle.Cells(Riga, Colonne("Descrizioni Aggiuntive")).Value & ""),
                               Str(If(Dare Is Nothing, 0, CDbl(Dare))), Str(If(Avere Is Nothing, 0, CDbl(Avere)))).Execute()
                    Riga += 1
                Loop
                Db.CommitTrans()
                Fatto = True
            Catch ex As Exception
                Db.RollbackTrans()
                MsgBox(ErrorToString())
            End Try
        Else
            MsgBox("Il file non ha le colonne " & String.Join(", ", Campi), MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
        End If
        xlApp.DisplayAlerts = False
        xlApp.Workbooks.Close()
        xlApp.Quit()
        If Fatto Then MsgBox("Fine elaborazione")
    End Sub

    ''' <summary>La nota (NoteSTD) del movimento sotto il mouse, intera, nel suggerimento della lista.</summary>
    Private Sub ListView4_MouseMove(sender As Object, e As MouseEventArgs) Handles ListView4.MouseMove, ListView5.MouseMove
        Dim Lista As ListView = CType(sender, ListView)
        Dim Riga As ListViewItem = Lista.GetItemAt(e.X, e.Y)
        Dim Nota As String = If(Riga Is Nothing, "", Riga.SubItems(8).Text)
        If ToolTip1.GetToolTip(Lista) <> Nota Then ToolTip1.SetToolTip(Lista, Nota)
    End Sub

    ''' <summary>Invio sul conto lo sceglie, come il clic.</summary>
    Private Sub ListView1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView1.KeyDown
        If e.KeyCode = Keys.Enter AndAlso ListView1.SelectedItems.Count > 0 Then ListView1_Click(sender, e)
    End Sub

    ''' <summary>Il mese scelto con i tasti va nei campi che lo modificano: importo, MF, AF e AC.</summary>
    Private Sub ListView3_KeyUp(sender As Object, e As KeyEventArgs) Handles ListView3.KeyUp
        If ListView3.SelectedItems.Count = 0 Then Exit Sub
        With ListView3.SelectedItems(0)
            TextBoxImportoTempi.Text = .SubItems(5).Text
            ComboBoxModificaMF.Text = .SubItems(4).Text
            ComboBoxModificaAF.Text = .SubItems(3).Text
            ComboBoxModificaAC.Text = .SubItems(1).Text
        End With
    End Sub

    ''' <summary>
    ''' Invio passa al campo successivo (modulo Text, come il KeyUp dei campi di testo); nei campi del
    ''' mese preme il pulsante accanto che li registra: Button9 l'importo, Button11 MF, Button13 AF.
    ''' </summary>
    Private Sub Campi_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyDown, ComboBox2.KeyDown, ComboBox3.KeyDown, ComboBox4.KeyDown, ComboBoxManFin.KeyDown, ComboBoxMeseInizio.KeyDown, ComboBoxMeseFine.KeyDown, ComboBoxPercIVA.KeyDown, TextBoxImporto.KeyDown, Label26.KeyDown, TextBoxImportoTempi.KeyDown, ComboBoxModificaMF.KeyDown, ComboBoxModificaAF.KeyDown
        WindowsApplication1.Text.KeyD(sender, e, If(sender Is TextBoxImportoTempi, Button9, If(sender Is ComboBoxModificaMF, Button11, If(sender Is ComboBoxModificaAF, Button13, Nothing))))
    End Sub

End Class
