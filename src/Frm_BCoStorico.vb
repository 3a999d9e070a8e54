' Designer half of a partial form class that disposes its component container, declares form-level
' state fields and builds its controls in the constructor.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_BCoStorico
        Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Dim nDataBase As String
    Dim Movimenti As String
    Dim NuovaVoce As Boolean
    Dim CorreggiManFin As Boolean
    Private ReadOnly tTip As New ToolTip()
    ''' <summary>
    ''' Typed as Object, so calls made on it are late-bound.
    ''' </summary>
    Private ReadOnly rsx As Object = New Resizer
    Dim UltimoIdMovCreato As Long
    Dim UltimoConto As String
    Dim UltimoMese As Integer
    ''' <summary>
    ''' The only field given a starting value; the others start at their defaults.
    ''' </summary>
    Dim Inizio As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
