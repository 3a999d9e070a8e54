Imports System.Reflection

''' <summary>
''' The other windows of the first commit: Frm_ListaVoci, Frm_Grafici,
''' Frm_GHInput, Frm_MenuCondomini with the windows it opens, Form1.
''' </summary>
Public Class AltreFinestreTests

    ''' <summary>
    ''' The current year, taken once per run; budget rows and the item are inserted under it, and
    ''' Frm_GHInput is expected to open on it (ComboBox3).
    ''' </summary>
    Private Shared ReadOnly Anno As Integer = Year(Now)

    ''' <summary>The company V1 on the ERP database Briririo_Net, with its accounts and jobs.</summary>
    Private Shared Sub Azienda()
        ' Each delete runs before its insert, so every test starts from the same rows whatever an
        ' earlier run left: companies V1 and V2 go, as do all accounts and jobs with the test
        ' prefix. Then two accounts (revenue ...0001, costs ...0002) and two jobs, V11J1 and
        ' V11J2, are inserted for company V1.
        Sql("Delete from AA_Aziende where Codice in ('V1', 'V2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport) Values ('V1', 'V11 Societa prova', 'Briririo_Net', 0, 1, 0)",
            "Delete from Briririo_Net.dbo.MA_ChartOfAccounts where Account like 'CAV11%'",
            "Insert into Briririo_Net.dbo.MA_ChartOfAccounts (Account, Description, Disabled) Values ('CAV110000001', 'V11 Conto ricavi', 0), ('CAV110000002', 'V11 Conto costi', 0)",
            "Delete from Briririo_Net.dbo.MA_Jobs where Job like 'V11%'",
            "Insert into Briririo_Net.dbo.MA_Jobs (Job, Description, ContactPerson, Disabled) Values ('V11J1', 'V11 Commessa uno', 'V11 Rossi', 0), ('V11J2', 'V11 Commessa due', 'V11 Bianchi', 0)")
    End Sub

    ''' <summary>Raises a control's own event (OnClick, OnKeyDown, OnLostFocus …) as the user's action does.</summary>
    Private Shared Sub Alza(ByVal c As Control, ByVal evento As String, ByVal e As EventArgs)
        ' GetMethod searches Control itself, so the name must be a protected On… method declared
        ' there. Invoke dispatches virtually, so any override in the control's class runs, then
        ' the handlers the form attached, with no real input needed. A misspelt name gives Nothing
        ' and a NullReferenceException.
        GetType(Control).GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The text of a MsgBox (Mono's MessageBoxForm).</summary>
    Private Shared Function Messaggio(ByVal m As Form) As String
        ' Reads the message box form's private field msgbox_text by reflection; a form without
        ' that field makes GetField return Nothing, and the call fails.
        Return CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m))
    End Function

    ''' <summary>Answers the next MsgBox with the button of that result, keeping its text.</summary>
    Private Shared Sub RispondiMsg(ByVal testi As List(Of String), Optional ByVal risposta As DialogResult = DialogResult.OK, Optional ByVal poi As Action = Nothing)
        ' Steps in order: record the text, run poi, then press the button whose caption without
        ' its & equals the result's name (DialogResult.Yes matches "&Yes"). If no caption matches,
        ' the box is closed instead.
        Rispondi("MessageBoxForm", Sub(m)
                                       testi.Add(Messaggio(m))
                                       ' poi runs before any button is pressed, so a RispondiMsg
                                       ' it registers is in place when pressing this button brings
                                       ' up the next box; chained calls answer several boxes in
                                       ' turn.
                                       If poi IsNot Nothing Then poi()
                                       For Each b In m.Controls.OfType(Of Button)()
                                           ' Return leaves the lambda at the first match, so
                                           ' m.Close below runs only when no button matched.
                                           If b.Text.Replace("&", "") = risposta.ToString() Then b.PerformClick() : Return
                                       Next
                                       m.Close()
                                   End Sub)
    End Sub

    ''' <summary>
    ''' Clicks, calls Attendi, then takes the first open form of type T; First throws
    ''' InvalidOperationException if the click opened none.
    ''' </summary>
    Private Shared Function Apri(Of T As Form)(ByVal clic As Action) As T
        clic()
        Attendi()
        Return Application.OpenForms.OfType(Of T)().First()
    End Function

    ' ---------------------------------------------------------------- Frm_ListaVoci

    <Fact>
    Public Sub ListaVociFindsTheAccountItsJobsAndItems()
        Esegui(Sub()
                   Azienda()
                   ' One item links job V11J1 to account CAV110000001 for this year, and no item
                   ' uses V11J2. The test expects a single job listed for that account and the
                   ' IdMov 911001 on the clipboard.
                   Sql("Delete from BCO_MovBudgetRDVoci where IdMov in (911001, 911002)",
                       "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, Descri) Values (911001, 'V1', 'V11J1', 'CAV110000001', " & Anno & ", 'V11 voce uno')")
                   Dim Mdi As New FrmMDI
                   Dim Elenco As New List(Of String), Msg As New List(Of String)
                   ' These locals are filled inside the window's handler and asserted only after
                   ' the menu click returns. The handler's Finally closes the window even when a
                   ' step throws.
                   Dim Voce As String = "", Conto As String = "", Commesse As Integer, Voci As String = "", Appunti As String = "", Incollato As String = ""
                   Dim Aperta As Boolean
                   Rispondi("Frm_ListaVoci",
                       Sub(f)
                           Dim L = DirectCast(f, Frm_ListaVoci)
                           Try
                               ' An empty company is refused on leaving the field.
                               RispondiMsg(Msg)
                               ' No company is chosen yet, so leaving the combo must give exactly
                               ' one message; RispondiMsg is registered first to answer it with OK
                               ' and keep its text.
                               Alza(L.ComboBox1, "OnLeave", EventArgs.Empty)
                               ' Chosen by the item text "code - description"; if that item is
                               ' missing, IndexOf gives -1, and the selection is cleared.
                               L.ComboBox1.SelectedIndex = L.ComboBox1.Items.IndexOf("V1 - V11 Societa prova")
                               ' Button11 lists the accounts; the test picks the first one.
                               L.TextBox1.Text = "V11 Conto"
                               ' The list handler reads each row's code and description, then
                               ' selects row index 1 and double-clicks it. In the order the test
                               ' expects (costs first), that is CAV110000001, the revenue account.
                               Rispondi("Frmelenco", Sub(e)
                                                         Dim El = DirectCast(e, Frmelenco)
                                                         For Each i As ListViewItem In El.ListView1.Items
                                                             Elenco.Add(i.SubItems(1).Text & " " & i.SubItems(2).Text)
                                                         Next
                                                         El.ListView1.Items(1).Selected = True
                                                         Alza(El.ListView1, "OnDoubleClick", EventArgs.Empty)
                                                     End Sub)
                               ' F4 opens the account list, so the Frmelenco handler above must
                               ' already be registered.
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F4))
                               Conto = L.TextBox1.Text & " " & L.Label8.Text
                               Commesse = L.ListView1.Items.Count
                               ' Leaving the field: the description and the job's items.
                               L.TextBox1.Text = "CAV110000001"
                               ' The typed code followed by a lost focus must give the same
                               ' description as the pick from the list, plus the job V11J1 with
                               ' its description in ListView1.
                               Alza(L.TextBox1, "OnLostFocus", EventArgs.Empty)
                               Voce = L.Label8.Text & "|" & L.ListView1.Items(0).SubItems(1).Text & "|" & L.ListView1.Items(0).SubItems(2).Text
                               Appunti = Clipboard.GetText()
                               ' ListView2 is emptied first, so the item read below can only come
                               ' from the click on the job.
                               L.ListView2.Items.Clear()
                               L.ListView1.Items(0).Selected = True
                               Alza(L.ListView1, "OnClick", EventArgs.Empty)
                               Voci = L.ListView2.Items(0).SubItems(1).Text & " " & L.ListView2.Items(0).SubItems(2).Text
                               ' F6 copies the account, F7 pastes it back.
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F6))
                               ' The field is emptied between the two keys, so the text read after
                               ' F7 can only come from the paste.
                               L.TextBox1.Text = ""
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F7))
                               Incollato = L.TextBox1.Text
                           Finally
                               ' Visibility is read before CmdFine, to prove the window was really
                               ' shown.
                               Aperta = L.Visible
                               L.CmdFine.PerformClick()
                           End Try
                       End Sub)
                   ' The Frm_ListaVoci handler was registered before this click; all asserts come
                   ' after it.
                   Mdi.VociToolStripMenuItem.PerformClick()
                   Assert.True(Aperta)
                   Assert.Equal({"Scegliere un'azienda......"}, Msg)
                   Assert.Equal({"CAV110000002 V11 Conto costi", "CAV110000001 V11 Conto ricavi"}, Elenco)
                   Assert.Equal("CAV110000001 V11 Conto ricavi", Conto)
                   Assert.Equal(1, Commesse)
                   Assert.Equal("V11 Conto ricavi|V11J1|V11 Commessa uno", Voce)
                   Assert.Equal("911001", Appunti)
                   Assert.Equal("911001 V11 voce uno", Voci)
                   Assert.Equal("CAV110000001", Incollato)
                   ' After CmdFine, the instance kept in Finestre must be hidden.
                   Assert.False(Finestre.Frm_ListaVoci.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub ListaVociUpdateTellsTheDownloadFailed()
        Esegui(Sub()
                   Azienda()
                   Dim Mdi As New FrmMDI
                   Dim Msg As New List(Of String)
                   Dim Errore As Exception = Nothing
                   Rispondi("Frm_ListaVoci",
                       Sub(f)
                           Dim L = DirectCast(f, Frm_ListaVoci)
                           Try
                               RispondiMsg(Msg)
                               ' FTPclient.Download as shown always throws a WebException with
                               ' reply 550, so this click runs only the failure path. An exception
                               ' escapes it, and Catch keeps it for the assert instead of letting
                               ' it fail inside the handler.
                               L.ToolStripMenuItem1.PerformClick()
                           Catch ex As Exception
                               Errore = ex
                           Finally
                               ' The window is ended in Finally whether or not the click threw.
                               L.FineToolStripMenuItem.PerformClick()
                           End Try
                       End Sub)
                   Mdi.VociToolStripMenuItem.PerformClick()
                   ' What a user sees: the failed download's message, then the FileNotFoundException of
                   ' the Rename in the Catch (there is no IO.exe to put back); the program goes on.
                   Assert.Equal({"Errore nella ricezione"}, Msg)
                   Assert.IsType(Of IO.FileNotFoundException)(Errore)
                   ' The failed update must leave no IO.exe in the program folder.
                   Assert.False(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "IO.exe")))
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- Frm_GHInput

    <Fact>
    Public Sub GHInputShowsEditsAndRegistersTheBudget()
        Esegui(Sub()
                   ' Values are positional: company AB, the year, account V11001, month 3, periods
                   ' 1 and 2, then the figures that grid columns 2 to 4 show (100 90 5 and 200 0
                   ' 0). A row for next year (777) checks the year switch.
                   Sql("Delete from GH_Conti where PdC like 'V11%'", "Delete from GH_Budget where PdC like 'V11%'",
                       "Insert into GH_Conti (Azienda, PdC, Descrizione) Values ('AB', 'V11001', 'V11 Camere')",
                       "Insert into GH_Budget Values ('AB', " & Anno & ", 'V11001', 3, 1, 100, 90, 5, 0, 0, 0), ('AB', " & Anno & ", 'V11001', 3, 2, 200, 0, 0, 0, 0, 0), " &
                       "('AB', " & Anno + 1 & ", 'V11001', 3, 1, 777, 0, 0, 0, 0, 0)")
                   ' Button5 of the menu opens Frm_GHInput, so the menu is shown first and closed
                   ' in Finally.
                   Finestre.Frm_Menu.Show()
                   Dim G = Apri(Of Frm_GHInput)(Sub() Finestre.Frm_Menu.Button5.PerformClick())
                   Try
                       ' Joins grid columns 2, 3 and 4 of a row with spaces; row 0 is the header,
                       ' so row 1 is period 1 and row 2 is period 2.
                       Dim Riga = Function(r As Integer) G.Grd1.Cell(r, 2).Text & " " & G.Grd1.Cell(r, 3).Text & " " & G.Grd1.Cell(r, 4).Text
                       Assert.Equal("AB - Hotel Aurora", G.ComboBox1.Text)
                       Assert.Equal(CStr(Anno), G.ComboBox3.Text)
                       ' The current cell is moved away to row 10 first, so the later check that
                       ' choosing the account puts it on row 1, column 2 means something.
                       G.Grd1.CurrentCell = G.Grd1.Rows(10).Cells(3)
                       G.ComboBox2.SelectedItem = "V11001 - V11 Camere"
                       Assert.Equal("100 90 5", Riga(1))
                       Assert.Equal("200 0 0", Riga(2))
                       ' The first figure of the account is the current cell.
                       Assert.Equal(New Point(2, 1), G.Grd1.CurrentCellAddress)
                       ' Another year shows that year's figures.
                       G.ComboBox3.SelectedItem = CStr(Anno + 1)
                       Assert.Equal("777 0 0", Riga(1))
                       Assert.Equal("0 0 0", Riga(2))
                       ' Back on this year the stored figures return, which shows the next-year
                       ' view only changed what was shown.
                       G.ComboBox3.SelectedItem = CStr(Anno)
                       Assert.Equal("100 90 5", Riga(1))
                       ' GroupBox1 is enabled only between CmdNuovo and Registra or Rinuncia; the
                       ' test follows edit mode through it.
                       Assert.False(G.GroupBox1.Enabled)
                       G.CmdNuovo.PerformClick()
                       Assert.True(G.GroupBox1.Enabled)
                       ' A typed figure is rounded and shown as #,##0; an emptied cell becomes 0.
                       For Each Modifica In {New With {.R = 2, .C = 2, .T = "1234,6"}, New With {.R = 1, .C = 3, .T = ""}}
                           ' Each edit uses real DataGridView editing: make the cell current, open
                           ' the editor, set its text, then EndEdit, which in MstGrid raises
                           ' AfterEdit.
                           G.Grd1.CurrentCell = G.Grd1.Rows(Modifica.R).Cells(Modifica.C)
                           G.Grd1.BeginEdit(True)
                           G.Grd1.EditingControl.Text = Modifica.T
                           G.Grd1.EndEdit()
                       Next
                       ' "1234,6" has a comma decimal, so it reads as 1234.6 and rounds to 1235.
                       ' The expected "1.235" assumes a culture with a comma decimal and a dot
                       ' thousands separator.
                       Assert.Equal("1.235 0 0", Riga(2))
                       ' Row 1 column 3 was emptied, so 90 reads back as 0.
                       Assert.Equal("100 0 5", Riga(1))
                       G.CmdRegistra.PerformClick()
                       Assert.False(G.GroupBox1.Enabled)
                       ' Reads what CmdRegistra wrote for this year, ordered by month and then
                       ' period. The test expects 24 rows: row 0 is month 3 period 1 (100, its 90
                       ' now 0), row 1 is month 3 period 2 (1235), and row 23 is month 10 period 3
                       ' with zeros.
                       Dim Registrate = CreaDataTable("Select Mese, Periodo, Budget, Approvato from GH_Budget where Azienda = 'AB' and PdC = 'V11001' and Anno = " & Anno & " order by Mese, Periodo")
                       Assert.Equal(24, Registrate.Rows.Count)
                       ' Takes rows 0, 1 and 23, formats each of the four values with "0" so
                       ' decimals compare as whole numbers, joins each row's values with spaces
                       ' and the rows with "|".
                       Assert.Equal("3 1 100 0|3 2 1235 0|10 3 0 0", String.Join("|", From n In {0, 1, 23} Select String.Join(" ", From v In Registrate.Rows(n).ItemArray Select Format(CDec(v), "0"))))
                       ' Rinuncia leaves editing.
                       G.CmdNuovo.PerformClick()
                       G.CmdRinuncia.PerformClick()
                       Assert.False(G.GroupBox1.Enabled)
                       ' Button1 ends and disposes the window; the Finally closes it only if an
                       ' earlier step failed and left it open.
                       G.Button1.PerformClick()
                       Assert.True(G.IsDisposed)
                   Finally
                       If Not G.IsDisposed Then G.Close()
                       Finestre.Frm_Menu.Close()
                   End Try
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- Frm_MenuCondomini

    Private Shared Function MenuCondomini() As Frm_MenuCondomini
        ' Frm_MenuCondomini is opened by Button6 of the main menu, so the menu is shown first;
        ' each caller closes both.
        Finestre.Frm_Menu.Show()
        Return Apri(Of Frm_MenuCondomini)(Sub() Finestre.Frm_Menu.Button6.PerformClick())
    End Function

    <Fact>
    Public Sub MenuCondominiOpensItsWindowsAndEnds()
        Esegui(Sub()
                   Dim M = MenuCondomini()
                   Try
                       Dim Viste As New List(Of String)
                       ' The expected "True" means the window from Button19 is still visible when
                       ' the click returns, so it is read directly and ended with CmdFine. The
                       ' next two windows are read in handlers registered before their buttons.
                       M.Button19.PerformClick()
                       Viste.Add(Finestre.FrmCondomini.Text & " " & Finestre.FrmCondomini.Visible)
                       Finestre.FrmCondomini.CmdFine.PerformClick()
                       Rispondi("Frm_Preventivi", Sub(f)
                                                     Viste.Add(f.Text)
                                                     DirectCast(f, Frm_Preventivi).CmdFine.PerformClick()
                                                 End Sub)
                       M.Button1.PerformClick()
                       Rispondi("Frm_Versamenti", Sub(f)
                                                     Viste.Add(f.Text)
                                                     DirectCast(f, Frm_Versamenti).CmdFine.PerformClick()
                                                 End Sub)
                       M.Button2.PerformClick()
                       ' The titles seen in the handlers must equal those of the instances kept in
                       ' Finestre.
                       Assert.Equal({"Anagrafiche condomìni True", Finestre.Frm_Preventivi.Text, Finestre.Frm_Versamenti.Text}, Viste)
                       ' Button4 ends the condominium menu itself, checked as disposal.
                       M.Button4.PerformClick()
                       Assert.True(M.IsDisposed)
                   Finally
                       If Not M.IsDisposed Then M.Close()
                       Finestre.Frm_Menu.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>A workbook with the sheet of properties (first row the header) and another sheet.</summary>
    Private Shared Function Cartella() As String
        ' Builds the workbook through Excel automation, in the current directory. The first sheet
        ' is renamed V11Immobili; A1 holds COMMESSA, and row 2 holds fourteen values in columns A
        ' to N.
        Dim File = IO.Path.GetFullPath("V11immobili.xlsx")
        Dim X As New Microsoft.Office.Interop.Excel.Application
        Dim W = X.Workbooks.Add()
        W.ActiveSheet.Name = "V11Immobili"
        ' Text for codes, floor and number; numbers for the figures; a real date. The test expects
        ' 5000 and 2000 to arrive summed as IncassoPreliminare 7000.
        Dim Valori() As Object = {"V11C1", "Residenziale", "Trilocale", "A", "1", "3", 95, 200000, 250000, 5000, 2000, 2631.58, "V11 Verdi", New Date(2024, 3, 1)}
        X.Cells(1, 1).Value = "COMMESSA"
        For c = 1 To Valori.Length
            X.Cells(2, c).Value = Valori(c - 1)
        Next
        ' Excel's Sheets.Add puts the new sheet before the active one, so the workbook order is
        ' Altro, V11Immobili. The assert sorts the listed names so that it does not depend on this
        ' order.
        W.Sheets.Add().Name = "Altro"
        W.SaveAs(File)
        X.Quit()
        Return File
    End Function

    <Fact>
    Public Sub ImportaExcelReplacesThePropertiesWithTheChosenSheet()
        Esegui(Sub()
                   Dim File = Cartella()
                   ' One old property, V11OLD, is inserted; whether it survives shows whether the
                   ' archive was cleared.
                   Sql("Delete from CC_Immobili where Commessa like 'V11%'",
                       "Insert into CC_Immobili (Commessa, Nominativo) Values ('V11OLD', 'V11 vecchio')")
                   Dim M = MenuCondomini()
                   Dim Fogli As New List(Of String), Msg As New List(Of String), Righe As New List(Of String)
                   Try
                       Rispondi("Frm_ImportaExcel",
                           Sub(f)
                               Dim I = DirectCast(f, Frm_ImportaExcel)
                               Try
                                   ' The file is chosen in the dialog; its sheets are listed.
                                   Rispondi("DialogForm", Sub(d)
                                                                         ' Reaches the private fileNameComboBox and
                                                                         ' openSaveButton fields of the FileDialog, to type
                                                                         ' the path and press Open as a user would.
                                                                         Dim Campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(I.OpenFileDialog1)
                                                                         Campo("fileNameComboBox").Text = File
                                                                         Campo("openSaveButton").PerformClick()
                                                                     End Sub)
                                   ' Button2 shows OpenFileDialog1, whose handler was registered
                                   ' just above; afterwards ComboBox1 lists the workbook's sheets.
                                   I.Button2.PerformClick()
                                   Fogli.AddRange(I.ComboBox1.Items.Cast(Of String))
                                   I.ComboBox1.Text = "V11Immobili"
                                   ' A refused confirmation leaves the archive as it is.
                                   RispondiMsg(Msg, DialogResult.No, Sub() RispondiMsg(Msg))
                                   I.Button1.PerformClick()
                                   ' Counted after the refusal: V11OLD must still be there, so the
                                   ' count is expected as "1".
                                   Righe.Add(CreaDataTable("Select Count(*) from CC_Immobili where Commessa = 'V11OLD'").Rows(0)(0).ToString)
                                   ' Three boxes in turn: Yes to the warning, Yes to the
                                   ' confirmation naming the file, then OK to the completion
                                   ' message. Each handler registers the next one before pressing
                                   ' its button.
                                   RispondiMsg(Msg, DialogResult.Yes, Sub() RispondiMsg(Msg, DialogResult.Yes, Sub() RispondiMsg(Msg)))
                                   I.Button1.PerformClick()
                               Finally
                                   ' Button4 ends the import window even if a step above threw.
                                   I.Button4.PerformClick()
                               End Try
                           End Sub)
                       M.Button5.PerformClick()
                   Finally
                       ' The window (with its file dialog) goes as the program's end would take it.
                       Finestre.Frm_ImportaExcel.Dispose()
                       M.Close()
                       Finestre.Frm_Menu.Close()
                   End Try
                   ' The names ordered by whether they start with V11, so the expected order holds
                   ' whatever order the workbook has.
                   Assert.Equal({"V11Immobili", "Altro"}, Fogli.OrderByDescending(Function(x) x.StartsWith("V11")))
                   Assert.Equal({"1"}, Righe)
                   Assert.Equal("Attenzione! Tutti i dati presenti in archivio saranno cancellati. Procedo?|Importazione annullata......|" &
                                "Attenzione! Tutti i dati presenti in archivio saranno cancellati. Procedo?|Procedo con l'importazione del file " & File & "?|Importazione completata", String.Join("|", Msg))
                   ' Every row of CC_Immobili is read, not just the test's: the import must have
                   ' left only the imported row.
                   Dim Letti = CreaDataTable("Select Commessa, Destinazione, Tipologia, Edificio, Piano, Numero, SuperficeCommerciale, Budget, PrezzoVendita, IncassoPreliminare, Nominativo, DataPreliminare, DataRogito from CC_Immobili")
                   Assert.Equal(1, Letti.Rows.Count)
                   ' Decimals are formatted with "0.##", and nulls become "", so DataRogito, which
                   ' the sheet lacks, ends the line as an empty field. The date's form,
                   ' 01/03/2024, follows the culture's short date.
                   Assert.Equal("V11C1|Residenziale|Trilocale|A|1|3|95|200000|250000|7000|V11 Verdi|01/03/2024|", String.Join("|", From v In Letti.Rows(0).ItemArray Select If(TypeOf v Is Decimal, Format(CDec(v), "0.##"), CStr(If(IsDBNull(v), "", v)))))
               End Sub)
    End Sub

    ''' <summary>The rows past the 301st of the sheet are imported too, a numeric job code among them.</summary>
    <Fact>
    Public Sub ImportaExcelReadsEveryRowOfTheSheet()
        Esegui(Sub()
                   Dim File = IO.Path.GetFullPath("V11righe.xlsx")
                   Dim X As New Microsoft.Office.Interop.Excel.Application
                   Dim W = X.Workbooks.Add()
                   X.Cells(1, 1).Value = "COMMESSA"
                   ' Only A1 and A400 are filled. The number 11400 sits past row 301 and must
                   ' arrive as the job code 11400.
                   X.Cells(400, 1).Value = 11400
                   W.SaveAs(File)
                   X.Quit()
                   Dim I As New Frm_ImportaExcel, Msg As New List(Of String)
                   Try
                       I.Show()
                       ' Sets the private NomeFile field directly, in place of the file dialog of
                       ' Button2; the sheet is then chosen by typing its name.
                       GetType(Frm_ImportaExcel).GetField("NomeFile", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(I, File)
                       I.ComboBox1.Text = "Foglio1"
                       ' The same three answers as in the test above: Yes, Yes, OK.
                       RispondiMsg(Msg, DialogResult.Yes, Sub() RispondiMsg(Msg, DialogResult.Yes, Sub() RispondiMsg(Msg)))
                       I.Button1.PerformClick()
                   Finally
                       I.Dispose()
                   End Try
                   Assert.Equal("Importazione completata", Msg.Last())
                   Assert.Equal("11400", Righe("Select Commessa from CC_Immobili"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ReportImmobiliPrintsTheSalesByStatus()
        Esegui(Sub()
                   ' One job with three units: one with a preliminary and no deed (Neri), one with
                   ' both dates (Gialli), and one unsold with no buyer. The expected totals follow
                   ' from these rows: budgets 100.000 + 150.000 + 200.000 = 450.000, then the
                   ' deeded price 180.000, the preliminary-only price 120.000, the unsold price
                   ' 260.000, and deposits 10.000 + 0 + 0.
                   Sql("Delete from CC_Immobili where Commessa like 'V11%'",
                       "Insert into CC_Immobili (Commessa, Edificio, Piano, Numero, Destinazione, Tipologia, SuperficeCommerciale, Budget, PrezzoVendita, IncassoPreliminare, PrezzoMq, Nominativo, DataPreliminare, DataRogito) Values " &
                       "('V11C1', 'A', '1', '1', 'Residenziale', 'Bilocale', 60, 100000, 120000, 10000, 2000, 'V11 Neri', '2024-02-01', Null), " &
                       "('V11C1', 'A', '1', '2', 'Residenziale', 'Trilocale', 90, 150000, 180000, 0, 2000, 'V11 Gialli', '2024-01-10', '2024-06-20'), " &
                       "('V11C1', 'A', '2', '3', 'Residenziale', 'Attico', 120, 200000, 260000, 0, 2166, '', Null, Null)")
                   Dim M = MenuCondomini()
                   Try
                       ' Reset before the report button, so a PDF left by an earlier test is not
                       ' read as this one.
                       UltimoPDF = ""
                       M.Button3.PerformClick()
                   Finally
                       M.Close()
                       Finestre.Frm_Menu.Close()
                   End Try
                   Dim Testo = TestoPdf()
                   Assert.Contains("Commessa: V11C1", Testo)
                   ' Dates show as dd/MM/yyyy and amounts with dot thousands and comma decimals
                   ' (120000 as 120.000,00); " +" allows any run of spaces between columns.
                   Assert.Matches("Da rogitare +01/02/2024 .*120\.000,00 +10\.000,00 .*V11 Neri", Testo)
                   Assert.Matches("20/06/2024 +10/01/2024 .*180\.000,00 .*V11 Gialli", Testo)
                   Assert.Matches("Invenduto .*260\.000,00 +0,00", Testo)
                   Assert.Matches("Totali commessa +450\.000,00 +180\.000,00 +120\.000,00 +260\.000,00 +10\.000,00", Testo)
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- Form1 (F1-01…03)

    <Fact>
    Public Sub AnteprimaDiProvaShowsItsPageAndZoom()
        Esegui(Sub()
                   Dim Msg As New List(Of String)
                   Finestre.Frm_Menu.Show()
                   Dim F = Apri(Of Form1)(Sub() Finestre.Frm_Menu.Button7.PerformClick())
                   Try
                       ' The preview draws its page on the default printer (print/cups.sh): the
                       ' page holds the five words, each with its clickable rectangle.
                       Dim Anteprima = F.Controls.OfType(Of PrintPreviewControl)().Single()
                       ' Reads a private field of any object by reflection; it is used both on the
                       ' preview control and on the form.
                       Dim Campo = Function(o As Object, n As String) o.GetType().GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
                       ' Polls every 100 ms, for at most 20 seconds, until the control's private
                       ' page_infos is filled, which marks the page as generated.
                       Dim Fine = Now.AddSeconds(20)
                       Do While Campo(Anteprima, "page_infos") Is Nothing And Now < Fine
                           Attendi(100)
                       Loop
                       Assert.Single(DirectCast(Campo(Anteprima, "page_infos"), Printing.PreviewPageInfo()))
                       ' The form's private list of word rectangles; five words give five
                       ' rectangles.
                       Dim Parole = DirectCast(Campo(F, "clickableWords"), List(Of Rectangle))
                       Assert.Equal(5, Parole.Count)
                       ' A click in the middle of the second word where the control shows it: the
                       ' second band of blue text in the control's picture.
                       Dim Immagine As New Drawing.Bitmap(Anteprima.Width, Anteprima.Height)
                       Anteprima.DrawToBitmap(Immagine, New Drawing.Rectangle(0, 0, Immagine.Width, Immagine.Height))
                       ' Scans the control's picture pixel by pixel for clearly blue pixels: blue
                       ' over 200, red and green under 100.
                       Dim Blu = (From y In Enumerable.Range(0, Immagine.Height) From x In Enumerable.Range(0, Immagine.Width)
                                  Let c = Immagine.GetPixel(x, y) Where c.B > 200 And c.R < 100 And c.G < 100 Select New Drawing.Point(x, y)).ToList()
                       ' Distinct rows with blue, in order. A band starts at the first row and
                       ' wherever a row is more than 1 below the previous one: rows 40, 41, 42,
                       ' 60, 61 give bands starting at 40 and 60.
                       Dim Righe = Blu.Select(Function(q) q.Y).Distinct().OrderBy(Function(y) y).ToList()
                       Dim Bande = Righe.Where(Function(y, i) i = 0 OrElse y > Righe(i - 1) + 1).ToList()
                       ' The second band's pixels lie from its start up to the start of the third,
                       ' so the picture must show at least three blue bands.
                       Dim Seconda = Blu.Where(Function(q) q.Y >= Bande(1) And q.Y < Bande(2)).ToList()
                       RispondiMsg(Msg)
                       ' Clicks the centre of the second band's bounding box, using integer
                       ' midpoints: x from 100 to 161 gives (100 + 161) \ 2 = 130.
                       Alza(Anteprima, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, (Seconda.Min(Function(q) q.X) + Seconda.Max(Function(q) q.X)) \ 2, (Seconda.Min(Function(q) q.Y) + Seconda.Max(Function(q) q.Y)) \ 2, 0))
                       Attendi(500)
                       ' A second handler answers the box that Esporta PDF brings up.
                       RispondiMsg(Msg)
                       F.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Esporta PDF").PerformClick()
                   Finally
                       F.Close()
                       Finestre.Frm_Menu.Close()
                   End Try
                   ' Two boxes in order: "Testo" from the click on the word, then "1" from the
                   ' export.
                   Assert.Equal({"Testo", "1"}, Msg)
               End Sub)
    End Sub

End Class
