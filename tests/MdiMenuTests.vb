''' <summary>FrmMDI's Cantieri › Reports and Test, Import/Export › "Importa tabella commesse", "Gestione pagamenti extra" and Interrogazioni › "Report situazione commesse a reddito".</summary>
Public Class MdiMenuTests

    <Fact>
    Public Sub CantieriReportsAndTestOpenTheirWindows()
        Esegui(Sub()
                   Dim Mdi = AvviaMdi("N8ADMIN")
                   Try
                       ' MenuItem51 is the Reports item under Cantieri; Frm_Operativo must open as
                       ' a visible child of this main window rather than as a free-standing form.
                       Mdi.MenuItem51.PerformClick()
                       Assert.True(Finestre.Frm_Operativo.Visible)
                       Assert.Same(Mdi, Finestre.Frm_Operativo.MdiParent)
                       Dim Aperta As Form = Nothing
                       ' The handler for the window named "Form1" is set before the Test click
                       ' because that window is shown during the click; keeping it in Aperta lets
                       ' the type be checked afterwards, and closing it lets PerformClick return.
                       Rispondi("Form1", Sub(f)
                                             Aperta = f
                                             f.Close()
                                         End Sub)
                       Mdi.TestToolStripMenuItem.PerformClick()
                       Assert.IsType(Of Form1)(Aperta)
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' AA_Commesse holds the stale job N8OLD of N1. With company N3 on a database that does not exist
    ''' nothing changes; without it N1 (Briririo_Net) and N2 (DorbeVan_Net) get their ERP jobs.
    ''' </summary>
    <Fact>
    Public Sub ImportaTabellaCommesseRebuildsItFromEachCompanysJobs()
        Esegui(Sub()
                   Sql("Delete from AA_Aziende where Codice in ('N1', 'N2', 'N3')",
                       "Insert into AA_Aziende (Codice, Descrizione, DatabaseName, BC) Values ('N1', 'Notto uno', 'Briririo_Net', 0), ('N2', 'Notto due', 'DorbeVan_Net', 0), ('N3', 'Notto tre', 'N8Manca_Net', 0)",
                       "Delete from AA_Commesse where Azienda in ('N1', 'N2')",
                       "Insert into AA_Commesse (Azienda, Commessa) Values ('N1', 'N8OLD')",
                       "Delete from Briririo_Net.MA_Jobs where Job like 'N8%'", "Delete from DorbeVan_Net.MA_Jobs where Job like 'N8%'",
                       "Insert into Briririo_Net.MA_Jobs (Job, Description) Values ('N8JOB1', 'Commessa N8 uno')",
                       "Insert into DorbeVan_Net.MA_Jobs (Job, Description) Values ('N8JOB2', 'Commessa N8 due')")
                   ' Rows come back with columns joined by "|" and rows by ";", ordered by company
                   ' and job, so "N1|N8JOB1;N2|N8JOB2" means exactly one N8 job per company.
                   Dim Nostre = Function() Righe("Select Azienda, Commessa from AA_Commesse where Azienda in ('N1', 'N2') and Commessa like 'N8%' Order By Azienda, Commessa")
                   Dim Mdi = AvviaMdi("N8ADMIN")
                   Try
                       Dim Testi As New List(Of String)
                       ' The message boxes raised by the import are answered True and their texts
                       ' collected in Testi; this is set again before the second run.
                       Msg(True, Testi)
                       Mdi.MenuItem35.PerformClick()
                       ' With N3 pointing to a database that does not exist, the only message
                       ' names that database and AA_Commesse keeps the stale N8OLD row, as the
                       ' next assertion shows.
                       Assert.Contains("n8manca_net", Testi.Single().ToLower())
                       Assert.Equal("N1|N8OLD", Nostre())
                       ' With N3 gone the import runs through, replaces N8OLD and ends with "Fine
                       ' importazione".
                       Sql("Delete from AA_Aziende where Codice = 'N3'")
                       Msg(True, Testi)
                       Mdi.MenuItem35.PerformClick()
                       Assert.Equal("Fine importazione", Testi.Last())
                       Assert.Equal("N1|N8JOB1;N2|N8JOB2", Nostre())
                   Finally
                       ' N3 is removed again here so that a failed assertion does not leave a
                       ' company on a missing database for later tests.
                       Sql("Delete from AA_Aziende where Codice = 'N3'")
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PagamentiExtraAreEditedInTheGrid()
        Esegui(Sub()
                   Sql("Delete from XX_PrevisionaliExtra where Azienda like 'N8%'",
                       "Insert into XX_PrevisionaliExtra (Azienda, Importo) Values ('N8A', 100)")
                   Dim Mdi = AvviaMdi("N8ADMIN")
                   Try
                       Mdi.ToolStripMenuItem2.PerformClick()
                       ' The pause gives the table editor time to open as a child before its grid
                       ' is read.
                       Attendi(100)
                       Dim F = Mdi.MdiChildren.OfType(Of Frm_TabellaEdit)().Single(Function(x) x.Text = "XX_PrevisionaliExtra")
                       Dim T = DirectCast(F.DataGridView1.DataSource, DataTable)
                       Dim Riga = T.Select("Azienda = 'N8A'").Single()
                       Assert.Equal(100D, CDec(Riga("Importo")))
                       Riga("Importo") = 250
                       ' Rows.Add fills the columns in table order, so this is Azienda N8B with
                       ' Importo 40.
                       T.Rows.Add("N8B", 40)
                       F.CmdRegistra.PerformClick()
                       F.CmdFine.PerformClick()
                       ' Saved amounts come back with four decimals and a decimal comma, so 250
                       ' reads "250,0000".
                       Assert.Equal("N8A|250,0000;N8B|40,0000", Righe("Select Azienda, Importo from XX_PrevisionaliExtra where Azienda like 'N8%' Order By Azienda"))
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Interrogazioni › Report situazione commesse a reddito, on the query of AA_Queries 11 (its 2023
    ''' becomes the year asked): 64 rows of one job fill the first page, and the totals follow on a second.
    ''' </summary>
    <Fact>
    Public Sub SituazioneCommesseARedditoKeepsItsTotalsOnThePaper()
        Esegui(Sub()
                   ' seq_1_to_64 is MariaDB's sequence table, giving 64 rows of the same job with
                   ' months 1 to 64.
                   Sql("Delete from AA_Queries where Id = 11",
                       "Insert into AA_Queries (Id, Query) Values (11, 'Select ''N8J'' as Commessa, seq as Mese, 1000 as ImportoBdg, 2023 as ImportoAC, 10 as ImportoAP from seq_1_to_64')")
                   Dim Mdi = AvviaMdi("N8ADMIN")
                   Try
                       ' The year typed is 2031, so each row's ImportoAC of 2023 is replaced by
                       ' it.
                       Titoli("Situazione commesse a reddito", "2031")
                       Mdi.ReportSituazioneCommesseOperativeToolStripMenuItem.PerformClick()
                       Dim Pagine = TestoPdf().Split(ChrW(12))
                       Assert.Equal(3, Pagine.Length)
                       ' Pagine(1) is the second page. Totals: 64 × 1000 = 64.000,00; 64 × 2031 =
                       ' 129.984,00 (the typed year, not 2023); 64 × 10 = 640,00.
                       Assert.Equal({"Totali 64.000,00 129.984,00 640,00"}, RighePdf(Pagine(1), "Totali"))
                   Finally
                       Mdi.Close()
                   End Try
               End Sub)
    End Sub

End Class
