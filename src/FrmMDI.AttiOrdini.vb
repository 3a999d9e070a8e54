' Menu handlers on the MDI form that build cross-company reports, open table editors and other
' forms, and start the purchase-order approval list. The two report handlers read the AA_Aziende
' rows with BC = 0 and concatenate one SQL block per company against that company's own database.
' They open the combined union into the shared RsElenco recordset, then fill Frmelenco and show it
' modally. The order-approval handlers run a stored procedure over a SqlClient connection. They
' then set the shared QryElenco and TipoElenco before filling and showing the same list form.
Imports ADODB
Imports System.Data.SqlClient

Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists, per company, codes with documents dated 2022 or later whose options row is missing or
    ''' has an empty Category. Rows from the CustSuppType 3211264 part are tagged 'C' and rows from
    ''' the 3211265 part are tagged 'F'.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click


        Dim Str As String
        Dim RsAz As New Recordset
        Dim PrimaVolta As Boolean

        PrimaVolta = True

        Str = "Select * from AA_Aziende where BC = 0"

        RsAz.Open(Str, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Str = ""

        Do While Not RsAz.EOF

            ' PrimaVolta keeps "Union all" out of the text before the first company's block. Each
            ' block also has its own inner Union all, so three companies give six selects joined
            ' by five separators.
            If Not PrimaVolta Then
                Str = Str & "Union all "
            End If
            PrimaVolta = False

            ' The inner select groups by CustSupp, so each code appears once per company however
            ' many documents it has. When no options row exists, the left join leaves
            ' Categoria.CustSuppType null, and the where clause accepts that row. Each company's
            ' DatabaseName is spliced in to qualify every table.
            Str = Str & "Select '" & RsAz.Fields("Codice").Value & "' as Azienda, 'C' as CliFor, Partite.*, Anagr.CompanyName from (" & vbCrLf &
                "Select  CustSupp from " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_PyblsRcvbls where Year(DocumentDate) > 2021 and CustSuppType = 3211264 Group By CustSupp) as Partite " &
                "Left Join " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_CustSuppCustomerOptions as Categoria on Partite.CustSupp = Categoria.Customer " &
                "left Join " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_CustSupp as Anagr on Partite.CustSupp = Anagr.CustSupp and Anagr.CustSuppType = 3211264 " &
                "where (Categoria.CustSuppType is Null or Categoria.Category = '')" & vbCrLf &
                "and Left(Partite.CustSupp, 2) not in ('FN','CE')" & vbCrLf & vbCrLf

            ' The second block repeats the pattern for CustSuppType 3211265. It joins on the
            ' Supplier column and excludes a longer list of two-character code prefixes; for
            ' example, a code starting with 'CE' is dropped by both blocks.
            Str = Str & "            Union all" & vbCrLf &
                "Select '" & RsAz.Fields("Codice").Value & "' as Azienda, 'F' as CliFor, Partite.*, Anagr.CompanyName from (" & vbCrLf &
                    "Select  CustSupp from " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_PyblsRcvbls where Year(DocumentDate) > 2021 and CustSuppType = 3211265 Group By CustSupp) as Partite " &
                    "Left Join " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_CustSuppSupplierOptions as Categoria on Partite.CustSupp = Categoria.Supplier " &
                    "left Join " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_CustSupp as Anagr on Partite.CustSupp = Anagr.CustSupp and Anagr.CustSuppType = 3211265 " &
                    "where (Categoria.CustSuppType is Null or Categoria.Category = '') " & vbCrLf &
                    "and Left(Partite.CustSupp, 2) not in ('CZ','AF','CC','CN','OB','CE','FG','CD','ER')"

            RsAz.MoveNext()
        Loop
        ' The order by is appended once, after the loop, so it sorts the whole union by the
        ' aliases defined in the first select.
        Str = Str & " order by Azienda, CliFor, CustSupp"

        RsAz.Close()

        ' RsElenco is opened here and closed only after the dialog returns, so it stays open while
        ' the list form is displayed.
        RsElenco.Open(Str, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "CLI/FOR senza categoria", 1000, 1000, False, Nothing, 0, False)

        ' ShowDialog blocks until the list form closes, so the recordset is closed afterwards.
        Frmelenco.ShowDialog()
        RsElenco.Close()


    End Sub


    ''' <summary>
    ''' Lists per company, skipping company 'MY', the codes of type 3211264 that have documents
    ''' dated 2022 or later with an empty Job. Group By keeps one row per code and name.
    ''' </summary>
    Private Sub ElencoClientiSenzaCommessaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoClientiSenzaCommessaToolStripMenuItem.Click

        Dim Str As String
        Dim RsAz As New Recordset
        Dim PrimaVolta As Boolean

        PrimaVolta = True

        Str = "Select * from AA_Aziende where BC = 0 and Codice <> 'MY'"

        RsAz.Open(Str, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Str = ""

        Do While Not RsAz.EOF

            If Not PrimaVolta Then
                Str = Str & "Union all "
            End If
            PrimaVolta = False

            ' The where clause tests DocumentDate, so a code with no joined document row fails
            ' Year > 2021. Only codes with at least one matching document therefore appear.
            Str = Str & "Select '" & RsAz.Fields("Codice").Value & "' as Azienda, A.CustSupp, CompanyName from " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_CustSupp as A" &
                " left join " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_PyblsRcvbls as B on A.CustSuppType = B.CustSuppType and A.CustSupp = B.CustSupp " & vbCrLf &
                "where Year(DocumentDate) > 2021 and A.CustSuppType = 3211264 and Job = '' and Left(A.CustSupp, 2) not in ('FN','CE') " &
                " Group By A.CustSupp, CompanyName "

            RsAz.MoveNext()
        Loop
        ' Sorts the whole union by company, then by code.
        Str = Str & " order by Azienda, CustSupp"

        RsAz.Close()

        RsElenco.Open(Str, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti senza commessa", 1000, 1000, False, Nothing, 0, False)

        Frmelenco.ShowDialog()
        RsElenco.Close()


    End Sub


    Private Sub GestioneDatialberghiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneDatialberghiToolStripMenuItem.Click
        ' Show is non-modal, so the handler returns at once.
        Frm_Plan.Show()
    End Sub

    Private Sub SoggettiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoggettiToolStripMenuItem.Click
        ' Each table-editing entry passes riempio_TabellaEdit a select with its ordering key, the
        ' table name, and False as the third argument.
        riempio_TabellaEdit("Select * from AT_Soggetti order by Codice", "AT_Soggetti", False)
    End Sub

    Private Sub CommesseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommesseToolStripMenuItem.Click
        riempio_TabellaEdit("Select * from AT_Commesse order by Codice", "AT_Commesse", False)
    End Sub

    Private Sub DestinatariAvvisiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinatariAvvisiToolStripMenuItem.Click
        riempio_TabellaEdit("Select * from AT_Uffici order by Ufficio", "AT_Uffici", False)
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        riempio_TabellaEdit("Select * from AT_TipoAtto order by CodiceTipoAtto", "AT_TipoAtto", False)
    End Sub

    Private Sub GestioneScadenzeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneScadenzeToolStripMenuItem.Click
        Frm_Scadenze_Atti.Show()
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        Frm_TipoContratto_Atti.ShowDialog()
    End Sub

    Private Sub TestGestioneOrdiniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestGestioneOrdiniToolStripMenuItem.Click
        ' Builds the connection string from module-level server, user and database values, with
        ' the password passed through DECRIPTA.
        Dim sConn As String = "Server=" & ServerXXX & ";uid=" & UserXXX & ";pwd=" & DECRIPTA(PasswordXXX) & ";DATABASE=" & DataBaseXXX
        Dim Utente As String = NomeUtente

        Using cn As SqlConnection = New SqlConnection(sConn)
            cn.Open()

            ' Runs the stored procedure with the current user name as @Utente. The Using blocks
            ' dispose the command and close the connection even if ExecuteNonQuery throws.
            Using cmd As SqlCommand = New SqlCommand("MA_PurchaseOrd_App_AD", cn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@Utente", Utente)
                cmd.ExecuteNonQuery()
            End Using
        End Using

        ' Doubling each quote keeps the user name inside the SQL string literal; for example, a'b
        ' becomes a''b. The rows are filtered by the same user name that was passed to the
        ' procedure.
        QryElenco = "Select Azienda, InternalOrdNo as NOrdine, PurchaseOrdId, CompanyName as Fornitore, DatabaseName from Scr_MA_PurchaseOrd_App_AD where Utente = '" & Replace(NomeUtente, "'", "''") & "'"
        ' QryElenco and TipoElenco are shared fields set just before riempio_elenco_Tbl is called.
        ' This handler does not open RsElenco.
        TipoElenco = 1000
        riempio_elenco_Tbl(Frmelenco, "", Frmelenco.ListView1, "Elenco ordini da approvare", 0, 0, True, Nothing, 0, False, Nothing)
        Frmelenco.ShowDialog()


    End Sub

    Private Sub VociToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VociToolStripMenuItem.Click
        Frm_ListaVoci.ShowDialog()

    End Sub

    Private Sub TestGraficoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestGraficoToolStripMenuItem.Click
        Frm_Grafici.ShowDialog()

    End Sub

    ''' <summary>
    ''' Performs the same steps as the test handler: the procedure runs first, then the list is
    ''' filtered by user and shown modally.
    ''' </summary>
    Private Sub ApprovaOrdiniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApprovaOrdiniToolStripMenuItem.Click
        Dim sConn As String = "Server=" & ServerXXX & ";uid=" & UserXXX & ";pwd=" & DECRIPTA(PasswordXXX) & ";DATABASE=" & DataBaseXXX
        Dim Utente As String = NomeUtente

        Using cn As SqlConnection = New SqlConnection(sConn)
            cn.Open()

            Using cmd As SqlCommand = New SqlCommand("MA_PurchaseOrd_App_AD", cn)
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddWithValue("@Utente", Utente)
                cmd.ExecuteNonQuery()
            End Using
        End Using

        QryElenco = "Select Azienda, InternalOrdNo as NOrdine, PurchaseOrdId, CompanyName as Fornitore, DatabaseName from Scr_MA_PurchaseOrd_App_AD where Utente = '" & Replace(NomeUtente, "'", "''") & "'"
        TipoElenco = 1000
        riempio_elenco_Tbl(Frmelenco, "", Frmelenco.ListView1, "Elenco ordini da approvare", 0, 0, True, Nothing, 0, False, Nothing)
        Frmelenco.ShowDialog()
    End Sub


End Class
