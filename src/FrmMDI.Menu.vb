Imports ADODB

''' <summary>
''' Menu items and toolbar buttons of the main window that the designer declares and no handler
''' joined: each one opens the window or runs the routine of the program that its text names.
''' </summary>
Partial Public Class FrmMDI

    ''' <summary>The toolbar buttons do what the menu item of the same action does (e.Button.Tag).</summary>
    Private Sub ToolBar1_ButtonClick(sender As Object, e As ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.Tag
            Case "Cashflow"
                ToolStripMenuItem4.PerformClick()
            Case "AggiornaProgramma"
                MenuItem53.PerformClick()
            Case "Fine"
                MenuItem4.PerformClick()
        End Select
    End Sub

    ' File › Aggiornamento programma
    Private Sub MenuItem53_Click(sender As Object, e As EventArgs) Handles MenuItem53.Click
        ControllaAggSyvoNor()
    End Sub

    ' File › Fine
    Private Sub MenuItem4_Click(sender As Object, e As EventArgs) Handles MenuItem4.Click
        Me.Close()
    End Sub

    ' Interrogazioni › BCo storico (the same window as Frm_BCo's "BCo storico", Frm_BCo.Riclassifica.vb)
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Frm_BCoStorico.ShowDialog()
    End Sub

    Private Sub ReportSpeseStraordinarieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportSpeseStraordinarieToolStripMenuItem.Click
        StampaReportSpeseStraordinarie()
    End Sub

    ''' <summary>
    ''' The report reads QryElenco (Commessa, Mese, ImportoBdg, ImportoAC, ImportoAP by Commessa,
    ''' year 2023 replaced by the chosen one): its text is kept in AA_Queries, as the other report
    ''' queries (Frm_ReportsBCo.ForecastPFN.vb), under Id 11.
    ''' </summary>
    Private Sub ReportSituazioneCommesseOperativeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportSituazioneCommesseOperativeToolStripMenuItem.Click
        Dim Rs As New Recordset
        Rs.Open("Select * from AA_Queries where Id = 11", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        QryElenco = Replace(Replace(Rs!Query.Value, vbCrLf, " "), vbTab, " ")
        Rs.Close()
        StampaReportCommesseOperative()
    End Sub

    ''' <summary>
    ''' Cashflow › Crea budget anno successivo (da BCO ricalcolato): il budget dell'anno chiesto per
    ''' le aziende di XX_BCORettificato_New, una voce per conto con i suoi mesi (descrizione e % IVA
    ''' del conto da AA_PdC, come l'interrogazione IVA), scritto come l'importazione del budget da
    ''' Excel (Frm_BCo.ScriviBudget).
    ''' </summary>
    Private Sub MenuItem31_Click(sender As Object, e As EventArgs) Handles MenuItem31.Click
        Dim Anno As Integer = CInt(Val(InputBox("Anno del nuovo budget", "Crea budget anno successivo", Year(Now) + 1)))
        If Anno = 0 Then Exit Sub
        Dim Sorgente As String = "Select X.Azienda, X.Commessa, X.Pdc as PdC, 0 as Voce, 0 as TipoCliFor, '' as CliFor, Coalesce(P.DescrizioneConto, '') as Descri, '' as TipoManFin, 0 as SpostaMesi, " &
            "0 as ImportoVoce, Coalesce(P.PercIVA, 0) as PercIVA, ? as AnnoComp, X.MeseComp, ? as AnnoFin, X.MeseComp as MeseFin, Sum(X.Importo) as Importo from XX_BCORettificato_New as X " &
            "Left Join (Select Pdc, Max(DescrizioneConto) as DescrizioneConto, Max(PercIVA) as PercIVA from AA_PdC Group By Pdc) as P on X.Pdc = P.Pdc " &
            "Group By X.Azienda, X.Commessa, X.Pdc, P.DescrizioneConto, P.PercIVA, X.MeseComp Order By X.Azienda, X.Commessa, X.Pdc, X.MeseComp"
        If Frm_BCo.ScriviBudget("Azienda in (Select Azienda from XX_BCORettificato_New) and Anno = ?", {Anno}, Sorgente, {Anno, Anno}, Anno) Then MsgBox("Elaborazione terminata")
    End Sub

    ' Cantieri › Reports: the building-site reports window, a child of the main window as Frm_Menu
    ' opens it.
    Private Sub MenuItem51_Click(sender As Object, e As EventArgs) Handles MenuItem51.Click
        Frm_Operativo.MdiParent = Me
        Frm_Operativo.Show()
    End Sub

    ' Cantieri › Test: the print-preview test window, as its sibling "Test grafico" opens Frm_Grafici.
    Private Sub TestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestToolStripMenuItem.Click
        Form1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Import/Export › Importa tabella commesse: AA_Commesse (Azienda, Commessa), which the checks
    ''' of the cash flow read, rebuilt from the jobs (MA_Jobs) of each company's ERP database, all
    ''' companies in one transaction.
    ''' </summary>
    Private Sub MenuItem35_Click(sender As Object, e As EventArgs) Handles MenuItem35.Click
        Dim RsAz As New Recordset
        RsAz.Open("Select * from AA_Aziende where BC = 0", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Db.BeginTrans()
        Try
            Comando("Delete from AA_Commesse").Execute()
            Do While Not RsAz.EOF
                Comando("Insert into AA_Commesse (Azienda, Commessa) Select ?, Job from " & RsAz.Fields("DatabaseName").Value & ".dbo.MA_Jobs", RsAz.Fields("Codice").Value).Execute()
                RsAz.MoveNext()
            Loop
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            MsgBox(ex.Message, MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        Finally
            RsAz.Close()
        End Try
        MsgBox("Fine importazione", vbInformation, "Importa tabella commesse")
    End Sub

    ' Import/Export › Gestione pagamenti extra (cantieri): the cash-flow table of the extra payments
    ' in the table editor, as the other tables of this menu.
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        riempio_TabellaEdit("Select * from XX_PrevisionaliExtra order by Azienda", "XX_PrevisionaliExtra", False)
    End Sub

End Class
