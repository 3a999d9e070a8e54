Imports ADODB
Partial Public Class Frm_BCo
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form

    Private ReadOnly tTip As New ToolTip()
    Private ReadOnly rsx As Object = New Resizer
    Dim Inizio As Boolean = True
    Dim LCollLV1(10) As Double
    ''' <summary>
    ''' VB upper bounds are inclusive, so this holds 5 by 1001 entries.
    ''' </summary>
    Dim Selezioni(4, 1000) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is still disposed even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
