Imports System.Reflection

''' <summary>
''' The other windows of the first commit (issue "The other windows"): Frm_ListaVoci, Frm_Grafici,
''' Frm_GHInput, Frm_MenuCondomini with the windows it opens, Form1.
''' </summary>
Public Class AltreFinestreTests

    Private Shared ReadOnly Anno As Integer = Year(Now)

    ''' <summary>The company V1 on the ERP database Briririo_Net, with its accounts and jobs.</summary>
    Private Shared Sub Azienda()
        Sql("Delete from AA_Aziende where Codice in ('V1', 'V2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport) Values ('V1', 'V11 Societa prova', 'Briririo_Net', 0, 1, 0)",
            "Delete from Briririo_Net.dbo.MA_ChartOfAccounts where Account like 'CAV11%'",
            "Insert into Briririo_Net.dbo.MA_ChartOfAccounts (Account, Description, Disabled) Values ('CAV110000001', 'V11 Conto ricavi', 0), ('CAV110000002', 'V11 Conto costi', 0)",
            "Delete from Briririo_Net.dbo.MA_Jobs where Job like 'V11%'",
            "Insert into Briririo_Net.dbo.MA_Jobs (Job, Description, ContactPerson, Disabled) Values ('V11J1', 'V11 Commessa uno', 'V11 Rossi', 0), ('V11J2', 'V11 Commessa due', 'V11 Bianchi', 0)")
    End Sub

    ''' <summary>Raises a control's own event (OnClick, OnKeyDown, OnLostFocus …) as the user's action does.</summary>
    Private Shared Sub Alza(ByVal c As Control, ByVal evento As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The text of a MsgBox (Mono's MessageBoxForm).</summary>
    Private Shared Function Messaggio(ByVal m As Form) As String
        Return CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m))
    End Function

    ''' <summary>Answers the next MsgBox with the button of that result, keeping its text.</summary>
    Private Shared Sub RispondiMsg(ByVal testi As List(Of String), Optional ByVal risposta As DialogResult = DialogResult.OK, Optional ByVal poi As Action = Nothing)
        Rispondi("MessageBoxForm", Sub(m)
                                       testi.Add(Messaggio(m))
                                       If poi IsNot Nothing Then poi()
                                       For Each b In m.Controls.OfType(Of Button)()
                                           If b.DialogResult = risposta Then b.PerformClick() : Return
                                       Next
                                       m.Close()
                                   End Sub)
    End Sub

    Private Shared Function Apri(Of T As Form)(ByVal clic As Action) As T
        clic()
        Attendi()
        Return Application.OpenForms.OfType(Of T)().First()
    End Function

    ' ---------------------------------------------------------------- Frm_ListaVoci (LV-01…08)

    <Fact>
    Public Sub ListaVociFindsTheAccountItsJobsAndItems()
        Esegui(Sub()
                   Azienda()
                   Sql("Delete from BCO_MovBudgetRDVoci where IdMov in (911001, 911002)",
                       "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, Descri) Values (911001, 'V1', 'V11J1', 'CAV110000001', " & Anno & ", 'V11 voce uno')")
                   Dim Mdi As New FrmMDI
                   Dim Elenco As New List(Of String), Msg As New List(Of String)
                   Dim Voce As String = "", Conto As String = "", Commesse As Integer, Voci As String = "", Appunti As String = "", Incollato As String = ""
                   Dim Aperta As Boolean
                   Rispondi("Frm_ListaVoci",
                       Sub(f)
                           Dim L = DirectCast(f, Frm_ListaVoci)
                           Try
                               ' An empty company is refused on leaving the field.
                               RispondiMsg(Msg)
                               Alza(L.ComboBox1, "OnLeave", EventArgs.Empty)
                               L.ComboBox1.SelectedIndex = L.ComboBox1.Items.IndexOf("V1 - V11 Societa prova")
                               ' Button11 lists the accounts; the test picks the first one.
                               L.TextBox1.Text = "V11 Conto"
                               Rispondi("Frmelenco", Sub(e)
                                                         Dim El = DirectCast(e, Frmelenco)
                                                         For Each i As ListViewItem In El.ListView1.Items
                                                             Elenco.Add(i.SubItems(1).Text & " " & i.SubItems(2).Text)
                                                         Next
                                                         El.ListView1.Items(1).Selected = True
                                                         Alza(El.ListView1, "OnDoubleClick", EventArgs.Empty)
                                                     End Sub)
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F4))
                               Conto = L.TextBox1.Text & " " & L.Label8.Text
                               Commesse = L.ListView1.Items.Count
                               ' Leaving the field: the description and the job's items.
                               L.TextBox1.Text = "CAV110000001"
                               Alza(L.TextBox1, "OnLostFocus", EventArgs.Empty)
                               Voce = L.Label8.Text & "|" & L.ListView1.Items(0).SubItems(1).Text & "|" & L.ListView1.Items(0).SubItems(2).Text
                               Appunti = Clipboard.GetText()
                               L.ListView2.Items.Clear()
                               L.ListView1.Items(0).Selected = True
                               Alza(L.ListView1, "OnClick", EventArgs.Empty)
                               Voci = L.ListView2.Items(0).SubItems(1).Text & " " & L.ListView2.Items(0).SubItems(2).Text
                               ' F6 copies the account, F7 pastes it back.
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F6))
                               L.TextBox1.Text = ""
                               Alza(L.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.F7))
                               Incollato = L.TextBox1.Text
                           Finally
                               Aperta = L.Visible
                               L.CmdFine.PerformClick()
                           End Try
                       End Sub)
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
                               L.ToolStripMenuItem1.PerformClick()
                           Catch ex As Exception
                               Errore = ex
                           Finally
                               L.FineToolStripMenuItem.PerformClick()
                           End Try
                       End Sub)
                   Mdi.VociToolStripMenuItem.PerformClick()
                   ' What a user sees: the failed download's message, then the FileNotFoundException of
                   ' the Rename in the Catch (there is no IO.exe to put back); the program goes on.
                   Assert.Equal({"Errore nella ricezione"}, Msg)
                   Assert.IsType(Of IO.FileNotFoundException)(Errore)
                   Assert.False(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "IO.exe")))
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- Frm_Grafici (GR-01…04)

    <Fact>
    Public Sub GraficiDrawOneChartPerManagerAndPreviewThem()
        Esegui(Sub()
                   Azienda()
                   Sql("Delete from BCO_ArchivioBudgetDinamico where Azienda = 'V1'",
                       "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) Values " &
                       "('V1', 'V11J1', 'CAV110000001', 'r', '2031-09-30', 2031, 3, 1000), ('V1', 'V11J1', 'CAV110000002', 'c', '2031-09-30', 2031, 4, -400), " &
                       "('V1', 'V11J2', 'CAV110000001', 'r', '2031-09-30', 2031, 5, 500), ('V1', 'V11J2', 'CAV110000001', 'r', '2031-06-30', 2031, 5, 77)",
                       "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az = 'V1'",
                       "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Riclassifica, RiclAgg) Values ('V1', 'CAV110000001', 'V11R1', 'A'), ('V1', 'CAV110000002', 'V11R2', 'A')",
                       "Delete from BCO_ZAggregaCosti where Liv2 like 'V11%'",
                       "Insert into BCO_ZAggregaCosti (Liv0, Liv2, DescriLivo) Values ('V111', 'V11R1', 'V11 Ricavi'), ('V112', 'V11R2', 'V11 Costi')")
                   ' The company and the archive date chosen in Frm_ReportsBCo.
                   Dim R = Finestre.Frm_ReportsBCo
                   R.ComboBox1.Items.Add("V1 - V11 Societa prova")
                   R.ComboBox1.SelectedIndex = 0
                   R.ComboDataTrim.Items.Add("30/09/2031")
                   R.ComboDataTrim.SelectedIndex = 0
                   Dim Mdi As New FrmMDI
                   Dim Grafici As New List(Of String), Forme As New List(Of String)
                   Rispondi("Frm_Grafici",
                       Sub(f)
                           Dim G = DirectCast(f, Frm_Grafici)
                           Try
                               For Each c As Object In G.Controls
                                   If c.GetType().Name <> "Chart" Then Continue For
                                   Dim s As String = c.Titles(0).Text & ":"
                                   For Each p As Object In c.Series(0).Points
                                       s &= " " & p.AxisLabel & "=" & p.YValues(0) & "/" & p.Color.Name
                                   Next
                                   Grafici.Add(s & " " & c.Annotations(0).Text)
                               Next
                               Dim T As New Timer With {.Interval = 500}
                               AddHandler T.Tick, Sub()
                                                      For Each x As Form In Application.OpenForms
                                                          If x IsNot G AndAlso x.Visible Then Forme.Add(x.GetType().Name & "/" & x.Text) : x.Close() : Exit For
                                                      Next
                                                      If Forme.Count > 5 Then T.Stop()
                                                  End Sub
                               T.Start()
                               G.Button2.PerformClick()
                               T.Stop()
                           Finally
                               G.Button3.PerformClick()
                           End Try
                       End Sub)
                   Mdi.TestGraficoToolStripMenuItem.PerformClick()
                   R.Dispose()
                   Console.WriteLine(String.Join(vbLf, Forme))
                   Assert.Equal({"V11 Bianchi: V11 Ricavi=500/Blue Utile/Perdita: 500,00", "V11 Rossi: V11 Ricavi=1000/Blue V11 Costi=400/Red Utile/Perdita: 600,00"}, Grafici)
               End Sub)
    End Sub

End Class
