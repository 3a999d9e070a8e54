' Two menu handlers build audit queries for the year read from AA_Parametri and show the result
' rows in Frmelenco. Each handler loops over the qualifying companies in AA_Aziende and appends
' one SELECT per company database, joined with UNION ALL. The combined query is stored in
' QryElenco and opened into RSElenco. RSElenco must be open while riempio_elenco fills
' Frmelenco.ListView1, and it is closed before the dialog is shown modally.
Imports ADODB
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists, per company, cost-accounting entries whose detail amounts summed for a CrRefId and
    ''' account differ from the matching journal general-ledger total, with journal header fields
    ''' attached.
    ''' </summary>
    Private Sub ConfrontoAnaliticaPrimanotaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfrontoAnaliticaPrimanotaToolStripMenuItem.Click
        Dim Sql As String = ""
        Dim Rs As New ADODB.Recordset
        Dim AnnoApertura As Integer = 2024
        Dim PrimaVolta As Boolean = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Sql = "Select * from AA_Parametri where Id = 19"
        Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' Valore overwrites the 2024 default and becomes the Year(PostingDate) filter in every
        ' company branch.
        AnnoApertura = Rs("Valore").Value
        Rs.Close()
        ' Only companies with BC = 0 and SequenzaReport >= 0 contribute a branch, taken in Codice
        ' order.
        Sql = "Select * from AA_Aziende where BC = 0 and SequenzaReport >= 0 order By Codice"
        Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        PrimaVolta = True
        Sql = ""
        Do While Rs.EOF = False
            ' PrimaVolta puts UNION ALL only between branches, never before the first one.
            If PrimaVolta = False Then
                Sql = Sql & " Union all "
            End If
            ' The company code is embedded as a literal with single quotes doubled, so O'Neil
            ' becomes 'O''Neil'. DatabaseName prefixes each table as database.dbo.table.
            Sql = Sql & "Select Azienda, TblA.CrRefId, TblA.Account, Analitica, PN, TblB.AccTpl, PostingDate, RefNo, DocumentDate, DocNo, JournalEntryId from (Select '" & Replace(Rs("Codice").Value & "", "'", "''") & "' as Azienda, B.CRRefId, C.Account, Sum(A.Amount) As Analitica, C.Amount As PN from " & vbCrLf
            Sql = Sql & Rs("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail as A " & vbCrLf
            Sql = Sql & "Left Join " & Rs("DatabaseName").Value & ".dbo.MA_CostAccEntries as B on A.EntryId = B.EntryId" & vbCrLf
            ' C pre-sums the GL detail per entry and account, so each cost row matches at most one
            ' amount. Joining raw GL lines instead would multiply Sum(A.Amount).
            Sql = Sql & "Left Join (Select JournalEntryId, Account, Sum(Amount) as Amount from " & Rs("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail Group By JournalEntryId, Account)  as C on B.JournalEntryId = C.JournalEntryId and B.Account = C.Account" & vbCrLf & vbCrLf
            Sql = Sql & "where Year(A.PostingDate) = " & AnnoApertura & " " & vbCrLf
            ' Comparing at two decimals drops sub-cent noise: 100.004 against 100.001 both round
            ' to 100.00 and are not listed.
            Sql = Sql & "Group By B.CRRefId, C.Account, C.Amount having Round(Sum(A.Amount), 2) <> Round(C.Amount, 2)) as TblA" & vbCrLf & vbCrLf
            Sql = Sql & "Left Join " & Rs("DatabaseName").Value & ".dbo.MA_JournalEntries as TblB on TblA.CrrefId = TblB.JournalEntryId "
            PrimaVolta = False
            Rs.MoveNext()
        Loop
        ' The ORDER BY is appended once after the loop, so it sorts the whole union.
        Sql = Sql & "order by Azienda, CRRefId "
        Rs.Close()

        QryElenco = Sql
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Frmelenco.ShowDialog()
    End Sub
    ''' <summary>
    ''' Lists cost-accounting details for the year whose linked GL line has a use-start date in an
    ''' earlier year, or a use-end date before its start.
    ''' </summary>
    Private Sub ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem.Click
        Dim Sql As String = ""
        Dim Rs As New ADODB.Recordset
        Dim AnnoApertura As Integer = 2024
        Dim PrimaVolta As Boolean = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Sql = "Select * from AA_Parametri where Id = 19"
        Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        AnnoApertura = Rs("Valore").Value
        Rs.Close()
        Sql = "Select * from AA_Aziende where BC = 0 and SequenzaReport >= 0 order By Codice"
        Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        PrimaVolta = True
        Sql = ""
        Do While Rs.EOF = False
            If PrimaVolta = False Then
                Sql = Sql & " Union all "
            End If
            Sql = Sql & "Select '" & Replace(Rs("Codice").Value & "", "'", "''") & "' as Azienda, Year(StartingOfUseDate) AnnoInizio, Year(B.PostingDate) as AnnoRegistrazione, B.AccrualDate as DataCompetenza, StartingOfUseDate as DataInizioCompetenza, EndingOfUseDate as DataFineCompetenza, B.* from " & Rs("DatabaseName").Value & ".dbo.MA_CostAccEntriesDetail as A" & vbCrLf & vbCrLf & "Left Join " & Rs("DatabaseName").Value
            Sql = Sql & ".dbo.MA_CostAccEntries as C on A.EntryId = C.EntryId" & vbCrLf
            ' Matching CrRefSubId to Line ties each cost entry to its single GL line rather than
            ' to the whole journal entry.
            Sql = Sql & "Left Join " & Rs("DatabaseName").Value & ".dbo.MA_JournalEntriesGLDetail as B on C.CrRefId = B.JournalEntryId and C.CrRefSubId = B.Line" & vbCrLf
            ' Start dates with a year of 1899 or earlier are skipped. With AnnoApertura 2024, a
            ' start of 2023-07-01 is listed, and so is a start of 2024-03-01 with an end of
            ' 2024-02-01.
            Sql = Sql & "where Year(A.PostingDate) = " & AnnoApertura & " And Year(B.StartingOfUseDate) > 1899 And (Year(StartingOfUseDate) < " & AnnoApertura & " Or EndingOfUseDate < StartingOfUseDate) "
            PrimaVolta = False
            Rs.MoveNext()
        Loop
        Sql = Sql & "order by Azienda, PostingDate "
        Rs.Close()

        QryElenco = Sql
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Frmelenco.ShowDialog()
    End Sub

End Class
