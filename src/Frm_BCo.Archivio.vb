Imports ADODB

''' <summary>
''' Archivi del budget e generazione del budget. Un archivio è la situazione del budget di tutte
''' le aziende a una data (DataArchiviazione), come la leggono i report (Frm_ReportsBCo, Mod_Stampa.DirezionaleCommesse,
''' Frm_Grafici): quello del 01/01 è il budget d'inizio anno, in BCO_ArchivioBudget (senza voci né
''' anno: l'anno è quello della data), gli altri in BCO_ArchivioBudgetDinamico. Il budget d'inizio
''' anno è BCO_MovBudgetRD.ImportoBGTInizio, BCO_MovBudgetRDVociTempi.ImportoBudgetStorico e
''' BCO_BudgetRD; il budget di un anno si scrive come lo scrive l'importazione da Excel
''' (Frm_BCo.ImportaBudget.vb): conto, voci numerate da Max(IdMov) + 1, mesi da Max(IdMovTempi) + 1.
''' </summary>
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>Archiviazione › Crea archivio: il budget dell'anno scelto (ComboBox3) di tutte le aziende alla data chiesta.</summary>
    Private Sub CreaArchivioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreaArchivioToolStripMenuItem.Click
        Dim Data As String = DataArchivio(InputBox("Data dell'archiviazione (gg/mm/aaaa)", "Crea archivio", Format(Now, "dd/MM/yyyy")))
        If Data = "" Then Exit Sub
        If Archiviato(Data) AndAlso MsgBox("L'archivio del " & Data & " esiste già: lo sostituisco?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Crea archivio") <> MsgBoxResult.Yes Then Exit Sub

        Db.BeginTrans()
        Try
            ComandoSql("Delete from " & TabellaArchivio(Data) & " where Cast(DataArchiviazione as Date) = ?", Data).Execute()
            Archivia(Data, "Anno = ?", CInt(ComboBox3.Text))
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>Archiviazione › Cancella Archivio: l'archivio scelto dall'elenco, se confermato.</summary>
    Private Sub CancellaArchivioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CancellaArchivioToolStripMenuItem.Click
        Dim Data As String = ScegliArchivio("Cancella archivio")
        If Data = "" Then Exit Sub
        If MsgBox("Cancello l'archivio del " & Data & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Cancella archivio") <> MsgBoxResult.Yes Then Exit Sub
        ComandoSql("Delete from " & TabellaArchivio(Data) & " where Cast(DataArchiviazione as Date) = ?", Data).Execute()
        MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>
    ''' BC › Cambia data ad una archiviazione: l'archivio scelto dall'elenco passa alla data chiesta,
    ''' nella stessa tabella (un 01/01 resta un 01/01); un archivio già a quella data è sostituito
    ''' se confermato.
    ''' </summary>
    Private Sub CambiaDataAdUnaArchiviazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CambiaDataAdUnaArchiviazioneToolStripMenuItem.Click
        Dim Vecchia As String = ScegliArchivio("Cambia data ad una archiviazione")
        If Vecchia = "" Then Exit Sub
        Dim Nuova As String = DataArchivio(InputBox("Nuova data dell'archiviazione del " & Vecchia & " (gg/mm/aaaa)", "Cambia data ad una archiviazione", Vecchia))
        If Nuova = "" Or Nuova = Vecchia Then Exit Sub
        If TabellaArchivio(Nuova) <> TabellaArchivio(Vecchia) Then
            MsgBox("Il budget d'inizio anno è archiviato solo al 01/01, le altre situazioni in altre date.", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        If Archiviato(Nuova) AndAlso MsgBox("L'archivio del " & Nuova & " esiste già: lo sostituisco?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Cambia data ad una archiviazione") <> MsgBoxResult.Yes Then Exit Sub

        Db.BeginTrans()
        Try
            ComandoSql("Delete from " & TabellaArchivio(Nuova) & " where Cast(DataArchiviazione as Date) = ?", Nuova).Execute()
            ComandoSql("Update " & TabellaArchivio(Nuova) & " set DataArchiviazione = ? where Cast(DataArchiviazione as Date) = ?", Nuova, Vecchia).Execute()
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>
    ''' Servizi › Allinea budget (e il pulsante nascosto "Allinea budget"): il budget d'inizio anno
    ''' dell'azienda e dell'anno scelti diventa il budget attuale, se confermato.
    ''' </summary>
    Private Sub AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Click, Button15.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        If MsgBox("Il budget d'inizio anno " & ComboBox3.Text & " di " & ComboBox1.Text & " diventa il budget attuale: procedo?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Allinea budget") <> MsgBoxResult.Yes Then Exit Sub

        Db.BeginTrans()
        Try
            BudgetInizioAnno("Azienda = ? and Anno = ?", ComboBox1.Text.Substring(0, 2), CInt(ComboBox3.Text))
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        CaricaLista(TextBox2.Text)
        MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>
    ''' Servizi › Genera nuovo budget (tutto il budget dell'azienda), Genera nuovo budget singolo
    ''' conto (il conto scelto in ListView1 della commessa) e il pulsante nascosto "Genera nuovo
    ''' budget" (verso l'anno scritto in ComboBox4): il budget dell'anno scelto copiato nell'anno
    ''' seguente, dove gli importi copiati sono anche il budget d'inizio anno.
    ''' </summary>
    Private Sub GeneraNuovoBudgetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GeneraNuovoBudgetToolStripMenuItem.Click, GeneraSingoloBudgetToolStripMenuItem.Click, Button7.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        Dim Anno As Integer = CInt(ComboBox3.Text)
        Dim Nuovo As Integer = If(sender Is Button7, CInt(Val(ComboBox4.Text)), Anno + 1)
        If Nuovo <= Anno Then
            MsgBox("Anno del nuovo budget non valido", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        Dim Filtro As String = "Azienda = ? and Anno = ?"
        Dim Conto As New List(Of Object)
        If sender Is GeneraSingoloBudgetToolStripMenuItem Then
            If ListView1.SelectedItems.Count = 0 Then
                MsgBox("Selezionare il conto da copiare.....", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
                Exit Sub
            End If
            Filtro &= " and Commessa = ? and PdC = ?"
            Conto.AddRange({ComboBox2.Text, ListView1.SelectedItems(0).SubItems(1).Text})
        End If

        ' Conti dell'anno con le loro voci e i loro mesi, gli anni spostati di Nuovo - Anno.
        Dim Sorgente As String = "Select A.Azienda, A.Commessa, A.PdC, V.IdMov as Voce, V.TipoCliFor, V.CliFor, V.Descri, V.TipoManFin, V.SpostaMesi, V.Importo as ImportoVoce, V.PercIVA, " &
            "T.AnnoComp + ? as AnnoComp, T.MeseComp, T.AnnoFin + ? as AnnoFin, T.MeseFin, T.ImportoBudget as Importo from (Select * from BCO_MovBudgetRD where " & Filtro & ") as A " &
            "Left Join BCO_MovBudgetRDVoci as V on V.Azienda = A.Azienda and V.Commessa = A.Commessa and V.PdC = A.PdC and V.Anno = A.Anno " &
            "Left Join BCO_MovBudgetRDVociTempi as T on T.IdMov = V.IdMov Order By A.Azienda, A.Commessa, A.PdC, V.IdMov, T.MeseComp"
        Dim Valori As New List(Of Object) From {Nuovo - Anno, Nuovo - Anno, ComboBox1.Text.Substring(0, 2), Anno}
        Valori.AddRange(Conto)
        Dim Scopo As New List(Of Object) From {ComboBox1.Text.Substring(0, 2), Nuovo}
        Scopo.AddRange(Conto)
        If ScriviBudget(Filtro, Scopo.ToArray(), Sorgente, Valori.ToArray(), Nuovo) Then MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>
    ''' "Genera voci base" (nascosto): una voce con i dodici mesi per ogni conto di azienda,
    ''' commessa e anno che non ne ha; il budget d'inizio del conto va in parti uguali sui mesi,
    ''' come lo scrive "Genera".
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If ComboBox1.Text = "" Or ComboBox2.Text = "" Then
            MsgBox("Indicare azienda e commessa", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If
        Dim Anno As Integer = CInt(ComboBox3.Text)

        Db.BeginTrans()
        Try
            Dim IdMov As Long = Massimo("IdMov", "BCO_MovBudgetRDVoci")
            Dim IdTempi As Long = Massimo("IdMovTempi", "BCO_MovBudgetRDVociTempi")
            Dim Rs As Recordset = ComandoSql("Select A.PdC, Coalesce(A.ImportoBGTInizio, 0) as Importo from BCO_MovBudgetRD as A where A.Azienda = ? and A.Commessa = ? and A.Anno = ? and not exists " &
                                             "(Select * from BCO_MovBudgetRDVoci as V where V.Azienda = A.Azienda and V.Commessa = A.Commessa and V.PdC = A.PdC and V.Anno = A.Anno)",
                                             ComboBox1.Text.Substring(0, 2), ComboBox2.Text, Anno).Execute()
            Do While Not Rs.EOF
                IdMov += 1
                InserisciVoce(IdMov, ComboBox1.Text.Substring(0, 2), ComboBox2.Text, Rs.Fields("PdC").Value, Anno, 0, "", "", "", 0, Rs.Fields("Importo").Value, 0)
                For Mese As Integer = 1 To 12
                    IdTempi += 1
                    InserisciMese(IdTempi, IdMov, Anno, Mese, Anno, Mese, Math.Round(Rs.Fields("Importo").Value / 12, 2))
                Next
                Rs.MoveNext()
            Loop
            Rs.Close()
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        SelezionaConto()
        MsgBox("Elaborazione terminata")
    End Sub

    ''' <summary>Chiede una data di archiviazione valida: "" se lasciata vuota o non valida (detto all'utente).</summary>
    Private Function DataArchivio(Testo As String) As String
        If Testo = "" Then Return ""
        If Not IsDate(Testo) Then
            MsgBox("Data non valida", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Return ""
        End If
        Return Format(CDate(Testo), "dd/MM/yyyy")
    End Function

    ''' <summary>True se c'è già un archivio alla data.</summary>
    Private Function Archiviato(Data As String) As Boolean
        Dim Rs As Recordset = ComandoSql("Select Count(*) as N from " & TabellaArchivio(Data) & " where Cast(DataArchiviazione as Date) = ?", Data).Execute()
        Archiviato = Rs.Fields("N").Value <> 0
        Rs.Close()
    End Function

    ''' <summary>Elenco delle date di archiviazione (con le righe): la data scelta, o "".</summary>
    Private Function ScegliArchivio(Titolo As String) As String
        QryElenco = "Select Cast(DataArchiviazione as Date) as DataArchiviazione, Count(*) as Righe from BCO_ArchivioBudgetDinamico Group By Cast(DataArchiviazione as Date) Union " &
                    "Select Cast(DataArchiviazione as Date) as DataArchiviazione, Count(*) as Righe from BCO_ArchivioBudget Group By Cast(DataArchiviazione as Date) order by DataArchiviazione Desc"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, Titolo, 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Frmelenco.ShowDialog()
        Return Strings.Left(VoceElenco(0), 10)
    End Function

    ''' <summary>La tabella dell'archivio della data (gg/mm/aaaa).</summary>
    Friend Shared Function TabellaArchivio(Data As String) As String
        Return If(Data.StartsWith("01/01"), "BCO_ArchivioBudget", "BCO_ArchivioBudgetDinamico")
    End Function

    ''' <summary>
    ''' Scrive nell'archivio della data il budget delle voci di Filtro (colonne di
    ''' BCO_MovBudgetRDVoci: Azienda, Commessa, PdC, Anno), un importo per voce e mese; nel 01/01 un
    ''' importo per conto e mese. Lavora nella transazione del chiamante, che ha tolto le righe che
    ''' sostituisce.
    ''' </summary>
    Friend Shared Sub Archivia(Data As String, Filtro As String, ParamArray Valori() As Object)
        Dim Da As String = " from BCO_MovBudgetRDVoci as V inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where " & Filtro & " "
        Dim Lista As New List(Of Object) From {Data}
        Lista.AddRange(Valori)
        If TabellaArchivio(Data) = "BCO_ArchivioBudget" Then
            Comando("Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) Select V.Azienda, V.Commessa, V.PdC, ?, T.MeseComp, Sum(T.ImportoBudget)" & Da &
                    "Group By V.Azienda, V.Commessa, V.PdC, T.MeseComp", Lista.ToArray()).Execute()
        Else
            Comando("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Select V.Azienda, V.Commessa, V.PdC, V.Descri, ?, T.AnnoComp, T.MeseComp, Sum(T.ImportoBudget)" & Da &
                    "Group By V.Azienda, V.Commessa, V.PdC, V.Descri, T.AnnoComp, T.MeseComp", Lista.ToArray()).Execute()
        End If
    End Sub

    ''' <summary>
    ''' Il budget d'inizio anno dei conti di Filtro (colonne Azienda, Commessa, PdC, Anno) diventa il
    ''' budget attuale: i mesi (ImportoBudgetStorico), il conto (ImportoBGTInizio, somma dei mesi
    ''' delle sue voci) e BCO_BudgetRD. Nella transazione del chiamante.
    ''' </summary>
    Friend Shared Sub BudgetInizioAnno(Filtro As String, ParamArray Valori() As Object)
        Comando("Update BCO_MovBudgetRDVociTempi set ImportoBudgetStorico = ImportoBudget where IdMov in (Select IdMov from BCO_MovBudgetRDVoci where " & Filtro & ")", Valori).Execute()
        Comando("Update BCO_MovBudgetRD set ImportoBGTInizio = Coalesce((Select Sum(T.ImportoBudget) from BCO_MovBudgetRDVoci as V inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov " &
                "where V.Azienda = BCO_MovBudgetRD.Azienda and V.Commessa = BCO_MovBudgetRD.Commessa and V.PdC = BCO_MovBudgetRD.PdC and V.Anno = BCO_MovBudgetRD.Anno), 0) where " & Filtro, Valori).Execute()
        Comando("Delete from BCO_BudgetRD where " & Filtro, Valori).Execute()
        Comando("Insert into BCO_BudgetRD (Azienda, Commessa, Pdc, Anno, ImportoBGTInizio) Select Azienda, Commessa, PdC, Anno, ImportoBGTInizio from BCO_MovBudgetRD where " & Filtro, Valori).Execute()
    End Sub

    ''' <summary>
    ''' Scrive il budget dell'anno Anno per i conti di Filtro (colonne Azienda, Commessa, PdC, Anno,
    ''' con Valori) dalle righe di Sorgente, in una transazione: chiede prima di sostituire il budget
    ''' che c'è. Sorgente dà, ordinate per conto e voce: Azienda, Commessa, PdC, Voce (Null: conto
    ''' senza voci), TipoCliFor, CliFor, Descri, TipoManFin, SpostaMesi, ImportoVoce, PercIVA, e per
    ''' mese (Null: voce senza mesi) AnnoComp, MeseComp, AnnoFin, MeseFin, Importo. Gli importi
    ''' scritti sono anche il budget d'inizio anno. False se non scrive.
    ''' </summary>
    Friend Shared Function ScriviBudget(Filtro As String, Valori() As Object, Sorgente As String, ValoriSorgente() As Object, Anno As Integer) As Boolean
        Dim Rs As Recordset = Comando("Select (Select Count(*) from BCO_MovBudgetRD where " & Filtro & ") + (Select Count(*) from BCO_MovBudgetRDVoci where " & Filtro & ") as N", Valori.Concat(Valori).ToArray()).Execute()
        Dim Esiste As Boolean = Rs.Fields("N").Value <> 0
        Rs.Close()
        If Esiste AndAlso MsgBox("Il budget " & Anno & " esiste già: lo sostituisco?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Genera nuovo budget") <> MsgBoxResult.Yes Then Return False

        Db.BeginTrans()
        Try
            Comando("Delete from BCO_MovBudgetRDVociTempi where IdMov in (Select IdMov from BCO_MovBudgetRDVoci where " & Filtro & ")", Valori).Execute()
            Comando("Delete from BCO_MovBudgetRDVoci where " & Filtro, Valori).Execute()
            Comando("Delete from BCO_MovBudgetRD where " & Filtro, Valori).Execute()
            Dim IdMov As Long = Massimo("IdMov", "BCO_MovBudgetRDVoci")
            Dim IdTempi As Long = Massimo("IdMovTempi", "BCO_MovBudgetRDVociTempi")
            Dim Conto As String = "", Voce As String = ""
            Rs = Comando(Sorgente, ValoriSorgente).Execute()
            Do While Not Rs.EOF
                If Conto <> Rs.Fields("Azienda").Value & "|" & Rs.Fields("Commessa").Value & "|" & Rs.Fields("PdC").Value Then
                    Conto = Rs.Fields("Azienda").Value & "|" & Rs.Fields("Commessa").Value & "|" & Rs.Fields("PdC").Value
                    Voce = ""
                    Comando("Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values (?, ?, ?, ?, 0, 0)", Rs.Fields("Azienda").Value, Rs.Fields("Commessa").Value, Rs.Fields("PdC").Value, Anno).Execute()
                End If
                If Not IsDBNull(Rs.Fields("Voce").Value) Then
                    If Voce <> CStr(Rs.Fields("Voce").Value) Then
                        Voce = CStr(Rs.Fields("Voce").Value)
                        IdMov += 1
                        InserisciVoce(IdMov, Rs.Fields("Azienda").Value, Rs.Fields("Commessa").Value, Rs.Fields("PdC").Value, Anno, Rs.Fields("TipoCliFor").Value, Rs.Fields("CliFor").Value,
                                      Rs.Fields("Descri").Value, Rs.Fields("TipoManFin").Value, Rs.Fields("SpostaMesi").Value, Rs.Fields("ImportoVoce").Value, Rs.Fields("PercIVA").Value)
                    End If
                    If Not IsDBNull(Rs.Fields("MeseComp").Value) Then
                        IdTempi += 1
                        InserisciMese(IdTempi, IdMov, Rs.Fields("AnnoComp").Value, Rs.Fields("MeseComp").Value, Rs.Fields("AnnoFin").Value, Rs.Fields("MeseFin").Value, Rs.Fields("Importo").Value)
                    End If
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            BudgetInizioAnno(Filtro, Valori)
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Return False
        End Try
        Return True
    End Function

    ''' <summary>Il numero più alto della colonna (0 se la tabella è vuota).</summary>
    Private Shared Function Massimo(Colonna As String, Tabella As String) As Long
        Dim Rs As New Recordset
        Rs.Open("Select Coalesce(Max(" & Colonna & "), 0) as N from " & Tabella, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Massimo = Rs.Fields("N").Value
        Rs.Close()
    End Function

    Private Shared Sub InserisciVoce(IdMov As Long, Azienda As String, Commessa As String, PdC As String, Anno As Integer, TipoCliFor As Object, CliFor As Object, Descri As Object,
                                     TipoManFin As Object, SpostaMesi As Object, Importo As Object, PercIVA As Object)
        Comando("Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, TipoCliFor, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA, DataAgg, Utente) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, Now(), ?)",
                IdMov, Azienda, Commessa, PdC, Anno, TipoCliFor, CliFor, Descri, TipoManFin, SpostaMesi, Numero(Importo), Numero(PercIVA), NomeUtente & "").Execute()
    End Sub

    ''' <summary>Un mese della voce: budget e budget d'inizio anno uguali, consuntivo 0.</summary>
    Private Shared Sub InserisciMese(IdTempi As Long, IdMov As Long, AnnoComp As Object, MeseComp As Object, AnnoFin As Object, MeseFin As Object, Importo As Object)
        Comando("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values (?, ?, ?, ?, ?, ?, ?, 0, ?)",
                IdTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, Numero(Importo), Numero(Importo)).Execute()
    End Sub

    ''' <summary>Un importo come testo col punto decimale (Null: 0), come lo scrivono gli altri gestori.</summary>
    Private Shared Function Numero(Valore As Object) As String
        Return Str(If(IsDBNull(Valore), 0, CDbl(Valore))).Trim
    End Function

End Class
