''' <summary>
''' Modifica in griglia di una tabella (riempio_TabellaEdit): righe aggiunte, cambiate e cancellate
''' vanno nella tabella con "Registra", in una transazione. Una riga è riconosciuta dai suoi valori
''' letti all'apertura.
''' </summary>
Public Class Frm_TabellaEdit

    ''' <summary>
    ''' Table name goes into every statement as it stands, and is also the window caption.
    ''' </summary>
    Private ReadOnly NomeTabella As String
    ''' <summary>
    ''' Rows are read once at opening, and the Original version of each row is what finds it in the
    ''' table.
    ''' </summary>
    Private ReadOnly Dati As DataTable

    Public Sub New(Sql As String, Tabella As String)
        InitializeComponent()
        NomeTabella = Tabella
        Me.Text = Tabella
        Dati = CreaDataTable(Sql)
        DataGridView1.DataSource = Dati
    End Sub

    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
        ' Both calls commit a cell still being edited, so its value reaches Dati and its RowState
        ' before the loop.
        DataGridView1.EndEdit()
        BindingContext(Dati).EndCurrentEdit()
        Db.BeginTrans()
        Try
            ' Deleted rows stay in Rows until AcceptChanges, so the loop still reaches them.
            For Each Riga As DataRow In Dati.Rows
                Select Case Riga.RowState
                    Case DataRowState.Added : Inserisci(Riga)
                    Case DataRowState.Modified : Aggiorna(Riga)
                    Case DataRowState.Deleted : Cancella(Riga)
                End Select
            Next
            Db.CommitTrans()
            ' This runs only after a commit. Current values become the originals and deleted rows
            ' go away, so a later Registra sends only new changes. After a rollback the states
            ' remain for another try.
            Dati.AcceptChanges()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ex.Message, vbExclamation, "Registrazione " & NomeTabella)
        End Try
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Close()
    End Sub

    Private Sub Inserisci(Riga As DataRow)
        Dim Colonne As New List(Of String), Valori As New List(Of Object)
        For Each C As DataColumn In Dati.Columns
            If Not IsDBNull(Riga(C)) Then
                Colonne.Add("[" & C.ColumnName & "]")
                Valori.Add(Riga(C))
            End If
        Next
        ' Null columns are left out so they take the table default, and a row that is all null
        ' inserts nothing.
        If Colonne.Count = 0 Then Exit Sub
        Comando("Insert into " & NomeTabella & " (" & String.Join(", ", Colonne) & ") values (" & String.Join(", ", Colonne.Select(Function(x) "?")) & ")", Valori.ToArray).Execute()
    End Sub

    Private Sub Aggiorna(Riga As DataRow)
        Dim Assegna As New List(Of String), Valori As New List(Of Object)
        For Each C As DataColumn In Dati.Columns
            If Not Riga(C, DataRowVersion.Current).Equals(Riga(C, DataRowVersion.Original)) Then
                Assegna.Add("[" & C.ColumnName & "] = ?")
                Valori.Add(Riga(C, DataRowVersion.Current))
            End If
        Next
        If Assegna.Count = 0 Then Exit Sub
        ' The set values are in Valori before Dove appends the originals, matching placeholder
        ' order. For example, B changed from 1 to 2 on (A=x, B=1) gives "set [B] = ? where [A] = ?
        ' and [B] = ?" with 2, x, 1.
        Comando("Update " & NomeTabella & " set " & String.Join(", ", Assegna) & Dove(Riga, Valori), Valori.ToArray).Execute()
    End Sub

    Private Sub Cancella(Riga As DataRow)
        Dim Valori As New List(Of Object)
        Comando("Delete from " & NomeTabella & Dove(Riga, Valori), Valori.ToArray).Execute()
    End Sub

    ' Condizione sui valori originali della riga; i valori vanno in coda a Valori.
    Private Function Dove(Riga As DataRow, Valori As List(Of Object)) As String
        Dim Condizioni As New List(Of String)
        For Each C As DataColumn In Dati.Columns
            If C.DataType Is GetType(Object) Then Continue For
            Dim Originale As Object = Riga(C, DataRowVersion.Original)
            If IsDBNull(Originale) Then
                Condizioni.Add("[" & C.ColumnName & "] is null")
            Else
                Condizioni.Add("[" & C.ColumnName & "] = ?")
                Valori.Add(Originale)
            End If
        Next
        Return " where " & String.Join(" and ", Condizioni)
    End Function

End Class
