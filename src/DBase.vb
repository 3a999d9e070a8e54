''' <summary>
''' Accesso al database: connessione globale Db, tabelle di dati, date per l'SQL, archiviazione
''' del cash flow e risconti.
''' </summary>
Module DBase

    ''' <summary>
    ''' La password dell'INI è scritta cifrata; qui non si decifra nulla: il testo torna com'è
    ''' (l'INI di questa installazione contiene la password che il server si aspetta).
    ''' </summary>
    Public Function DECRIPTA(Testo As String) As String
        Return Testo
    End Function

    ''' <summary>Apre la connessione globale Db sul database dell'INI; se è già aperta non fa niente.</summary>
    Public Sub Connettidb()
        If Db IsNot Nothing Then Exit Sub
        Dim Connessione As New ADODB.Connection
        Connessione.Open("Driver=" & DriverXXX & ";Server=" & ServerXXX & ";Database=" & DataBaseXXX & ";Uid=" & UserXXX & ";Pwd=" & DECRIPTA(PasswordXXX))
        Db = Connessione
    End Sub

    ''' <summary>Esegue la query su Db e ne restituisce le righe in una DataTable.</summary>
    Public Function CreaDataTable(Sql As String) As DataTable
        Dim Rs As New ADODB.Recordset
        Dim Tabella As New DataTable
        Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim NCampi As Integer = Rs.Fields.Count
        For i As Integer = 0 To NCampi - 1
            ' Nomi doppi (A.*, B.*) prendono un numero, come "Id2".
            Dim Nome As String = Rs.Fields(i).Name
            Dim n As Integer = 1
            Do While Tabella.Columns.Contains(Nome)
                n += 1
                Nome = Rs.Fields(i).Name & n
            Loop
            Tabella.Columns.Add(Nome, TipoColonna(Rs.Fields(i).Type))
        Next
        Do Until Rs.EOF
            Dim Valori(NCampi - 1) As Object
            For i As Integer = 0 To NCampi - 1
                Valori(i) = Rs.Fields(i).Value
            Next
            Tabella.Rows.Add(Valori)
            Rs.MoveNext()
        Loop
        Rs.Close()
        Tabella.AcceptChanges()
        Return Tabella
    End Function

    Private Function TipoColonna(Tipo As ADODB.DataTypeEnum) As Type
        Select Case CInt(Tipo)
            Case 2, 16 : Return GetType(Short)
            Case 3 : Return GetType(Integer)
            Case 20 : Return GetType(Long)
            Case 4 : Return GetType(Single)
            Case 5 : Return GetType(Double)
            Case 6, 14, 131 : Return GetType(Decimal)
            Case 11 : Return GetType(Boolean)
            Case 7, 133, 135 : Return GetType(Date)
            Case 129, 200, 201, 202, 203 : Return GetType(String)
        End Select
        Return GetType(Object)
    End Function

    ''' <summary>Da una data gg/mm/aaaa scritta dall'utente al letterale SQL 'yyyy-MM-dd'.</summary>
    Public Function DataXSql(Testo As String) As String
        Dim Data As Date
        If Not Date.TryParseExact(Testo.Trim, "d/M/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Data) Then Data = CDate(Testo)
        Return "'" & Format(Data, "yyyy-MM-dd") & "'"
    End Function

    ''' <summary>
    ''' Archiviazione storica del cash flow: salva col nome dato una copia delle tabelle del cash
    ''' flow (le stesse esportate in Excel) nel file Archivio\aaaa-mm-gg_hhmmss Nome.xml accanto al
    ''' programma.
    ''' </summary>
    Public Sub Archivia(Nome As String)
        Dim Tabelle() As String = {"AA_Parametri", "XX_SaldiBancaMese_Fittizie", "XX_SaldiBancaMese", "XX_SaldiBanca", "XX_RegFineMese",
            "XX_PrevisionaliExtra", "XX_PartiteAcconti", "XX_Partite", "XX_IVA", "XX_Fidi", "XX_BilanciPerCommesse",
            "XX_BCORettificato_New", "XX_Actual_Fittizie", "XX_Actual"}
        Dim Archivio As New DataSet("Archivio")
        Archivio.ExtendedProperties("Nome") = Nome
        Archivio.ExtendedProperties("Data") = Format(Now, "dd/MM/yyyy HH:mm:ss")
        For Each Tabella As String In Tabelle
            Dim Dati As DataTable = CreaDataTable("Select * from " & Tabella)
            Dati.TableName = Tabella
            Archivio.Tables.Add(Dati)
        Next
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            Nome = Nome.Replace(c, "_"c)
        Next
        Dim Cartella As String = Application.StartupPath & "\Archivio"
        IO.Directory.CreateDirectory(Cartella)
        Archivio.WriteXml(Cartella & "\" & Trim(Format(Now, "yyyy-MM-dd_HHmmss") & " " & Nome) & ".xml", XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Risconto di una riga di primanota (JournalEntryId, SubId) del database ERP dbName: il costo
    ''' della sua analitica è tolto dal mese di competenza e ripartito sui mesi del periodo d'uso
    ''' (StartingOfUseDate-EndingOfUseDate) in proporzione ai giorni. Le scritture nuove sono, per
    ''' ogni movimento (RefNo = JournalEntryId in esadecimale-SubId-1, -2, …), una registrazione
    ''' (MA_JournalEntries) con il suo movimento analitico; la riga è poi segnata 'OK' in BCO_PNotaRGenRisc.
    ''' </summary>
    Public Sub GeneraRisconti(Azienda As String, dbName As String, JournalEntryId As Long, SubId As Integer, Descrizione As String)
        Dim Rs As New ADODB.Recordset
        Dim Rif As String = Hex(JournalEntryId) & "-" & SubId
        Rs.Open(Comando("Select StartingOfUseDate, EndingOfUseDate, PostingDate from " & dbName & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = ? and SubId = ?", JournalEntryId, SubId), , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If Rs.EOF Then
            Rs.Close()
            Exit Sub
        End If
        Dim Inizio As Date = CDate(Rs("StartingOfUseDate").Value).Date
        Dim Fine As Date = CDate(Rs("EndingOfUseDate").Value).Date
        Dim Registrazione As Date = CDate(Rs("PostingDate").Value)
        Rs.Close()
        If Fine < Inizio Then Exit Sub
        Dim Giorni As Integer = (Fine - Inizio).Days + 1

        ' Righe analitiche collegate alla riga di primanota
        Dim Righe As DataTable = TabellaCon(Comando("Select D.* from " & dbName & ".dbo.MA_CostAccEntries as A inner join " & dbName & ".dbo.MA_CostAccEntriesDetail as D on A.EntryId = D.EntryId where A.CRRefId = ? and A.CRRefSubId = ? and D.CodeType <> 7995392", JournalEntryId, SubId))
        If Righe.Rows.Count = 0 Then Exit Sub

        Db.BeginTrans()
        Try
            ' Movimento 1 storna il costo nel mese di competenza, i seguenti lo ripartiscono sui mesi d'uso.
            ScriviRisconto(dbName, Righe, Registrazione, Rif & "-1", Descrizione, Nothing, -1)
            Dim Movimento As Integer = 1
            Dim Mese As Date = New Date(Inizio.Year, Inizio.Month, 1)
            Do While Mese <= Fine
                Dim Dal As Date = If(Mese < Inizio, Inizio, Mese)
                Dim Al As Date = If(Mese.AddMonths(1).AddDays(-1) > Fine, Fine, Mese.AddMonths(1).AddDays(-1))
                Movimento += 1
                ScriviRisconto(dbName, Righe, Registrazione, Rif & "-" & Movimento, Descrizione, Al, ((Al - Dal).Days + 1) / Giorni)
                Mese = Mese.AddMonths(1)
            Loop
            Comando("Delete from BCO_PNotaRGenRisc where Azienda = ? and IdPNota = ? and Riga = ?", Azienda, JournalEntryId, SubId).Execute()
            Comando("Insert into BCO_PNotaRGenRisc (Azienda, IdPNota, Riga, Stato) values (?, ?, ?, 'OK')", Azienda, JournalEntryId, SubId).Execute()
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox("Risconto " & Rif & ": " & ex.Message, vbExclamation, "Risconti")
        End Try
    End Sub

    ' Una registrazione con il suo movimento analitico (testata e righe), RefNo uguale, con gli
    ' importi delle righe di origine per Quota: "Cancellazione risconti errati" toglie per RefNo
    ' ogni registrazione con il suo movimento. Competenza Nothing lascia quella di ciascuna riga.
    Private Sub ScriviRisconto(dbName As String, Righe As DataTable, Registrazione As Date, RefNo As String, Descrizione As String, Competenza As Object, Quota As Double)
        Dim IdPNota As Long = ProssimoId(dbName & ".dbo.MA_JournalEntries", "JournalEntryId")
        Comando("Insert into " & dbName & ".dbo.MA_JournalEntries (JournalEntryId, RefNo, DocNo, PostingDate, AccrualDate, DocumentDate) values (?, ?, ?, ?, ?, ?)",
                IdPNota, RefNo, Descrizione, Registrazione, Registrazione, Registrazione).Execute()
        Dim EntryId As Long = ProssimoId(dbName & ".dbo.MA_CostAccEntries", "EntryId")
        Dim Totale As Decimal = 0
        Dim Riga As Integer = 0
        For Each R As DataRow In Righe.Rows
            Dim Importo As Decimal = Math.Round(CDec(R("Amount")) * CDec(Quota), 2)
            Totale += Importo
            Riga += 1
            Comando("Insert into " & dbName & ".dbo.MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, Item, CodeType, DebitCreditSign, Amount, Perc, PostingDate, AccrualDate, Notes) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                    EntryId, Riga, R("Account"), R("Job"), R("CostCenter"), R("Item"), R("CodeType"), R("DebitCreditSign"), Importo, R("Perc"), R("PostingDate"),
                    If(Competenza Is Nothing, R("AccrualDate"), Competenza), Descrizione).Execute()
        Next
        Comando("Insert into " & dbName & ".dbo.MA_CostAccEntries (EntryId, JournalEntryId, RefNo, Notes, TotalAmount) values (?, ?, ?, ?, ?)",
                EntryId, IdPNota, RefNo, Descrizione, Totale).Execute()
    End Sub

    ''' <summary>
    ''' Toglie il risconto della riga (IdPNota, Line) della società: le scritture con RefNo
    ''' JournalEntryId in esadecimale-Line (e -n) nel database ERP dbName e il segno 'OK' in
    ''' BCO_PNotaRGenRisc. Lavora nella transazione aperta dal chiamante.
    ''' </summary>
    Public Sub CancellaRisconto(Azienda As String, dbName As String, IdPNota As Long, Line As Integer)
        Dim Rif As String = Hex(IdPNota) & "-" & Line
        Dim Filtro As String = " where RefNo = ? or RefNo like ?"
        Comando("Delete from " & dbName & ".dbo.MA_CostAccEntriesDetail where EntryId in (Select EntryId from " & dbName & ".dbo.MA_CostAccEntries" & Filtro & ")", Rif, Rif & "-%").Execute()
        Comando("Delete from " & dbName & ".dbo.MA_CostAccEntries" & Filtro, Rif, Rif & "-%").Execute()
        Comando("Delete from " & dbName & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId in (Select JournalEntryId from " & dbName & ".dbo.MA_JournalEntries" & Filtro & ")", Rif, Rif & "-%").Execute()
        Comando("Delete from " & dbName & ".dbo.MA_JournalEntries" & Filtro, Rif, Rif & "-%").Execute()
        Comando("Delete from BCO_PNotaRGenRisc where Azienda = ? and IdPNota = ? and Riga = ?", Azienda, IdPNota, Line).Execute()
    End Sub

    ' Comando SQL su Db con i parametri ? nell'ordine dato.
    Friend Function Comando(Sql As String, ParamArray Valori() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Db
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        Cmd.CommandText = Sql
        For Each Valore As Object In Valori
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, , Valore))
        Next
        Return Cmd
    End Function

    Private Function TabellaCon(Cmd As ADODB.Command) As DataTable
        Dim Rs As New ADODB.Recordset
        Dim Tabella As New DataTable
        Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        For i As Integer = 0 To Rs.Fields.Count - 1
            Tabella.Columns.Add(Rs.Fields(i).Name, GetType(Object))
        Next
        Do Until Rs.EOF
            Dim Riga As DataRow = Tabella.NewRow
            For i As Integer = 0 To Rs.Fields.Count - 1
                Riga(i) = Rs.Fields(i).Value
            Next
            Tabella.Rows.Add(Riga)
            Rs.MoveNext()
        Loop
        Rs.Close()
        Return Tabella
    End Function

    Private Function ProssimoId(Tabella As String, Colonna As String) As Long
        Dim Rs As New ADODB.Recordset
        Rs.Open("Select IsNull(Max(" & Colonna & "), 0) + 1 as Id from " & Tabella, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ProssimoId = CLng(Rs("Id").Value)
        Rs.Close()
    End Function

End Module
