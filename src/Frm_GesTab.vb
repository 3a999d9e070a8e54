''' <summary>
''' Fills ComboBox1 on load with the program database's base tables and passes the chosen table to
''' riempio_TabellaEdit. The query's filter binds DataBaseXXX to both positional placeholders. Each
''' of those parameters is given a size of at least 1, so an empty name never gives a zero size. The
''' names come back sorted. CmdApri does nothing when the combo text is empty. Otherwise it passes
''' riempio_TabellaEdit a Select * on that table, the table name and the SoloTabelleBCO flag.
''' CmdFine closes the window.
''' </summary>
Public Class Frm_GesTab

    Private Sub Frm_GesTab_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cmd As New ADODB.Command
        Dim Rs As ADODB.Recordset

        ' The tables of the program's own database. SQL Server names it in TABLE_CATALOG, MariaDB
        ' in TABLE_SCHEMA. Opened from Frm_BCo (SoloTabelleBCO) only the BCO_ tables are offered.
        cmd.ActiveConnection = Db
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = "Select TABLE_NAME from INFORMATION_SCHEMA.TABLES where TABLE_TYPE = 'BASE TABLE' and (TABLE_CATALOG = ? or TABLE_SCHEMA = ?)"
        If SoloTabelleBCO Then cmd.CommandText = cmd.CommandText & " and Left(TABLE_NAME, 4) = 'BCO_'"
        cmd.CommandText = cmd.CommandText & " Order by TABLE_NAME"
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, DataBaseXXX.Length), DataBaseXXX))
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, DataBaseXXX.Length), DataBaseXXX))
        Rs = cmd.Execute()
        Do While Not Rs.EOF
            ComboBox1.Items.Add(Rs.Fields("TABLE_NAME").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
    End Sub

    Private Sub CmdApri_Click(sender As Object, e As EventArgs) Handles CmdApri.Click
        If ComboBox1.Text = "" Then Exit Sub
        riempio_TabellaEdit("Select * from " & ComboBox1.Text, ComboBox1.Text, SoloTabelleBCO)
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
