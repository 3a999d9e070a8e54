' Menu handlers on the BCo form that check analytical and cost-accounting data, list the findings,
' and in two cases delete records. Most checks follow the same path. The budget year is read from
' AA_Parametri row 19, and one SELECT is built per company row of AA_Aziende, chained with Union
' all. The SQL is kept in QryElenco and opened into RSElenco, which is passed with
' Frmelenco.ListView1 to riempio_elenco; Frmelenco is then shown modally. Company-specific queries
' take the company code from the first two characters of ComboBox1 and the ERP database name from
' nDataBase or from AA_Aziende.DatabaseName, all over the shared connection db.
Imports WindowsApplication1.Frm_Main
Imports System.Data.OleDb
Imports ChilkatDotNet4
Imports Chilkat
Imports WindowsApplication1.DBase


Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form


    Private Sub ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem.Click
        Dim WRec As String = ""
        Dim RSVar As New ADODB.Recordset
        ' The 2024 default is replaced straight away by the Valore of parameter row 19, which is
        ' converted implicitly to Integer.
        Dim AnnoBCo As Integer = 2024
        Dim primo As Boolean = True
        Cursor.Current = Cursors.WaitCursor
        WRec = "Select * from AA_Parametri where Id = 19"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoBCo = RSVar.Fields("Valore").Value
        RSVar.Close()
        WRec = "Select * from AA_Aziende where BC = 0 and SequenzaReport >= 0 order By Codice"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        WRec = ""
        ' Each company adds a SELECT against its own database's MA_CostAccEntriesDetail; primo
        ' suppresses " Union all " before the first one only.
        Do Until RSVar.EOF
            If Not primo Then WRec = WRec & " Union all "
            ' A budget line matches when its Pdc equals the account and its Descri contains the
            ' Item text, so Item 'AB12' matches Descri 'Fuel AB12 March'. Empty Items are filtered
            ' out in the subquery because '%' + '' + '%' would match every description.
            WRec = WRec & "Select * from BCO_MovBudgetRDVoci as A Inner Join (Select * from " & RSVar.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail where Item <> '') as B on A.Descri like '%' + B.Item + '%' and A.Pdc = B.Account
