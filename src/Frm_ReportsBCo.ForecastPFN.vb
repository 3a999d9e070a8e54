' Report buttons on this form take a stored SQL template from AA_Queries by Id, or build SQL
' inline, and fill in the chosen company, date and months. The finished text goes into the shared
' QryElenco. It is then either opened into the shared RSElenco and listed in Frmelenco through
' riempio_elenco, or the code calls StampaForecastYTD, StampaBilancioCee or Frm_CreditiPFN after
' setting QryElenco. RSElenco is opened just before the modal dialog and closed once it returns,
' so the next report can open it again. Several buttons first call ControllaAzienda and stop when
' it returns False; two others only check that ComboBox1 is not empty.
Partial Public Class Frm_ReportsBCo
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Only the first two characters of ComboBox1's text are used, as the company code in every
  ''' query, so a shorter text makes Substring throw.
  ''' </summary>
  Friend WithEvents ComboBox1 As ComboBox
  Friend WithEvents ComboBoxMeseFine As ComboBox
  Friend WithEvents ComboBoxMeseInizio As ComboBox
  ''' <summary>
  ''' ComboDataTrim is read as dd/MM/yyyy text: the whole text replaces the template date and
  ''' characters 6 to 9 give the year.
  ''' </summary>
  Friend WithEvents ComboDataTrim As ComboBox
  Friend WithEvents TextBox1 As TextBox

  Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Fills template Id 8 and hands it to StampaForecastYTD through QryElenco.
  ''' </summary>
  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    If ControllaAzienda() = False Then Exit Sub

    Dim Rs As New ADODB.Recordset
    Rs.Open("Select * from AA_Queries where Id = 8", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    Dim MyQry As String = Rs!Query.Value
    Rs.Close()

    ' The template holds fixed sample values, and each Replace swaps one of them for the user's
    ' choice. Single quotes are doubled to keep the SQL literal closed.
    MyQry = Replace(MyQry, "28/04/2023", ComboDataTrim.Text.Replace("'", "''"))
    ' Sample year literal replaced by the year part of the date, e.g. 31/10/2023 gives
    ' Substring(6, 4) = 2023. A text shorter than 10 characters throws.
    MyQry = Replace(MyQry, "1023", ComboDataTrim.Text.Substring(6, 4).Replace("'", "''"))
    MyQry = Replace(MyQry, "'AB'", "'" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'")

    ' Line breaks and tabs are flattened so the query goes to the server as one line.
    MyQry = Replace(MyQry, vbCrLf, " ")
    MyQry = Replace(MyQry, vbTab, " ")

    QryElenco = MyQry

    StampaForecastYTD()

  End Sub

  ' The query of "Analisi dati per commessa" (Button26), on its sample date and company.
  Private Function QryAnalisiPerCommessa() As String
    'Elenco Report----------------------------------------------------
    Return "SELECT
	
		Ordine,
		Liv0,
		Descri,
		Job as Liv2,
		SUM (Importo) AS Importo
	FROM
		(
		SELECT
		Pdc,
			C.Ordine,
			C.Liv0,
			C.Descri,
			MeseComp,
			ImportoBudget AS Importo, Job 
		FROM
			" & "(Select Azienda, Pdc, DataArchiviazione, MeseComp, ImportoBudget, Case when Commessa = 'GENER001' or Commessa = '' then '' else 'C' End as Job from BCO_ArchivioBudgetDinamico) AS A
			LEFT JOIN BCO_ZRiclassifica_PDC_DB AS B ON A.Azienda = B.ID_Az 
			AND A.Pdc = B.Conto
			LEFT JOIN BCO_ZAggregaCosti_Commesse AS C ON B.Riclassifica = C.Liv1 and A.Job = C.Liv2
		WHERE
			CONVERT ( VARCHAR, DataArchiviazione, 103 ) = '31/10/2023' 
			AND A.Azienda = 'IE' 
			AND B.RiclAgg <> 'ZZ' 
		) AS Tbl 
	 
	GROUP BY
		Ordine,
		Liv0,
		Descri, Job 
		
		Order By Ordine"

  End Function

  ''' <summary>
  ''' Same steps as Button1 on template Id 9, without the year substitution, then StampaBilancioCee.
  ''' </summary>
  Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
    If ControllaAzienda() = False Then Exit Sub

    Dim Rs As New ADODB.Recordset
    Rs.Open("Select * from AA_Queries where Id = 9", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    Dim MyQry As String = Rs!Query.Value
    Rs.Close()

    MyQry = Replace(MyQry, "28/04/2023", ComboDataTrim.Text.Replace("'", "''"))
    MyQry = Replace(MyQry, "'AB'", "'" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'")

    MyQry = Replace(MyQry, vbCrLf, " ")
    MyQry = Replace(MyQry, vbTab, " ")

    QryElenco = MyQry

    StampaBilancioCee()
  End Sub

  ''' <summary>
  ''' Lists whatever SQL another button last left in QryElenco. It relies on that variable already
  ''' holding a query.
  ''' </summary>
  Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
    RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Riepilogo finanziario", 1000, 1000, False, Nothing, 0, False)
    Frmelenco.ShowDialog()
    RSElenco.Close()
  End Sub

  Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
    If ControllaAzienda() = False Then Exit Sub

    Dim Rs As New ADODB.Recordset
    Rs.Open("Select * from AA_Queries where Id = 10", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    Dim MyQry As String = Rs!Query.Value
    Rs.Close()

    MyQry = Replace(MyQry, "28/04/2023", ComboDataTrim.Text.Replace("'", "''"))
    MyQry = Replace(MyQry, "1023", ComboDataTrim.Text.Substring(6, 4).Replace("'", "''"))
    MyQry = Replace(MyQry, "'AB'", "'" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'")
    ' "XX12" must be replaced before "XX1" because "XX1" is its prefix. In the other order, a
    ' start month of 3 would turn "XX12" into "32".
    MyQry = Replace(MyQry, "XX12", ComboBoxMeseFine.Text.Replace("'", "''")) 'Qui ci va il mese!!!!!
    MyQry = Replace(MyQry, "XX1", ComboBoxMeseInizio.Text.Replace("'", "''")) 'Qui ci va il mese!!!!!
    MyQry = Replace(MyQry, vbCrLf, " ")
    MyQry = Replace(MyQry, vbTab, " ")

    QryElenco = MyQry

    RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Riepilogo finanziario", 1000, 1000, False, Nothing, 0, False)
    Frmelenco.ShowDialog()
    RSElenco.Close()

  End Sub

  ''' <summary>
  ''' Button17 and Button18 differ only in the Boolean passed to StampaPosizioneFinanziariaNetta.
  ''' </summary>
  Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
    If ComboBox1.Text = "" Then
      MsgBox("Scegliere la società su cui operare......")
    Else
      StampaPosizioneFinanziariaNetta(False)
    End If
  End Sub

  Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
    If ComboBox1.Text = "" Then
      MsgBox("Scegliere la società su cui operare......")
    Else
      StampaPosizioneFinanziariaNetta(True)
    End If
  End Sub

  Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
    If ControllaAzienda() = False Then Exit Sub

    Dim myQ As String
    Dim Anno As Integer

    ' Year() converts the text to a date, so text that is not a date raises an error here.
    Anno = Year(TextBox1.Text)

    ' Two UNION ALL branches split amounts into columns: Periodo2 has the previous full year and
    ' Periodo1 the current year up to TextBox1's date, with the other column 0. DebitCreditSign
    ' 4980736 keeps the amount positive and any other sign negates it. For 15/06/2024, Periodo2
    ' covers 2023 and Periodo1 covers 1 January to 15/06/2024.
    myQ = "SELECT
	Tbl.Account,
	Description,
	  JournalEntryId, Tbl.Notes,
	Cast(A as DECIMAL(10,2)) AS Periodo1,
	Cast(B as DECIMAL(10,2)) AS Periodo2 
FROM
	(
	SELECT
	  JournalEntryId, A.Notes,
		Account,
		0 AS A,
		CASE WHEN DebitCreditSign = 4980736 THEN Amount ELSE - Amount END AS B 
	FROM
		" & NDataBase & ".dbo.MA_JournalEntriesGLDetail AS A
		LEFT JOIN BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale AS B ON A.Account = B.Conto 
		AND B.Id_Az = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' 
	WHERE
		YEAR ( AccrualDate ) = " & Anno - 1 & " 
		AND AccRsn <> 'BIC' and (RigaDare <> '' or RigaAvere <> '') 

 UNION ALL
SELECT
	  JournalEntryId, A.Notes,
	Account,
	CASE WHEN DebitCreditSign = 4980736 THEN Amount ELSE - Amount END AS A,
	0 AS B 
FROM
	" & NDataBase & ".dbo.MA_JournalEntriesGLDetail AS A
	LEFT JOIN BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale AS B ON A.Account = B.Conto 
	AND B.Id_Az = '" & ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "' 
WHERE
	Year(AccrualDate) = " & Anno & " and AccrualDate <= " & DataXSql(TextBox1.Text) & " 
	AND AccRsn <> 'BIC'  and (RigaDare <> '' or RigaAvere <> '') 

	) AS Tbl
	LEFT JOIN " & NDataBase & ".dbo.MA_ChartOfAccounts AS B ON Tbl.Account = B.Account 
	Order By Account, JournalEntryId"

    myQ = myQ.Replace(vbCrLf, " ")
    myQ = myQ.Replace(vbTab, " ")

    QryElenco = myQ

    RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Dettaglio primanota PFN", 1000, 1000, False, Nothing, 0, False)
    Frmelenco.ShowDialog()
    RSElenco.Close()

  End Sub

  ''' <summary>
  ''' Builds one query over every AA_Aziende row with SequenzaReport &gt;= 0, each branch reading
  ''' that company's own database named in DataBaseName.
  ''' </summary>
  Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
    Dim Anno As Integer
    Anno = Year(TextBox1.Text)

    Dim Rs As New ADODB.Recordset
    Dim Pr As Boolean = True
    Dim MSQL As String
    MSQL = "Select Company, Account, Description, Cast(Amount as Decimal(10,2)) as Amount from ("
    Rs.Open("Select Codice, DataBaseName from AA_Aziende where SequenzaReport >= 0", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
    Do While Not Rs.EOF
      ' Pr is True only for the first company, so UNION ALL appears between branches and never
      ' before the first one.
      If Pr = False Then MSQL += " UNION ALL "
      MSQL += "Select '" & Rs!Codice.Value & "' as Company, A.Account, B.Description, Sum(Case when A.DebitCreditSign = 4980736 then Amount else -Amount End) as Amount from "
      MSQL += Rs!DataBaseName.Value & ".dbo.MA_JournalEntriesGLDetail As A Left Join " & Rs!DataBaseName.Value & ".dbo.MA_ChartOfAccounts As b On A.Account = B.Account "
      ' HAVING keeps only accounts starting with AB03, BD08 or AC2020, summed per account for the
      ' year up to the chosen date.
      MSQL += "where Year(AccrualDate) = " & Anno & " and AccrualDate <= " & DataXSql(TextBox1.Text) & " And AccRsn <> 'BIC' Group by A.Account, B.Description having (A.Account Like 'AB03%' or A.Account like 'BD08%' or A.Account like 'AC2020%')"
      Pr = False
      Rs.MoveNext()
    Loop
    Rs.Close()
    ' Sums within ±0.001 of zero are dropped, so accounts that net out do not appear.
    MSQL += ") as Tbl where Amount > 0.001 or Amount < -0.001"

    QryElenco = MSQL
    ' Frm_CreditiPFN is shown modally after QryElenco has been set.
    Frm_CreditiPFN.ShowDialog()
    Frm_CreditiPFN.Close()

  End Sub

  ''' <summary>
  ''' TextBox1 and TextBox2 hand their keyboard and focus events to the WindowsApplication1.Text
  ''' helpers.
  ''' </summary>
  Private Sub MixedControls_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
    WindowsApplication1.Text.KeyP(sender, e)
  End Sub

  Private Sub MixedControls_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave, TextBox2.Leave
    ' Val turns the control's Tag into a number, so a missing or non-numeric Tag passes 0.
    WindowsApplication1.Text.LostF(sender, Val(sender.Tag), Nothing, 3)
  End Sub

  Private Sub MixedControls_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp, TextBox2.KeyUp
    WindowsApplication1.Text.KeyU(sender, e, Nothing)
  End Sub

  Private Sub MixedControls_gotfocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus, TextBox2.GotFocus
    WindowsApplication1.Text.GotF(sender, Nothing)
  End Sub

  ''' <summary>
  ''' A click runs the same GotF handling as gaining focus.
  ''' </summary>
  Private Sub MixedControls_Click(sender As Object, e As EventArgs) Handles TextBox1.Click, TextBox2.Click
    WindowsApplication1.Text.GotF(sender, Nothing)
  End Sub

End Class
