Imports System.IO
Imports System.Runtime.CompilerServices
Imports PdfSharp.Drawing

''' <summary>
''' The reports hand System.Drawing brushes, pens, images, rectangles and points to PDFsharp, which
''' in the version used here has no conversions from them. These overloads of the XGraphics
''' methods the reports call take the System.Drawing values and draw with their PDFsharp
''' equivalents: same colour, pen width and dash style, the image's own picture, the same bounds.
''' </summary>
Module PdfSharpCompat

    ''' <summary>
    ''' PDFsharp reads font files through Windows GDI, which Mono does not have. Once this is called,
    ''' every family is drawn with the DejaVu font files (monospaced families with DejaVu
    ''' Sans Mono), in the requested bold and italic. The modules and the form that draw PDFs call it
    ''' from their shared constructors.
    ''' </summary>
    Sub RegistraFontResolver()
        If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FontResolverDejaVu
    End Sub

    Private Class FontResolverDejaVu
        Implements PdfSharp.Fonts.IFontResolver

        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Dim Mono As Boolean = familyName Like "Courier*" Or familyName Like "Lucida Console" Or familyName Like "*Mono*"
            Dim Nome As String = If(Mono, "DejaVuSansMono", "DejaVuSans")
            If isBold Or isItalic Then Nome &= "-" & If(isBold, "Bold", "") & If(isItalic, "Oblique", "")
            Return New PdfSharp.Fonts.FontResolverInfo(Nome)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return File.ReadAllBytes("/usr/share/fonts/truetype/dejavu/" & faceName & ".ttf")
        End Function
    End Class

    Function ToXColor(ByVal c As Color) As XColor
        Return XColor.FromArgb(c.ToArgb())
    End Function

    ''' <summary>Only solid brushes occur; any other brush draws black.</summary>
    Function ToXBrush(ByVal b As Brush) As XBrush
        If TypeOf b Is SolidBrush Then Return New XSolidBrush(ToXColor(DirectCast(b, SolidBrush).Color))
        Return XBrushes.Black
    End Function

    Function ToXPen(ByVal p As Pen) As XPen
        Dim x As New XPen(ToXColor(p.Color), p.Width)
        x.DashStyle = CType(p.DashStyle, XDashStyle)
        Return x
    End Function

    ''' <summary>PDFsharp reads the picture back from a PNG copy of it.</summary>
    Function ToXImage(ByVal img As Image) As XImage
        Dim ms As New MemoryStream
        img.Save(ms, Imaging.ImageFormat.Png)
        ms.Position = 0
        Return XImage.FromStream(ms)
    End Function

    <Extension()>
    Sub DrawString(ByVal gfx As XGraphics, ByVal s As String, ByVal font As XFont, ByVal brush As Brush, ByVal x As Double, ByVal y As Double)
        gfx.DrawString(s, font, ToXBrush(brush), x, y)
    End Sub

    <Extension()>
    Sub DrawString(ByVal gfx As XGraphics, ByVal s As String, ByVal font As XFont, ByVal brush As XBrush, ByVal point As PointF)
        gfx.DrawString(s, font, brush, New XPoint(point.X, point.Y))
    End Sub

    <Extension()>
    Sub DrawLine(ByVal gfx As XGraphics, ByVal pen As Pen, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        gfx.DrawLine(ToXPen(pen), x1, y1, x2, y2)
    End Sub

    <Extension()>
    Sub DrawRectangle(ByVal gfx As XGraphics, ByVal pen As XPen, ByVal brush As Brush, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        gfx.DrawRectangle(pen, ToXBrush(brush), x, y, width, height)
    End Sub

    <Extension()>
    Sub DrawRectangle(ByVal gfx As XGraphics, ByVal brush As Brush, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        gfx.DrawRectangle(ToXBrush(brush), x, y, width, height)
    End Sub

    <Extension()>
    Sub DrawRectangle(ByVal gfx As XGraphics, ByVal brush As Brush, ByVal rect As Rectangle)
        gfx.DrawRectangle(ToXBrush(brush), rect.X, rect.Y, rect.Width, rect.Height)
    End Sub

    <Extension()>
    Sub DrawRectangle(ByVal gfx As XGraphics, ByVal pen As XPen, ByVal rect As Rectangle)
        gfx.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
    End Sub

    <Extension()>
    Sub DrawImage(ByVal gfx As XGraphics, ByVal img As Image, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        gfx.DrawImage(ToXImage(img), x, y, width, height)
    End Sub

    <Extension()>
    Sub DrawImage(ByVal gfx As XGraphics, ByVal img As Image, ByVal x As Double, ByVal y As Double)
        gfx.DrawImage(ToXImage(img), x, y)
    End Sub

End Module

Partial Module Mod_Stampa

    Sub New()
        RegistraFontResolver()
    End Sub

    ''' <summary>ScriviStringa for callers that pass a System.Drawing brush (Stampe_Cantieri).</summary>
    Public Sub ScriviStringa(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal Pagina As PdfSharp.Pdf.PdfPage, ByVal Testo As String, ByVal Carattere As PdfSharp.Drawing.XFont, ByVal XdefaultBrush As Brush, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Allineamento As String, Optional ByVal StampaCornice As Boolean = False, Optional ByVal ombreggiato As Boolean = False, Optional ByVal Colore As Integer = 0, Optional ByVal SpessorePenna As Double = 1, Optional ByVal Tratteggio As Boolean = False)
        ScriviStringa(gfx, Pagina, Testo, Carattere, ToXBrush(XdefaultBrush), X, Y, L, Allineamento, StampaCornice, ombreggiato, Colore, SpessorePenna, Tratteggio)
    End Sub

End Module

Partial Module Stampe_Cantieri

    Sub New()
        RegistraFontResolver()
    End Sub

    ''' <summary>Stampa for callers that pass a System.Drawing brush.</summary>
    Private Sub Stampa(ByVal gfx As XGraphics, ByVal Colonna As Integer, ByVal Sposta As Integer, ByVal XFont As PdfSharp.Drawing.XFont,
               ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long,
               Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As System.Drawing.Color = Nothing,
                Optional ByVal ombreggiato As Boolean = False, Optional ByVal MarginLeft As Long = 50)
        Stampa(gfx, Colonna, Sposta, XFont, ToXBrush(XdefaultBrush), Allineamento, Testo, CurrentY, StampaCornice, colore, ombreggiato, MarginLeft)
    End Sub

End Module

Partial Public Class PrintForm

    Shared Sub New()
        RegistraFontResolver()
    End Sub

End Class
