''' <summary>
''' Riempimento delle ListView dagli elenchi (RSElenco o QryElenco) e modifica di tabelle in griglia.
''' La colonna 0 della lista resta vuota: la colonna k della query è SubItems(k + 1).
''' </summary>
Module Mod_ListView

    ''' <summary>Riempie lv con le righe di RSElenco già aperto e mette il titolo alla finestra.</summary>
    Public Sub riempio_elenco(frm As Form, Filtro As String, lv As ListView, Titolo As String, Optional Larghezza As Long = 0, Optional Altezza As Long = 0, Optional Flag1 As Boolean = False, Optional Oggetto As Object = Nothing, Optional N As Integer = 0, Optional Flag2 As Boolean = False)
        Riempi(frm, lv, Titolo, RSElenco)
    End Sub

    ''' <summary>Come riempio_elenco, per una lista fissa nella finestra del chiamante.</summary>
    Public Sub riempio_elenco_Fisso(frm As Form, Filtro As String, lv As ListView, Titolo As String, Optional Larghezza As Long = 0, Optional Altezza As Long = 0, Optional Flag1 As Boolean = False, Optional Oggetto As Object = Nothing, Optional N As Integer = 0, Optional Flag2 As Boolean = False)
        Riempi(frm, lv, Titolo, RSElenco)
    End Sub

    ''' <summary>Come riempio_elenco, eseguendo QryElenco.</summary>
    Public Sub riempio_elenco_Tbl(frm As Form, Filtro As String, lv As ListView, Titolo As String, Larghezza As Long, Altezza As Long, Flag1 As Boolean, Oggetto As Object, N As Integer, Flag2 As Boolean, Oggetto2 As Object)
        Dim Rs As New ADODB.Recordset
        Rs.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Riempi(frm, lv, Titolo, Rs)
        Rs.Close()
    End Sub

    Private Sub Riempi(frm As Form, lv As ListView, Titolo As String, Rs As ADODB.Recordset)
        Dim NCampi As Integer = Rs.Fields.Count
        lv.BeginUpdate()
        lv.Items.Clear()
        lv.Columns.Clear()
        lv.View = View.Details
        lv.FullRowSelect = True
        ReDim tipoColonnaListView(NCampi)
        lv.Columns.Add("", 20)
        For i As Integer = 0 To NCampi - 1
            tipoColonnaListView(i + 1) = Rs.Fields(i).Type
            lv.Columns.Add(Rs.Fields(i).Name, 100, If(Numerico(tipoColonnaListView(i + 1)), HorizontalAlignment.Right, HorizontalAlignment.Left))
        Next
        Do Until Rs.EOF
            Dim Voce As New ListViewItem("")
            For i As Integer = 0 To NCampi - 1
                Voce.SubItems.Add(Testo(Rs.Fields(i).Value))
            Next
            lv.Items.Add(Voce)
            Rs.MoveNext()
        Loop
        For i As Integer = 1 To NCampi
            lv.AutoResizeColumn(i, If(lv.Items.Count > 0, ColumnHeaderAutoResizeStyle.ColumnContent, ColumnHeaderAutoResizeStyle.HeaderSize))
            If lv.Columns(i).Width < 60 Then lv.Columns(i).Width = 60
        Next
        lv.EndUpdate()
        Colora_ListView(lv)
        If Titolo <> "" Then frm.Text = Titolo
    End Sub

    Private Function Numerico(Tipo As Integer) As Boolean
        Select Case Tipo
            Case 2, 3, 4, 5, 6, 14, 16, 17, 20, 131 : Return True
        End Select
        Return False
    End Function

    Private Function Testo(Valore As Object) As String
        If Valore Is Nothing OrElse IsDBNull(Valore) OrElse TypeOf Valore Is Byte() Then Return ""
        If TypeOf Valore Is Date Then
            Dim Data As Date = CDate(Valore)
            Return Format(Data, If(Data.TimeOfDay = TimeSpan.Zero, "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss"))
        End If
        Return Valore.ToString
    End Function

    ''' <summary>Righe a colori alterni.</summary>
    Public Sub Colora_ListView(lv As ListView)
        For i As Integer = 0 To lv.Items.Count - 1
            lv.Items(i).BackColor = If(i Mod 2 = 0, Color.White, Color.FromArgb(232, 240, 250))
        Next
    End Sub

    ''' <summary>
    ''' Apre la tabella NomeTabella in una griglia modificabile con le righe di Sql. Modale a True
    ''' (chiamate da Frm_BCo) la apre sopra la finestra e aspetta; a False (menu della finestra
    ''' principale) la apre come finestra figlia di FrmMDI.
    ''' </summary>
    Public Sub riempio_TabellaEdit(Sql As String, NomeTabella As String, Modale As Boolean)
        Dim Finestra As New Frm_TabellaEdit(Sql, NomeTabella)
        If Modale Then
            Finestra.ShowDialog()
            Finestra.Dispose()
        Else
            Finestra.MdiParent = FrmMDI
            Finestra.Show()
        End If
    End Sub

End Module
