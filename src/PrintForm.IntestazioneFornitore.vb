' Draws the fixed heading of a supplier sheet page onto the PrintPageEventArgs graphics: a logo,
' the sheet title, the combo box text at the top right, the supplier and company names in frames,
' and a two-row column header. Positions pass between steps through class fields (CurrentX,
' CurrentY, CurrentX_D, Y1, Y2, LRiga, TextMeasurement). After the call, the twelve widths stay in
' LCol and the header's bottom line Y stays in YTesta. _Font is disposed and recreated for each
' style change, and the last font created stays in _Font.
Option Explicit On

Imports ADODB
Imports System.Drawing.Printing

Imports System.Data.SqlClient
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Data.OleDb
Imports Chilkat
Imports System.Math


Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"

    '++ Variables to store a font and its measurments

#End Region

#Region "Designer"

#End Region

#Region "Stampa"


    Private Sub IntestazioneSchedaFornitore(e As PrintPageEventArgs, Supplier As String, CompanyName As String)
        ' GraphicsUnit.World makes font sizes use the same units as the page coordinates. Measured
        ' widths can therefore be combined directly with positions such as 1130.
        _Font = New Font("Arial", 10, GraphicsUnit.World)

        ' The database name picks which PictureBox supplies the logo. Either image is scaled into
        ' the same 150 by 80 area at (50, 30).
        If ModVariabili.NDataBase = "Briririo_Net" Then
            e.Graphics.DrawImage(PictureBox4.Image, 50, 30, 150, 80)
        Else
            e.Graphics.DrawImage(PictureBox8.Image, 50, 30, 150, 80)
        End If

        TextMeasurement = e.Graphics.MeasureString("Cantieri Commerciali", _Font)

        ' Each font is disposed before its field is overwritten, so the replaced GDI font is
        ' released.
        _Font.Dispose()
        _Font = New Font("Arial", 10 + 4, GraphicsUnit.World)

        CurrentX = 55
        TextMeasurement = e.Graphics.MeasureString("SCHEDA FORNITORE", _Font)
        e.Graphics.DrawString("SCHEDA FORNITORE", _Font, _defaultBrush, CurrentX, 120)

        'Scrive anno Corrente in alto a destra
        _Font.Dispose()
        _Font = New Font("Arial", 10 + 2, FontStyle.Bold, GraphicsUnit.World)

        TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
        ' This right-aligns the text so it ends at x 1130. For example, a width of 60 gives x =
        ' 1070.
        CurrentX_D = (1130 - TextMeasurement.Width)
        e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 50)


        _Font.Dispose()
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 400

        e.Graphics.DrawString(Supplier + "         " + CompanyName, _Font, _defaultBrush, CurrentX, 80)

        Y2 = CurrentY + TextMeasurement.Height + 1
        ' The first frame starts at 395, five units left of the names drawn from x 400. The second
        ' frame starts at 485.
        DisegnaBordo(e, _defaultPen, 395, 78, 75, 25, 0)
        DisegnaBordo(e, _defaultPen, 485, 78, 488, 25, 0)

        CurrentY = 150
        ' Y1 is kept two units above the header's starting CurrentY. The closing line at the end
        ' is placed relative to Y1.
        Y1 = 148

        'Disegna riquadri - Intestazione
        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' The widths add up to 1080, so the columns run from x 50 to 1130. That is the right edge
        ' used for the year text and for the closing line.
        LCol(1) = 180
        LCol(2) = 80
        LCol(3) = 90
        LCol(4) = 90
        LCol(5) = 80
        LCol(6) = 80
        LCol(7) = 80
        LCol(8) = 80
        LCol(9) = 80
        LCol(10) = 80
        LCol(11) = 80
        LCol(12) = 80

        CurrentX = 50
        TextMeasurement = e.Graphics.MeasureString("CONTRATTO", _Font)
        ' The group title is centred over columns 1 and 2 (260 wide). Its centre is 50 + 130 =
        ' 180, so a width of 70 gives x = 145.
        e.Graphics.DrawString("CONTRATTO", _Font, _defaultBrush, CurrentX + ((LCol(1) + LCol(2)) / 2) - TextMeasurement.Width / 2, CurrentY)
        'Riga di divisione
        Y2 = CurrentY + TextMeasurement.Height

        ' The underline stops 5 units short of the group's right edge: 50 + 180 + 80 - 5 = 305.
        ' Each following underline starts at LRiga + 5, which leaves a 10-unit gap between groups.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        e.Graphics.DrawLine(Pens.Black, 50, Y2, LRiga, Y2)

        ' Group title positions gain 2 units per group, but LRiga does not. Here CurrentX becomes
        ' 312, while the SAL underline runs from 310 to 480.
        CurrentX += LCol(1) + LCol(2) + 2
        TextMeasurement = e.Graphics.MeasureString("SAL", _Font)
        e.Graphics.DrawString("SAL", _Font, _defaultBrush, CurrentX + ((LCol(3) + LCol(4)) / 2) - TextMeasurement.Width / 2, CurrentY)
        'Riga di divisione
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(3) + LCol(4) - 5, Y2)

        LRiga += (LCol(3) + LCol(4))

        CurrentX += LCol(3) + LCol(4) + 2
        TextMeasurement = e.Graphics.MeasureString("FATTURATO", _Font)
        ' FATTURATO spans columns 5 to 10 (480 wide), starting at CurrentX 494. Its centre is
        ' therefore 734.
        e.Graphics.DrawString("FATTURATO", _Font, _defaultBrush, CurrentX + ((LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10)) / 2) - TextMeasurement.Width / 2, CurrentY)
        'Riga di divisione
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) - 5, Y2)

        LRiga += (LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10))

        CurrentX += LCol(5) + LCol(6) + LCol(7) + LCol(8) + LCol(9) + LCol(10) + 2
        ' PAGATO and DA PAGARE are drawn left-aligned at CurrentX (976 and 1058) rather than
        ' centred.
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX, CurrentY)
        'Riga di divisione
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(11) - 5, Y2)

        LRiga += LCol(11)

        CurrentX += LCol(11) + 2
        e.Graphics.DrawString("DA PAGARE", _Font, _defaultBrush, CurrentX, CurrentY)
        'Riga di divisione
        e.Graphics.DrawLine(Pens.Black, LRiga + 5, Y2, LRiga + LCol(12) - 5, Y2)

        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        ' The second header row starts one line height plus 10 below the group titles.
        CurrentY += TextMeasurement.Height + 10

        ' CurrentX restarts at 50 and now advances by the bare widths, with no 2-unit step. Each
        ' label is right-aligned 5 units inside its column. For example, the column 2 label ends
        ' at 305, the same point where the CONTRATTO underline ends.
        CurrentX = 50
        e.Graphics.DrawString("Numero e data", _Font, _defaultBrush, CurrentX, CurrentY)
        CurrentX += LCol(1)
        TextMeasurement = e.Graphics.MeasureString("Importo", _Font)
        CurrentX_D = (CurrentX + LCol(2)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Importo", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(2)
        TextMeasurement = e.Graphics.MeasureString("Importo", _Font)
        CurrentX_D = (CurrentX + LCol(3)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Importo", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(3)
        TextMeasurement = e.Graphics.MeasureString("TAG", _Font)
        CurrentX_D = (CurrentX + LCol(4)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("TAG", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(4)
        TextMeasurement = e.Graphics.MeasureString("Fatt.da SAL", _Font)
        CurrentX_D = (CurrentX + LCol(5)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Fatt.da SAL", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(5)
        TextMeasurement = e.Graphics.MeasureString("Acconto", _Font)
        CurrentX_D = (CurrentX + LCol(6)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Acconto", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(6)
        TextMeasurement = e.Graphics.MeasureString("ChiusuraAccto", _Font)
        CurrentX_D = (CurrentX + LCol(7)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("ChiusuraAccto", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(7)
        TextMeasurement = e.Graphics.MeasureString("Tag", _Font)
        CurrentX_D = (CurrentX + LCol(8)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Tag", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(8)
        TextMeasurement = e.Graphics.MeasureString("SvincoloTag", _Font)
        CurrentX_D = (CurrentX + LCol(9)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("SvincoloTag", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(9)
        TextMeasurement = e.Graphics.MeasureString("Fatt.Netto", _Font)
        CurrentX_D = (CurrentX + LCol(10)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Fatt.Netto", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(10)
        TextMeasurement = e.Graphics.MeasureString("Importo", _Font)
        CurrentX_D = (CurrentX + LCol(11)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("Importo", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(11)
        TextMeasurement = e.Graphics.MeasureString("(su ordinato)", _Font)
        CurrentX_D = (CurrentX + LCol(12)) - TextMeasurement.Width - 5
        e.Graphics.DrawString("(su ordinato)", _Font, _defaultBrush, CurrentX_D, CurrentY)

        CurrentX += LCol(12)

        ' The closing line spans x 45 to 1130 at Y1 + 37 = 185. That same Y is stored in YTesta.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 37, 1130, Y1 + 37)
        YTesta = Y1 + 37

    End Sub

#End Region

End Class
