Public Class Frm_CancellaImportazione

    ' FrmMDI opens it with ModoArchiviazione = 1: the elaborations are the cash-flow archives that
    ' Archivia (DBase) writes as Archivio\<date_time> <name>.xml beside the program.
    Private Cartella As String = Application.StartupPath & "\Archivio"

    Private Sub Frm_CancellaImportazione_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Filled each time the window appears: FrmMDI shows the same dialog again.
        If Not Visible Then Exit Sub
        ComboBox1.Items.Clear()
        If ModoArchiviazione <> 1 Or Not IO.Directory.Exists(Cartella) Then Exit Sub
        For Each File As String In IO.Directory.GetFiles(Cartella, "*.xml")
            ComboBox1.Items.Add(IO.Path.GetFileNameWithoutExtension(File))
        Next
    End Sub

    Private Sub CmdElimina_Click(sender As Object, e As EventArgs) Handles CmdElimina.Click
        If ComboBox1.Text = "" Then Exit Sub
        If MsgBox("Elimino l'elaborazione " & ComboBox1.Text & "?", vbYesNo + vbQuestion + vbDefaultButton2, "Elimina un'elaborazione") = MsgBoxResult.Yes Then
            Kill(Cartella & "\" & ComboBox1.Text & ".xml")
            ComboBox1.Items.Remove(ComboBox1.Text)
        End If
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

End Class
