''' <summary>Budget archives and budget generation: Frm_BCo's Archiviazione and Servizi items, Frm_BCoStorico's "Aggiorna lo storico", FrmMDI's "Crea budget anno successivo".</summary>
Public Class BcoArchivioTests

    ''' <summary>
    ''' Every seeded budget row, time row and archive date sits in this year, so the generation
    ''' tests look for their output in 2037 and later (Anno &gt; 2036).
    ''' </summary>
    Private Const Anno As Integer = 2036

    ''' <summary>
    ''' Company E6 (ERP Briririo_Net), job E6C1, year 2036: CE6CONTO1 with "Voce E6" of 12 months of
    ''' 100 (start-of-year 80 each), CE6CONTO2 without voci (start-of-year 1200). No budget of E6/E7
    ''' in other years, no archive at the tests' dates.
    ''' </summary>
    Private Shared Sub Dati()
        ' Deletes run child-first: time rows are removed through their join to the E6/E7 voci
        ' before the voci, movements and budgets themselves. Archives at the three test dates are
        ' cleared for every company, so the date-only lists the forms show start with no rows at
        ' those dates. The CE6CONTO1 start-of-year amount of 960 is the 12 × 80 of its time rows;
        ' its current budget is 12 × 100 = 1200.
        Sql("Delete from AA_Aziende where Codice = 'E6'",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport) values ('E6','Prova E6','Briririo_Net',0,1,0)",
            "Delete T from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda in ('E6','E7')",
            "Delete from BCO_MovBudgetRDVoci where Azienda in ('E6','E7')",
            "Delete from BCO_MovBudgetRD where Azienda in ('E6','E7')",
            "Delete from BCO_BudgetRD where Azienda in ('E6','E7')",
            "Delete from BCO_ArchivioBudgetDinamico where Azienda = 'E6' or DataArchiviazione in ('2036-05-20', '2036-06-30', '2036-07-31')",
            "Delete from BCO_ArchivioBudget where Azienda = 'E6' or DataArchiviazione = '2036-01-01'",
            "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('E6','E6C1','CE6CONTO1'," & Anno & ",960,0), ('E6','E6C1','CE6CONTO2'," & Anno & ",1200,0)",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, TipoCliFor, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA) values (8660001,'E6','E6C1','CE6CONTO1'," & Anno & ",0,'F6','Voce E6','',1,1200,22)")
        For m = 1 To 12
            ' IdMovTempi runs from 8660002 to 8660013. The finance month is the competence month
            ' shifted by one (SpostaMesi 1): for m = 12, 12 Mod 12 + 1 = 1 and the year becomes
            ' Anno + 1, so December finances in January 2037.
            Sql("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values (" & 8660000 + m & ",8660001," & Anno & "," & m & "," & If(m = 12, Anno + 1, Anno) & "," & m Mod 12 + 1 & ",100,0,80)")
        Next
    End Sub

    ''' <summary>Frm_BCo of company E6, year 2036, job E6C1.</summary>
    Private Shared Function Apri() As Frm_BCo
        Return ApriBCo("E6", Anno)
    End Function

    ''' <summary>Answers the next MsgBoxes in turn (Yes/No), keeping their texts.</summary>
    Private Shared Sub Risposte(ByVal testi As List(Of String), ByVal ParamArray si() As Boolean)
        ' Only the first answer is registered, and its continuation registers the rest. A call
        ' with N booleans therefore answers exactly N message boxes in order, and a call with none
        ' registers nothing.
        If si.Length > 0 Then Msg(si(0), testi, Sub() Risposte(testi, si.Skip(1).ToArray()))
    End Sub

    <Fact>
    Public Sub CreaArchivioWritesTheBudgetUnderTheDateAndTheReportsListIt()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Dim Testi As New List(Of String)
                   ' One grouped row per job, account, voce and year: after an archive of the
                   ' seeded budget it should hold 12 monthly rows summing to 1200.
                   Dim Dinamico = "Select Commessa, Pdc, Descri, AnnoComp, Count(*), Cast(Sum(ImportoBudget) as int) from BCO_ArchivioBudgetDinamico where Azienda = 'E6' and DataArchiviazione = '2036-05-20' Group By Commessa, Pdc, Descri, AnnoComp"
                   Try
                       ' A date that does not exist is refused.
                       Titoli("Crea archivio", "31/02/2036") : Risposte(Testi, True)
                       ' Testi holding only "Data non valida" shows that the invalid date stops
                       ' the command before any archive question or write.
                       F.CreaArchivioToolStripMenuItem.PerformClick()
                       Assert.Equal({"Data non valida"}, Testi.ToArray())

                       ' This date lands in BCO_ArchivioBudgetDinamico with the voce description.
                       ' The 01/01 date below is checked in BCO_ArchivioBudget, grouped without
                       ' Descri.
                       Titoli("Crea archivio", "20/05/2036") : Risposte(Testi, True)
                       F.CreaArchivioToolStripMenuItem.PerformClick()
                       Assert.Equal("E6C1|CE6CONTO1|Voce E6|2036|12|1200", Righe(Dinamico))
                       Titoli("Crea archivio", "01/01/2036") : Risposte(Testi, True)
                       F.CreaArchivioToolStripMenuItem.PerformClick()
                       Assert.Equal("E6C1|CE6CONTO1|12|1200", Righe("Select Commessa, Pdc, Count(*), Cast(Sum(ImportoBudget) as int) from BCO_ArchivioBudget where Azienda = 'E6' and DataArchiviazione = '2036-01-01' Group By Commessa, Pdc"))

                       ' An archive of that date is replaced only when confirmed.
                       Sql("Update BCO_MovBudgetRDVociTempi set ImportoBudget = 250 where IdMov = 8660001 and MeseComp = 1")
                       ' With January raised from 100 to 250, a replaced archive would sum to 1200
                       ' - 100 + 250 = 1350. Declining the question must leave the 1200 archive in
                       ' place.
                       Titoli("Crea archivio", "20/05/2036") : Risposte(Testi, False)
                       F.CreaArchivioToolStripMenuItem.PerformClick()
                       Assert.Equal("L'archivio del 20/05/2036 esiste già: lo sostituisco?", Testi.Last())
                       Assert.Equal("E6C1|CE6CONTO1|Voce E6|2036|12|1200", Righe(Dinamico))
                       ' Two answers are queued: the replace confirmation, plus one more for the
                       ' message that follows it.
                       Titoli("Crea archivio", "20/05/2036") : Risposte(Testi, True, True)
                       F.CreaArchivioToolStripMenuItem.PerformClick()
                       Assert.Equal("E6C1|CE6CONTO1|Voce E6|2036|12|1350", Righe(Dinamico))

                       ' Reports › BCo lists both dates.
                       Dim Date1 As New List(Of String), Date2 As New List(Of String)
                       ' The handler reads both date combos and then closes the report form, so
                       ' the PerformClick on the menu item below can return.
                       Rispondi("Frm_ReportsBCo", Sub(w)
                                                      Dim R = DirectCast(w, Frm_ReportsBCo)
                                                      Date1.AddRange(R.ComboDataTrim.Items.Cast(Of String))
                                                      Date2.AddRange(R.ComboDataBudget.Items.Cast(Of String))
                                                      w.Close()
                                                  End Sub)
                       F.BCoToolStripMenuItem.PerformClick()
                       ' The trimestral combo lists both dates. The budget combo is checked only
                       ' for 01/01, the date written to BCO_ArchivioBudget.
                       Assert.Contains("20/05/2036", Date1)
                       Assert.Contains("01/01/2036", Date1)
                       Assert.Contains("01/01/2036", Date2)
                   Finally
                       ' In Finally, so the form is closed even when an assertion fails and later
                       ' tests do not find it open.
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AnArchiveChosenFromTheListIsDeletedOrMovedToANewDate()
        Esegui(Sub()
                   Dati()
                   ' Two monthly rows of one archive dated 30/06. The same insert is run again
                   ' after the delete so the date-change step has an archive to move.
                   Dim Archivio = "Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values " &
                                  "('E6','E6C1','CE6CONTO1','Voce E6','2036-06-30',2036,1,100), ('E6','E6C1','CE6CONTO1','Voce E6','2036-06-30',2036,2,100)"
                   ' Counts archive rows per date. After the delete the query is expected to
                   ' return no rows for E6.
                   Dim Conta = "Select Cast(DataArchiviazione as Date), Count(*) from BCO_ArchivioBudgetDinamico where Azienda = 'E6' Group By Cast(DataArchiviazione as Date)"
                   Sql(Archivio)
                   Dim F = Apri()
                   Dim Testi As New List(Of String), Lista As New List(Of String)
                   Try
                       ' Lista receives the entries offered for choice, each shown as the date and
                       ' its row count ("30/06/2036|2"). The two answers cover the delete question
                       ' and the message after it.
                       Elenco(Lista, "30/06/2036", Sub() Risposte(Testi, True, True))
                       F.CancellaArchivioToolStripMenuItem.PerformClick()
                       Assert.Contains("30/06/2036|2", Lista)
                       Assert.Equal("Cancello l'archivio del 30/06/2036?", Testi(0))
                       Assert.Equal("", Righe(Conta))

                       Sql(Archivio)
                       ' After choosing 30/06, the input box is given the new date. The single
                       ' answer confirms the move, which should carry both rows to 31/07 and leave
                       ' none at 30/06.
                       Elenco(Lista, "30/06/2036", Sub() Titoli("Cambia data ad una archiviazione", "31/07/2036"))
                       Risposte(Testi, True)
                       F.CambiaDataAdUnaArchiviazioneToolStripMenuItem.PerformClick()
                       Assert.Equal("31/07/2036|2", Righe(Conta))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AggiornaLoStoricoRewritesTheArchiveOfTheJobFromTheBudget()
        Esegui(Sub()
                   Dati()
                   ' Stale content at 20/05: a voce description the budget lacks, and an account
                   ' (CE6VECCHIO) with no budget. The final assertion proves both are gone, not
                   ' merely added to.
                   Sql("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values " &
                       "('E6','E6C1','CE6CONTO1','Vecchia','2036-05-20',2036,1,10), ('E6','E6C1','CE6VECCHIO','X','2036-05-20',2036,1,10)")
                   Dim F = Apri()
                   Dim Testi As New List(Of String), Conti As New List(Of String)
                   Try
                       Rispondi("Frm_BCoStorico", Sub(w)
                                                      Dim S = DirectCast(w, Frm_BCoStorico)
                                                      Try
                                                          ' Year, archive date and job are chosen before the
                                                          ' click. The job is the first combo entry starting
                                                          ' with "E6", whatever text follows the code.
                                                          S.ComboBox3.SelectedItem = Anno.ToString
                                                          S.ComboBox5.SelectedItem = "20/05/2036"
                                                          S.ComboBox1.SelectedItem = S.ComboBox1.Items.Cast(Of String)().First(Function(a) a.StartsWith("E6"))
                                                          ' "Aggiorna lo storico" is disabled in the designer.
                                                          S.Button15.Enabled = True
                                                          Risposte(Testi, True)
                                                          S.Button15.PerformClick()
                                                          ' Column 1 is the account and column 3 an amount.
                                                          ' CDbl turns the displayed text into a number, so
                                                          ' the check does not depend on its formatting.
                                                          Conti.AddRange(S.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & "|" & CDbl(i.SubItems(3).Text)))
                                                      Finally
                                                          ' Closing the dialog in Finally lets the menu
                                                          ' PerformClick below return even if the handler
                                                          ' throws.
                                                          S.CmdFine.PerformClick()
                                                      End Try
                                                  End Sub)
                       F.BCoStoricoToolStripMenuItem.PerformClick()
                       ' Single() also checks that exactly one message was shown, namely the
                       ' confirmation about the 20/05 archive of E6C1.
                       Assert.StartsWith("L'archivio del 20/05/2036 della commessa E6C1", Testi.Single())
                       Assert.Equal({"CE6CONTO1|1200"}, Conti.ToArray())
                       ' The whole E6 archive now matches the current budget: one voce, 12 months,
                       ' 1200. The "Vecchia" and CE6VECCHIO rows were removed.
                       Assert.Equal("E6C1|CE6CONTO1|Voce E6|2036|12|1200", Righe("Select Commessa, Pdc, Descri, AnnoComp, Count(*), Cast(Sum(ImportoBudget) as int) from BCO_ArchivioBudgetDinamico where Azienda = 'E6' Group By Commessa, Pdc, Descri, AnnoComp"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AllineaBudgetMakesTheCurrentBudgetTheStartOfYearBudget()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Dim Testi As New List(Of String)
                   Try
                       ' The hidden "Allinea budget" button asks the same question.
                       F.Button15.Visible = True
                       ' Answering No must leave the start-of-year amount at its seeded 960.
                       Risposte(Testi, False)
                       F.Button15.PerformClick()
                       Assert.Equal("960", Righe("Select Cast(ImportoBGTInizio as int) from BCO_MovBudgetRD where Azienda = 'E6' and PdC = 'CE6CONTO1'"))

                       ' The first answer is the menu item's confirmation and the second covers
                       ' the message that follows. Testi(0) is still the button's question, which
                       ' the next assertion compares with the menu's.
                       Risposte(Testi, True, True)
                       F.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.PerformClick()
                       Assert.Equal(Testi(0), Testi(1))
                       ' The start-of-year amount becomes the sum of the voce months: 12 × 100 =
                       ' 1200 for CE6CONTO1. For CE6CONTO2, which has no voci, it becomes 0 even
                       ' though it was seeded at 1200.
                       Assert.Equal("E6C1|CE6CONTO1|1200;E6C1|CE6CONTO2|0", Righe("Select Commessa, PdC, Cast(ImportoBGTInizio as int) from BCO_MovBudgetRD where Azienda = 'E6' Order By PdC"))
                       Assert.Equal("E6C1|CE6CONTO1|2036|1200;E6C1|CE6CONTO2|2036|0", Righe("Select Commessa, Pdc, Anno, Cast(ImportoBGTInizio as int) from BCO_BudgetRD where Azienda = 'E6' Order By Pdc"))
                       ' Each month's historical amount goes from 80 to the current 100, so the
                       ' sum is 1200. The ListView is also refreshed to show the new figure.
                       Assert.Equal("1200", Righe("Select Cast(Sum(ImportoBudgetStorico) as int) from BCO_MovBudgetRDVociTempi where IdMov = 8660001"))
                       Assert.Equal(1200, CDbl(F.ListView1.Items(0).SubItems(3).Text))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub GeneraNuovoBudgetCopiesTheYearIntoTheNextOne()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Dim Testi As New List(Of String)
                   Dim Conti = "Select Anno, PdC, Cast(ImportoBGTInizio as int) from BCO_MovBudgetRD where Azienda = 'E6' and Anno > 2036 Order By Anno, PdC"
                   ' The filter IdMov > 8660001 excludes the seeded voce, so only generated voci
                   ' are counted. Each one reports its months, first competence year, last finance
                   ' year and the sums of both amounts.
                   Dim Mesi = "Select V.Anno, V.CliFor, V.Descri, V.SpostaMesi, Cast(V.PercIVA as int), Count(*), Min(T.AnnoComp), Max(T.AnnoFin), Cast(Sum(T.ImportoBudget) as int), Cast(Sum(T.ImportoBudgetStorico) as int) " &
                              "from BCO_MovBudgetRDVoci as V inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where V.Azienda = 'E6' and V.Anno > 2036 and V.IdMov > 8660001 Group By V.IdMov, V.Anno, V.CliFor, V.Descri, V.SpostaMesi, V.PercIVA Order By V.Anno"
                   Try
                       Risposte(Testi, True)
                       ' A single answer is enough because 2037 has no budget yet, so no replace
                       ' question is asked.
                       F.GeneraNuovoBudgetToolStripMenuItem.PerformClick()
                       Assert.Equal({"Elaborazione terminata"}, Testi.ToArray())
                       Assert.Equal("2037|CE6CONTO1|1200;2037|CE6CONTO2|0", Righe(Conti))
                       ' Twelve months copied into 2037 keep the one-month shift, so the last
                       ' finance year is 2038. The historical amount equals the budget amount,
                       ' 1200.
                       Assert.Equal("2037|F6|Voce E6|1|22|12|2037|2038|1200|1200", Righe(Mesi))
                       Assert.Equal("2", Righe("Select Count(*) from BCO_BudgetRD where Azienda = 'E6' and Anno = 2037"))

                       ' The chosen account only, over the budget there is once confirmed.
                       Sql("Update BCO_MovBudgetRDVociTempi set ImportoBudget = 250 where IdMov = 8660001 and MeseComp = 1")
                       ' Only this account is regenerated: CE6CONTO1 becomes 1200 - 100 + 250 =
                       ' 1350 while CE6CONTO2 stays 0. The replace question is Testi(1) because
                       ' Testi(0) still holds the earlier "Elaborazione terminata".
                       F.ListView1.Items(0).Selected = True
                       Risposte(Testi, True, True)
                       F.GeneraSingoloBudgetToolStripMenuItem.PerformClick()
                       Assert.Equal("Il budget 2037 esiste già: lo sostituisco?", Testi(1))
                       Assert.Equal("2037|CE6CONTO1|1350;2037|CE6CONTO2|0", Righe(Conti))

                       ' The hidden button writes the year typed in its hidden combo.
                       F.Button7.Visible = True
                       ' The year is typed as text into the combo. Since 2039 is empty, one answer
                       ' suffices and 2037 is left as it was.
                       F.ComboBox4.Text = "2039"
                       Risposte(Testi, True)
                       F.Button7.PerformClick()
                       Assert.Equal("2037|CE6CONTO1|1350;2037|CE6CONTO2|0;2039|CE6CONTO1|1350;2039|CE6CONTO2|0", Righe(Conti))
                       Assert.Equal("2037|F6|Voce E6|1|22|12|2037|2038|1350|1350;2039|F6|Voce E6|1|22|12|2039|2040|1350|1350", Righe(Mesi))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub GeneraVociBaseGivesAVoceToAccountsWithout()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri()
                   Dim Testi As New List(Of String)
                   Try
                       ' Button8 is hidden, so it is shown before the click. A voce is added only
                       ' where an account has none: CE6CONTO1 keeps its single voce, and CE6CONTO2
                       ' gets one whose 12 months sum to its start-of-year 1200.
                       F.Button8.Visible = True
                       Risposte(Testi, True)
                       F.Button8.PerformClick()
                       Assert.Equal("CE6CONTO1|1|12|1200;CE6CONTO2|1|12|1200", Righe("Select V.PdC, Count(Distinct V.IdMov), Count(*), Cast(Sum(T.ImportoBudget) as int) from BCO_MovBudgetRDVoci as V " &
                                                                              "inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where V.Azienda = 'E6' Group By V.PdC Order By V.PdC"))
                       ' CE6CONTO2's 1200 is spread evenly, 1200 / 12 = 100 per month from month 1
                       ' to 12. The same value goes into both the budget and the historical
                       ' columns.
                       Assert.Equal("1|12|100|100", Righe("Select Min(T.MeseComp), Max(T.MeseFin), Cast(Min(T.ImportoBudget) as int), Cast(Max(T.ImportoBudgetStorico) as int) from BCO_MovBudgetRDVoci as V " &
                                                          "inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where V.Azienda = 'E6' and V.PdC = 'CE6CONTO2'"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>FrmMDI › Cashflow › "Crea budget anno successivo (da BCO ricalcolato)", logged in as a TipoUtente 0 user.</summary>
    <Fact>
    Public Sub CreaBudgetAnnoSuccessivoWritesTheBudgetFromTheRecalculatedBco()
        Esegui(Sub()
                   Dati()
                   ' Source rows for E7: CE7CONTO1 month 1 has two rows (100 + 50 = 150) and month
                   ' 2 has 200, and CE7CONTO2 has an empty job and 300 in month 3. The existing
                   ' 2038 row CE7VECCHIO triggers the replace question and must be gone
                   ' afterwards. Only CE7CONTO1 has an AA_PdC entry.
                   Sql("Delete from XX_BCORettificato_New where Azienda = 'E7'", "Delete from AA_PdC where Pdc like 'CE7%'",
                       "Insert into XX_BCORettificato_New (Azienda, Commessa, Pdc, Riga, MeseComp, Importo) values ('E7','E7C1','CE7CONTO1',1,1,100), ('E7','E7C1','CE7CONTO1',2,1,50), ('E7','E7C1','CE7CONTO1',1,2,200), ('E7','','CE7CONTO2',0,3,300)",
                       "Insert into AA_PdC (Pdc, DescrizioneConto, PercIVA) values ('CE7CONTO1','Conto E7',22)",
                       "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('E7','E7C1','CE7VECCHIO',2038,5,5)")
                   Dim Mdi = AvviaMdi("E6ADMIN")
                   Dim Testi As New List(Of String)
                   Try
                       Titoli("Crea budget anno successivo", "2038")
                       ' The two answers confirm replacing the existing 2038 budget and dismiss
                       ' "Elaborazione terminata".
                       Risposte(Testi, True, True)
                       Mdi.MenuItem31.PerformClick()
                       Assert.Equal({"Il budget 2038 esiste già: lo sostituisco?", "Elaborazione terminata"}, Testi.ToArray())
                       ' Totals per account: 150 + 200 = 350 and 300. Sorting by Commessa puts the
                       ' empty job first.
                       Assert.Equal("|CE7CONTO2|300;E7C1|CE7CONTO1|350", Righe("Select Commessa, PdC, Cast(ImportoBGTInizio as int) from BCO_MovBudgetRD where Azienda = 'E7' and Anno = 2038 Order By Commessa, PdC"))
                       ' Rows of the same month are merged into one time row (150), with no month
                       ' shift: MeseFin equals MeseComp and both years are 2038. CE7CONTO2, which
                       ' has no AA_PdC entry, gets an empty description and 0% IVA.
                       Assert.Equal("CE7CONTO1|Conto E7|22|1|1|150|150;CE7CONTO1|Conto E7|22|2|2|200|200;CE7CONTO2||0|3|3|300|300",
                                    Righe("Select V.PdC, V.Descri, Cast(V.PercIVA as int), T.MeseComp, T.MeseFin, Cast(T.ImportoBudget as int), Cast(T.ImportoBudgetStorico as int) from BCO_MovBudgetRDVoci as V " &
                                          "inner join BCO_MovBudgetRDVociTempi as T on V.IdMov = T.IdMov where V.Azienda = 'E7' and V.Anno = 2038 and T.AnnoComp = 2038 and T.AnnoFin = 2038 Order By V.PdC, T.MeseComp"))
                   Finally
                       ' Closed in Finally so the MDI window does not outlive a failed assertion.
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

End Class
