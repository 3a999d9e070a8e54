Imports System.Reflection
Imports ClosedXML.Excel

''' <summary>
''' Frm_BCo's jobs on movements, lists and keys, and Frm_BCoStorico's remaining events:
''' deferral and competence of a movement, links by ID, months aligned to the actuals, financial
''' months, filters, the Check(s) and BC lists, BC budget rows, the home-banking import, notes
''' under the mouse and the keys of lists and fields.
''' </summary>
Public Class BcoMovimentiTests

    ''' <summary>
    ''' The year of every row, of parameter 19 and of the expected strings. M1, M2 and M3 carry it
    ''' as AnnoBco.
    ''' </summary>
    Private Const Anno As Integer = 2034
    ''' <summary>
    ''' Database prefix of M1's ERP tables, joined to table names as in E &amp; "MA_CostAccEntries".
    ''' </summary>
    Private Const E As String = "Briririo_Net."

    ''' <summary>
    ''' Company M1 (ERP Briririo_Net), M3 (ERP DorbeVan_Net), M2 (BC); parameter 19 = 2034. Job M7C1,
    ''' account CM7CONTO1 with the voce 8930001 (moves 2 months, 12 months of 100, financial month =
    ''' competence month). Cost entry 8930001 (note "Nota lunga M7", ref M7R1) of the GL line
    ''' 8930001/1 (600, use March-May); cost entry 8930002 (ref M7R2, no GL line) of two lines,
    ''' April, 50 and 25. GL lines 8930003 of M1 and 8930004 of M3 with their cost entries, use
    ''' June-July. BC: CoGe 8930011 (100) with industrial 8930021 (70, CC1), CoGe 8930012 (40) with
    ''' industrial 8930022 (40), account CM7COSTO.
    ''' </summary>
    Private Shared Sub Dati()
        Dim D = "DorbeVan_Net."
        ' Each run deletes the M rows of earlier runs before inserting again. Months are deleted
        ' through their voci before the voci themselves, since the join needs the voci. The only
        ' voce, 8930001, has SpostaMesi 2 and an amount of 1200, which matches the twelve months
        ' of 100 inserted below.
        Sql("Delete from AA_Aziende where Codice in ('M1','M2','M3')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('M1','Prova M1','Briririo_Net',0,1,0," & Anno & "), ('M3','Prova M3','DorbeVan_Net',0,1,0," & Anno & "), ('M2','Prova M2','',1,1,0," & Anno & ")",
            "Delete from AA_Parametri where Id = 19", "Insert into AA_Parametri (Id, Valore) values (19, '" & Anno & "')",
            "Delete T from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda in ('M1','M2')",
            "Delete from BCO_MovBudgetRDVoci where Azienda in ('M1','M2')",
            "Delete from BCO_MovBudgetRD where Azienda in ('M1','M2')",
            "Delete from BCO_MovBudgetRDVociMovAnaR where Azienda in ('M1','M2')",
            "Delete from BCO_MovBudgetRDVociUniche where Azienda = 'M1'",
            "Delete from BCO_MovBudgetRDVociSingole where Azienda = 'M2'",
            "Delete from BCO_PNotaRGenRisc where Azienda in ('M1','M3')",
            "Delete from BC_MovimentiCoGe where Azienda = 'M2'", "Delete from BC_MovimentiIndustriale where Azienda = 'M2'",
            "Delete from BCO_ZRiclassifica_PDC_DB where ID_Az = 'M2'", "Delete from `BC_Riclassifiche_P&L` where Riga = 'R7M'",
            "Delete from BC_CentriDiCosto where Azienda = 'M2'",
            "Delete from Briririo_Net.MA_ChartOfAccounts where Account like 'CM7%'",
            "Insert into Briririo_Net.MA_ChartOfAccounts (Account, Description) values ('CM7CONTO1','Conto M7'), ('CM7CONTO2','Altro conto M7')",
            "Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('M1','M7C1','CM7CONTO1'," & Anno & ",1200,1200)",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, CliFor, Descri, TipoManFin, SpostaMesi, Importo, PercIVA) values (8930001,'M1','M7C1','CM7CONTO1'," & Anno & ",'','Voce M7','',2,1200,0)",
            "Insert into BC_MovimentiCoGe (Azienda, Id, Account, ValueDate, DebitCreditSign, Amount, Descrizione) values ('M2', 8930011, 'CM7COSTO', '" & Anno & "-02-01', 4980736, 100, 'Fattura M7'), ('M2', 8930012, 'CM7COSTO', '" & Anno & "-02-02', 4980736, 40, 'Fattura giusta M7')",
            "Insert into BC_MovimentiIndustriale (Azienda, Id, Account, ValueDate, DebitCreditSign, Amount, CentroDiCosto, IdCOGE) values ('M2', 8930021, 'CM7COSTO', '" & Anno & "-02-01', 4980736, 70, 'CC1', 8930011), ('M2', 8930022, 'CM7COSTO', '" & Anno & "-02-02', 4980736, 40, '', 8930012)",
            "Insert into BCO_ZRiclassifica_PDC_DB (ID_Az, Conto, Descri, RiclAgg) values ('M2', 'CM7COSTO', 'Costo M7', '')",
            "Insert into BC_CentriDiCosto (Azienda, Codice, Descrizione) values ('M2', 'CC1', 'Centro M7')",
            "Insert into `BC_Riclassifiche_P&L` (ContoDa, ContoA, CCDa, CCA, Riga, DescrizioneRiga) values ('CM7A', 'CM7Z', 'CC0', 'CC9', 'R7M', 'Riga M7')")
        ' The same clean-up runs in both ERP databases: details first, found through their
        ' headers, then the headers, then GL headers and GL lines. The Notes pattern 'M_-' plus
        ' the year matches the entries written by the deferral, whose Notes read 'M1-' plus the
        ' year. The Id range covers the rows that Dati writes.
        For Each Erp In {E, D}
            Sql("Delete from " & Erp & "MA_CostAccEntriesDetail where EntryId in (Select EntryId from " & Erp & "MA_CostAccEntries where Notes like 'M_-" & Anno & "' or EntryId between 8930000 and 8939999)",
                "Delete from " & Erp & "MA_CostAccEntries where Notes like 'M_-" & Anno & "' or EntryId between 8930000 and 8939999",
                "Delete from " & Erp & "MA_JournalEntries where DocNo like 'M_-" & Anno & "' or JournalEntryId between 8930000 and 8939999",
                "Delete from " & Erp & "MA_JournalEntriesGLDetail where JournalEntryId between 8930000 and 8939999")
        Next
        ' Months 1 to 12 get Ids 8930001 to 8930012. Each has 100 of budget and of storico and no
        ' actuals, with the financial month equal to the competence month. CmdManFin and Allinea
        ' costi start from these values.
        For m = 1 To 12
            Sql("Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, AnnoFin, MeseFin, ImportoBudget, ImportoCons, ImportoBudgetStorico) values (" & 8930000 + m & ",8930001," & Anno & "," & m & "," & Anno & "," & m & ",100,0,100)")
        Next
        ' Each string reads prefix|Id|amount|posting month-day|start of use|end of use|company and
        ' is split into C(0) to C(6). 8930001 is M1's 600, used March to May. 8930003 (M1) and
        ' 8930004 (M3) are 300 each, used June to July.
        For Each Riga In {E & "|8930001|600|03-10|03-01|05-31|M1", E & "|8930003|300|06-10|06-01|07-31|M1", D & "|8930004|300|06-10|06-01|07-31|M3"}
            Dim C = Riga.Split("|"c)
            ' Each string gives one GL line, one cost-entry header and one detail line, all with
            ' the same Id. Only 8930001 gets job M7C1; the others get M7C9, so only 8930001
            ' appears among the job's movements. Its RefNo becomes M7R8930001 and its detail note
            ' "Nota lunga M7 della riga 8930001".
            Sql("Insert into " & C(0) & "MA_JournalEntriesGLDetail (JournalEntryId, Line, SubId, Account, DebitCreditSign, Amount, PostingDate, AccrualDate, StartingOfUseDate, EndingOfUseDate) values (" &
                C(1) & ", 1, 1, 'CM7CONTO1', 4980736, " & C(2) & ", '" & Anno & "-" & C(3) & "', '" & Anno & "-" & C(3) & "', '" & Anno & "-" & C(4) & "', '" & Anno & "-" & C(5) & "')",
                "Insert into " & C(0) & "MA_CostAccEntries (EntryId, JournalEntryId, CrRefId, CrRefSubId, Account, CustSupp, CodeType, RefNo, Notes) values (" & C(1) & ", " & C(1) & ", " & C(1) & ", 1, 'CM7CONTO1', '', 0, 'M7R" & C(1) & "', '')",
                "Insert into " & C(0) & "MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, CodeType, DebitCreditSign, Amount, Perc, AccrualDate, PostingDate, Notes) values (" &
                C(1) & ", 1, 'CM7CONTO1', '" & If(C(1) = "8930001", "M7C1", "M7C9") & "', 'CC', 7995393, 4980736, " & C(2) & ", 100, '" & Anno & "-" & C(3) & "', '" & Anno & "-" & C(3) & "', 'Nota lunga M7 della riga " & C(1) & "')")
        Next
        ' Entry 8930002 has no GL line (JournalEntryId 0) and two April lines of 50 and 25 on job
        ' M7C1. Its detail notes are empty, and its header note "Testata M7" is what the tooltip
        ' test expects for it.
        Sql("Insert into " & E & "MA_CostAccEntries (EntryId, JournalEntryId, Account, CustSupp, CodeType, RefNo, Notes) values (8930002, 0, 'CM7CONTO1', '', 0, 'M7R2', 'Testata M7')",
            "Insert into " & E & "MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CostCenter, CodeType, DebitCreditSign, Amount, Perc, AccrualDate, PostingDate, Notes) values " &
            "(8930002, 1, 'CM7CONTO1', 'M7C1', 'CC', 7995393, 4980736, 50, 100, '" & Anno & "-04-05', '" & Anno & "-04-05', ''), (8930002, 2, 'CM7CONTO1', 'M7C1', 'CC', 7995393, 4980736, 25, 100, '" & Anno & "-04-06', '" & Anno & "-04-06', '')")
    End Sub

    ''' <summary>Opens Frm_BCo on the company, with the account CM7CONTO1 clicked (and the voce, when asked).</summary>
    Private Shared Function Apri(ByVal azienda As String, Optional ByVal voce As Boolean = False) As Frm_BCo
        Dim F = ApriBCo(azienda, Anno)
        ' The account is clicked only when the list has rows. The BC company M2 has CM7COSTO; the
        ' others have CM7CONTO1.
        If F.ListView1.Items.Count > 0 Then Scegli(F.ListView1, If(azienda = "M2", "CM7COSTO", "CM7CONTO1"))
        ' The voce is chosen by its Id in column 1 of ListView2.
        If voce Then Scegli(F.ListView2, "8930001")
        Return F
    End Function

    ''' <summary>Selects the row of the list whose column c holds the text, and clicks it.</summary>
    Private Shared Sub Scegli(ByVal lista As ListView, ByVal testo As String, Optional ByVal c As Integer = 1)
        ' Selecting a row does not run the list's click handling, so Clic follows to load what
        ' depends on the row.
        Seleziona(lista, testo, c)
        Clic(lista)
    End Sub

    Private Shared Sub Seleziona(ByVal lista As ListView, ByVal testo As String, Optional ByVal c As Integer = 1)
        ' SubItems(c) counts from 0, so the default c = 1 is the second column. First throws when
        ' no row holds the text, failing the test at the step that expected it.
        lista.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(c).Text = testo).Selected = True
    End Sub

    ''' <summary>Raises a control's event as a user's key or mouse does (OnKeyDown, OnKeyUp, OnMouseMove, OnEnter).</summary>
    Private Shared Sub Evento(ByVal c As Control, ByVal nome As String, ByVal e As EventArgs)
        ' OnKeyDown, OnKeyUp, OnMouseMove and OnEnter are protected members of Control, so they
        ' are found by reflection with the NonPublic and Instance flags. Invoking them raises the
        ' form's handlers as real input would, with no focus or mouse needed.
        GetType(Control).GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Lists ListView4 as "entry/line" pairs from its columns 9 and 10, joined by ";", so the tests
    ''' can compare the whole list as one string.
    ''' </summary>
    Private Shared Function Righe4(ByVal f As Frm_BCo) As String
        Return String.Join(";", f.ListView4.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(9).Text & "/" & i.SubItems(10).Text))
    End Function

    ''' <summary>
    ''' Button24 "Risconta" defers the GL line of the movement chosen (storno in March, then the
    ''' use months), after refusing with no row chosen and before refusing a line deferred already;
    ''' "Genera risconti provvisori" defers the company's other lines, not another company's.
    ''' </summary>
    <Fact>
    Public Sub RiscontaAndRiscontiProvvisoriDeferTheLinesOfTheCompany()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("M1")
                   Dim Testi As New List(Of String)
                   Try
                       Assert.Equal("8930001/1;8930002/1;8930002/2", Righe4(F))
                       Msg(testi:=Testi)
                       ' With no row chosen, this click gives the first expected message,
                       ' "Selezionare la riga......".
                       F.Button24.PerformClick()
                       Seleziona(F.ListView4, "8930001", 9)
                       ' The 600 used from 1 March to 31 May spans 92 days, and the expected
                       ' amounts follow that count. March gets 600 × 31 / 92 = 202.17, April 600 ×
                       ' 30 / 92 = 195.65 and May 202.17, after a storno of -600; the three add up
                       ' to 600. This click, made after a valid selection, adds no message to
                       ' Testi.
                       F.Button24.PerformClick()
                       Assert.Equal("OK", Righe("Select Stato from BCO_PNotaRGenRisc where Azienda = 'M1' and IdPNota = 8930001 and Riga = 1"))
                       ' RefNo is the Hex form of the entry Id followed by line and sequence
                       ' number. The query groups the new cost entries by RefNo and sums their
                       ' detail amounts.
                       Assert.Equal(Hex(8930001) & "-1-1|-600,00;" & Hex(8930001) & "-1-2|202,17;" & Hex(8930001) & "-1-3|195,65;" & Hex(8930001) & "-1-4|202,17",
                                    Righe("Select C.RefNo, Cast(Sum(D.Amount) as Decimal(15,2)) from Briririo_Net.MA_CostAccEntries as C inner join Briririo_Net.MA_CostAccEntriesDetail as D on C.EntryId = D.EntryId where C.Notes = 'M1-" & Anno & "' Group By C.RefNo Order By C.RefNo"))
                       ' Three rows before, plus the storno and the three use months, make 7.
                       Assert.Equal(7, F.ListView4.Items.Count)
                       Seleziona(F.ListView4, "8930001", 9)
                       Msg(testi:=Testi)
                       ' Deferring the same line again gives "Riga già riscontata......" and
                       ' writes nothing more.
                       F.Button24.PerformClick()
                       Msg(testi:=Testi)
                       ' The provisional deferral records M1's other line, 8930003, as deferred.
                       ' M3's 8930004 is not recorded, as the next query shows.
                       F.GeneraRiscontiProvvisoriToolStripMenuItem.PerformClick()
                       Assert.Equal({"Selezionare la riga......", "Riga già riscontata......", "Operazione terminata"}, Testi.ToArray())
                       Assert.Equal("M1|8930001;M1|8930003", Righe("Select Azienda, IdPNota from BCO_PNotaRGenRisc where Azienda in ('M1','M3') Order By IdPNota"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Assegna/Gestisci competenze" writes the dates asked on the GL line of the movement chosen.</summary>
    <Fact>
    Public Sub CompetenzeWriteTheUsePeriodOfTheGLLine()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("M1")
                   Try
                       ' The jobs work on the row selected in ListView4, found by entry Id in
                       ' column 9. No click is needed here.
                       Seleziona(F.ListView4, "8930001", 9)
                       ' The two texts are the start and end dates answered to the inputs titled
                       ' "Assegna competenze", in day/month/year form.
                       Titoli("Assegna competenze", "01/02/" & Anno, "30/04/" & Anno)
                       Msg()
                       F.ToolStripMenuItem1.PerformClick()
                       ' The dates are read back from the ERP GL line as year-month-day and
                       ' replace the March to May set by Dati.
                       Assert.Equal(Anno & "-02-01|" & Anno & "-04-30", Righe("Select Date_Format(StartingOfUseDate, '%Y-%m-%d'), Date_Format(EndingOfUseDate, '%Y-%m-%d') from Briririo_Net.MA_JournalEntriesGLDetail where JournalEntryId = 8930001"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Associa per ID" links every line of the entry to the voce; the menu item again adds no second link.</summary>
    <Fact>
    Public Sub AssociaPerIdLinksEveryLineOfTheEntryOnce()
        Esegui(Sub()
                   Dati()
                   ' True also clicks voce 8930001, the voce the entry gets linked to.
                   Dim F = Apri("M1", True)
                   Try
                       ' The Id is answered once for the button and once for the menu item, so the
                       ' link is asked twice.
                       Titoli("Associa scritture per numero ID", "8930002")
                       F.Button22.PerformClick()
                       Titoli("Associa scritture per numero ID", "8930002")
                       F.ToolStripMenuItem14.PerformClick()
                       ' There are only two link rows, one per line of 8930002 with its amount,
                       ' even though the link was asked twice.
                       Assert.Equal("8930002|1|8930001|50,00;8930002|2|8930001|25,00",
                                    Righe("Select IdMovAna, Riga, IdMov, Cast(Importo as Decimal(15,2)) from BCO_MovBudgetRDVociMovAnaR where Azienda = 'M1' Order By Riga"))
                       ' Once linked, 8930002's lines leave ListView4 and appear in ListView5,
                       ' which holds both of them.
                       Assert.Equal("8930001/1", Righe4(F))
                       Assert.Equal(2, F.ListView5.Items.Count)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Allinea costi" gives the months up to "Consuntiva al mese" (filled 1-12) the booked amounts; the later months stay.</summary>
    <Fact>
    Public Sub AllineaCostiTakesTheBookedAmountsUpToTheMonth()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) values ('M1', 8930001, 1, 8930001, " & Anno & ", 'OK'), ('M1', 8930002, 1, 8930001, " & Anno & ", 'OK'), ('M1', 8930002, 2, 8930001, " & Anno & ", 'OK')")
                   Dim F = Apri("M1", True)
                   Try
                       ' The combo offers the months "1" to "12" as text.
                       Assert.Equal(Enumerable.Range(1, 12).Select(Function(m) m.ToString), F.ComboBoxConsuntiva.Items.Cast(Of String))
                       F.ComboBoxConsuntiva.Text = "4"
                       F.Button10.PerformClick()
                       ' Up to month 4, months 1 and 2 have nothing booked and go to 0. March gets
                       ' the booked -600 and April -50 - 25 = -75, in both budget and actuals.
                       ' Months 5 and 12 keep a budget of 100 and actuals of 0.
                       Assert.Equal("1|0|0;2|0|0;3|-600|-600;4|-75|-75;5|100|0;12|100|0",
                                    Righe("Select MeseComp, Cast(ImportoBudget as Signed), Cast(ImportoCons as Signed) from BCO_MovBudgetRDVociTempi where IdMov = 8930001 and MeseComp in (1,2,3,4,5,12) Order By MeseComp"))
                       ' ListView3's fourth row (index 3) is April, and its column 5 shows the new
                       ' amount.
                       Assert.Equal("-75,00", F.ListView3.Items(3).SubItems(5).Text)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The icon "Ricalcola manifestazioni finanziarie" moves every month's financial month by the voce's "Sposta mesi".</summary>
    <Fact>
    Public Sub CmdManFinRecomputesTheFinancialMonths()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("M1", True)
                   Try
                       ' SpostaMesi of 8930001 is 2. Month 1 goes to March of Anno. Month 11 goes
                       ' to 11 + 2 = 13, which is January of Anno + 1. Month 12 goes to February
                       ' of Anno + 1.
                       F.CmdManFin.PerformClick()
                       Assert.Equal(Anno & "|3;" & Anno + 1 & "|1;" & Anno + 1 & "|2", Righe("Select AnnoFin, MeseFin from BCO_MovBudgetRDVociTempi where IdMov = 8930001 and MeseComp in (1,11,12) Order By MeseComp"))
                       ' Column 4 of the first month row shows the new financial month, 3.
                       Assert.Equal("3", F.ListView3.Items(0).SubItems(4).Text)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Tutte le commesse" lists the accounts of every job (one row each, budgets added up) while checked.</summary>
    <Fact>
    Public Sub TutteLeCommesseListsTheAccountsOfEveryJob()
        Esegui(Sub()
                   Dati()
                   ' Job M7C2 gets CM7CONTO1 with 300 and CM7CONTO2 with 50, besides M7C1's
                   ' CM7CONTO1 with 1200.
                   Sql("Insert into BCO_MovBudgetRD (Azienda, Commessa, PdC, Anno, ImportoBGTInizio, ImportoBGT) values ('M1','M7C2','CM7CONTO1'," & Anno & ",300,300), ('M1','M7C2','CM7CONTO2'," & Anno & ",50,50)")
                   Dim F = Apri("M1")
                   ' Column 1 is the account and column 3 its budget as shown.
                   Dim Conti = Function() String.Join(";", F.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & "|" & i.SubItems(3).Text))
                   Try
                       Assert.Equal("CM7CONTO1|1200,00", Conti())
                       Clic(F.CheckBox2)
                       ' While checked, CM7CONTO1 appears once with 1200 + 300 = 1500, and M7C2's
                       ' CM7CONTO2 is added. The next click clears the box and brings back the
                       ' single job's list.
                       Assert.Equal("CM7CONTO1|1500,00;CM7CONTO2|50,00", Conti())
                       Clic(F.CheckBox2)
                       Assert.Equal("CM7CONTO1|1200,00", Conti())
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The filter beside ListView4 (Button18) keeps the movements whose note (Note STD) or reference (Rif.) holds the text.</summary>
    <Fact>
    Public Sub Button18FiltersTheMovementsOnNoteOrReference()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("M1")
                   Try
                       ' "lunga" is found only in the detail note of 8930001, because 8930002's
                       ' detail notes are empty.
                       F.TextBox1.Text = "lunga"
                       F.Button18.PerformClick()
                       Assert.Equal("8930001/1", Righe4(F))
                       ' RadioButton2 switches the search to the reference. "M7R2" is 8930002's
                       ' RefNo and is not part of 8930001's M7R8930001.
                       F.RadioButton2.Checked = True
                       F.TextBox1.Text = "M7R2"
                       F.Button18.PerformClick()
                       Assert.Equal("8930002/1;8930002/2", Righe4(F))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The four lists of Check(s): GL lines without cost entries; unlinked lines the automatic link
    ''' leaves; lines it would take but whose account has no voce; voci whose months do not make
    ''' their amount.
    ''' </summary>
    <Fact>
    Public Sub CheckListsShowWhatIsMissing()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into " & E & "MA_JournalEntriesGLDetail (JournalEntryId, Line, SubId, Account, DebitCreditSign, Amount, PostingDate) values (8930005, 1, 1, 'CM7CONTO2', 4980736, 45, '" & Anno & "-05-05')",
                       "Insert into " & E & "MA_CostAccEntries (EntryId, JournalEntryId, Account, CodeType, RefNo) values (8930006, 0, 'CM7CONTO9', 0, 'M7R6')",
                       "Insert into " & E & "MA_CostAccEntriesDetail (EntryId, Line, Account, Job, CodeType, DebitCreditSign, Amount, AccrualDate, PostingDate, Notes) values (8930006, 1, 'CM7CONTO9', 'M7C1', 7995393, 4980736, 10, '" & Anno & "-05-06', '" & Anno & "-05-06', '')",
                       "Insert into BCO_MovBudgetRDVociUniche (Azienda, Anno, Pdc, Commessa) values ('M1'," & Anno & ",'CM7CONTO9','M7C1')",
                       "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda, Commessa, PdC, Anno, Descri, Importo) values (8930002,'M1','M7C1','CM7CONTO1'," & Anno & ",'Senza mesi M7',500), (8930003,'M1','M7C1','CM7CONTO1'," & Anno & ",'Mesi corti M7',300)",
                       "Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov, AnnoComp, MeseComp, ImportoBudget) values (8930101, 8930003, " & Anno & ", 1, 200)")
                   Dim F = ApriBCo("", Anno)
                   Dim Liste As New List(Of List(Of String))
                   Try
                       ' Each menu item gets its own list, registered through Elenco just before
                       ' its click, so Liste(0) to Liste(3) follow the order of the items.
                       For Each Voce In {F.ElencoScrittureToolStripMenuItem, F.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem,
                                         F.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem, F.ElencoVociTempiDaspalmareToolStripMenuItem}
                           Liste.Add(New List(Of String))
                           Elenco(Liste.Last())
                           Voce.PerformClick()
                       Next
                       ' Rows of other data are dropped by the "M1|893" prefix, and only the first
                       ' four columns are compared.
                       Assert.Equal({"M1|8930005|1|CM7CONTO2"}, Liste(0).Where(Function(r) r.StartsWith("M1|893")).Select(Function(r) String.Join("|", r.Split("|"c).Take(4))))
                       ' For rows whose column 1 is M1, takes columns 12 and 13 as "entry/line"
                       ' and sorts them, so the list's own row order does not matter.
                       Dim Entrate = Function(l As List(Of String)) l.Select(Function(r) r.Split("|"c)).Where(Function(c) c(1) = "M1").Select(Function(c) c(12) & "/" & c(13)).OrderBy(Function(x) x)
                       Assert.Equal({"8930001/1", "8930002/1", "8930002/2", "8930003/1"}, Entrate(Liste(1)))
                       ' Only 8930006/1 is taken by the automatic link while its account has no
                       ' voce.
                       Assert.Equal({"8930006/1"}, Entrate(Liste(2)))
                       ' After the description come the amount, the count of months and their sum.
                       ' 8930002 has 0 months summing 0,00 against 500,00. 8930003 has one month
                       ' of 200,00 against 300,00. Voce 8930001, whose twelve months of 100 make
                       ' its 1200, is not listed.
                       Assert.Equal({"M1|M7C1|CM7CONTO1|8930002|Senza mesi M7|500,00|0|0,00", "M1|M7C1|CM7CONTO1|8930003|Mesi corti M7|300,00|1|200,00"}, Liste(3).Where(Function(r) r.StartsWith("M1|")))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' A BC company's lists: "Confronto CoGe -> Industriale" shows the CoGe movement its industrial
    ''' rows do not make; "Analisi riclassifica report P&amp;L" the rows by P&amp;L line (none for
    ''' a cost centre out of the ranges).
    ''' </summary>
    <Fact>
    Public Sub BcListsCompareCoGeWithIndustrialAndShowThePLLines()
        Esegui(Sub()
                   Dati()
                   Dim F = ApriBCo("M2", Anno)
                   ' Each list fills its own collection, registered through Elenco before its
                   ' click.
                   Dim Confronto As New List(Of String), Analisi As New List(Of String)
                   Try
                       Elenco(Confronto)
                       F.ToolStripMenuItem7.PerformClick()
                       ' CoGe 8930011 of 100 has industrial rows of only 70, so it is listed with
                       ' both amounts. 8930012 of 40 is matched by 40 and is not listed.
                       Assert.Equal({"8930011|01/02/" & Anno & "|CM7COSTO|Fattura M7|100,00|70,00"}, Confronto)
                       Titoli("Analisi riclassifica report P&L", Anno.ToString)
                       Elenco(Analisi)
                       F.AnalisiRiclassificaReportPLToolStripMenuItem.PerformClick()
                       ' The row on CC1 falls inside CC0..CC9, and its account inside CM7A..CM7Z,
                       ' so it goes to line R7M with 70. The row with an empty cost centre matches
                       ' no range; it shows an empty line and centre with 40.
                       Assert.Equal({"||CM7COSTO|Costo M7|||2|40,00", "R7M|Riga M7|CM7COSTO|Costo M7|CC1|Centro M7|2|70,00"}, Analisi)
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Generazione automatica righe in BCo per contabilità BC": the BC account gets its budget row, voce and single voce on ABIDO002, then its movements are linked.</summary>
    <Fact>
    Public Sub GenerazioneRigheBcCreatesTheRowsAndLinksTheMovements()
        Esegui(Sub()
                   Dati()
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       ' Two messages are answered, the second set up through poi. Their texts
                       ' report one generated row and two linked entries.
                       Msg(testi:=Testi, poi:=Sub() Msg(testi:=Testi))
                       F.ToolStripMenuItem15.PerformClick()
                       Assert.Equal({"Generate 1 riga/e nel BCo", "Associate 2 scrittura/e"}, Testi.ToArray())
                       ' The generated budget row uses job ABIDO002 with the BC account CM7COSTO.
                       Assert.Equal("ABIDO002|CM7COSTO", Righe("Select Commessa, PdC from BCO_MovBudgetRD where Azienda = 'M2' and Anno = " & Anno))
                       Assert.Equal("Costo M7|ABIDO002", Righe("Select V.Descri, S.Commessa from BCO_MovBudgetRDVoci as V inner join BCO_MovBudgetRDVociSingole as S on S.Azienda = V.Azienda and S.Pdc = V.PdC and S.Anno = V.Anno where V.Azienda = 'M2'"))
                       ' The links point to the industrial movements 8930021 and 8930022, not to
                       ' the CoGe ones.
                       Assert.Equal("8930021;8930022", Righe("Select L.IdMovAna from BCO_MovBudgetRDVociMovAnaR as L inner join BCO_MovBudgetRDVoci as V on L.IdMov = V.IdMov where L.Azienda = 'M2' Order By L.IdMovAna"))
                       ' The new voce gets twelve months.
                       Assert.Equal("12", Righe("Select Count(*) from BCO_MovBudgetRDVociTempi as T inner join BCO_MovBudgetRDVoci as V on T.IdMov = V.IdMov where V.Azienda = 'M2'"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>"Movimenti banca (da Home banking)": the sheet's rows, found by their headings, replace HomeBanking's; the dates as dd.mm.yyyy.</summary>
    <Fact>
    Public Sub HomeBankingImportReplacesTheRows()
        Esegui(Sub()
                   ' An old row is inserted first. The assertion lists only the sheet's two rows,
                   ' so the old row has been removed.
                   Sql("Delete from HomeBanking", "Insert into HomeBanking ([Data Contabile], Dare) values ('01.01.2000', 1)")
                   ' The sheet is written here instead of with Foglio, because the headings must
                   ' go in row 1 and the sheet is named Movimenti.
                   Dim P = IO.Path.Combine(Environment.CurrentDirectory, "m7homebanking.xlsx")
                   Using Wb As New XLWorkbook()
                       Dim Ws = Wb.Worksheets.Add("Movimenti")
                       Dim Valori As Object(,) = {{"Data Operazione", "Data Contabile", "Dare", "Avere", "Descrizioni Aggiuntive"},
                                                  {New Date(Anno, 12, 2), New Date(Anno, 12, 3), 150.5, Nothing, "Bonifico M7"},
                                                  {New Date(Anno, 12, 3), New Date(Anno, 12, 4), Nothing, 80, "Accredito M7"}}
                       For r = 0 To 2
                           For c = 0 To 4
                               ' Cells holding Nothing are left unwritten, so each movement has
                               ' either Dare or Avere empty in the sheet.
                               If Valori(r, c) IsNot Nothing Then Ws.Cell(r + 1, c + 1).Value = Valori(r, c)
                           Next
                       Next
                       Wb.SaveAs(P)
                   End Using
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       ' The file-name box is chosen the same way as in the import tests, this
                       ' time for the dialog with this title.
                       Rispondi("Importazione movimenti banca da home banking", Sub(d)
                                                                                   Controlli(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = P
                                                                                   d.AcceptButton.PerformClick()
                                                                               End Sub)
                       Msg(testi:=Testi, poi:=Sub() Msg(testi:=Testi))
                       F.MovimentToolStripMenuItem.PerformClick()
                       Assert.Equal({"Procedo con l'elaborazione del file " & P & "?", "Fine elaborazione"}, Testi.ToArray())
                       ' Data Contabile (3 and 4 December) is stored as dd.mm.yyyy text, so
                       ' ordering by it is ordering by text; here that still gives the date order.
                       ' An empty Dare or Avere is read back as 0,00.
                       Assert.Equal("03.12." & Anno & "|Bonifico M7|150,50|0,00;04.12." & Anno & "|Accredito M7|0,00|80,00",
                                    Righe("Select [Data Contabile], [Descrizioni Aggiuntive], Cast(Dare as Decimal(15,2)), Cast(Avere as Decimal(15,2)) from HomeBanking Order By [Data Contabile]"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' The movement lists show the note under the mouse as the tooltip; Enter on an account picks it
    ''' as a click; a month reached by the keys goes into the month's fields.
    ''' </summary>
    <Fact>
    Public Sub ListsShowNotesAndFollowTheKeys()
        Esegui(Sub()
                   Dati()
                   Sql("Insert into BCO_MovBudgetRDVociMovAnaR (Azienda, IdMovAna, Riga, IdMov, Anno, Stato) values ('M1', 8930002, 1, 8930001, " & Anno & ", 'OK')")
                   Dim F = ApriBCo("M1", Anno)
                   Try
                       F.ListView1.Items(0).Selected = True
                       ' Enter on the selected account is expected to load its voci as a click
                       ' would: the single voce 8930001.
                       Evento(F.ListView1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                       Assert.Equal(1, F.ListView2.Items.Count)
                       Scegli(F.ListView2, "8930001")
                       ' Builds a mouse position 30 pixels into row r and halfway down its height,
                       ' so the hit test lands on that row.
                       Dim Sotto = Function(l As ListView, r As Integer) New MouseEventArgs(MouseButtons.None, 0, l.Items(r).Bounds.X + 30, l.Items(r).Bounds.Y + l.Items(r).Bounds.Height \ 2, 0)
                       Evento(F.ListView4, "OnMouseMove", Sotto(F.ListView4, 0))
                       Assert.Equal("Nota lunga M7 della riga 8930001", F.ToolTip1.GetToolTip(F.ListView4))
                       Evento(F.ListView5, "OnMouseMove", Sotto(F.ListView5, 0))
                       ' The linked line of 8930002 has an empty detail note, so ListView5's
                       ' tooltip shows the header note instead.
                       Assert.Equal("Testata M7", F.ToolTip1.GetToolTip(F.ListView5))
                       ' The bottom left corner of ListView4, below its two rows, hits no row and
                       ' clears the tooltip.
                       Evento(F.ListView4, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, F.ListView4.Height - 5, 0))
                       Assert.Equal("", F.ToolTip1.GetToolTip(F.ListView4))
                       ' Month 7 is changed in the table after the months were loaded. Clicking
                       ' the voce again reloads them, so the fields can show the new values.
                       Sql("Update BCO_MovBudgetRDVociTempi set ImportoBudget = 140, AnnoFin = " & Anno + 1 & ", MeseFin = 9 where IdMov = 8930001 and MeseComp = 7")
                       Clic(F.ListView2)
                       Seleziona(F.ListView3, "7", 2)
                       ' The KeyUp handler reads the selected row, month 7, into the fields:
                       ' amount 140,00, financial month 9, financial year Anno + 1 and competence
                       ' year Anno.
                       Evento(F.ListView3, "OnKeyUp", New KeyEventArgs(Keys.Down))
                       Assert.Equal({"140,00", "9", (Anno + 1).ToString, Anno.ToString}, {F.TextBoxImportoTempi.Text, F.ComboBoxModificaMF.Text, F.ComboBoxModificaAF.Text, F.ComboBoxModificaAC.Text})
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Enter in a field moves to the next one (the shared KeyDown handler); in the month's amount it saves the month (Button9).</summary>
    <Fact>
    Public Sub EnterMovesToTheNextFieldOrSavesTheMonth()
        Esegui(Sub()
                   Dati()
                   Dim F = Apri("M1", True)
                   Try
                       ' CmdNuovo starts the entry of a new voce. The Enter that follows moves
                       ' focus from ComboBoxManFin to TextBoxSpostaMesi.
                       F.CmdNuovo.PerformClick()
                       F.ComboBoxManFin.Focus()
                       Evento(F.ComboBoxManFin, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                       Assert.Same(F.TextBoxSpostaMesi, F.ActiveControl)
                       ' The release of the same Enter reaches the next field and does not move again.
                       Evento(F.TextBoxSpostaMesi, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                       Assert.Same(F.TextBoxSpostaMesi, F.ActiveControl)
                       ' CmdRinuncia leaves the new entry before a month is chosen.
                       F.CmdRinuncia.PerformClick()
                       Scegli(F.ListView2, "8930001")
                       Scegli(F.ListView3, "2", 2)
                       F.TextBoxImportoTempi.Text = "333"
                       ' Enter in the month's amount field saves month 2 as 333, which the next
                       ' line reads back from the table.
                       Evento(F.TextBoxImportoTempi, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                       Assert.Equal("333", Righe("Select Cast(ImportoBudget as Signed) from BCO_MovBudgetRDVociTempi where IdMov = 8930001 and MeseComp = 2"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Frm_BCoStorico on a dynamic archive of M1: a voce chosen by the keys, its month to the amount
    ''' field by the keys and saved with Enter, AC moves a month to another year, a new account gets
    ''' twelve zero months, the archive dates are read again on entering their list, and a job on
    ''' movements says the archive has none.
    ''' </summary>
    <Fact>
    Public Sub StoricoEditsTheArchiveAndRefusesMovements()
        Esegui(Sub()
                   ' Only M1 is set up here, without Dati. Its archive rows are deleted before
                   ' twelve months of 10, archived on 30 June, are written.
                   Sql("Delete from AA_Aziende where Codice = 'M1'",
                       "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('M1','Prova M1','Briririo_Net',0,1,0," & Anno & ")",
                       "Delete from BCO_ArchivioBudgetDinamico where Azienda = 'M1'")
                   For m = 1 To 12
                       Sql("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values ('M1','M7C1','CM7CONTO1','Voce S7','" & Anno & "-06-30'," & Anno & "," & m & ",10)")
                   Next
                   Dim Testi As New List(Of String)
                   ' Failures inside the window's handler are kept here and thrown only after the
                   ' archive rows are deleted, so the clean-up runs in every case.
                   Dim Errore As Exception = Nothing
                   ' The handler works on the Frm_BCoStorico window opened by the menu item below.
                   ' CmdFine in its Finally closes the window whatever happens.
                   Rispondi("Frm_BCoStorico", Sub(w)
                                                  Dim S = DirectCast(w, Frm_BCoStorico)
                                                  Try
                                                      ' Year, archive date and company are chosen first.
                                                      ' The account list is then searched for CM7CONTO1.
                                                      S.ComboBox3.SelectedItem = Anno.ToString
                                                      S.ComboBox5.SelectedItem = "30/06/" & Anno
                                                      S.ComboBox1.SelectedItem = S.ComboBox1.Items.Cast(Of String)().First(Function(a) a.StartsWith("M1"))
                                                      Scegli(S.ListView1, "CM7CONTO1")
                                                      S.ListView2.Items(0).Selected = True
                                                      Assert.Equal(12, S.ListView3.Items.Count)
                                                      Seleziona(S.ListView3, "1", 2)
                                                      ' KeyUp on month 1 loads its 10,00 into the amount
                                                      ' field, and the Enter below saves 12,5 in its
                                                      ' place.
                                                      Evento(S.ListView3, "OnKeyUp", New KeyEventArgs(Keys.Up))
                                                      Assert.Equal("10,00", S.TextBoxImportoTempi.Text)
                                                      S.TextBoxImportoTempi.Text = "12,5"
                                                      Evento(S.TextBoxImportoTempi, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                      Seleziona(S.ListView3, "12", 2)
                                                      ' Setting month 12's competence year to Anno + 1 and
                                                      ' saving with Button14 moves it out of the year
                                                      ' shown, leaving 11 rows.
                                                      S.ComboBoxModificaAC.Text = (Anno + 1).ToString
                                                      S.Button14.PerformClick()
                                                      Assert.Equal(11, S.ListView3.Items.Count)
                                                      ' The new account gets twelve months of 0 in the 30
                                                      ' June archive, all in Anno. These form the "0|12|0"
                                                      ' at the end of Scritte.
                                                      S.TextBoxPdCNew.Text = "CM7NUOVO"
                                                      S.CmdPdcNew.PerformClick()
                                                      Assert.Equal({"CM7CONTO1", "CM7NUOVO"}, S.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
                                                      ' A second archive date, 15 July, is added while the
                                                      ' window is open. The OnEnter of ComboBox5 must read
                                                      ' the dates again, and the text keeps the chosen
                                                      ' 30/06.
                                                      Sql("Insert into BCO_ArchivioBudgetDinamico (Azienda, Commessa, Pdc, Descri, DataArchiviazione, AnnoComp, MeseComp, ImportoBudget) values ('M1','M7C1','CM7CONTO1','','" & Anno & "-07-15'," & Anno & ",1,0)")
                                                      Evento(S.ComboBox5, "OnEnter", EventArgs.Empty)
                                                      Assert.Contains("15/07/" & Anno, S.ComboBox5.Items.Cast(Of String))
                                                      Assert.Equal("30/06/" & Anno, S.ComboBox5.Text)
                                                      Msg(testi:=Testi)
                                                      ' Button10, a job on movements, gets the message
                                                      ' that the archive has none.
                                                      S.Button10.PerformClick()
                                                  Catch ex As Exception
                                                      Errore = ex
                                                  Finally
                                                      S.CmdFine.PerformClick()
                                                  End Try
                                              End Sub)
                   ' The handler is already registered when the menu item opens the archive
                   ' window.
                   Dim F = ApriBCo("", Anno)
                   Try
                       F.BCoStoricoToolStripMenuItem.PerformClick()
                   Finally
                       Chiudi(F)
                   End Try
                   ' Multiplying ImportoBudget by 10 turns 12,5 into the integer 125, so the
                   ' string needs no decimal separator. Month 1 reads 1|125|Anno, and month 12
                   ' reads 12|100|Anno + 1 (10 × 10, moved a year).
                   Dim Scritte = Righe("Select MeseComp, Cast(ImportoBudget * 10 as Signed), AnnoComp from BCO_ArchivioBudgetDinamico where Azienda = 'M1' and Pdc = 'CM7CONTO1' and Descri = 'Voce S7' and MeseComp in (1, 12) Order By MeseComp") & ";" &
                                 Righe("Select Cast(Sum(ImportoBudget) as Signed), Count(*), Sum(AnnoComp <> " & Anno & ") from BCO_ArchivioBudgetDinamico where Azienda = 'M1' and Pdc = 'CM7NUOVO' and DataArchiviazione = '" & Anno & "-06-30'")
                   ' The archives of this test are not left to the windows that open the first archive.
                   Sql("Delete from BCO_ArchivioBudgetDinamico where Azienda = 'M1'")
                   ' Thrown only after the clean-up, with the original exception kept as the inner
                   ' one.
                   If Errore IsNot Nothing Then Throw New Exception(Errore.Message, Errore)
                   Assert.Equal({"L'archivio non ha movimenti contabili......"}, Testi.ToArray())
                   Assert.Equal("1|125|" & Anno & ";12|100|" & Anno + 1 & ";0|12|0", Scritte)
               End Sub)
    End Sub

End Class
