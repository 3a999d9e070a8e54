Imports System.IO
Imports System.Drawing.Printing
Imports ADODB
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Net.Mail
Imports ChilkatLibrary
Imports System.Math
Imports System.Web
Imports ADODB.DataTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.CursorTypeEnum
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports QRCoder
Imports System.Drawing.Imaging
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Dim LarghezzaFoglio As Integer
    Dim UltimaPagina As Integer
    Dim PaginaCorrente As Integer
    Dim CodForn As String
    Dim NOrdine As Long
    Dim PrimaRigaOrdine As Boolean
    Dim TotaleSAL As Double
    Dim Approvato As Double

    Dim NPagina As Integer
    Dim UltimaPaginaDI As Integer
    Dim CurrentY As Double
    Dim CurrentX As Double
    Dim CurrentX_D As Double
    ''' <summary>
    ''' The same disposal rule as the fonts and brushes below applies here.
    ''' </summary>
    Dim _Font As System.Drawing.Font
    Dim TextMeasurement As System.Drawing.SizeF
    Dim LRiga As Integer
    Dim CurrentX_L As Integer
    Dim NOrdineInterno As String
    Dim pageWidth As Single
    Dim leftMargin As Single
    Dim TotaliGenerali As Boolean

    Dim SupplierTesta As String
    Dim CompanyNameTesta As String

    Dim BillOfLadingId As Long

    Dim OldNDocSAL As String
    Dim OldCostCenter As String
    Dim OldCostCenterDescr As String
    Dim OldOfferta As String
    Dim OldOrdine As String
    Dim OldFornitore As String
    Dim OldConto As String

    Dim BudgetResiduo As Double
    Dim FuoriBudget As String
    Dim GiaAutorizzato As Integer

    Dim FineEseguito As Boolean

    Dim NumeroSAL As String
    Dim DataSAL As String
    Dim UltimoR As Integer

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ' Identificatore costante per il messaggio di rotella di scorrimento
    Private Const WM_MOUSEWHEEL As Integer = &H20A
    ' Identificatore costante per il messaggio da eseguire quando lo scorrimento viene eseguito utilizzando la barra di scorrimento
    Private Const WM_VSCROLL As Integer = &H115
    ' Costante definita per scorrere una riga verso l'alto
    Private Const SB_LINEUP As Integer = 0
    ' Costante definita per scorrere una riga verso il basso 
    Private Const SB_LINEDOWN As Integer = 1
    ' Costante definita per scorrere una pagina verso l'alto
    Private Const SB_PAGEUP As Integer = 2
    ' Costante definita per scorrere una pagina verso il basso
    Private Const SB_PAGEDOWN As Integer = 3

    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PicBarCode As System.Windows.Forms.PictureBox
    Friend WithEvents PicQRCode As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents CmdInviaMail As System.Windows.Forms.Button
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox

    ' Costante definita per terminare lo scorrimento
    Private Const SB_ENDSCROLL As Integer = 8

#Region "Metodi per per scorrere il controllo PrintPreview utilizzando la ruota del mouse"
    ' Firma della funzione SendMessage definita nella libreria user32.dll
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr

    '' Override WndProc metodo per intercettare i messaggi in ingresso 
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '' Se il tasto m.Msg == WM_MOUSEWHEEL della rotella del mouse 
        If m.Msg = WM_MOUSEWHEEL Then
            '' Ottieni il parametro asse z. Se ha un valore positivo, l'utente sta scorrendo verso l'alto. 
            '' Se è negativo, l'utente sta scorrendo verso il basso.
            Dim z As Integer = CInt((m.WParam.ToInt64() << 32) >> 48)

            '' Controlla se l'utente rotella in avanti o in basso e quindi chiama SendMessage Win API 
            '' per scorrere una pagina in avanti o in basso sul Control PrintPreview 
            If z < 0 Then
                ' The high word of wParam is the signed wheel delta. The arithmetic shift on
                ' Long keeps its sign, so a negative value means the wheel turned toward the
                ' user. Each notch then moves the preview a whole page down, not one line.
                SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, CType(SB_PAGEDOWN, IntPtr), IntPtr.Zero)
            Else
                ' A zero or positive delta pages up. Either way the message still reaches the base
                ' WndProc afterwards.
                SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, CType(SB_PAGEUP, IntPtr), IntPtr.Zero)
            End If

            '' Termina lo scorrimento inviando SB_ENDSCROLL (8) al Control PrintPreview
            SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, CType(SB_ENDSCROLL, IntPtr), IntPtr.Zero)
        End If
        '' Invia il messaggio al metodo WndProc della classe base
        MyBase.WndProc(m)
    End Sub
#End Region

#Region "Codice per avere lo Zoom nel Printpreview"
    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region

    Private components As System.ComponentModel.IContainer

    Private _Data As StreamReader
    ''' <summary>
    ''' Fonts, brushes and pens hold GDI handles and must be disposed by whoever creates them.
    ''' Replacing one without disposing it first leaks the handle.
    ''' </summary>
    Private _headerFont As System.Drawing.Font
    Private _bodyFont As System.Drawing.Font
End Class
