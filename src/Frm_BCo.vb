' Declares a Windows Forms form with a tooltip and form-level fields that keep their values for
' the form instance's lifetime, starting at defaults: Nothing for strings, False for flags, zero
' for numbers.
Imports System.Data.OleDb
Imports ADODB
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_BCo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Dim nDataBase As String
    Dim Movimenti As String
    Dim NuovaVoce As Boolean
    Dim CorreggiManFin As Boolean

    Dim UltimoIdMovCreato As Long

    Dim UltimoConto As String
    Dim UltimoMese As Integer

    Dim BC As Boolean

    ''' <summary>
    ''' Both counters start at zero.
    ''' </summary>
    Dim NSelezione As Integer
    Dim MaxSelezione As Integer

End Class
