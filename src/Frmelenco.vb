''' <summary>
''' Elenco di scelta modale. Doppio clic o Invio sceglie la riga: i suoi valori vanno in
''' VoceElenco (VoceElenco(k) = colonna k della query) e la finestra si chiude. Esc o la chiusura
''' senza scelta lasciano VoceElenco(0) = "".
''' </summary>
Public Class Frmelenco

    Private Scelto As Boolean

    Private Sub Scegli()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim Voce As ListViewItem = ListView1.SelectedItems(0)
        Array.Clear(VoceElenco, 0, VoceElenco.Length)
        For k As Integer = 0 To Math.Min(Voce.SubItems.Count - 1, VoceElenco.Length) - 1
            VoceElenco(k) = Voce.SubItems(k + 1).Text
        Next
        Scelto = True
        Close()
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Scegli()
    End Sub

    Private Sub Frmelenco_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            Scegli()
        ElseIf e.KeyCode = Keys.Escape Then
            e.Handled = True
            Close()
        End If
    End Sub

    Private Sub Frmelenco_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not Scelto Then
            Array.Clear(VoceElenco, 0, VoceElenco.Length)
            VoceElenco(0) = ""
        End If
        Scelto = False
    End Sub

End Class
