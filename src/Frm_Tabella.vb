''' <summary>
''' A window that shows the rows of one query in a grid, filled each time it appears (a dialog that
''' is only hidden is shown again). Each window of this kind gives its caption and its query.
''' </summary>
Public MustInherit Class Frm_Tabella

    Protected MustOverride Function Query() As String

    Private Sub Frm_Tabella_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Visible Then DataGridView1.DataSource = CreaDataTable(Query())
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
