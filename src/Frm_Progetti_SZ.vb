Public Class Frm_Progetti_SZ

    Private Sub CmdStampaScheda_Click(sender As Object, e As EventArgs) Handles CmdStampaScheda.Click
        ' The sheet is drawn from this window's fields and grids only.
        StampaSchedaProgetto_SZ()
    End Sub

End Class
