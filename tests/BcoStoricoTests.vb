Imports System.Reflection

''' <summary>The archived budget window Frm_BCoStorico.</summary>
Public Class BcoStoricoTests

    ''' <summary>
    ''' Dinamico is the date of the archive seeded into BCO_ArchivioBudgetDinamico, and Inizio is
    ''' the date of the one in BCO_ArchivioBudget. Both are compared as strings with the items of
    ''' ComboBox5, so their text must match those items exactly.
    ''' </summary>
    Private Const Dinamico As String = "17/09/2033"
    Private Const Inizio As String = "01/01/2033"

    ''' <summary>
    ''' Company S1 (ERP Briririo_Net), job S8C1. Archive of 17/09/2033 (BCO_ArchivioBudgetDinamico):
    ''' S8CONTO1 with voci "Voce A" and "Voce B", S8CONTO2 with "Voce C", 12 months of 100 each.
    ''' Archive of 01/01/2033 (BCO_ArchivioBudget): S8CONTO1 and S8CONTO2, 12 months of 50.
    ''' </summary>
    Private Shared Sub Dati()
        ' Rows for S1, S2 and the S8 accounts are deleted before inserting, so each run starts
        ' from the same data whatever an earlier run left. S2 is cleared as well because
        ' ABCCompanyNamesItsAccountsFromTheReclassification adds it.
        Sql("Delete from AA_Aziende where Codice in ('S1','S2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport) values ('S1','Prova S1','Briririo_Net',0,1,0)",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda in ('S1','S2')",
            "Delete from BCO_ArchivioBudget where Azienda in ('S1','S2')",
            "Delete from Briririo_Net.MA_ChartOfAccounts where Account like 'S8%'",
            "Insert into Briririo_Net.MA_ChartOfAccounts (Account, Description) values ('S8CONTO1','Conto prova S8'), ('S8CONTO2','Altro conto S8')")
        ' Each month m adds three dynamic rows of 100 and two start-of-year rows of 50. After 12
        ' months the dynamic archive holds 36 rows, with S8CONTO1 at 2 voci × 12 × 100 = 2400. The
        ' start-of-year archive holds 24 rows with no Descri column, and S8CONTO1 there totals 12
        ' × 50 = 600.
        For m = 1 To 12
            Sql("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values " &
                "('S1','S8C1','S8CONTO1','Voce A','2033-09-17',2033," & m & ",100), ('S1','S8C1','S8CONTO1','Voce B','2033-09-17',2033," & m & ",100), " &
                "('S1','S8C1','S8CONTO2','Voce C','2033-09-17',2033," & m & ",100)",
                "Insert into BCO_ArchivioBudget (Azienda, Commessa, Pdc, DataArchiviazione, MeseComp, ImportoBudget) values " &
                "('S1','S8C1','S8CONTO1','2033-01-01'," & m & ",50), ('S1','S8C1','S8CONTO2','2033-01-01'," & m & ",50)")
        Next
    End Sub

    ''' <summary>
    ''' Opens Frm_BCo from Frm_Menu, then its Reports > "BCo storico" (a modal window), picks year,
    ''' archive, company (and account, voce) there and runs the job; "Fine" closes it.
    ''' </summary>
    Private Shared Sub Storico(ByVal data As String, ByVal conto As String, ByVal voce As String, ByVal lavoro As Action(Of Frm_BCoStorico), Optional ByVal tieni As Boolean = False)
        ' Frm_Menu is given an MdiParent, and that parent must be a form with IsMdiContainer set,
        ' or assigning it throws.
        Dim Mdi As New Form With {.IsMdiContainer = True}
        ' Errore carries a failure out of the Rispondi callback. That callback runs while the
        ' modal window is open, so an assertion failing there is caught, the windows are closed,
        ' and only then is it rethrown.
        Dim Errore As Exception = Nothing
        Mdi.Show()
        Finestre.Frm_Menu.MdiParent = Mdi
        Finestre.Frm_Menu.Show()
        ' Button1 of Frm_Menu is what brings up Frm_BCo, whose menu item is clicked below.
        Finestre.Frm_Menu.Button1.PerformClick()
        ' The handler is registered before the menu item is clicked because Frm_BCoStorico opens
        ' modally. PerformClick does not return until CmdFine closes the window, so the answer
        ' must already be waiting.
        Rispondi("Frm_BCoStorico", Sub(f)
                                       Dim S = DirectCast(f, Frm_BCoStorico)
                                       Try
                                           ' Year, archive date and company are set in that order
                                           ' before any account is chosen. The account and voce
                                           ' lists asserted later depend on all three.
                                           S.ComboBox3.SelectedItem = "2033"
                                           S.ComboBox5.SelectedItem = data
                                           ' The company item is matched by prefix because the
                                           ' item text holds more than the code. If several items
                                           ' began with S1, the last one would stay selected.
                                           For Each a As String In S.ComboBox1.Items
                                               If a.StartsWith("S1") Then S.ComboBox1.SelectedItem = a
                                           Next
                                           ' An empty conto skips the account click, while voce
                                           ' uses Nothing (not "") to skip the voce click; callers
                                           ' rely on these two different markers.
                                           If conto <> "" Then Scegli(S.ListView1, conto)
                                           If voce IsNot Nothing Then Scegli(S.ListView2, voce)
                                           ' lavoro runs while the window is open and filled, so
                                           ' its assertions see the lists as a user would.
                                           lavoro(S)
                                       Catch ex As Exception
                                           Errore = ex
                                       Finally
                                           ' CmdFine is clicked in Finally so the modal window
                                           ' closes even after a failed assertion. Otherwise
                                           ' PerformClick would never return and the test would
                                           ' hang.
                                           S.CmdFine.PerformClick()
                                       End Try
                                   End Sub)
        Try
            Finestre.Frm_BCo.BCoStoricoToolStripMenuItem.PerformClick()
        Finally
            ' Finestre.Frm_BCoStorico is cleared unless tieni is True.
            ' ListsShowTheArchiveChosenByDate passes True on its first call, so the second call
            ' checks that Frm_BCo opens the window again over a closed instance.
            If Not tieni Then Finestre.Frm_BCoStorico = Nothing
            ' The windows are closed in the reverse of the order they were opened, ending with the
            ' MDI container.
            Finestre.Frm_BCo.Close()
            Finestre.Frm_Menu.Close()
            Mdi.Close()
        End Try
        ' The original exception is kept as InnerException, so the assertion message and stack
        ' trace stay visible.
        If Errore IsNot Nothing Then Throw New Exception(Errore.Message, Errore)
    End Sub

    ''' <summary>A user's click on the row of the list whose column 1 holds the text.</summary>
    Private Shared Sub Scegli(ByVal lista As ListView, ByVal testo As String)
        ' First throws InvalidOperationException when no row has the text in column 1, which makes
        ' a missing account or voce fail the test at once.
        lista.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = testo).Selected = True
        ' Setting Selected does not raise Click. Control.OnClick is protected, so it is invoked by
        ' reflection to run the list's Click handlers as a user's click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lista, {EventArgs.Empty})
    End Sub

    ''' <summary>Answers the next MsgBox with that button, keeping its text.</summary>
    Private Shared Sub RispondiMsg(ByVal testi As List(Of String), ByVal risposta As DialogResult, Optional ByVal poi As Action = Nothing)
        Rispondi("MessageBoxForm", Sub(m)
                                       ' msgbox_text is a non-public field of the message box
                                       ' form, read by reflection before the click closes the
                                       ' form.
                                       testi.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)))
                                       ' A button is matched either by its DialogResult or by a
                                       ' caption equal to the enum name (e.g. "Yes", "OK"), so
                                       ' both kinds of button are found.
                                       m.Controls.OfType(Of Button)().First(Function(b) b.DialogResult = risposta OrElse b.Text = risposta.ToString()).PerformClick()
                                       ' Each Rispondi answers one window, so poi runs after the
                                       ' click to register the answer for a following message box.
                                       If poi IsNot Nothing Then poi()
                                   End Sub)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row from a static (3), read-only (1) recordset on Db.
    ''' CDbl fails on a DBNull, so the query must return a value.
    ''' </summary>
    Private Shared Function Valore(ByVal testo As String) As Double
        Dim Rs As New ADODB.Recordset
        Rs.Open(testo, Db, 3, 1)
        Valore = CDbl(Rs.Fields(0).Value)
        Rs.Close()
    End Function

    <Fact>
    Public Sub ListsShowTheArchiveChosenByDate()
        Esegui(Sub()
                   Dati()
                   ' Frm_BCo opens the same window again after it was closed.
                   Storico(Dinamico, "", Nothing, Sub(S) Assert.True(S.Visible), True)
                   ' With conto S8CONTO1 and voce "Voce A", the voci and months lists are filled
                   ' before the assertions run.
                   Storico(Dinamico, "S8CONTO1", "Voce A",
                           Sub(S)
                               ' Comparing Count with Distinct().Count proves that no company is
                               ' listed twice.
                               Assert.Equal(S.ComboBox1.Items.Count, S.ComboBox1.Items.Cast(Of String).Distinct().Count())
                               Assert.Contains(Dinamico, S.ComboBox5.Items.Cast(Of String))
                               Assert.Contains(Inizio, S.ComboBox5.Items.Cast(Of String))
                               ' The job combo is filled from the chosen archive, which holds only
                               ' S8C1 for S1.
                               Assert.Equal("S8C1", S.ComboBox2.Text)
                               Assert.Equal(2, S.ListView1.Items.Count)
                               Dim Conto = S.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = "S8CONTO1")
                               Assert.Equal("Conto prova S8", Conto.SubItems(2).Text)
                               ' 2400 = two voci (A and B) × 12 months × 100.
                               Assert.Equal(2400, CDbl(Conto.SubItems(3).Text))
                               Assert.Equal({"Voce A", "Voce B"}, S.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
                               Assert.Equal(12, S.ListView3.Items.Count)
                               ' Column 2 of ListView3 holds the month, and column 3 holds that
                               ' month's amount for Voce A.
                               Assert.Equal("1", S.ListView3.Items(0).SubItems(2).Text)
                               Assert.Equal(100, CDbl(S.ListView3.Items(0).SubItems(3).Text))

                               ' The filter beside "Filtra" (Button20) keeps the accounts whose code or description fits.
                               S.TextBox2.Text = "Altro"
                               ' "Altro" matches only the description "Altro conto S8", so
                               ' S8CONTO2 is the single row left.
                               S.Button20.PerformClick()
                               Assert.Equal("S8CONTO2", S.ListView1.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)

                               ' The 01/01 archive is the start-of-year budget, with no voci.
                               S.TextBox2.Text = ""
                               ' The filter text is emptied before switching archive, or S8CONTO1
                               ' would stay hidden and Scegli would throw.
                               S.ComboBox5.SelectedItem = Inizio
                               Scegli(S.ListView1, "S8CONTO1")
                               ' 600 = 12 months × 50 from BCO_ArchivioBudget, which holds one row
                               ' per month and account.
                               Assert.Equal(600, CDbl(S.ListView1.SelectedItems(0).SubItems(3).Text))
                               ' The start-of-year table has no voce description, so the voci list
                               ' shows one row with empty text.
                               Assert.Equal("", S.ListView2.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
                           End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub Button9ChangesTheArchivedMonthOfTheVoce()
        Esegui(Sub()
                   Dati()
                   Storico(Dinamico, "S8CONTO1", "Voce A",
                           Sub(S)
                               S.ListView3.Items(0).Selected = True
                               ' Clicking the month 1 row loads its amount into
                               ' TextBoxImportoTempi, as the next assertion shows.
                               GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(S.ListView3, {EventArgs.Empty})
                               Assert.Equal(100, CDbl(S.TextBoxImportoTempi.Text))
                               ' The comma is the decimal separator, as in the amounts the window
                               ' shows.
                               S.TextBoxImportoTempi.Text = "250,5"
                               S.Button9.PerformClick()
                               Assert.Equal(250.5, Valore("Select ImportoBudget from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Descri = 'Voce A' and MeseComp = 1"))
                               ' 2400 − 100 + 250.5 = 2550.5: the account total in ListView1 is
                               ' recomputed after the month is saved.
                               Assert.Equal(2550.5, CDbl(S.ListView1.SelectedItems(0).SubItems(3).Text))
                               ' After saving, the selection moves on to the next month, row 1.
                               Assert.True(S.ListView3.Items(1).Selected)
                           End Sub)
                   ' The other voci are untouched: Voce B 1200 + Voce C 1200 = 2400.
                   Assert.Equal(2400, Valore("Select Sum(ImportoBudget) from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Descri <> 'Voce A'"))
                   ' The start-of-year archive is not touched: 2 accounts × 12 × 50 = 1200.
                   Assert.Equal(1200, Valore("Select Sum(ImportoBudget) from BCO_ArchivioBudget where Azienda = 'S1'"))
               End Sub)
    End Sub

    <Fact>
    Public Sub NuovoGeneraAndSalvaWriteAVoceOfTheArchive()
        Esegui(Sub()
                   Dati()
                   Storico(Dinamico, "S8CONTO1", Nothing,
                           Sub(S)
                               ' No voce is chosen (voce Nothing), so CmdNuovo starts a voce under
                               ' S8CONTO1 in the chosen archive.
                               S.CmdNuovo.PerformClick()
                               S.TextBoxDescrizione.Text = "Voce N"
                               S.ComboBoxMeseFine.Text = "6"
                               S.TextBoxImporto.Text = "600"
                               ' Button12 spreads the 600 up to month 6. Row 5 (month 6) gets 100
                               ' and row 6 (month 7) gets 0.
                               S.Button12.PerformClick()
                               Assert.Equal("Voce N", S.ListView2.SelectedItems(0).SubItems(1).Text)
                               Assert.Equal(100, CDbl(S.ListView3.Items(5).SubItems(3).Text))
                               Assert.Equal(0, CDbl(S.ListView3.Items(6).SubItems(3).Text))

                               ' CmdModifica followed by CmdSalva renames only the header of the
                               ' new voce.
                               S.CmdModifica.PerformClick()
                               S.TextBoxDescrizione.Text = "Voce M"
                               S.CmdSalva.PerformClick()
                               Assert.Equal({"Voce A", "Voce B", "Voce M"}, S.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
                           End Sub)
                   ' All 12 month rows are stored for the renamed voce, including months with 0,
                   ' under the archive date and year.
                   Assert.Equal(12, Valore("Select Count(*) from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Descri = 'Voce M' and AnnoComp = 2033 and DataArchiviazione = '2033-09-17'"))
                   ' The months still sum to the 600 that was entered.
                   Assert.Equal(600, Valore("Select Sum(ImportoBudget) from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Descri = 'Voce M'"))
               End Sub)
    End Sub

    <Fact>
    Public Sub CmdCancellaDeletesTheArchivedVoceOnlyWhenConfirmed()
        Esegui(Sub()
                   Dati()
                   Dim Testi As New List(Of String)
                   Storico(Dinamico, "S8CONTO1", "Voce B",
                           Sub(S)
                               ' The first message is answered No. Then poi registers OK for the
                               ' "Operazione annullata" message that follows, two dialogs in a
                               ' row.
                               RispondiMsg(Testi, DialogResult.No, Sub() RispondiMsg(Testi, DialogResult.OK))
                               S.CmdCancella.PerformClick()
                               ' Testi.Last is the text of the second message, the cancellation
                               ' notice.
                               Assert.Equal("Operazione annullata", Testi.Last())
                               Assert.Equal(2, S.ListView2.Items.Count)

                               ' Voce B is selected again (row 1, after Voce A) before the
                               ' confirmed delete.
                               S.ListView2.Items(1).Selected = True
                               ' A single Yes is registered because a confirmed delete shows only
                               ' one message.
                               RispondiMsg(Testi, DialogResult.Yes)
                               S.CmdCancella.PerformClick()
                               Assert.Equal("Voce A", S.ListView2.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
                           End Sub)
                   Assert.Equal(0, Valore("Select Count(*) from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Descri = 'Voce B'"))
                   ' 36 seeded rows − 12 rows of Voce B = 24.
                   Assert.Equal(24, Valore("Select Count(*) from BCO_ArchivioBudgetDinamico where Azienda = 'S1'"))
               End Sub)
    End Sub

    <Fact>
    Public Sub CmdPdCCancellaDeletesTheAccountFromTheChosenArchiveOnly()
        Esegui(Sub()
                   Dati()
                   Dim Testi As New List(Of String)
                   Storico(Dinamico, "S8CONTO2", Nothing,
                           Sub(S)
                               ' Yes confirms the deletion of the account chosen by Storico.
                               RispondiMsg(Testi, DialogResult.Yes)
                               S.CmdPdCCancella.PerformClick()
                               Assert.Equal("S8CONTO1", S.ListView1.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
                           End Sub)
                   Assert.Equal(0, Valore("Select Count(*) from BCO_ArchivioBudgetDinamico where Azienda = 'S1' and Pdc = 'S8CONTO2'"))
                   ' The 12 start-of-year rows of S8CONTO2 remain, since only the chosen archive
                   ' is affected.
                   Assert.Equal(12, Valore("Select Count(*) from BCO_ArchivioBudget where Azienda = 'S1' and Pdc = 'S8CONTO2'"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ABCCompanyNamesItsAccountsFromTheReclassification()
        Esegui(Sub()
                   Dati()
                   ' S2 has BC = 1 and an empty DatabaseName. Its account description is asserted
                   ' to come from BCO_ZRiclassifica_PDC_DB rather than the ERP chart of accounts.
                   Sql("Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport) values ('S2','Prova S2','',1,1,0)",
                       "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az = 'S2'",
                       "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri) values ('S2','S8CONTO1','Riclassificato S8')",
                       "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values ('S2','S8C2','S8CONTO1','Voce S2','2033-09-17',2033,1,70)")
                   Storico(Dinamico, "", Nothing,
                           Sub(S)
                               ' Storico picked S1, so switching to S2 here reloads the job and
                               ' account lists.
                               S.ComboBox1.SelectedItem = S.ComboBox1.Items.Cast(Of String)().First(Function(a) a.StartsWith("S2"))
                               Assert.Equal("S8C2", S.ComboBox2.Text)
                               Dim Conto = S.ListView1.Items.Cast(Of ListViewItem)().Single()
                               Assert.Equal("Riclassificato S8", Conto.SubItems(2).Text)
                               ' 70 is the one month row seeded for S2.
                               Assert.Equal(70, CDbl(Conto.SubItems(3).Text))
                           End Sub)
               End Sub)
    End Sub

End Class
