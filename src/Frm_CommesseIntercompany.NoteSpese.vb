' Lists a group job's expense notes and sets the customer-summary print mode for this form.
' Button5 reads the job's companies from CC_CommesseGruppo and copies one template query per
' company, swapping in that company's database, code and the chosen job. It joins the copies with
' UNION ALL and opens the result into RSElenco for Frmelenco to show. Button4 sets the Committente
' flag only while CmdStampa_Click runs, and the TextBox handlers pass key and focus events to the
' shared Text module routines.
Imports ADODB
Partial Public Class Frm_CommesseIntercompany
    Inherits System.Windows.Forms.Form

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Both checks run before the wait form opens, so a missing job or an invalid date stops
        ' the method without touching the database.
        If ComboBox1.Text = "" Then
            MsgBox("Scegliere la commessa.....")
            Exit Sub
        End If

        Dim CommessaCapogruppo As String
        CommessaCapogruppo = ComboBox1.Text
        If Not IsDate(TextBox2.Text) Then
            MsgBox("Inserire una data valida.....")
            Exit Sub
        End If
        ' The one-second sleep between DoEvents calls lets the wait form paint before the query
        ' blocks the UI thread.
        Frm_Attesa.Show()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()

        Dim MyRs As Recordset
        MyRs = New Recordset

        Dim SQL As String, Gruppo As String, GruppoTotale As String
        Gruppo = ""
        GruppoTotale = ""
        ' This is a template, not a runnable query. 'XXX', 'ABIDO006' and Briririo_Net are
        ' placeholders replaced for each company row. The detail date, converted with style 103,
        ' is compared with the cutoff date typed in TextBox2. Apostrophes in that text are
        ' doubled.
        SQL = "SELECT 'XXX' as Azienda, " &
                    "Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier, " &
                    "CompanyName, " &
                    "Briririo_Net.dbo.MA_PurchaseDoc.DocumentDate, " &
                    "Briririo_Net.dbo.MA_PurchaseDoc.DocNo, " &
                    "ISNULL( SUM ( TaxableAmount ), 0 ) AS Importo " & vbCrLf &
              "FROM Briririo_Net.dbo.MA_PurchaseDocDetail" & vbCrLf &
              "LEFT JOIN Briririo_Net.dbo.MA_PurchaseDoc ON Briririo_Net.dbo.MA_PurchaseDocDetail.PurchaseDocId = MA_PurchaseDoc.PurchaseDocId " & vbCrLf &
              "LEFT JOIN Briririo_Net.dbo.MA_CustSuppSupplierOptions ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSuppSupplierOptions.Supplier" & vbCrLf &
              "LEFT JOIN Briririo_Net.dbo.MA_CustSupp ON Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier = Briririo_Net.dbo.MA_CustSupp.CustSupp and Briririo_Net.dbo.MA_CustSupp.CustSuppType = 3211265" & vbCrLf &
              "WHERE Briririo_Net.dbo.MA_PurchaseDocDetail.Job IN ( 'ABIDO006' ) AND Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentType = 9830400 and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter < '700' and Briririo_Net.dbo.MA_PurchaseDocDetail.CostCenter <> '' And Briririo_Net.dbo.MA_PurchaseDocDetail.Packing = 'XX' " &
                    " and Briririo_Net.dbo.MA_CustSuppSupplierOptions.SupplierSpecification <> 'PROJ' " & vbCrLf &
              "and Convert(DateTime, Briririo_Net.dbo.MA_PurchaseDocDetail.DocumentDate, 103) <= '" & Replace(TextBox2.Text, "'", "''") & "' " & vbCrLf &
              "Group by Briririo_Net.dbo.MA_PurchaseDocDetail.Supplier, CompanyName, Briririo_Net.dbo.MA_PurchaseDoc.DocumentDate, Briririo_Net.dbo.MA_PurchaseDoc.DocNo"
        ' Each row of this job's group adds one SELECT to the union, reading that row's
        ' NomeDatabase and Azienda.
        MyRs.Open("Select * from CC_CommesseGruppo where Commessa = '" & Replace(CommessaCapogruppo, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Dim PrimoGiro As Boolean
        PrimoGiro = True
        While Not MyRs.EOF
            ' Tabs and line breaks are flattened to spaces before the substitutions, so the copies
            ' join into one single-line statement.
            Gruppo = SQL
            Gruppo = Replace(Gruppo, vbTab, " ")
            Gruppo = Replace(Gruppo, vbCrLf, " ")
            Gruppo = Replace(Gruppo, "ABIDO006", Replace(CommessaCapogruppo, "'", "''"))
            Gruppo = Replace(Gruppo, "Briririo_Net", CStr(MyRs.Fields("NomeDatabase").Value))
            Gruppo = Replace(Gruppo, "XXX", CStr(MyRs.Fields("Azienda").Value))
            ' The first copy starts the statement. Each later one is appended after UNION ALL,
            ' which keeps duplicate rows across companies. For example, three group rows give A
            ' UNION ALL B UNION ALL C.
            If PrimoGiro Then
                GruppoTotale = Gruppo
            Else
                GruppoTotale = GruppoTotale & " UNION ALL " & Gruppo
            End If
            PrimoGiro = False
            MyRs.MoveNext()
        End While
        MyRs.Close()
        RSElenco.Open(GruppoTotale, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' riempio_elenco fills Frmelenco's ListView from RSElenco, which is still open here.
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Elenco note spese", 1000, 1000, False, Nothing, 0, False)
        Frm_Attesa.Close()

        Frmelenco.ShowDialog()
        ' RSElenco is closed only after the modal list is dismissed, because the list reads it
        ' while it is shown.
        RSElenco.Close()

    End Sub

    ''' <summary>
    ''' Quadro committente: CmdStampa's blocks with each company's rows under the company's code
    ''' (one row per Azienda instead of per Attività), printed by Stampe_Cantieri.
    ''' </summary>
    Private Committente As Boolean

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Finally resets the flag even if printing throws, so later plain prints are not printed
        ' in customer mode.
        Committente = True
        Try
            CmdStampa_Click(sender, e)
        Finally
            Committente = False
        End Try
    End Sub

    ' The fields described by their Tag (Load), through the Text module as in the other forms.
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress
        KeyP(sender, e)
    End Sub

    Private Sub TextBox_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp, TextBox2.KeyUp, TextBox3.KeyUp
        KeyU(sender, e, Nothing)
    End Sub

    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus, TextBox2.GotFocus, TextBox3.GotFocus, TextBox1.Click, TextBox2.Click, TextBox3.Click
        GotF(sender, Nothing)
    End Sub

    Private Sub TextBox_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave, TextBox2.Leave, TextBox3.Leave
        ' Val reads the leading number of Tag. The third comma-separated item of Tag is also read,
        ' so every Tag handled here needs at least three items.
        LostF(sender, Val(sender.Tag), Nothing, Val(Split(sender.Tag, ",")(2)))
    End Sub

End Class
