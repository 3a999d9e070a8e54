Imports ClosedXML.Excel

''' <summary>The Excel imports of Frm_BCo: a sheet written here, the file chosen in the program's dialog.</summary>
Public Class BcoImportTests

    ''' <summary>
    ''' The year of every row written here. The companies' AnnoBco, the sheet dates and every
    ''' expected string are built from it, so changing it moves them all together.
    ''' </summary>
    Private Const Anno As Integer = 2031

    ''' <summary>Company X1 (budget), X2 (BC); the rows of the imports for them. The budget import numbers its voci from the highest one there is, so one of company X0 stands.</summary>
    Private Shared Sub Dati()
        ' Each run first deletes what earlier runs left for X1 and X2 and then inserts again, so
        ' the tests can run in any order. X1's months are deleted through a join on
        ' BCO_MovBudgetRDVoci before those voci go; once the voci are gone the join finds nothing
        ' and the months would stay. The X0 voce and month 8790001 are deleted and inserted again,
        ' which gives the budget import a highest Id to count from.
        Sql("Delete from AA_Aziende where Codice in ('X1','X2')",
            "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC, Attiva, SequenzaReport, AnnoBco) values ('X1','Prova X1','Briririo_Net',0,1,0," & Anno & "), ('X2','Prova X2','',1,1,0," & Anno & ")",
            "Delete T from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda = 'X1'",
            "Delete from BCO_MovBudgetRDVoci where Azienda = 'X1'",
            "Delete from BCO_MovBudgetRD where Azienda = 'X1'",
            "Delete from BC_MovimentiGL where Azienda = 'X2'",
            "Delete from BC_MovimentiCoGe where Azienda = 'X2'",
            "Delete from BCO_MovBudgetRDVociTempi where IdMovTempi = 8790001",
            "Delete from BCO_MovBudgetRDVoci where IdMov = 8790001",
            "Insert into BCO_MovBudgetRDVoci (IdMov, Azienda) values (8790001, 'X0')",
            "Insert into BCO_MovBudgetRDVociTempi (IdMovTempi, IdMov) values (8790001, 8790001)")
    End Sub

    ''' <summary>Writes sheet 1 of a workbook below the working folder: row 1 header, then the rows (column → value).</summary>
    Private Shared Function Foglio(ByVal nome As String, ByVal ParamArray righe As Dictionary(Of Integer, Object)()) As String
        ' The file goes to the working folder under a fixed name for each test, so a later run
        ' overwrites it. The path returned is what the dialog is given and what the confirmation
        ' message quotes.
        Dim Percorso = IO.Path.Combine(Environment.CurrentDirectory, nome & ".xlsx")
        Using Wb As New XLWorkbook()
            Dim Ws = Wb.Worksheets.Add("Foglio1")
            ' Row 1 holds only a header text in column A. The imports are expected to start
            ' reading at row 2.
            Ws.Cell(1, 1).Value = "Intestazione"
            ' Dictionary k of righe becomes sheet row k + 2. With two rows, the first goes to row
            ' 2 and the second to row 3. The Bianchi test relies on this, because its Ids are
            ' these sheet rows.
            For k = 0 To righe.Length - 1
                For Each c In righe(k)
                    ' The key is the 1-based column number, so key 13 is column M and key 57 is
                    ' column BE. Strings, numbers and dates go into the cell as given.
                    Ws.Cell(k + 2, c.Key).Value = c.Value
                Next
            Next
            Wb.SaveAs(Percorso)
        End Using
        Return Percorso
    End Function

    ''' <summary>
    ''' Builds one sheet row from alternating column and value arguments: R(1, "X1", 13, 100) puts
    ''' "X1" in column 1 and 100 in column 13. The count must be even, because each pair reads cv(i
    ''' + 1). A column given twice keeps its last value, since the indexer replaces it. Columns not
    ''' named stay empty in the sheet.
    ''' </summary>
    Private Shared Function R(ByVal ParamArray cv() As Object) As Dictionary(Of Integer, Object)
        Dim D As New Dictionary(Of Integer, Object)
        For i = 0 To cv.Length - 1 Step 2
            D(CInt(cv(i))) = cv(i + 1)
        Next
        Return D
    End Function

    ''' <summary>Chooses the file in the program's open dialog (under Mono a form captioned with its title).</summary>
    Private Shared Sub File(ByVal titolo As String, ByVal percorso As String)
        Rispondi(titolo, Sub(d)
                             ' The file-name box is the only ComboBox taken: its exact type must
                             ' be ComboBox, which the type comparison uses to leave out
                             ' subclasses, and its style must be the editable DropDown. First
                             ' throws when there is none, so the test fails inside the dialog.
                             Dim Nome = Controlli(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                             Nome.Text = percorso
                             ' Clicking the dialog's AcceptButton confirms the name, so the import
                             ' goes on with the sheet written by Foglio.
                             d.AcceptButton.PerformClick()
                         End Sub)
    End Sub

    ''' <summary>Rows with empty column B make months of a voce closed by its month-12 row; every row adds to the budget total.</summary>
    <Fact>
    Public Sub ImportaBudgetWritesVociMonthsAndTotals()
        Esegui(Sub()
                   ' X1's total is 100 + 250 + 50 = 400, since each of the three rows adds its
                   ' column 13. The third row has "S" in column 2 and no voce columns; it adds to
                   ' the total but gives neither a voce nor a month. The two voce rows share
                   ' supplier, description and VAT, so one voce is expected with two months.
                   Dati()
                   Dim P = Foglio("x21budget",
                                  R(1, "X1", 4, "X21C1", 5, "X21CONTO1", 6, "F1", 7, "Voce X21", 8, 22, 9, Anno, 10, 11, 11, Anno, 12, 11, 13, 100, 15, "TEST", 16, New Date(Anno, 1, 5)),
                                  R(1, "X1", 4, "X21C1", 5, "X21CONTO1", 6, "F1", 7, "Voce X21", 8, 22, 9, Anno, 10, 12, 11, Anno + 1, 12, 1, 13, 250, 15, "TEST", 16, New Date(Anno, 1, 5)),
                                  R(1, "X1", 2, "S", 4, "X21C1", 5, "X21CONTO1", 9, Anno, 10, 12, 13, 50))
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       ' The dialog answer and the two message answers are set before the click
                       ' that asks for them. Testi collects the texts in order: the confirmation
                       ' that quotes the path, then the end message.
                       File("Importazione budget", P)
                       Msg(testi:=Testi)
                       Msg(testi:=Testi)
                       F.ImportaBudgetDaExcelToolStripMenuItem.PerformClick()
                       Assert.Equal({"Procedo con l'elaborazione del file " & P & "?", "Fine elaborazione"}, Testi.ToArray())
                       ' ImportBGT stays 0 while ImportoBGTInizio gets the 400. The import fills
                       ' only the starting budget.
                       Assert.Equal("X21C1|X21CONTO1|" & Anno & "|400|0", Righe("Select Commessa, PdC, Anno, Cast(ImportoBGTInizio as int), Cast(ImportoBGT as int) from BCO_MovBudgetRD where Azienda = 'X1'"))
                       Assert.Equal("F1|Voce X21|22|TEST", Righe("Select CliFor, Descri, Cast(PercIVA as int), Utente from BCO_MovBudgetRDVoci where Azienda = 'X1'"))
                       ' The months are ordered by MeseComp. Month 11, with 100, has its financial
                       ' month in the same month and year. Month 12, with 250, takes AnnoFin Anno
                       ' + 1 and MeseFin 1 from columns 11 and 12 of the second row.
                       Assert.Equal(Anno & "|11|" & Anno & "|11|100;" & Anno & "|12|" & Anno + 1 & "|1|250", Righe("Select AnnoComp, MeseComp, AnnoFin, MeseFin, Cast(ImportoBudget as int) from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov where V.Azienda = 'X1' order by MeseComp"))
                   Finally
                       ' Chiudi runs in Finally, so a failing assertion still closes the form
                       ' before the next test opens one.
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The budget import on empty budget tables (a first import): the voce and its month are numbered from 1.</summary>
    <Fact>
    Public Sub ImportaBudgetStartsOnEmptyTables()
        Esegui(Sub()
                   Dati()
                   ' Emptying both tables also removes the X0 voce that Dati inserted, so there is
                   ' no highest Id. The expected "1|1" shows that the voce and its month both get
                   ' Id 1.
                   Sql("Delete from BCO_MovBudgetRDVociTempi", "Delete from BCO_MovBudgetRDVoci")
                   Dim P = Foglio("x21budget1", R(1, "X1", 4, "X21C1", 5, "X21CONTO1", 6, "F1", 7, "Voce X21", 8, 22, 9, Anno, 10, 12, 11, Anno, 12, 12, 13, 100, 15, "TEST", 16, New Date(Anno, 1, 5)))
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione budget", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.ImportaBudgetDaExcelToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine elaborazione", Testi.Last())
                       Assert.Equal("1|1", Righe("Select T.IdMovTempi, V.IdMov from BCO_MovBudgetRDVociTempi T inner join BCO_MovBudgetRDVoci V on T.IdMov = V.IdMov"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The company's movements of the year go (AC04 accounts stay); each row's sign from column 57.</summary>
    <Fact>
    Public Sub ImpropriReplacesTheYearsMovements()
        Esegui(Sub()
                   Dati()
                   ' There are two movements of the year before the import. X21OLD (Id 1) is
                   ' expected to be removed. AC04X21 (Id 2) is expected to stay unchanged, with
                   ' its amount 6 and no sign, debit or credit.
                   Sql("Insert into BC_MovimentiGL (Azienda, Id, Account, ValueDate, Amount) values ('X2', 1, 'X21OLD', '" & Anno & "-02-01', 5), ('X2', 2, 'AC04X21', '" & Anno & "-02-01', 6)")
                   ' Column 45 gives the Id, 49 the account, 50 the date and 57 the signed amount.
                   ' 150 is expected as sign 4980736 with Debit 150 and Credit 0. -80 is expected
                   ' as sign 4980737 with Amount 80, Debit 0 and Credit -80.
                   Dim P = Foglio("x21impropri",
                                  R(1, "a", 45, 101, 49, "X21CONTO1", 50, New Date(Anno, 3, 1), 57, 150),
                                  R(1, "b", 45, 102, 49, "X21CONTO2", 50, New Date(Anno, 3, 2), 57, -80))
                   Dim F = ApriBCo("X2", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione budget", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine elaborazione", Testi.Last())
                       ' Replace removes the February date, which only the kept AC04X21 row has,
                       ' so its expected part reads "2|AC04X21||6||": Id, account, an empty sign,
                       ' amount 6, then empty debit and credit.
                       Assert.Equal("2|AC04X21||6||;101|X21CONTO1|" & Anno & "-03-01|4980736|150|150|0;102|X21CONTO2|" & Anno & "-03-02|4980737|80|0|-80",
                                    Righe("Select Id, Account, Date_Format(ValueDate,'%Y-%m-%d'), DebitCreditSign, Cast(Amount as int), Cast(Debit as int), Cast(Credit as int) from BC_MovimentiGL where Azienda = 'X2' and Id <> 1 order by Id").Replace("|" & Anno & "-02-01|", "|"))
                       ' Id 1 is left out of the main query by Id <> 1 and checked here on its
                       ' own. An empty result means the old movement of the year is gone.
                       Assert.Equal("", Righe("Select Id from BC_MovimentiGL where Azienda = 'X2' and Id = 1"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The company's bank movements of the year are replaced; the sign turned, RIP.SALDO rows get type A.</summary>
    <Fact>
    Public Sub BancaCashFlowReplacesTheYearsMovements()
        Esegui(Sub()
                   Dati()
                   ' X21OLD is dated in the import year and is expected to go. X21PRIMA is dated
                   ' the year before and is expected to stay, with every field except date and
                   ' account empty.
                   Sql("Insert into BC_MovimentiCoGe (Azienda, Id, Account, ValueDate) values ('X2', 1, 'X21OLD', '" & Anno & "-02-01'), ('X2', 2, 'X21PRIMA', '" & Anno - 1 & "-02-01')")
                   ' Column 1 is the date, 4 the document number, 5 the account, 6 the
                   ' description, 9 the amount, 17 the supplier and 19 the Id.
                   Dim P = Foglio("x21banca",
                                  R(1, New Date(Anno, 3, 1), 4, "RIP.SALDO X21", 5, "X21BANCA", 6, "Saldo", 9, -200, 17, "CF1", 19, 201),
                                  R(1, New Date(Anno, 3, 2), 4, "DOC2", 5, "X21BANCA", 6, "Pagamento", 9, 80, 19, 202))
                   Dim F = ApriBCo("X2", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione budget", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine elaborazione", Testi.Last())
                       ' The sign is turned. -200 is stored as sign 4980737 with Debit 0 and
                       ' Credit 200, while 80 becomes sign 4980736 with Debit 80; Amount keeps the
                       ' sheet's value. Both rows get Riga 1. The second row has no column 17, so
                       ' its CliFor is empty.
                       Assert.Equal("2|X21PRIMA|" & Anno - 1 & "-02-01|||||||||;201|X21BANCA|" & Anno & "-03-01|4980737|-200|0|200|A|1|Saldo|CF1|RIP.SALDO X21;202|X21BANCA|" & Anno & "-03-02|4980736|80|80|0||1|Pagamento||DOC2",
                                    Righe("Select Id, Account, Date_Format(ValueDate,'%Y-%m-%d'), DebitCreditSign, Cast(Amount as int), Cast(Debit as int), Cast(Credit as int), AC, Riga, Descrizione, CliFor, NrDocumento from BC_MovimentiCoGe where Azienda = 'X2' order by Id"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>A row that cannot be read undoes the whole import; the year's movements stay.</summary>
    <Fact>
    Public Sub BancaCashFlowBadRowKeepsTheMovements()
        Esegui(Sub()
                   Dati()
                   ' This is one movement of the year that a successful import would replace. The
                   ' test checks that it survives.
                   Sql("Insert into BC_MovimentiCoGe (Azienda, Id, Account, ValueDate) values ('X2', 1, 'X21OLD', '" & Anno & "-02-01')")
                   ' "ottanta" in column 9 of the second row is text where a number is read. The
                   ' first row is valid, and the expected outcome shows that even its movement is
                   ' not written.
                   Dim P = Foglio("x21bancaerr",
                                  R(1, New Date(Anno, 3, 1), 4, "DOC1", 5, "X21BANCA", 9, 80, 19, 201),
                                  R(1, New Date(Anno, 3, 2), 4, "DOC2", 5, "X21BANCA", 9, "ottanta", 19, 202))
                   Dim F = ApriBCo("X2", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione budget", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.PerformClick()
                       ' Only the last message is checked, and only for not being the end message,
                       ' so the wording of the error message can change freely.
                       Assert.NotEqual("Fine elaborazione", Testi.Last())
                       ' The list holds X21OLD alone: neither DOC1 nor DOC2 was written, and the
                       ' old movement was not deleted.
                       Assert.Equal("1|X21OLD", Righe("Select Id, Account from BC_MovimentiCoGe where Azienda = 'X2' order by Id"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>Rows with an account are added (Id = sheet row, date carried down, side from column 13); rows without are skipped.</summary>
    <Fact>
    Public Sub BianchiAddsTheRowsWithAnAccount()
        Esegui(Sub()
                   Dati()
                   ' The rows land on sheet rows 2 to 5. Row 2 has a date, an account, 150 and
                   ' side 1. Row 3 has no date and side 0. Row 4 has an amount but no account. Row
                   ' 5 has the account text "Contropartita" and 5.
                   Dim P = Foglio("x21bianchi",
                                  R(1, "a", 4, New Date(Anno, 4, 1), 11, "X21CONTO1", 12, 150, 13, 1),
                                  R(1, "b", 11, "X21CONTO2", 12, 150, 13, 0),
                                  R(1, "c", 12, 99),
                                  R(1, "d", 11, "Contropartita", 12, 5))
                   Dim F = ApriBCo("X2", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione budget", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.ImportazioneToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine elaborazione", Testi.Last())
                       ' Id and Riga both equal the sheet row. Row 3 takes the date of row 2. Its
                       ' side 0 gives sign 4980737 with Amount -150 and Credit 150, while side 1
                       ' gave sign 4980736 with Debit 150. Sheet rows 4 and 5 add no rows.
                       Assert.Equal("2|2|X21CONTO1|" & Anno & "-04-01|4980736|150|150|0;3|3|X21CONTO2|" & Anno & "-04-01|4980737|-150|0|150",
                                    Righe("Select Id, Riga, Account, Date_Format(ValueDate,'%Y-%m-%d'), DebitCreditSign, Cast(Amount as int), Cast(Debit as int), Cast(Credit as int) from BC_MovimentiCoGe where Azienda = 'X2' order by Id"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The BC imports refuse an empty company and a company that is not BC, before any dialog.</summary>
    <Fact>
    Public Sub BcImportsNeedABcCompany()
        Esegui(Sub()
                   Dati()
                   ' X1 has BC = 0 in Dati. No dialog answer is set, because both refusals are
                   ' expected before any dialog.
                   Dim F = ApriBCo("X1", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       Msg(testi:=Testi)
                       F.ImportazioneToolStripMenuItem.PerformClick()
                       ' Clearing both the index and the text leaves the combo with no company,
                       ' which sets up the second refusal.
                       F.ComboBox1.SelectedIndex = -1
                       F.ComboBox1.Text = ""
                       Msg(testi:=Testi)
                       F.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.PerformClick()
                       Assert.Equal({"Operazione consentita solo per gli alberghi......", "Scegliere azienda........"}, Testi.ToArray())
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>The P&amp;L scheme is replaced; accounts and ranges of column E times the codes of column P; Formula rows skipped.</summary>
    <Fact>
    Public Sub RighePLReplaceTheScheme()
        Esegui(Sub()
                   Dati()
                   ' Column A numbers the row, B is the P&L line, C its description, D the type, E
                   ' the accounts and P the cost-centre codes. Each list is split on "|", and ".."
                   ' marks a range.
                   Dim P = Foglio("x21pl",
                                  R(1, 1, 2, "R1", 3, "Ricavi X21", 5, "X21000000001|X21000000002..X21000000009|X21CORTO"),
                                  R(1, 2, 2, "R2", 3, "Totale", 4, "Formula", 5, "X21000000001"),
                                  R(1, 3, 2, "R3", 3, "Costi X21", 5, "X21000000010", 16, "0100|0200..0299"))
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione schema riclassificazione", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine importazione", Testi.Last())
                       ' Row 1 has no column P, so each of its accounts gets 0000 to 9999.
                       ' X21000000002..X21000000009 is stored as one row with both ends, and no
                       ' row for X21CORTO is expected. Row 2, marked Formula, writes nothing. Row
                       ' 3 has one account and two codes, giving two rows: 0100 to 0100 and 0200
                       ' to 0299.
                       Assert.Equal("X21000000001|X21000000001|0000|9999|R1|Ricavi X21;X21000000002|X21000000009|0000|9999|R1|Ricavi X21;X21000000010|X21000000010|0100|0100|R3|Costi X21;X21000000010|X21000000010|0200|0299|R3|Costi X21",
                                    Righe("Select * from `BC_Riclassifiche_P&L` order by ContoDa, CCDa"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

    ''' <summary>A code of column P without ".." that is not 4 characters (a number that lost its leading zero) is stored with both ends equal.</summary>
    <Fact>
    Public Sub RighePLTakeAShortCode()
        Esegui(Sub()
                   Dati()
                   ' Column 16 holds the number 100, not text. The code is expected to be stored
                   ' as 100 to 100.
                   Dim P = Foglio("x21plcodice", R(1, 1, 2, "R1", 3, "Ricavi X21", 5, "X21000000001", 16, 100))
                   Dim F = ApriBCo("", Anno)
                   Dim Testi As New List(Of String)
                   Try
                       File("Importazione schema riclassificazione", P)
                       Msg(testi:=Testi) : Msg(testi:=Testi)
                       F.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.PerformClick()
                       Assert.Equal("Fine importazione", Testi.Last())
                       Assert.Equal("X21000000001|X21000000001|100|100|R1|Ricavi X21", Righe("Select * from `BC_Riclassifiche_P&L`"))
                   Finally
                       Chiudi(F)
                   End Try
               End Sub)
    End Sub

End Class