where A.Anno = " & AnnoBCo
            primo = False
            RSVar.MoveNext()
        Loop
        RSVar.Close()
        WRec &= "order by Azienda, Commessa, Pdc, IdMov"
        QryElenco = WRec
        RSElenco.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' RSElenco is closed right after this call and before the dialog opens, so the list is
        ' filled while the recordset is open.
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()


        Frmelenco.ShowDialog()

    End Sub

    Private Sub VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem.Click
        Dim WRec As String = ""
        Dim RSVar As New ADODB.Recordset
        Dim AnnoBCo As Integer = 2024
        Dim primo As Boolean = True
        ' With Inizio set, the check is skipped even when no company is selected.
        If ComboBox1.Text = "" And Not Inizio Then
            MsgBox("Selezionare una società!")
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        WRec = "Select * from AA_Parametri where Id = 19"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoBCo = RSVar.Fields("Valore").Value
        RSVar.Close()
        ' InputBox offers the parameter year as the default; cancelling returns an empty string,
        ' which ends the handler.
        Dim AnnoTesto As String = InputBox("Anno da analizzare.....", "Controllo COGE su Centri di Costo", AnnoBCo)
        If AnnoTesto = "" Then Exit Sub
        AnnoBCo = AnnoTesto
        WRec = "SELECT
					
					Conto,
					Mese,
					SUM ( Importo ) AS Importo, CentroDiCosto 
				FROM
					(
					SELECT
						Riga,
						DescrizioneRiga,
						Account AS Conto,
						Descri AS DescrizioneConto,
						CentroDiCosto,
						DescrizioneCentroDiCosto,
						MONTH ( ValueDate ) AS Mese,
						Importo 
					FROM
						(
						SELECT
							Account,
							CentroDiCosto,
							SUM ( Amount ) AS Importo,
							ValueDate 
						FROM
							BC_MovimentiIndustriale 
						WHERE
							Azienda = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' 
							AND YEAR ( ValueDate ) = " & AnnoBCo & " 
						GROUP BY
							Account,
							CentroDiCosto,
							ValueDate 
						HAVING
							Account > 'CA' 
						) AS A
						LEFT JOIN [BC_Riclassifiche_P&L] AS B ON ( A.CentroDiCosto BETWEEN B.CCDa AND CCA ) 
						AND ( A.Account BETWEEN B.ContoDa AND ContoA )
						LEFT JOIN ( SELECT Codice, Descrizione AS DescrizioneCentroDiCosto FROM BC_CentriDiCosto WHERE Azienda = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' ) AS C ON A.CentroDiCosto = C.Codice
						LEFT JOIN ( SELECT Conto, Descri FROM BCO_ZRiclassifica_PDC_DB WHERE Id_AZ = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' AND RiclAgg <> 'ZZ' ) AS D ON A.Account = D.Conto 
					) AS Tbl 
				GROUP BY
					DescrizioneRiga,
					Riga,
					Conto,
					Mese, CentroDiCosto
				having Riga is Null	
					Order By Conto"


        ' Lists each industrial movement of the selected company in the chosen year with an
        ' account greater than 'CA' (a string comparison). Riga is Null keeps the movements that
        ' fall in no P&L reclassification row whose cost-centre range and account range both
        ' contain them. The C and D joins only add descriptions.
        WRec = "SELECT
						Account AS Conto,
						Descri AS DescrizioneConto,
						CentroDiCosto,
						DescrizioneCentroDiCosto,
						MONTH ( ValueDate ) AS Mese,
						A.Id, A.ValueDate as Data, A.Amount as Importo, A.NrDocumento, A.IdCoGe
					FROM
						(
						SELECT
							*
						FROM
							BC_MovimentiIndustriale 
						WHERE
							Azienda = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' 
							AND YEAR ( ValueDate ) = " & AnnoBCo & "  
						and Account > 'CA' 
						) AS A
						LEFT JOIN [BC_Riclassifiche_P&L] AS B ON ( A.CentroDiCosto BETWEEN B.CCDa AND CCA ) 
						AND ( A.Account BETWEEN B.ContoDa AND ContoA )
						LEFT JOIN ( SELECT Codice, Descrizione AS DescrizioneCentroDiCosto FROM BC_CentriDiCosto WHERE Azienda = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' ) AS C ON A.CentroDiCosto = C.Codice
						LEFT JOIN ( SELECT Conto, Descri FROM BCO_ZRiclassifica_PDC_DB WHERE Id_AZ = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' AND RiclAgg <> 'ZZ' ) AS D ON A.Account = D.Conto 

				where Riga is Null	
					Order By Conto"

        QryElenco = WRec
        RSElenco.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()


        Frmelenco.ShowDialog()

    End Sub

    ''' <summary>
    ''' Deletes wrong accrual/deferral journal entries, by reference number, from the selected
    ''' company's ERP database, asking for one number after another until the input is left empty.
    ''' </summary>
    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        Dim RSVar As New ADODB.Recordset
        Dim RSCosto As New ADODB.Recordset
        Dim WRec As String
        Dim Val As String
        Dim NrDocumento As String

        ' nDataBase empty means no company is chosen yet; every delete below is built on that
        ' database name.
        If nDataBase = "" Then
            MsgBox("Scegliere l'azienda su cui operare!")
            ComboBox1.Focus()
            Exit Sub
        End If
' Target of the GoTo at the end: after each number is committed, the user is asked for the next
' one.
mpp:

        NrDocumento = InputBox("Numero risconto........", "Cancellazione risconti errati")
        If NrDocumento = "" Then Exit Sub
        ' One transaction per reference number, so all entries matching a number are removed
        ' together or none are.
        db.BeginTrans()
        Try

        ' RefNo is the number itself or its movements: entering FF-3 deletes FF-3-1, FF-3-2...,
        ' not FF-30-1. Any % or _ typed in the input acts as a wildcard.
        WRec = "Select * from " & nDataBase & ".dbo.MA_JournalEntries where (RefNo = '" & NrDocumento.Replace("'", "''") & "' or RefNo like '" & NrDocumento.Replace("'", "''") & "-%')"
        ' Optimistic locking lets RSVar.Delete remove the journal entry row itself after its
        ' dependent rows are gone.
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        ' For each entry the order is: link rows in BCO_PNotaRGenRisc, GL detail lines, then the
        ' cost-accounting detail and header, and last the journal entry.
        Do Until RSVar.EOF
            Val = "Delete from BCO_PNotaRGenRisc where Azienda = '" & EscapeSqlText(ComboBox1.Text.Substring(0, 2)) & "' and IdPNota = " & RSVar.Fields("JournalEntryId").Value
            db.Execute(Val)
            db.Execute("Delete from " & nDataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & RSVar.Fields("JournalEntryId").Value)
            WRec = "Select * from " & nDataBase & ".dbo.MA_CostAccEntries where JournalEntryId = " & RSVar.Fields("JournalEntryId").Value
            RSCosto.Open(WRec, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            ' Only the first MA_CostAccEntries row returned for the entry is handled: its detail
            ' lines are deleted by EntryId, then the header is deleted through the recordset.
            If Not RSCosto.EOF Then
                db.Execute("Delete from " & nDataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = " & RSCosto.Fields("EntryId").Value)
                RSCosto.Delete()
            End If
            RSCosto.Close()
            ' After Delete the record stays current until MoveNext advances past it.
            RSVar.Delete()
            RSVar.MoveNext()
        Loop
        RSVar.Close()

        db.CommitTrans()
        Catch
            If RSCosto.State <> ADODB.ObjectStateEnum.adStateClosed Then RSCosto.Close()
            If RSVar.State <> ADODB.ObjectStateEnum.adStateClosed Then RSVar.Close()
            db.RollbackTrans()
            Throw
        End Try
        GoTo mpp

    End Sub

    ''' <summary>
    ''' Lists the GL detail lines of active ERP companies (BC = 0) posted in the chosen year that
    ''' have AccrualDeferralTot = 0 while StartingOfUseDate has a year other than 1799.
    ''' </summary>
    Private Sub ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem.Click
        Dim WRec As String = ""
        Dim RSVar As New ADODB.Recordset
        Dim AnnoBCo As Integer = 2024
        Dim primo As Boolean = True
        Cursor.Current = Cursors.WaitCursor
        WRec = "Select * from AA_Parametri where Id = 19"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoBCo = RSVar.Fields("Valore").Value
        RSVar.Close()
        Dim AnnoTesto As String = InputBox("Anno da analizzare:", "Verifica scritture per analitica", AnnoBCo)
        If AnnoTesto = "" Then Exit Sub
        AnnoBCo = AnnoTesto

        WRec = "Select * from AA_Aziende where BC = 0 and Attiva = 1 and SequenzaReport >= 0 order By Codice"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        WRec = ""
        Do Until RSVar.EOF
            If Not primo Then WRec = WRec & " Union all "
            ' The company code is prefixed as an Azienda column so that rows from different
            ' databases can be told apart and sorted.
            WRec = WRec & "Select '" & EscapeSqlText(RSVar.Fields("Codice").Value) & "' as Azienda, * from " & RSVar.Fields("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail where AccrualDeferralTot = 0 and Year(StartingOfUseDate) <> 1799 and Year(PostingDate) = " & AnnoBCo
            primo = False
            RSVar.MoveNext()
        Loop
        RSVar.Close()
        WRec &= "Order by Azienda, PostingDate"
        QryElenco = WRec
        RSElenco.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()


        Frmelenco.ShowDialog()

    End Sub

    ''' <summary>
    ''' Lists cost-accounting detail lines whose source GL line carries an inconsistent use period.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        Dim AnnoBCo As Integer = 2024
        Dim primo As Boolean = True
        Cursor.Current = Cursors.WaitCursor
        Dim WRec As String = ""
        Dim RSVar As New ADODB.Recordset


        WRec = "Select * from AA_Parametri where Id = 19"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoBCo = RSVar.Fields("Valore").Value
        RSVar.Close()

        WRec = "Select * from AA_Aziende where BC = 0 and SequenzaReport >= 0 order By Codice"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        primo = True
        WRec = ""
        Do Until RSVar.EOF
            If Not primo Then WRec = WRec & " Union all "
            ' Each company's SELECT uses that company's own AnnoBCo column, not the parameter year
            ' read above.
            AnnoBCo = RSVar.Fields("AnnoBCo").Value
            ' Detail lines reach their GL line through MA_CostAccEntries (CrRefId/CrRefSubId).
            ' With year 2024, a start of 2023-11-01 is listed; a start of 2024-03-01 with end
            ' 2024-02-01 is listed; a start of 2024-03-01 with end 2024-12-31 is not. The
            ' condition on B's dates also drops detail lines with no GL match, because comparisons
            ' with null are not true.
            WRec = WRec & "Select '" & EscapeSqlText(RSVar.Fields("Codice").Value) & "' as Azienda, A.Account, A.PostingDate, A.CostCenter, A.Job, A.Notes, StartingOfUseDate, EndingOfUseDate from " & RSVar.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail as A

Left Join " & RSVar.Fields("DatabaseName").Value & ".dbo.MA_CostAccEntries as C on A.EntryId = C.EntryId
Left Join " & RSVar.Fields("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail as B on C.CrRefId = B.JournalEntryId and C.CrRefSubId = B.Line
where Year(A.PostingDate) = " & AnnoBCo & " And Year(B.StartingOfUseDate) > 1899 And (Year(StartingOfUseDate) < " & AnnoBCo & " Or EndingOfUseDate < StartingOfUseDate) "
            primo = False
            RSVar.MoveNext()
        Loop
        RSVar.Close()

        QryElenco = WRec
        RSElenco.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Cursor.Current = Cursors.Default
        Cursor.Current = Cursors.Default

        Frmelenco.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the table editor on BCO_CliForIntercompany, passing the ordered SELECT and the table
    ''' name; the next two handlers do the same for their tables.
    ''' </summary>
    Private Sub GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem.Click
        riempio_TabellaEdit("Select * from BCO_CliForIntercompany order by Azienda, Tipo, Codice", "BCO_CliForIntercompany", True)

    End Sub

    Private Sub GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem.Click
        riempio_TabellaEdit("Select * from BCO_ContiPatrimoniali order by Conto", "BCO_ContiPatrimoniali", True)
    End Sub

    Private Sub GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem.Click
        riempio_TabellaEdit("Select * from AA_ContiImpropri order by Codice, Commessa", "AA_ContiImpropri", True)
    End Sub

    ''' <summary>
    ''' Finds allocation rows in BCO_MovBudgetRDVociMovAnaR for the parameter year whose source
    ''' movement no longer exists, shows them, and on confirmation deletes them.
    ''' </summary>
    Private Sub ControlloErroriAssociazioneScrittureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ControlloErroriAssociazioneScrittureToolStripMenuItem.Click
        Dim WRec As String = ""
        Dim RSVar As New ADODB.Recordset
        Dim AnnoBCo As Integer = 2024
        Dim primo As Boolean = True
        Cursor.Current = Cursors.WaitCursor
        WRec = "Select * from AA_Parametri where Id = 19"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        AnnoBCo = RSVar.Fields("Valore").Value
        RSVar.Close()

        WRec = "Select * from AA_Aziende where BC = 1 and Attiva = 1 and SequenzaReport >= 0 order By Codice"
        RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        primo = True
        WRec = ""
        Do Until RSVar.EOF
            If Not primo Then WRec = WRec & " Union all "
            ' For each active BC = 1 company, the inner subquery finds IdMovAna values with no
            ' BC_MovimentiIndustriale row for the same company. Joining back to AA returns every
            ' row of those allocations.
            WRec = WRec & "Select AA.* from BCO_MovBudgetRDVociMovAnaR as AA inner join (select A.* from BCO_MovBudgetRDVociMovAnaR as A Left Join BC_MovimentiIndustriale as B on A.IdMovAna = B.Id and A.Azienda = B.Azienda
            Left Join AA_Aziende as C on A.Azienda = C.Codice
            where A.Anno = " & AnnoBCo & " and A.Azienda = '" & EscapeSqlText(RSVar.Fields("Codice").Value) & "' and B.Id is Null) as BB on AA.IdMovAna = BB.IdMovAna and AA.Azienda = BB.Azienda "
            primo = False
            RSVar.MoveNext()
        Loop
        RSVar.Close()

        ' The stored procedure runs before the combined query is opened, and its result is
        ' assigned to RSElenco.
        Dim rscomm As New ADODB.Command()
        rscomm.ActiveConnection = db
        rscomm.CommandText = "MA_CostAccEntriesDetail_AD"
        rscomm.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        RSElenco = rscomm.Execute()
        ' This part adds the allocation lines of the ERP companies (BC = 0, the ones the procedure
        ' reads) with no matching detail line, or whose job differs from Commessa.
        WRec = WRec & " Union all Select AA.* from BCO_MovBudgetRDVociMovAnaR as AA inner join (select A.*, B.Job from BCO_MovBudgetRDVociMovAnaR as A Left Join Scr_MA_CostAccEntriesDetail_AD as B on A.IdMovAna = B.EntryId and A.Riga = B.Line and A.Azienda = B.Azienda
        where A.Anno = " & AnnoBCo & " and A.Azienda in (Select Codice from AA_Aziende where BC = 0) and (B.EntryId IS NULL or A.Commessa <> B.Job)) as BB on AA.IdMovAna = BB.IdMovAna and AA.Riga = BB.Riga and AA.Azienda = BB.Azienda and AA.IdMov = BB.IdMov"
        ' Line breaks and tabs from the multi-line literals become spaces, so QryElenco and the
        ' text reused for deletion are single-line SQL.
        WRec = WRec.Replace(vbCrLf, " ")
        WRec = WRec.Replace(vbTab, " ")
        QryElenco = WRec
        RSElenco.Open(WRec, db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)

        Frmelenco.ShowDialog()
        ' With the static cursor RecordCount is the real row count; when it is zero the delete
        ' prompt is skipped.
        If RSElenco.RecordCount <> 0 Then
            ' Cancellazione scritture analitica per conti non più esistenti negli schemi contabili delle società.
            If MsgBox("Si desidera procedere con la cancellazione delle scritture 'orfane'?", vbDefaultButton2 + vbQuestion + vbYesNo, "Cancellazioni") = vbYes Then
                Cursor.Current = Cursors.WaitCursor

                ' The same union text is reopened for deletion, and each row is removed by its
                ' full key (Azienda, IdMovAna, Riga, IdMov). Each delete runs on its own, outside
                ' any transaction.
                RSVar.Open(WRec, db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                Do Until RSVar.EOF
                    WRec = "Delete from BCO_MovBudgetRDVociMovAnaR where Azienda = '" & EscapeSqlText(RSVar.Fields("Azienda").Value) & "' and IdMovAna = " & RSVar.Fields("IdMovAna").Value & " and Riga = " & RSVar.Fields("Riga").Value & " and IdMov = " & RSVar.Fields("IdMov").Value
                    db.Execute(WRec)
                    RSVar.MoveNext()
                Loop
                RSVar.Close()
                Cursor.Current = Cursors.Default
                MsgBox("Operazione completata")

            End If
        End If
        ' RSElenco stays open until here because RecordCount is read after the dialog closes.
        RSElenco.Close()

    End Sub

    ''' <summary>
    ''' Doubles single quotes for values placed between quotes in SQL, so "l'anno" becomes
    ''' "l''anno". Convert.ToString turns Nothing or DBNull into an empty string.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function


End Class
