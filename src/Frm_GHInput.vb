' Provides a Windows Forms budget-entry screen for one company, year and account, laid out as a
' grid of eight months with three periods each. Picking a company fills the account list from
' GH_Conti. Picking an account or a year reloads the grid from GH_Budget. Saving deletes that
' company, year and account's rows and reinserts all 24 grid rows in one transaction on the
' connection Db. Every query goes through Comando with positional parameters and reads through the
' one shared Recordset.
Imports BaiqiSoft.GridControl
Imports ADODB

Public Class Frm_GHInput
    ''' <summary>
    ''' Shared by every query, so each reader must close it before another opens it.
    ''' </summary>
    Dim RS As Recordset = New Recordset

   Private Sub Frm_GHInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      With Grd1
         Dim i As Integer
         Dim riga As Integer
         Dim c As String
         ' Row 0 and column 0 are headers; rows 1 to 24 are March to October, three rows per
         ' month, with the period number in column 1.
         .ColCount = 5
         .RowCount = 25
         .Column(1).Width = 30
         .Cell(0, 2).Text = "Budget"
         .Cell(0, 3).Text = "Autorizzato"
         .Cell(0, 4).Text = "Extra Budget"
         ' Only the first row of each three-row group gets a month label, for example row 4 gets
         ' "APR ".
         For riga = 1 To 24
            c = ""
            Select Case riga
               Case 1
                  c = "MAR "
               Case 4
                  c = "APR "
               Case 7
                  c = "MAG "
               Case 10
                  c = "GIU "
               Case 13
                  c = "LUG "
               Case 16
                  c = "AGO "
               Case 19
                  c = "SET "
               Case 22
                  c = "OTT "
            End Select
            .Cell(riga, 0).Text = c
            ' Row 3 gives 0 and shows "3", row 4 gives 1 and shows "1", so the periods cycle 1, 2,
            ' 3 within each month.
            Select Case riga Mod 3
               Case 1
                  .Cell(riga, 1).Text = "1"
               Case 2
                  .Cell(riga, 1).Text = "2"
               Case 0
                  .Cell(riga, 1).Text = "3"
            End Select
            For i = 2 To 4
               .Cell(riga, i).Text = 0
            Next
         Next
         For i = 1 To 4
            .Column(i).EditMask = EditMask.DecimalNumber
            .Column(i).Alignment = TextAlignment.CenterRight
         Next
         .Column(0).Alignment = TextAlignment.CenterLeft
         ' Rows are shaded when riga \ 3 is odd. For example riga 3 to 5 give 1 and shade rows 4
         ' to 6 (April), so every other month is highlighted.
         For riga = 1 To 24
            Select Case riga \ 3
               Case 1, 3, 5, 7, 9
                  .Cell(riga + 1, 2).BackColor = Color.LightYellow
                  .Cell(riga + 1, 3).BackColor = Color.LightYellow
                  .Cell(riga + 1, 4).BackColor = Color.LightYellow
            End Select
         Next
      End With
      ComboBox1.Items.Add("AB - Hotel Aurora")
      ComboBox1.Items.Add("SL - Hotel Marina")
      ComboBox1.Text = "AB - Hotel Aurora"
      For x As Integer = 2018 To 2040
         ComboBox3.Items.Add(x.ToString)
      Next
      ComboBox3.Text = Year(Now)
   End Sub

   Private Sub Grd1_AfterEdit(sender As Object, e As CellEventArgs) Handles Grd1.AfterEdit
      ' The value passes through a Long, so fractions are rounded away: "1234.6" becomes 1235 and
      ' shows as "1,235".
      Dim appo As Long
      If Grd1.Cell(e.Row, e.Col).Text = "" Then Grd1.Cell(e.Row, e.Col).Text = "0"
      appo = CDbl(Grd1.Cell(e.Row, e.Col).Text)
      Grd1.Cell(e.Row, e.Col).Text = Format(appo, "#,##0")

   End Sub

   Private Sub Grd1_Click(sender As Object, e As EventArgs) Handles Grd1.Click

   End Sub

   Private Sub Grd1_GotFocus(sender As Object, e As EventArgs) Handles Grd1.GotFocus
      Grd1.FocusRect = FocusRectMode.Solid
   End Sub

   Private Sub Grd1_Leave(sender As Object, e As EventArgs) Handles Grd1.Leave
      Grd1.FocusRect = FocusRectMode.None
   End Sub

   Private Sub Grd1_CellLeave(sender As Object, e As CellEventArgs) Handles Grd1.CellLeave

   End Sub

   Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged, ComboBox3.SelectedIndexChanged
      VisualizzaDati()
   End Sub

   Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
      Me.Close()
   End Sub

   ''' <summary>
   ''' Each value becomes an input parameter in argument order, which must match the "?"
   ''' placeholders. Strings are sized to at least 1 so an empty string still gets a valid size.
   ''' Integers map to adInteger and anything else to adDouble, so the Double from Val goes in as
   ''' adDouble.
   ''' </summary>
   Private Function Comando(ByVal sql As String, ByVal ParamArray valori() As Object) As Command
      Dim cmd As New Command
      cmd.ActiveConnection = Db
      cmd.CommandText = sql
      For Each v As Object In valori
         If TypeOf v Is String Then
            cmd.Parameters.Append(cmd.CreateParameter(, DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(v)), v))
         ElseIf TypeOf v Is Integer Then
            cmd.Parameters.Append(cmd.CreateParameter(, DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , v))
         Else
            cmd.Parameters.Append(cmd.CreateParameter(, DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , v))
         End If
      Next
      Return cmd
   End Function

   ''' <summary>
   ''' Resets the grid to zeros, then fills rows 1 onward in Mese, Periodo order, one record per
   ''' row. Rows without a record stay 0.
   ''' </summary>
   Private Sub VisualizzaDati()
      For i As Integer = 1 To 24
         For c As Integer = 2 To 4
            Grd1.Cell(i, c).Text = 0
         Next
      Next
      Dim x As Integer = 0
      ' The account code is the text before " - ", matching the "PdC - Descrizione" items built
      ' when the company changes.
      Dim appo = Split(ComboBox2.Text, " - ")
      ' The company code is the first two characters of the company text, for example "AB".
      RS.Open(Comando("Select * from GH_Budget where Azienda = ? and Anno = ? and PdC = ? order by Mese, Periodo", ComboBox1.Text.Substring(0, 2), Val(ComboBox3.Text), appo(0)))
      Do While Not RS.EOF
         x = x + 1
         Grd1.Cell(x, 2).Text = Format(RS.Fields("Budget").Value, "#,##0")
         Grd1.Cell(x, 3).Text = Format(RS.Fields("Approvato").Value, "#,##0")
         Grd1.Cell(x, 4).Text = Format(RS.Fields("ExtraBudget").Value, "#,##0")
         RS.MoveNext()
      Loop
      RS.Close()
      Grd1.Focus()
      Grd1.Cell(1, 2).SetFocus()
   End Sub

   Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
      Dim appo As Object
      Dim tipo As Integer
      Try
         ' The delete and all inserts share one transaction, so a failure partway leaves the
         ' stored rows unchanged.
         Db.BeginTrans()
         appo = Split(ComboBox2.Text, " - ")
         Comando("Delete from GH_Budget where Azienda = ? and Anno = ? and PdC = ?", ComboBox1.Text.Substring(0, 2), Val(ComboBox3.Text), appo(0)).Execute()
         With Grd1
            Dim i As Integer
            Dim Strsql As String
            For i = 1 To 24
               ' Only the first and third rows of each month are listed. A middle row keeps tipo
               ' from the row above, so rows 1 to 3 all get 3 and rows 4 to 6 get 4.
               Select Case i
                  Case 1, 3
                     tipo = 3
                  Case 4, 6
                     tipo = 4
                  Case 7, 9
                     tipo = 5
                  Case 10, 12
                     tipo = 6
                  Case 13, 15
                     tipo = 7
                  Case 16, 18
                     tipo = 8
                  Case 19, 21
                     tipo = 9
                  Case 22, 24
                     tipo = 10
               End Select
               ' The values are company, year, account, month, period, budget, authorised and
               ' extra budget; the last three columns are stored as 0.
               Strsql = "Insert Into GH_Budget Values(?, ?, ?, ?, ?, ?, ?, ?, 0, 0, 0)"
               Comando(Strsql, ComboBox1.Text.Substring(0, 2), Val(ComboBox3.Text), appo(0), tipo, CInt(.Cell(i, 1).Text), CDbl(.Cell(i, 2).Text), CDbl(.Cell(i, 3).Text), CDbl(.Cell(i, 4).Text)).Execute()
            Next
         End With
         Db.CommitTrans()
      Catch ex As Exception
         Cursor.Current = Cursors.Default
         Db.RollbackTrans()
         MsgBox(ErrorToString)
         Return
      End Try
      ComboBox2.Focus()
      ' Editing stays locked until CmdNuovo enables the group again.
      GroupBox1.Enabled = False
   End Sub

   Private Sub CmdNuovo_Click(sender As Object, e As EventArgs) Handles CmdNuovo.Click
      GroupBox1.Enabled = True
   End Sub

   Private Sub CmdRinuncia_Click(sender As Object, e As EventArgs) Handles CmdRinuncia.Click
      ComboBox2.Focus()
      GroupBox1.Enabled = False
   End Sub

   Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
      ComboBox2.Items.Clear()
      ' Opens a static read-only cursor that is only read forward to fill the list.
      RS.Open(Comando("Select * from GH_Conti where Azienda = ? order By PdC", ComboBox1.Text.Substring(0, 2)), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
      Do While Not RS.EOF
         ComboBox2.Items.Add(RS.Fields("Pdc").Value & " - " & RS.Fields("Descrizione").Value)
         RS.MoveNext()
      Loop
      RS.Close()
   End Sub
End Class
