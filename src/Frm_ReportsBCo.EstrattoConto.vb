' Builds and shows an interest-bearing account statement for one account and year. A button click
' asks QryEstrattoConto for a SQL string, opens it into RSElenco on connection Db, and passes it
' to riempio_elenco to fill Frmelenco's list before showing that form modally. The SQL comes from
' large literal templates chosen by the two-letter company code (ComboBox1) and CheckBox1. It is
' then filled in by text replacement with the year (ComboBox4), the account (ComboBox3), the rate
' percent (TextBox2) and the database name NDataBase. Each result row is a value date with inflow,
' outflow, balance, days to the next date, that date's month and the interest for those days.
' RSElenco and QryElenco are declared outside these methods, so RSElenco must be closed before
' another query is opened into it.
Partial Public Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

#Region "SUB"

    ''' <summary>
    ''' Lists the statement for the current choices in Frmelenco and waits until the user closes it.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' An empty string means no company was chosen and the user has already been warned, so no
        ' recordset is opened.
        Dim Qry As String = QryEstrattoConto()
        If Qry = "" Then Exit Sub
        QryElenco = Qry
        ' Opens a static, read-only cursor on Db, and -1 is ADO's unspecified-options value.
        ' RSElenco must be closed at this point, because ADO refuses to open a recordset that is
        ' already open.
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        ' Called after Open, so the recordset already holds the statement rows when riempio_elenco
        ' receives Frmelenco, its ListView1 and the list title.
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Estratto conto movimenti intragruppo", 1000, 1000, False, Nothing, 0, False)
        ' ShowDialog blocks until the list is dismissed, so the recordset stays open for as long
        ' as the list is on screen.
        Frmelenco.ShowDialog()
        ' Closing here lets the next click reopen RSElenco. An exception raised in riempio_elenco
        ' or in the dialog skips this line.
        RSElenco.Close()
    End Sub

    ''' <summary>
    ''' Builds the statement SQL from text templates, then replaces fixed literals (2021,
    ''' AC0202020012, 0.03, 'AB', DorbeVan_Net) with the user's choices. Each replacement acts on
    ''' the text the earlier ones produced, so the placeholders must stay distinct from each other
    ''' and from any real value inserted before them.
    ''' Button24 lists it, Button23 totals its interest per month; "" when no company is chosen.
    ''' </summary>
    Private Function QryEstrattoConto() As String
        ' Stops before the Substring below, which would throw on empty text.
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere azienda......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Return ""
        End If
        ' The two-character company code picks the template and, for AB or SL, the company filter.
        ' A one-character selection makes Substring throw ArgumentOutOfRangeException.
        Dim Azienda As String = ComboBox1.Text.Substring(0, 2)

        Dim Qry As String
        ' Unchecked, the opening balance is the chosen year's January balance row, and Saldo adds
        ' every movement up to each date. Checked, the previous year's balances are used instead.
        If CheckBox1.Checked = False Then
            ' For each date, Entrata is the negated signed amount when it is zero or negative, and
            ' Uscita is the amount when it is positive. For example, -150 gives Entrata 150 and
            ' Uscita 0. Interessi is Saldo × days × rate / 360, so 1000 held 30 days at 0.03 gives
            ' 2.50. The outer CASE zeroes NGiorni, Mese and Interessi when the next date falls
            ' outside the chosen year. Signed amounts are positive when DebitCreditSign = 4980736
            ' and negative otherwise.
            Qry = "Select FORMAT (ValueDate, 'dd-MM-yyyy') as DataValuta, Entrata, Uscita, Saldo,
Case when Year(Min(ValueDate_2)) = 2021 then NGiorni else 0 End as NGiorni,
Case when Year(Min(ValueDate_2)) = 2021 then Mese else 0 End as Mese,
Case when Year(Min(ValueDate_2)) = 2021 then Interessi else 0 End as Interessi FROM( 


Select ValueDate, 
Cast(Case when Amount > 0 then 0 else -Amount End as Decimal(10,2)) as Entrata, 
Cast(Case when Amount <= 0 then 0 else Amount End as Decimal(10,2)) as Uscita, 
Cast(Saldo as Decimal(10,2)) as Saldo, 
DateDiFF(day, ValueDate, Min(ValueDate_2)) as NGiorni, 
Month(Min(ValueDate_2)) as Mese,
Cast(Saldo * DateDiFF(day, ValueDate, Min(ValueDate_2)) * 0.03 / 360 as Decimal(10,2)) as Interessi, 
Min(ValueDate_2) as ValueDate_2




from (


Select TblA.ValueDate, TblA.Amount, 


(
(Select ISNULL(Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End), 0) from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = 2021 and ValueDate <= TblA.ValueDate  and Account = 'AC0202020012') + "
            ' Opening-balance term added to the running sum. The first union member uses Count(*)
            ' without Group By, so it always yields one row with 0, and the Sum is 0 rather than
            ' NULL when no balance row matches.
            If Azienda = "AB" Or Azienda = "SL" Then
                ' For AB or SL a third union member reads BC_MovimentiCoGe for the company in the
                ' 'AB' filter.
                Qry = Qry & "(Select Sum(Amount2) as Amount2 from (	
					SELECT
						Count(*) as N, 0 AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012' 
						Union all
						
						
						SELECT
						Count(*) as N, ( Debit - Credit ) AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012'
						Group By Debit, Credit

						union all
						
						SELECT
						Count(*) as N, ( Sum(Debit) - Sum(Credit) ) AS Amount2 
					FROM
						BC_MovimentiCoGe 
					WHERE
						Year(ValueDate) >= 2021
                        AND Year(ValueDate) < 2021
						AND Account = 'AC0202020012'
						AND Azienda = 'AB'
						Group By Year(ValueDate)

) as Tbl) 
) as Saldo from ("
            Else
                ' Same guarded opening-balance term without the BC_MovimentiCoGe member. The zero
                ' row keeps Saldo numeric for an account that has no January balance row.
                Qry = Qry & "(Select Sum(Amount2) as Amount2 from (	
					SELECT
						Count(*) as N, 0 AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012' 
						
						Union all
						
						
						SELECT
						Count(*) as N, ( Debit - Credit ) AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012'
						Group By Debit, Credit) as Tbl) 

) as Saldo from ("
            End If
            ' TblA has one row per date with that day's net signed amount. Zero rows for each
            ' month end and for 1 January of the next year put those dates in the list even
            ' without movements, so interest is split at month boundaries. The 31 December row of
            ' the previous year carries the opening balance. TblB lists the same boundary dates
            ' plus each movement date, and the join on TblXA.ValueDate < ValueDate_2 with
            ' Min(ValueDate_2) picks each row's next date. For example, movements on 10 and 20
            ' March make 10 March's NGiorni 10 and its Mese 3.
            Qry = Qry & "


                Select ValueDate, Sum(Amount) as Amount from (
Select ValueDate, Case when DebitCreditSign = 4980736 then Amount else -Amount End as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = 2021 and Account = 'AC0202020012'


union all
Select Top 1 Cast(Concat(2021, '-01-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-02-28') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-03-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-04-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-05-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-06-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-07-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-08-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-09-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-10-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-11-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-12-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021 + 1, '-01-01') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
) as Tbl Group By ValueDate
) as TblA Group By ValueDate, Amount

union all
Select Top 1 Cast(Concat(2021 - 1, '-12-31') as Date) as ValueDate, 0 as Amount, (Select (Debit - Credit) as Amount2 from DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances where BalanceYear = 2021 and BalanceMonth = 1 and BalanceType = 3145728 and Account = 'AC0202020012')
 as Saldo  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail ) as TblXA
 
 
 Left Join
 
 
 (Select ValueDate As ValueDate_2  from (


Select ValueDate from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = 2021 and Account = 'AC0202020012'
Group By ValueDate

union all
Select Top 1 Cast(Concat(2021 - 1, '-12-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-01-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-02-28') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-03-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-04-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-05-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-06-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-07-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-08-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-09-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-10-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-11-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-12-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021 + 1, '-01-01') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
) as Tbl 
) as TblB 


On TblXA.ValueDate < TblB.ValueDate_2

where Year(ValueDate) <= 2021 
Group By ValueDate, Amount, Saldo) as TblGen
Group By ValueDate, Entrata, Uscita, Saldo, NGiorni, Mese, Interessi
Order By ValueDate"
        Else
            ' With CheckBox1 checked the outer layers match the unchecked ones. Here, however,
            ' Saldo opens without the running-sum subquery, so it is only the balance term
            ' appended next and has the same value on every row.
            Qry = "Select FORMAT (ValueDate, 'dd-MM-yyyy') as DataValuta, Entrata, Uscita, Saldo,
Case when Year(Min(ValueDate_2)) = 2021 then NGiorni else 0 End as NGiorni,
Case when Year(Min(ValueDate_2)) = 2021 then Mese else 0 End as Mese,
Case when Year(Min(ValueDate_2)) = 2021 then Interessi else 0 End as Interessi FROM( 


Select ValueDate, 
Cast(Case when Amount > 0 then 0 else -Amount End as Decimal(10,2)) as Entrata, 
Cast(Case when Amount <= 0 then 0 else Amount End as Decimal(10,2)) as Uscita, 
Cast(Saldo as Decimal(10,2)) as Saldo, 
DateDiFF(day, ValueDate, Min(ValueDate_2)) as NGiorni, 
Month(Min(ValueDate_2)) as Mese,
Cast(Saldo * DateDiFF(day, ValueDate, Min(ValueDate_2)) * 0.03 / 360 as Decimal(10,2)) as Interessi, 
Min(ValueDate_2) as ValueDate_2




from (


Select TblA.ValueDate, TblA.Amount, 


("
            ' For AB or SL it is the guarded union, read from BalanceYear one less than the chosen
            ' year.
            If Azienda = "AB" Or Azienda = "SL" Then
                Qry = Qry & "(Select Sum(Amount2) as Amount2 from (	
					SELECT
						Count(*) as N, 0 AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 - 1
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012' 
						
						Union all
						
						
						SELECT
						Count(*) as N, ( Debit - Credit ) AS Amount2 
					FROM
						DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
					WHERE
						BalanceYear = 2021 - 1
						AND BalanceMonth = 1 
						AND BalanceType = 3145728 
						AND Account = 'AC0202020012'
						Group By Debit, Credit

						union all
						
						SELECT
						Count(*) as N, ( Sum(Debit) - Sum(Credit) ) AS Amount2 
					FROM
						BC_MovimentiCoGe 
					WHERE
						Year(ValueDate) >= 2021
                        AND Year(ValueDate) < 2021
						AND Account = 'AC0202020012'
						AND Azienda = 'AB'
						Group By Year(ValueDate)


) as Tbl) 
) as Saldo from ("
            Else
                ' For other companies it is the sum of Debit - Credit over every balance row of
                ' the account in the previous year, with no month or type filter. If no row exists
                ' the Sum is NULL, and Saldo and Interessi come out NULL too.
                Qry = Qry & "Select Sum((Debit - Credit)) as Amount2 from DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances where BalanceYear = 2021 - 1 and Account = 'AC0202020012') as Saldo from ("
            End If
            ' Same date skeleton as the unchecked branch. Each Select Top 1 boundary row appears
            ' only if the table it reads from has at least one row.
            Qry = Qry & "Select ValueDate, Sum(Amount) as Amount from (
Select ValueDate, Case when DebitCreditSign = 4980736 then Amount else -Amount End as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = 2021 and Account = 'AC0202020012'


union all
Select Top 1 Cast(Concat(2021, '-01-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-02-28') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-03-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-04-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-05-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-06-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-07-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-08-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-09-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-10-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-11-30') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-12-31') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021 + 1, '-01-01') as Date) as ValueDate, 0 as Amount  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
) as Tbl Group By ValueDate
) as TblA Group By ValueDate, Amount

union all
Select Top 1 Cast(Concat(2021 - 1, '-12-31') as Date) as ValueDate, 0 as Amount, (Select Sum((Debit - Credit)) as Amount2 from DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances where BalanceYear = 2021 - 1 and Account = 'AC0202020012')
 as Saldo  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail ) as TblXA
 
 
 Left Join
 
 
 (Select ValueDate As ValueDate_2  from (


Select ValueDate from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail where Year(ValueDate) = 2021 and Account = 'AC0202020012'
Group By ValueDate

union all
Select Top 1 Cast(Concat(2021 - 1, '-12-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-01-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-02-28') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-03-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-04-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-05-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-06-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-07-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-08-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-09-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-10-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-11-30') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021, '-12-31') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
union all
Select Top 1 Cast(Concat(2021 + 1, '-01-01') as Date) as ValueDate  from DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail 
) as Tbl 
) as TblB 


On TblXA.ValueDate < TblB.ValueDate_2

where Year(ValueDate) <= 2021 
Group By ValueDate, Amount, Saldo) as TblGen
Group By ValueDate, Entrata, Uscita, Saldo, NGiorni, Mese, Interessi
Order By ValueDate"
        End If
        ' For AB or SL this assignment replaces whatever the branches above built, so for those
        ' companies CheckBox1 has no effect. Movements come from BC_MovimentiCoGe filtered by
        ' company, and here a positive signed amount counts as Entrata. All the balance-table
        ' members yield 0, so Saldo is the running sum of the year's movements alone.
        If Azienda = "AB" Or Azienda = "SL" Then
            ' A row dated 1 January gets one extra day. If its next date is 31 January, NGiorni is
            ' 30 + 1 = 31, and Interessi uses the same 31. The movement-date list in TblB takes
            ' the company code by concatenation, while the other company filters rely on the 'AB'
            ' literal rewritten below.
            Qry = "SELECT
	FORMAT ( ValueDate, 'dd-MM-yyyy' ) AS DataValuta, 
	Entrata,
	Uscita,
	Saldo,
CASE
		
		WHEN YEAR ( MIN ( ValueDate_2 ) ) = 2021 THEN
		NGiorni ELSE 0 
	END AS NGiorni,
CASE
		
		WHEN YEAR ( MIN ( ValueDate_2 ) ) = 2021 THEN
		Mese ELSE 0 
	END AS Mese,
CASE
		
		WHEN YEAR ( MIN ( ValueDate_2 ) ) = 2021 THEN
		Interessi ELSE 0 
	END AS Interessi 
FROM
	(
	SELECT
		ValueDate,
		CAST ( CASE WHEN Amount < 0 THEN 0 ELSE Amount END AS DECIMAL ( 10, 2 ) ) AS Entrata,
		CAST ( CASE WHEN Amount >= 0 THEN 0 ELSE -Amount END AS DECIMAL ( 10, 2 ) ) AS Uscita,
		CAST ( Saldo AS DECIMAL ( 10, 2 ) ) AS Saldo,
		Case when Day(ValueDate) = 1 and Month(ValueDate) = 1 then DateDiFF( DAY, ValueDate, MIN ( ValueDate_2 ) ) + 1 else DateDiFF( DAY, ValueDate, MIN ( ValueDate_2 ) ) End AS NGiorni,

		MONTH ( MIN ( ValueDate_2 ) ) AS Mese,
		CAST ( Saldo * (Case when Day(ValueDate) = 1 and Month(ValueDate) = 1 then DateDiFF( DAY, ValueDate, MIN ( ValueDate_2 ) ) + 1 else DateDiFF( DAY, ValueDate, MIN ( ValueDate_2 ) ) End ) * 0.03 / 360 AS DECIMAL ( 10, 2 ) ) AS Interessi,
		MIN ( ValueDate_2 ) AS ValueDate_2 
	FROM
		(
		SELECT
			TblA.ValueDate,
			TblA.Amount,
			(
				(
				SELECT
				ISNULL( SUM ( CASE WHEN DebitCreditSign = 4980736 THEN Amount ELSE - Amount END ), 0 ) 
			FROM
				BC_MovimentiCoGe 
			WHERE
				YEAR ( ValueDate ) = 2021 
				AND ValueDate <= TblA.ValueDate 
				AND Account = 'AC0202020012'
 			AND Azienda = 'AB'	
				) + (
			SELECT SUM
				( Amount2 ) AS Amount2 
			FROM
				(
				
				
				
				
				SELECT COUNT
					( * ) AS N,
					0 AS Amount2 
				FROM
					DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
				WHERE
					BalanceYear = 2021 
					AND BalanceMonth = 1 
					AND BalanceType = 3145728 
					AND Account = 'AC0202020012' 
                    UNION ALL
				SELECT COUNT
					( * ) AS N,
					( 0 ) AS Amount2 
				FROM
					DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
				WHERE
					BalanceYear = 2021 
					AND BalanceMonth = 1 
					AND BalanceType = 3145728 
					AND Account = 'AC0202020012' 
				GROUP BY
					Debit,
					Credit UNION ALL
				SELECT COUNT
					( * ) AS N,
					( 0 ) AS Amount2 
				FROM
					BC_MovimentiCoGe 
				WHERE
					YEAR ( ValueDate ) >= 2021 
					AND YEAR ( ValueDate ) < 2021 
					AND Account = 'AC0202020012' 
					AND Azienda = 'AB'
				GROUP BY
					YEAR ( ValueDate ) 
				) AS Tbl 
			) 
		) AS Saldo 
	FROM
		(
		SELECT
			ValueDate,
			SUM ( Amount ) AS Amount 
		FROM
			(
			SELECT
				ValueDate,
			CASE
					
					WHEN DebitCreditSign = 4980736 THEN
					Amount ELSE - Amount 
				END AS Amount 
			FROM
				BC_MovimentiCoGe 
			WHERE
				YEAR ( ValueDate ) = 2021 
				AND Account = 'AC0202020012' and Azienda = 'AB' UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-01-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-02-28' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-03-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-04-30' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-05-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-06-30' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-07-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-08-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-09-30' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-10-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-11-30' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021, '-12-31' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe UNION ALL
			SELECT TOP
				1 CAST ( Concat ( 2021 + 1, '-01-01' ) AS DATE ) AS ValueDate,
				0 AS Amount 
			FROM
				BC_MovimentiCoGe 
			) AS Tbl 
		GROUP BY
			ValueDate 
		) AS TblA 
	GROUP BY
		ValueDate,
		Amount UNION ALL
	SELECT TOP
		1 CAST ( Concat ( 2021 - 1, '-12-31' ) AS DATE ) AS ValueDate,
		0 AS Amount,
		(
		SELECT
			( 0 ) AS Amount2 
		FROM
			DorbeVan_Net.Dbo.MA_ChartOfAccountsBalances 
		WHERE
			BalanceYear = 2021 
			AND BalanceMonth = 1 
			AND BalanceType = 3145728 
			AND Account = 'AC0202020012'
 		) AS Saldo 
	FROM
		BC_MovimentiCoGe 
	) AS TblXA
	LEFT JOIN (
	SELECT
		ValueDate AS ValueDate_2 
	FROM
		(
		SELECT
			ValueDate 
		FROM
			BC_MovimentiCoGe 
		WHERE
			YEAR ( ValueDate ) = 2021 
			AND Account = 'AC0202020012'
            AND Azienda = '" & Azienda & "' 
 		GROUP BY
			ValueDate UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021 - 1, '-12-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-01-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-02-28' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-03-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-04-30' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-05-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-06-30' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-07-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-08-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-09-30' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-10-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-11-30' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021, '-12-31' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe UNION ALL
		SELECT TOP
			1 CAST ( Concat ( 2021 + 1, '-01-01' ) AS DATE ) AS ValueDate 
		FROM
			BC_MovimentiCoGe 
		) AS Tbl 
	) AS TblB ON TblXA.ValueDate < TblB.ValueDate_2 
WHERE
	YEAR ( ValueDate ) <= 2021 
GROUP BY
	ValueDate,
	Amount,
	Saldo 
	) AS TblGen 
GROUP BY
	ValueDate,
	Entrata,
	Uscita,
	Saldo,
	NGiorni,
	Mese,
	Interessi 
ORDER BY
	ValueDate"
        End If
        ' Every 2021 becomes the chosen year, including inside 2021 - 1 and 2021 + 1, which SQL
        ' then evaluates. With ComboBox4 = "2023", the prior balance reads BalanceYear 2022 and
        ' the boundary list ends at 2024-01-01. Val reads leading digits and gives 0 for text that
        ' does not start with a number. The year is inserted before the account, so digits in a
        ' real account code are never taken for the year placeholder.
        Qry = Replace(Qry, "2021", CStr(Val(ComboBox4.Text)))
        ' Uses the first 12 characters of ComboBox3 with single quotes doubled, because the code
        ' lands inside a quoted SQL literal. Substring throws ArgumentOutOfRangeException on text
        ' shorter than 12 characters.
        Qry = Replace(Qry, "AC0202020012", Replace(ComboBox3.Text.Substring(0, 12), "'", "''"))

        ' Turns the percent into a fraction, so "3" gives 0.03. The text is converted implicitly
        ' with the current culture, and text that is not a number raises a conversion error.
        Dim NuovoCambio As Double = (TextBox2.Text / 100)
        ' Formats to six decimals, then turns a comma separator into a dot so SQL reads one
        ' number. For example, 3.5 percent gives "0,035000" under an Italian culture and
        ' "0.035000" in the query.
        Dim Cambio As String = Replace(NuovoCambio.ToString("0.000000"), ",", ".")
        ' Sets the rate in every Interessi expression. A balance of 1000 held 30 days at 0.035000
        ' gives 1050 / 360 = 2.9166, stored as 2.92 by the Decimal(10,2) cast.
        Qry = Replace(Qry, "0.03", Cambio)
        If Azienda = "AB" Or Azienda = "SL" Then
            ' This must run before the DorbeVan_Net replacement below, which changes the text this
            ' searches for.
            Qry = Replace(Qry, "DorbeVan_Net.Dbo.MA_JournalEntriesGLDetail", "BC_MovimentiCoGe")
            ' The quoted 'AB' is the company-filter placeholder in the AB/SL template. Choosing SL
            ' rewrites every such filter to 'SL', while AB leaves the text as it was.
            Qry = Replace(Qry, "'AB'", "'" & Azienda & "'")
        End If
        ' Applied last, so the table replacement above can still match the full prefixed name.
        ' Every remaining balance-table and journal reference then points at NDataBase.
        Qry = Replace(Qry, "DorbeVan_Net", NDataBase)
        ' Tabs and CR-LF pairs from the multi-line literals become spaces, flattening the
        ' statement to one line. SQL reads both as whitespace, so the meaning does not change.
        Qry = Replace(Qry, Chr(9), " ")
        Qry = Replace(Qry, Chr(13) & Chr(10), " ")
        ' Once a company is chosen the result is never "", so the caller's empty check only
        ' catches the missing-company case.
        Return Qry
    End Function

#End Region

End Class
