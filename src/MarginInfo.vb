Imports System.Runtime.InteropServices

''' <summary>
''' The printer's hard margins and page height, in hundredths of an inch, read from the device
''' context the print page event lends (Graphics.GetHdc). Where the device gives nothing (Mono has
''' no GDI device context), the margins are 0 and the page height is the printable height of the
''' default page settings.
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
        Left = 0
        Top = 0
        PageH = New Printing.PageSettings().PrintableArea.Height
    End Sub

End Class
