' Builds account-balance queries from the accounting journals and imports BC journal entries from
' Excel for the Frm_BCo form. The balance, chart-comparison and reclassification-check handlers
' each put their query text in QryElenco, open the shared RSElenco on it, call riempio_elenco for
' Frmelenco.ListView1, close RSElenco and show Frmelenco as a dialog. SaldiPerConto holds the
' balance query; it is shared, so it can be called without a form instance. The Excel import
' stages the sheet in a work table and then replaces one company-year of BC_MovimentiCoGe, with
' every step inside one SQL transaction.
Imports ADODB
Imports System.Data.OleDb

Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    Private Sub GeneraBilancioPerPROFISToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneraBilancioPerPROFISToolStripMenuItem.Click
        ' A company must be selected first, because its code is the first two characters of the
        ' ComboBox1 text.
        If ComboBox1.Text = "" Then
            MsgBox("Selezionare l'Azienda", MsgBoxStyle.Information, "Generazione bilancio per PROFIS")
            Exit Sub
        End If

        ' InputBox returns text: Val gives 0 for an empty or cancelled answer, and no month or year
        ' ends the job.
        Dim perprevisionale As Integer = Val(InputBox("Solo scritture effettive (0) o comprese le 'previsionali' (1)?", "Generazione bilancio per PROFIS", 0))
        Dim mese As Integer = Val(InputBox("Situazione al mese........?", "Generazione bilancio per PROFIS", Month(Now)))
        Dim anno As Integer = Val(InputBox("Situazione dell'anno........?", "Generazione bilancio per PROFIS", Year(Now)))
        If mese = 0 Or anno = 0 Then Exit Sub
        ' Any answer other than 1 keeps this filter. It is passed to SaldiPerConto, which appends
        ' it just before Group By, so it must start with "and" and end with a space, or be empty.
        Dim SoloEffettive As String = "and Nature <> '9306113' "
        If perprevisionale = 1 Then
            SoloEffettive = ""
        End If

        If Val(ComboBox3.Text) = 0 Then
            MsgBox("Selezionare l'anno", MsgBoxStyle.Information, "Generazione bilancio per PROFIS")
            Exit Sub
        End If

        Dim Qry As String = SaldiPerConto(ComboBox1.Text.Substring(0, 2), anno, mese, SoloEffettive)
        QryElenco = Qry
        ' RSElenco is opened right before riempio_elenco and closed right after it, so it is open
        ' only for that call.
        RSElenco.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()
    End Sub

    ''' <summary>
    ''' The balance per account of the company (opening, Dare, Avere, Saldo) over months 1 to mese
    ''' of anno, from its ERP journal or, for a BC company, from BC_MovimentiCoGe. SoloEffettive is
    ''' the filter on forecast entries. Also Frm_ReportsBCo's "Saldi conti contabili".
    ''' </summary>
    Friend Shared Function SaldiPerConto(Azienda As String, anno As Integer, mese As Integer, SoloEffettive As String) As String
        Dim Database As String = ""
        Dim rs As New ADODB.Recordset

        ' Reads the company's row to get the name of its ERP database and the BC flag that chooses
        ' between the two query shapes below.
        rs.Open("Select * from AA_Aziende where Codice = '" & Replace(Azienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Database = rs.Fields("DatabaseName").Value
        Dim BordoColonnaC As Integer = rs.Fields("BC").Value
        rs.Close()
        Dim Qry As String = ""
        ' BC = 0 reads the ERP journal through the three-part name Database.dbo, so the journal
        ' can be in another database on the same server.
        If BordoColonnaC = 0 Then


            ' ContoPROFIS puts dots into CIExternalCode: 6 characters such as 123456 give
            ' 12.34.56, and any other non-zero length gives four pairs, so 12345678 gives
            ' 12.34.56.78. Rows with reason BIA fill the Apertura columns, other rows fill
            ' Dare/Avere, and BIC and BCE rows are left out. Months 1 to mese are added together.
            ' For example, 100, 0, 50 and 30 give Saldo 120.
            Qry = "Select A.Account as ContoMago, 
Case when Len(CIExternalCode) <> 0 then (
Case when Len(CIExternalCode) = 6 then 
 Concat (Left(CIExternalCode,2), '.', Right(Left(CIExternalCode,4),2), '.', Right(CIExternalCode,2)) else
 Concat (Left(CIExternalCode,2), '.', Right(Left(CIExternalCode,4),2), '.', Right(Left(CIExternalCode,6),2), '.', Right(CIExternalCode,2)) End) else '' End 

as ContoPROFIS, 

B.Description, A.AperturaDare, A.AperturaAvere, A.Dare, A.Avere, A.AperturaDare-A.AperturaAvere+A.Dare-A.Avere as Saldo from (
Select A.Account, 

Cast(Sum(Case when DebitCreditSign = 4980736 and AccRsn = 'BIA' then Amount else 0 End) as Decimal(15,2)) as AperturaDare, 
Cast(Sum(Case when DebitCreditSign = 4980737 and AccRsn = 'BIA' then Amount else 0 End) as Decimal(15,2)) as AperturaAvere, 


Cast(Sum(Case when DebitCreditSign = 4980736 and AccRsn <> 'BIA'  then Amount else 0 End) as Decimal(15,2)) as Dare, 
Cast(Sum(Case when DebitCreditSign = 4980737 and AccRsn <> 'BIA'   then Amount else 0 End) as Decimal(15,2)) as Avere 

from " & Database & ".dbo.MA_JournalEntriesGLDetail as A where Year(AccrualDate) = " & anno & " and Month(AccrualDate) <= " & mese & " and AccRsn <> 'BIC' and AccRsn <> 'BCE' " & SoloEffettive & "Group By A.Account) as A Left Join " & Database & ".dbo.MA_ChartOfAccounts as B on A.Account = B.Account

Order By A.Account"


        Else
            ' The BC branch has the same columns. ContoPROFIS is always empty, rows with AC = 'A'
            ' are the opening, and rows with AC = 'C' are left out. The description join also
            ' matches on Azienda, because BC_PianoDeiConti holds every company's chart. The left
            ' join keeps accounts that have no chart row, and their description is null.
            Qry = "Select A.Account as ContoMago, 
'' as ContoPROFIS, 

B.Descrizione, A.AperturaDare, A.AperturaAvere, A.Dare, A.Avere, A.AperturaDare-A.AperturaAvere+A.Dare-A.Avere as Saldo from (
Select A.Account, 

Cast(Sum(Case when DebitCreditSign = 4980736 and AC = 'A' then Amount else 0 End) as Decimal(15,2)) as AperturaDare, 
Cast(Sum(Case when DebitCreditSign = 4980737 and AC = 'A' then Amount else 0 End) as Decimal(15,2)) as AperturaAvere, 


Cast(Sum(Case when DebitCreditSign = 4980736 and AC <> 'A'  then Amount else 0 End) as Decimal(15,2)) as Dare, 
Cast(Sum(Case when DebitCreditSign = 4980737 and AC <> 'A'   then Amount else 0 End) as Decimal(15,2)) as Avere  

from BC_MovimentiCoGe as A where Year(ValueDate) = " & anno & " and Month(ValueDate) <= " & mese & " and AC <> 'C' and Azienda = '" & Replace(Azienda, "'", "''") & "' Group By A.Account) as A Left Join BC_PianoDeiConti as B on A.Account = B.Conto and B.Azienda = '" & Replace(Azienda, "'", "''") & "'
Order By A.Account"
        End If
        ' VB multi-line literals keep the source line breaks and tabs. Turning them into spaces
        ' makes the query one line and still keeps the words apart.
        Qry = Qry.Replace(vbTab, " ")
        Qry = Qry.Replace(vbCrLf, " ")
        Return Qry
    End Function

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim CmdP As New ADODB.Command
        CmdP.ActiveConnection = Db
        ' The stored procedure runs before Scr_MA_ChartOfAccounts_AD is read below.
        CmdP.CommandText = "MA_ChartOfAccounts_AD"
        CmdP.CommandType = CommandTypeEnum.adCmdStoredProc
        CmdP.Execute()
        Dim r As Boolean = True
        Dim Qry As String = "Select Account, IE "

        Dim Qry2 As String = "Select Account, IE "
        Dim rs As New Recordset
        ' Each selected company, in SequenzaControllo order, adds one output column named by its
        ' code.
        rs.Open("Select * from AA_Aziende where SequenzaControllo <> 0 and SequenzaReport >= 0 Order By SequenzaControllo", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ' Qry2 puts a row's description only in its own company's column and '' in the others.
            ' Qry takes the Max of each column over Account and IE, so one row per account shows
            ' every company's description side by side. For companies AA and BB, an account with
            ' description X in AA only gives AA = X and BB = ''.
            Qry2 = Qry2 & ", Case when Azienda = '" & rs.Fields("Codice").Value & "' then Description else '' End as " & rs.Fields("Codice").Value
            Qry = Qry & ", Max(" & rs.Fields("Codice").Value & ") as " & rs.Fields("Codice").Value
            rs.MoveNext()
        Loop
        rs.Close()

        Dim Strqry As String = Qry & " from (" & Qry2 & " from ("

        ' The first half of the union takes the ERP chart rows, without the IE rows. The second
        ' half takes BC_PianoDeiConti. Both add the IE description of the same account as the
        ' reference column and keep only 12-character accounts. The OR condition in effect keeps
        ' only rows whose own description is not null.
        Strqry = Strqry & "SELECT
			A.Account,
			A.Azienda,
			A.Description,
			TblImm.Description AS IE 
		FROM
			( SELECT * FROM Scr_MA_ChartOfAccounts_AD WHERE Azienda <> 'IE' ) AS A
			LEFT JOIN ( SELECT Account, Description FROM Scr_MA_ChartOfAccounts_AD WHERE Azienda = 'IE' ) AS TblImm ON A.Account = TblImm.Account
			INNER JOIN ( SELECT Azienda, Account FROM Scr_MA_ChartOfAccounts_AD GROUP BY Azienda, Account ) AS B ON A.Account = B.Account 
			AND A.Azienda = B.Azienda 
		WHERE
			(A.Description <> TblImm.Description 
			or A.Description IS NOT NULL) 
			AND Len( A.Account ) = 12  UNION ALL
		SELECT
			A.Conto,
			A.Azienda,
			A.Descrizione,
			TblImm.Description AS IE 
		FROM
			( SELECT * FROM BC_PianoDeiConti ) AS A
			LEFT JOIN ( SELECT Account, Description FROM Scr_MA_ChartOfAccounts_AD WHERE Azienda = 'IE' ) AS TblImm ON A.Conto = TblImm.Account
		WHERE
			(A.Descrizione <> TblImm.Description 
			or A.Descrizione IS NOT NULL) 
			AND Len( A.Conto ) = 12"

        Strqry = Strqry & ") as Tbl) as Tbl
        Group By Account, IE


        ORDER BY
        	Account"

        ' This makes the multi-line query a single line, as SaldiPerConto does.
        Strqry = Replace(Strqry, vbCrLf, " ")
        Strqry = Replace(Strqry, vbTab, " ")
        QryElenco = Strqry
        RSElenco.Open(Strqry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()
    End Sub

    Private Sub GestioneScritturePerConsolidatoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneScritturePerConsolidatoToolStripMenuItem.Click
        Frm_Consolidato.ShowDialog()
    End Sub

    Private Sub ImportaScrittureContabiliDaBCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub VerificaAssociazionericlassificazioneContiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerificaAssociazionericlassificazioneContiToolStripMenuItem.Click
        ' Lists each company/account pair in the budget archive that has no row in
        ' BCO_ZRiclassifica_PDC_DB for the same account and company. Group By shows each pair
        ' once.
        Dim Qry As String = "Select Azienda, Pdc from BCO_ArchivioBudgetDinamico As A
Left Join BCO_ZRiclassifica_PDC_DB as B on A.Pdc = B.Conto And A.Azienda = B.ID_Az

            where ID_Az is Null
Group By Azienda, Pdc"
        QryElenco = Qry
        RSElenco.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Conti da associare/riclassificare", 0, 0, False, Nothing, 0, False)
        RSElenco.Close()
        Cursor.Current = Cursors.Default
        Frmelenco.ShowDialog()
    End Sub

    Private Sub ImportazioneScrittureContabiliToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportazioneScrittureContabiliToolStripMenuItem.Click
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda........", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        Dim az As String = ComboBox1.Text.Substring(0, 2)
        ' The BC flag must be set for the current selection before BC journal entries can be
        ' imported.
        If BC = False Then
            MsgBox("Operazione consentita solo per gli alberghi......", MsgBoxStyle.Information, "A T T EN Z I O N E !!!")
            Exit Sub
        End If
        With OpenFileDialog1
            ' FileName is reset so that cancelling the dialog leaves it empty, which the check
            ' below treats as a cancelled import.
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione budget"
            .CheckFileExists = False
            .ShowDialog()
        End With

        Dim Nfile As String = OpenFileDialog1.FileName

        If Nfile = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione scritture contabili da BC")
            Exit Sub
        End If

        Dim VeroFile As String = Nfile
        Dim r As Integer = 1
        Dim rs As New Recordset
        Dim rs1 As New Recordset
        Dim rs2 As New Recordset
        If MsgBox("Procedo con l'elaborazione del file " & Nfile & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Importazione scritture contabili da BC") = vbYes Then
            ' Every SQL step below uses this one connection and MyTran1, so nothing is committed
            ' until MyTran1.Commit.
            conDataTable = "server=" & ServerXXX & ";uid=" & UserXXX & ";pwd=" & DECRIPTA(PasswordXXX) & ";DATABASE=" & DataBaseXXX
            Dim connection As New SqlClient.SqlConnection(conDataTable)
            connection.Open()
            Dim MyTran1 As SqlClient.SqlTransaction = Nothing
            MyTran1 = connection.BeginTransaction
            Frm_Attesa.Show()
            Frm_Attesa.Label1.Text = "Apro file Excel"
            Application.DoEvents()

            ' The staging table is emptied first, so it holds only this file's rows.
            Dim ID As New SqlClient.SqlCommand("Delete from Scr_BC_MovimentiCG_Excel", connection, MyTran1)
            ID.ExecuteNonQuery()
            Dim oleExcelConnection = New OleDbConnection
            With oleExcelConnection
                ' Files ending in .xlsx use Excel 12.0 Xml and any other file uses Excel 8.0.
                ' HDR=YES makes the first sheet row the column names.
                .ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Nfile & ";Extended Properties='" & If(Nfile.ToLower().EndsWith(".xlsx"), "Excel 12.0 Xml", "Excel 8.0") & ";HDR=YES;'"
                .Open()
            End With

            ' The file must contain a sheet named "Movimenti CG".
            Dim Qry As String = "Select * from [Movimenti CG$]"
            Qry = Qry.Replace(vbCrLf, " ")
            Qry = Qry.Replace(vbTab, " ")
            Dim oleAdapter = New OleDbDataAdapter
            Dim ds = New DataSet
            Dim oleCommand = New OleDbCommand
            With oleCommand
                .Connection = oleExcelConnection
                .CommandText = Qry
            End With
            Dim exceltbl = New DataTable
            With exceltbl
                .TableName = "Movimenti CoGe"
            End With
            With oleAdapter
                .SelectCommand = oleCommand
            End With
            ' No column mappings are set, so SqlBulkCopy matches the sheet columns to
            ' Scr_BC_MovimentiCG_Excel by position, and the sheet's column order must follow the
            ' table.
            Using s As New SqlClient.SqlBulkCopy(connection, SqlClient.SqlBulkCopyOptions.Default, MyTran1)
                oleAdapter.Fill(exceltbl)
                ds.Tables.Add(exceltbl)
                Frm_Attesa.Label1.Text = "Importo dati da Excel"
                Application.DoEvents()
                ' The pause and DoEvents let Frm_Attesa repaint its label before the next step.
                Threading.Thread.Sleep(1000)
                With s
                    .DestinationTableName = "Scr_BC_MovimentiCG_Excel"
                    .WriteToServer(exceltbl)
                End With
            End Using
            Frm_Attesa.Label1.Text = "Trasferisco i dati nella tabella"
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            ' The year to replace comes from the first column of the row at index r in the
            ' imported table. That company's rows for that whole year are removed before the new
            ' rows are inserted.
            Dim ID2 As New SqlClient.SqlCommand("Delete from BC_MovimentiCoGe where year(ValueDate) = " & Year(ds.Tables(0).Rows(r)(0).ToString) & " and Azienda = '" & Replace(az, "'", "''") & "'", connection, MyTran1)
            ID2.ExecuteNonQuery()
            ' Values are converted from text. The first 10 characters of the date are read as
            ' dd/mm/yyyy (style 103) after '/' becomes '-'. Importo has its comma decimal changed
            ' to a dot: a positive amount takes sign 4980736, while zero or a negative amount
            ' takes 4980737, and the stored amount is the absolute value, so -12,50 becomes
            ' 4980737 and 12.50. A document number starting with RIP.SALDO sets AC = 'A', which
            ' SaldiPerConto reads as opening.
            Dim Qryins As String = "Insert INTO BC_MovimentiCoGe select '" & Replace(az, "'", "''") & "' as A, Cast([Nr. movimento] as BigInt) as B, [Nr. conto C/G] as C,
                Convert(datetime, Replace(Left([Data di registrazione], 10),'/','-'), 103) as D, 
                Case when Cast(Replace(Importo,',','.') as Decimal(15,2)) > 0 then '4980736' else '4980737' End as DebitCreditSign,
                Abs(Replace(Importo,',','.')),
                Replace(Dare,',','.') as Debit,
                Replace(Avere,',','.') as Credit,
                Case when Left([Nr. documento],9) = 'RIP.SALDO' then 'A' else '' End as AC, 1 as Riga, [Descrizione], [Nr. origine], [Nr. documento], [Nome origine] 
                from Scr_BC_MovimentiCG_Excel"
            Dim ID3 As New SqlClient.SqlCommand(Qryins, connection, MyTran1)
            ID3.ExecuteNonQuery()

            MyTran1.Commit()

            Frm_Attesa.Close()
            connection.Close()
            MsgBox("Fine elaborazione")
        End If

        Dim Qry1 As String = "Select Sum(Totale) as Totale from (
Select Account, Sum(Amount) as Totale, Case when Sum(Amount) < 0 then 0 else 1 End as Segno from BC_MovimentiCoGe where Azienda = 'AB' Group By Account having Account < 'C' or Account like 'CB060601%' or Account like 'CB060602%') as Tbl
Group By Segno"
    End Sub
End Class
