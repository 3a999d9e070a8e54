Public Class Frm_ElaborazioneInCorso

    ' Frm_ControlloScadenze_US shows this window with ShowDialog on a thread of its own
    ' (ShowLoading) and closes it from the UI thread through the default instance, which on that
    ' thread is another object. The window on screen and its thread are kept so that Close
    ' reaches it.
    Private Shared Aperta As Frm_ElaborazioneInCorso
    Private Filo As Threading.Thread

    Private Sub Frm_ElaborazioneInCorso_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Filo = Threading.Thread.CurrentThread
        Aperta = Me
    End Sub

    Public Shadows Sub Close()
        Dim Finestra As Frm_ElaborazioneInCorso = Aperta
        Aperta = Nothing
        If Finestra IsNot Nothing AndAlso Finestra IsNot Me Then
            ' It is closed on its own thread. When the caller has aborted that thread first, the
            ' window outlives it and is disposed from here.
            If Finestra.Filo.IsAlive Then Finestra.BeginInvoke(New MethodInvoker(AddressOf Finestra.Chiudi))
            Finestra.Filo.Join(2000)
            If Not Finestra.IsDisposed Then Finestra.Dispose()
            ' Under Mono the modal loop disables every open window and, aborted with its thread,
            ' never enables them again: they are given back to the user here.
            For Each Altra As Form In Application.OpenForms
                Altra.Enabled = True
            Next
        End If
        MyBase.Close()
    End Sub

    Private Sub Chiudi()
        MyBase.Close()
    End Sub

End Class
