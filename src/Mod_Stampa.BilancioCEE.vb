' Builds a multi-page A4 PDF that lists the amounts from the QryElenco recordset, grouped by
' Riclassifica, and then passes the document to CreaPDF. A single pass over the recordset drives
' everything. The "Precedente" variables hold the previous row's group and level, so a change
' prints the totals before the new heading. PosizioneY is the vertical position that every drawing
' call shares. Whenever Stampato is set, a page header is drawn, with the company name read from
' AA_Aziende by the first two characters of Frm_ReportsBCo.ComboBox1.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports MstGrid
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Imports System.Data.SqlClient

Imports System.IO.File

Imports ADODB


Partial Module Mod_Stampa
    Public Sub StampaBilancioCEE()

        'In Frm_ReportsBCo.ComboAnnoBudget.Text C'è l'anno da elaborare

        Dim rs As New ADODB.Recordset
        Dim rsA As New ADODB.Recordset
        Dim Stampato As Boolean
        Dim Colonna As Integer
        Dim RiclassificaCorrente As String
        Dim DescrizioneLivello As String
        Dim RiclassificaPrecedente As String = ""
        Dim Inizio As Boolean = True
        Dim Totale(40) As Double

        ' DoEvents lets the UI show the wait cursor before the long query and drawing begin.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()


        Dim xFontStandard As New PdfSharp.Drawing.XFont("Calibri", 10, XFontStyle.Regular)
        Dim xFontStandardBold As New PdfSharp.Drawing.XFont("Calibri", 10, XFontStyle.Bold)
        Dim xFontTiltBold As New PdfSharp.Drawing.XFont("Calibri", 15, XFontStyle.Bold)
        Dim xFontTilt As New PdfSharp.Drawing.XFont("Calibri", 12)
        Dim PosizioneY As Double
        Dim pdfDocument As New PdfSharp.Pdf.PdfDocument
        pdfDocument.Info.Title = "Forecast YTD"
        Dim PdfPage = pdfDocument.AddPage
        PdfPage.Orientation = PageOrientation.Portrait
        PdfPage.Size = PageSize.A4
        Dim gfx As XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(PdfPage)


        Dim penna = New XPen(XColor.FromArgb(Color.Black.ToArgb()))
        Dim pennaBordi = New XPen(XColor.FromArgb(Color.Blue.ToArgb()))
        Dim BrushBlueLight = New System.Drawing.SolidBrush(Color.FromArgb(240, 240, 245))
        ' Colonna stays 0 throughout, so only the first element of Totale and TotaleProgressivo is
        ' used. TotaleProgressivo is never reset, so each section line shows the sum of every
        ' group printed so far.
        Dim TotaleProgressivo(40) As Double


        Dim pennaTratLine = New XPen(XColor.FromArgb(Color.Black.ToArgb()), 0.2)

        Dim CodRif As Integer = 10

        Dim Fatt As Integer = 1

        Colonna = 0
        Dim RigaH As Double = 0

        'OPENTO SEZIONI
        rs.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)


        PosizioneY = 10

        Stampato = True
        RiclassificaCorrente = ""
        Inizio = True
        Dim DescrizioneLivelloPrecedente As String

        Dim Col(3) As Integer

        ' Code starts at x=50 and the description fills 100–450. The amount starts at 450 in an
        ' 80-point box.
        Col(0) = 50
        Col(1) = 100
        Col(2) = 450

        Dim UltRec As Long

        UltRec = 1148


        ' An empty recordset ends the loop at once, leaving one page with only the footer.
        ' Otherwise, after the last MoveNext Inizio is False, so one more pass prints the final
        ' totals and leaves through Exit Do.
        Do Until Inizio And rs.EOF
            ' Starts a new page when this pass, which can advance up to about 95 points with a
            ' group total and a section line, would come within 50 points of the bottom.
            ' Stampato then redraws the header.
            If PosizioneY + 95 + 50 > PdfPage.Height Then
                PosizioneY = 30
                PdfPage = pdfDocument.AddPage
                PdfPage.Orientation = PageOrientation.Portrait
                PdfPage.Size = PageSize.A4
                gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(PdfPage)
                Stampato = True
            End If

            If Stampato Then
                ' Header trace: the company name is at y=30 and the rule at y=40. The title is at
                ' y=70 and the rule at y=80. The first group heading then starts at y=120.
                PosizioneY = 50
                Dim LarghezzaPagina As Integer = CInt(PdfPage.Width)
                Dim xFontIntestazione As New PdfSharp.Drawing.XFont("Calibri", 12, XFontStyle.Bold)
                'stampa ragione sociale azienda
                rsA.Open("Select * From AA_Aziende where Codice = '" & Frm_ReportsBCo.ComboBox1.Text.Substring(0, 2).Replace("'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ' rsA is opened and closed for each header, so the company row is read again on
                ' every page.
                ScriviStringa(gfx, PdfPage, rsA.Fields("RagSociale").Value, xFontIntestazione, XBrushes.Black, 30, PosizioneY - 20, gfx.PageSize.Width - 60, "C", True, True, 0, 0.2, False)
                rsA.Close()
                PosizioneY = PosizioneY - 10
                gfx.DrawLine(pennaBordi, 30, PosizioneY, gfx.PageSize.Width - 30, PosizioneY)
                PosizioneY = PosizioneY + 50
                'stampa Titolo Stampa
                ScriviStringa(gfx, PdfPage, "FORECAST ECONOMICO CEE", xFontIntestazione, XBrushes.DarkBlue, (LarghezzaPagina / 2) - 150, PosizioneY - 20, 300, "C", True, True, 1, 1, False)
                ' The year box sits 20 points to the right of the 300-point title box, which is
                ' centred on the page.
                ScriviStringa(gfx, PdfPage, Frm_ReportsBCo.ComboAnnoBudget.Text, xFontIntestazione, XBrushes.DarkBlue, ((LarghezzaPagina / 2) - 150) + 300 + 20, PosizioneY - 20, 40, "C", True, True, 1, 1, False)

                PosizioneY = PosizioneY - 10
                gfx.DrawLine(pennaBordi, 30, PosizioneY, gfx.PageSize.Width - 30, PosizioneY)
                Stampato = False

                PosizioneY = PosizioneY + 40
            End If

            Colonna = 0

            ' At end of data RiclassificaCorrente becomes "", so it differs from the previous group and forces
            ' its total to print.
            If rs.EOF Then
                RiclassificaCorrente = ""
                DescrizioneLivello = ""
            Else
                RiclassificaCorrente = rs("Riclassifica").Value
                DescrizioneLivello = rs("DescriLiv").Value
            End If

            '***LIVELLI TOTALI 
            If RiclassificaCorrente <> RiclassificaPrecedente Then
                If Not Inizio Then
                    ' Spacing example: if the last row is at y=200, the group total goes at 214.
                    ' With the same section, Y returns to 214, the next heading goes at 229 and
                    ' its first row at 244.
                    PosizioneY = PosizioneY + 14

                    ScriviStringa(gfx, PdfPage, "Totale", xFontStandardBold, XBrushes.Black, Col(1), PosizioneY, Col(2) - Col(1), "D", False, False, 0, 1, False)
                    ScriviStringa(gfx, PdfPage, Format(Totale(Colonna), "#,##0;(#,##0)"), xFontStandardBold, XBrushes.Black, Col(2), PosizioneY, 80, "D", False, False, 0, 1, False)

                    ' The group total is folded into the running total before Totale is cleared
                    ' for the next group.
                    TotaleProgressivo(Colonna) += Totale(Colonna)

                    Totale(Colonna) = 0
                    PosizioneY = PosizioneY + 20

                    ' A section line prints only when the level description changes. At end of
                    ' data DescrizioneLivello is "", so the last section prints unless its own description is
                    ' empty.
                    If DescrizioneLivelloPrecedente <> DescrizioneLivello Then
                        PosizioneY = PosizioneY + 15

                        ' The section name and running total sit between two thin rules drawn 12
                        ' points above each baseline.
                        gfx.DrawLine(pennaTratLine, 30, PosizioneY - 12, gfx.PageSize.Width - 30, PosizioneY - 12)
                        ScriviStringa(gfx, PdfPage, DescrizioneLivelloPrecedente, xFontTilt, XBrushes.Black, Col(1), PosizioneY, Col(2) - Col(1), "D", False, False, 0, 1, False)
                        ScriviStringa(gfx, PdfPage, Format(TotaleProgressivo(Colonna), "#,##0;(#,##0)"), xFontTilt, XBrushes.Black, Col(2), PosizioneY, 80, "D", False, False, 0, 1, False)

                        PosizioneY = PosizioneY + 15
                        gfx.DrawLine(pennaTratLine, 30, PosizioneY - 12, gfx.PageSize.Width - 30, PosizioneY - 12)
                    Else
                        ' Cancels the 20-point gap added after the total, because no section line
                        ' follows.
                        PosizioneY = PosizioneY - 20
                    End If

                    If rs.EOF Then
                        Exit Do
                    End If

                End If

                ' Only the first heading skips the extra gap, so it sits directly under the page
                ' header.
                If Inizio = False Then
                    PosizioneY = PosizioneY + 15
                End If

                ScriviStringa(gfx, PdfPage, RiclassificaCorrente, xFontTilt, XBrushes.Black, 60, PosizioneY, 200, "S", False, False, 0, 1, False)

            End If

            PosizioneY = PosizioneY + 15

            ScriviStringa(gfx, PdfPage, rs("Cod").Value, xFontStandard, XBrushes.Black, Col(0), PosizioneY, Col(1) - Col(0), "S", False, False, 0, 1, False)
            ScriviStringa(gfx, PdfPage, rs("Descri_1").Value, xFontStandard, XBrushes.Black, Col(1), PosizioneY, Col(2) - Col(1), "S", False, False, 0, 1, False)
            ' Negative amounts print in parentheses without decimals, so -1234.4 prints as (1,234)
            ' with the culture's separators.
            ScriviStringa(gfx, PdfPage, Format(rs("Importo").Value, "#,##0;(#,##0)"), xFontStandard, XBrushes.Black, Col(2), PosizioneY, 80, "D", False, False, 0, 1, False)
            Totale(Colonna) += rs("Importo").Value


            ' These are read after the row is printed, so the next pass compares its group and
            ' level against this record.
            RiclassificaPrecedente = rs("Riclassifica").Value
            DescrizioneLivelloPrecedente = rs("DescriLiv").Value

            Inizio = False

            rs.MoveNext()

        Loop

        ' The footer is drawn once after the loop, so only the last page carries it.
        ScriviStringa(gfx, PdfPage, "Ufficio controllo gestione", xFontStandard, XBrushes.Black, 30, gfx.PageSize.Height - 20, 150, "S", False, False, 0, 1, False)

        ScriviStringa(gfx, PdfPage, Format(Now, "dd/MM/yyyy HH:mm:ss"), xFontStandard, XBrushes.Black, gfx.PageSize.Width - 140, gfx.PageSize.Height - 20, 120, "D", False, False, 0, 1, False)


        rs.Close()

        '*** STAMPA SUL FILE
        CreaPDF(pdfDocument)

        ' Restores the cursor only after CreaPDF returns.
        Cursor.Current = Cursors.Default
    End Sub


End Module
