Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' "Invia a Docuware" (shown for TipoStampa 3, 4000, 5000, 5001, 5501): prints the report as
    ''' Button10 does, on the installed printer whose name holds StampanteDW, the DocuWare printer
    ''' that PopulateInstalledPrintersCombo leaves out of Combo2.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        NPagina = 0
        QuerySet()
        For Each Stampante As String In PrinterSettings.InstalledPrinters
            If InStr(Stampante, StampanteDW) > 0 Then _PDoc.PrinterSettings.PrinterName = Stampante
        Next
        _PDoc.PrintController = New Printing.StandardPrintController
        _PDoc.Print()
    End Sub

End Class
