Imports System.Runtime.InteropServices

''' <summary>
''' The printer's hard margins and page height, in hundredths of an inch, read from the device
''' context the print page event lends (Graphics.GetHdc). Where the device gives nothing (Mono has
''' no GDI device context), the margins are 0 and the page height is the paper height of the page
''' being printed.
''' </summary>
Public Class MarginInfo

    Public Left As Single
    Public Top As Single
    Public PageH As Single

    Private Const LOGPIXELSX As Integer = 88
    Private Const LOGPIXELSY As Integer = 90
    Private Const PHYSICALHEIGHT As Integer = 111
    Private Const PHYSICALOFFSETX As Integer = 112
    Private Const PHYSICALOFFSETY As Integer = 113

    <DllImport("gdi32.dll")>
    Private Shared Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    Public Sub New(ByVal hDC As Integer)
        Try
            Dim h As New IntPtr(hDC)
            Dim dpiX As Integer = GetDeviceCaps(h, LOGPIXELSX)
            Dim dpiY As Integer = GetDeviceCaps(h, LOGPIXELSY)
            If dpiX > 0 And dpiY > 0 Then
                Left = GetDeviceCaps(h, PHYSICALOFFSETX) * 100.0F / dpiX
                Top = GetDeviceCaps(h, PHYSICALOFFSETY) * 100.0F / dpiY
                PageH = GetDeviceCaps(h, PHYSICALHEIGHT) * 100.0F / dpiY
                Exit Sub
            End If
        Catch ex As Exception When TypeOf ex Is DllNotFoundException Or TypeOf ex Is EntryPointNotFoundException
        End Try
        ' Mono gives no printable area (0) and its hdc, cut to an Integer, cannot be read back: the
        ' page is the one of the report being drawn (the document of the open PrintForm, the only
        ' form that reads MarginInfo), else the default printer's, turned as it is turned.
        Left = 0
        Top = 0
        Dim Pagina As Printing.PageSettings = Nothing
        For Each f In Application.OpenForms.OfType(Of PrintForm)()
            If f.PrintPreviewControl1?.Document IsNot Nothing Then Pagina = f.PrintPreviewControl1.Document.DefaultPageSettings
        Next
        If Pagina Is Nothing Then Pagina = New Printing.PrinterSettings().DefaultPageSettings
        PageH = If(Pagina.Landscape, Pagina.PaperSize.Width, Pagina.PaperSize.Height)
    End Sub

End Class
