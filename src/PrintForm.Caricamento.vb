' Sets up the print-preview window when the form loads. It fills the zoom list, creates one
' PrintDocument and binds both a page-setup dialog and a code-built PrintPreviewControl to it. It
' then configures that document from the numeric report type in TipoStampa. Each branch sets a
' paper size, a document name and the orientation, and most finish by calling QuerySet, so those
' settings are already in place when it runs. Several branches also read a letterhead image from
' AA_Aziende_Lettere, save it as a JPEG in the Windows temp folder and show it in PictureBox6,
' while others decide whether Button12 is visible or set flags such as PrimaRigaOrdine before
' QuerySet.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms
Imports ADODB

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of steps matters. _PDoc must exist before the page-setup dialog and the preview
    ''' control are bound to it, and the preview control must be bound before any branch writes
    ''' through PrintPreviewControl1.Document.
    ''' </summary>
    Private Sub PrintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' RS is replaced with a new, unopened ADO recordset every time the form loads.
        RS = New Recordset

        ' The zoom choices are percentage strings, listed from largest to smallest. The combo's
        ' text, not its selected index, is what later becomes the preview zoom factor.
        Combo1.Items.Add("200%")
        Combo1.Items.Add("175%")
        Combo1.Items.Add("150%")
        Combo1.Items.Add("125%")
        Combo1.Items.Add("100%")
        Combo1.Items.Add("75%")
        Combo1.Items.Add("50%")
        Combo1.Items.Add("25%")
        ' This is the starting zoom. Parsed further down, "125%" opens the preview at a factor of
        ' 1.25.
        Combo1.Text = "125%"
        ' UltimaPaginaDI starts at zero on each load.
        UltimaPaginaDI = 0
        ' This is the single PrintDocument used throughout the load. The page-setup dialog, the
        ' preview control and every Case branch below all work on this same object.
        _PDoc = New Printing.PrintDocument
        ' A new PrintDocument reports this literal printer name when Windows has no default
        ' printer. The message only warns; loading carries on and the preview is still built.
        If _PDoc.PrinterSettings.PrinterName = "<no default printer>" Then
            MsgBox("Per continuare é necessario che sia installata almeno una stampante!!!!!", MsgBoxStyle.Critical, "A T T E N Z I O N E !!!")
        End If
        ' Lets the message loop handle pending events, such as closing the warning box, before the
        ' preview controls are created.
        Application.DoEvents()
        Dim PrintPreviewDialog1 As New System.Windows.Forms.PrintPreviewDialog
        Dim PageSetupDialog1 As New System.Windows.Forms.PageSetupDialog
        ' Binding the dialog to _PDoc makes its PageSettings the document's default page settings.
        ' Every Landscape value assigned through PageSetupDialog1 in the branches therefore ends
        ' up on _PDoc's pages.
        PageSetupDialog1.Document = _PDoc
        PopulateInstalledPrintersCombo()
        ' The preview control is created in code. Its Location is set first, but the Left and Top
        ' assignments that follow replace it, so the control ends up at x 0, y 55, leaving a
        ' 55-pixel strip above it.
        PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl
        Me.PrintPreviewControl1.Location = New System.Drawing.Point(88, 80)
        Me.PrintPreviewControl1.Name = "PrintPreviewControl1"
        Me.PrintPreviewControl1.Left = 0
        Me.PrintPreviewControl1.Top = 55
        ' The size is set again after the control is added, subtracting 50 instead of 55, and that
        ' later value is the one that stays. A form 800 pixels tall gives a control 740 pixels
        ' tall.
        Me.PrintPreviewControl1.Width = Me.Width - 10
        Me.PrintPreviewControl1.Height = Me.Height - 10 - 55
        PrintPreviewControl1.Document = _PDoc
        PrintPreviewControl1.Zoom = 1
        PrintPreviewControl1.UseAntiAlias = True
        Me.Controls.Add(PrintPreviewControl1)
        ' Val reads the leading digits and stops at the percent sign. So "125%" gives 125 and a
        ' zoom of 1.25, and "50%" gives 0.5.
        PrintPreviewControl1.Zoom = Val(Combo1.Text) / 100
        PrintPreviewControl1.Width = Me.Width - 10
        PrintPreviewControl1.Height = Me.Height - 10 - 50
        Me.Text = "Anteprima di stampa"
        ' PaperSize values are in hundredths of an inch: 830 by 1169 is 8.30 by 11.69 inches (A4)
        ' and 1169 by 1654 is A3. A TipoStampa value with no matching Case leaves the document at
        ' its defaults and QuerySet is never called. Cases 0 and 1 also skip QuerySet.
        Select Case TipoStampa
            Case 0
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stato Avanzamento Lavori"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                ' PrintPreviewControl1.Document is _PDoc itself, so this assignment replaces the
                ' DocumentName set just above. In every branch, the name that remains is the one
                ' written through the preview control.
                PrintPreviewControl1.Document.DocumentName = "Stampa stato avanzamento lavori"
            Case 1
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "FORECASH"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Stampa Cashflow (FORECASH)"
            Case 2
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Scritture zoppe MAGO"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Stampa scritture zoppe MAGO"
                QuerySet()
            Case 3
                ' Only some branches make Button12 visible. Branches that don't touch it leave its
                ' current visibility unchanged.
                Button12.Visible = True
                ' This is label stock: 100 by 300 hundredths is 1 by 3 inches. The "A4" string is
                ' only the paper's name and has no effect on the dimensions.
                Dim FormCarta = New Printing.PaperSize("A4", 100, 300)
                _PDoc.DocumentName = "Etichette DDT"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                ' Zero minimum margins let the setup dialog accept left and right margins down to
                ' the paper edge for this narrow layout.
                PageSetupDialog1.MinMargins.Left = 0
                PageSetupDialog1.MinMargins.Right = 0
                PrintPreviewControl1.Document.DocumentName = "Stampa etichette per DDT"
                QuerySet()
            Case 1001
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Stampa scheda fornitore"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Stampa scheda fornitore"
                QuerySet()
            Case 1002
                ' A3 is given in portrait dimensions, 11.69 by 16.54 inches, and the Landscape
                ' setting then turns it sideways. Case 1009 and 7013 use the same sheet.
                Dim FormCarta = New Printing.PaperSize("A3", 1169, 1654)
                _PDoc.DocumentName = "Operativo - Riepilogo finanziario"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario"
                QuerySet()
            Case 1003
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Check pagato fornitore"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Check pagato fornitore"
                QuerySet()
            ' These four report codes get identical paper, name and orientation here. Nothing in
            ' this method tells them apart.
            Case 1004, 3004, 11004, 13004
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario"
                QuerySet()
            Case 1005
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Autorizzato/Ordinato"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Autorizzato/Ordinato"
                QuerySet()
            Case 1006, 4006, 5006
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Quadro Economico Temporale"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Riepilogo avanzamento lavori"
                QuerySet()
            Case 1007
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Riepilogo avanzamento lavori"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                ' Portrait, unlike the neighbouring operational reports that are set to landscape.
                PageSetupDialog1.PageSettings.Landscape = False
                PrintPreviewControl1.Document.DocumentName = "Lista SAL"
                QuerySet()
            Case 1008
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Ordinato/Eseguito"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Ordinato/Eseguito"
                QuerySet()
            Case 1009
                Dim FormCarta = New Printing.PaperSize("A3", 1169, 1654)
                _PDoc.DocumentName = "Operativo - Eseguito/Fatturato"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Eseguito/Fatturato"
                QuerySet()
            Case 1010
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Budget/Autorizzato"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Budget/Autorizzato"
                QuerySet()
            Case 1014, 2014
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario attivo"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo "
                QuerySet()
            Case 1015
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario attivo (riepilogo)"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo (riepilogo)"
                QuerySet()
            Case 1914
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario passivo"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario passivo"
                QuerySet()
            Case 2002
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Riepilogo economico"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico"
                QuerySet()
            Case 2024
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario attivo (versione 2)"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo "
                QuerySet()
            Case 3002, 3003
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Riepilogo finanziario (A4)"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4)"
                QuerySet()
            Case 3302
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Previsione SAL attivi"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Previsione SAL attivi"
                QuerySet()
            Case 3500
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Report Grand Hotel"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                ' Portrait for 3500. Codes 3501 and 3502 below use the same name and paper but in
                ' landscape.
                PageSetupDialog1.PageSettings.Landscape = False
                PrintPreviewControl1.Document.DocumentName = "Report Grand Hotel"
                QuerySet()
            Case 3501, 3502
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Report Grand Hotel"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Report Grand Hotel"
                QuerySet()
            Case 3902
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Riepilogo finanziario (A4) - Riepilogo"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4)"
                QuerySet()
            Case 4000
                Button12.Visible = True
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa certificato SAL"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                'aggiunta per uso carte intestate 
                '*****************************************************************
                Dim StreamLettera As New ADODB.Stream
                ' Write takes the raw bytes of the Lettera field, so the stream must be binary,
                ' and the type is set while the stream is still closed, before Open.
                StreamLettera.Type = StreamTypeEnum.adTypeBinary
                StreamLettera.Open()
                ' Picks which letterhead row to read: "OL" by default, replaced by "IE" or "MY"
                ' when NDataBase equals one of two specific database names. The value goes into
                ' the shared CartaAzienda, so it stays set after this branch.
                CartaAzienda = "OL"
                If NDataBase = "DorbeVan_Net" Then
                    CartaAzienda = "IE"
                End If
                If NDataBase = "Melnorix_Net" Then
                    CartaAzienda = "MY"
                End If
                ' The code here is always one of three fixed literals, so it is concatenated
                ' without doubling quotes. This branch writes the field with no EOF check and
                ' saves without a size test, so a row for the chosen code must exist. Reading a
                ' field on an empty recordset raises an ADO error.
                RSElenco.Open("Select * from AA_Aziende_Lettere where Codice = '" & CartaAzienda & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                StreamLettera.Write(RSElenco.Fields("Lettera").Value)
                ' i defaults to 0, so the first name tried is Lettera_000.jpg.
                Dim i As Integer
                Try
                    ' Removes letterhead files left by earlier loads. The pattern matches the
                    ' Lettera_ names because Windows file names ignore case. Any error, such as a
                    ' file still in use, is swallowed so loading continues.
                    Kill("c:\windows\temp\lettera*.jpg")
                Catch ex As Exception
                End Try
1:
                Try
                    ' Image.FromFile keeps a file locked while its image is in use, so an earlier
                    ' letterhead can survive the Kill and block an overwrite. On failure the index
                    ' goes up and the save is retried with Lettera_000.jpg, then Lettera_001.jpg,
                    ' and so on while the name that failed is an existing file.
                    StreamLettera.SaveToFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Catch ex As Exception
                    If Not File.Exists("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg") Then Throw
                    i = i + 1
                    GoTo 1
                End Try
                ' The recordset and stream are closed before the picture is loaded. The image is
                ' read from the saved file, not from the stream.
                RSElenco.Close()
                StreamLettera.Close()
                ' i still holds the index whose save succeeded, so this loads the file just
                ' written. For example, after one failed attempt on Lettera_000.jpg, it loads
                ' Lettera_001.jpg.
                PictureBox6.Image = Image.FromFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg")
                PrintPreviewControl1.Document.DocumentName = "Stampa certificato SAL"
                QuerySet()
            Case 4001
                Dim FormCarta As New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa certificato SAL"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Stampa certificato SAL (lista)"
                QuerySet()
            Case 5000
                Button12.Visible = True
                Dim FormCarta As New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa richiesta autorizzazione"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                ' PrimaRigaOrdine is set to True before QuerySet in the request, order and list
                ' reports (5000, 5001, 5501, 7002 to 7004, 7013). No other branch here assigns it.
                PrimaRigaOrdine = True
                ' Button12 stays visible only when element 5 of VoceElenco is exactly one space.
                ' Any other value hides it.
                If VoceElenco(5) <> " " Then
                    Button12.Visible = False
                End If
                PrintPreviewControl1.Document.DocumentName = "Stampa richiesta autorizzazione"
                QuerySet()
            Case 5001
                Button12.Visible = True
                Dim FormCarta As New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa richiesta acquisto"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                PrimaRigaOrdine = True
                If VoceElenco(5) <> " " Then
                    Button12.Visible = False
                End If
                PrintPreviewControl1.Document.DocumentName = "Stampa richiesta acquisto"
                QuerySet()
            Case 5014
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Economico/Finanziario attivo - Elenco SAL"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo - Elenco SAL "
                QuerySet()
            Case 5501
                Button12.Visible = True
                Dim FormCarta As New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa ordine acquisto"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                PrimaRigaOrdine = True
                ' This test uses And, not AndAlso, so Substring runs even when the first test is
                ' false, and ComboBox1 on Frm_AutorizzaOrdini needs at least two characters or
                ' Substring throws. At this step the button is kept when element 5 is a single
                ' space or the code starts with "AB".
                If VoceElenco(5) <> " " And Not Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2) = "AB" Then
                    Button12.Visible = False
                End If
                ' This local CartaAzienda shadows the shared one inside this Case. The company
                ' code read here does not change the value that other branches or later loads see.
                Dim CartaAzienda As String = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2)
                Dim RSAziende As Recordset = New Recordset
                Dim Docuware As Boolean = False
                ' Single quotes are doubled so the code forms a valid SQL string literal. The next
                ' line reads a field straight away, so a row for this code must exist in
                ' AA_Aziende. The flag only counts as set when it equals 1.
                RSAziende.Open("Select * from AA_Aziende where Codice = '" & Replace(CartaAzienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If RSAziende.Fields("Docuware").Value = 1 Then
                    Docuware = True
                End If
                RSAziende.Close()
                ' This is a second gate applied after the first one. Even a button kept above is
                ' hidden when the company flag is not 1 or CheckGiaStampati is checked, so both
                ' conditions must pass for Button12 to show.
                If Not Docuware Or Frm_AutorizzaOrdini.CheckGiaStampati.Checked Then
                    Button12.Visible = False
                End If
                PrintPreviewControl1.Document.DocumentName = "Stampa ordine acquisto"
                QuerySet()
            ' This branch reads the shared CartaAzienda without assigning it, so the value already
            ' held when the form loads decides which letterhead is fetched. Note that Case 5501's
            ' local variable never changes it.
            Case 6000, 7001
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                'aggiunta per uso carte intestate 
                '*****************************************************************
                Dim StreamLettera As New ADODB.Stream
                StreamLettera.Type = StreamTypeEnum.adTypeBinary
                StreamLettera.Open()
                RSElenco.Open("Select * from AA_Aziende_Lettere where Codice = '" & Replace(CartaAzienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ' When no row matches, nothing is written and the stream stays empty. Its Size is
                ' then 0, so the save and the image load below are both skipped and PictureBox6
                ' keeps whatever image it already had.
                If Not RSElenco.EOF Then
                    StreamLettera.Write(RSElenco.Fields("Lettera").Value)
                End If
                '*****************************************************************
                Dim i As Integer
                Try
                    Kill("c:\windows\temp\lettera*.jpg")
                Catch ex As Exception
                End Try
2:
                Try
                    ' Uses the same file-name retry as the certificate branch. The Size test here
                    ' also covers the empty-stream case, which then exits the Try without error.
                    If StreamLettera.Size > 0 Then StreamLettera.SaveToFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Catch ex As Exception
                    If Not File.Exists("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg") Then Throw
                    i = i + 1
                    GoTo 2
                End Try
                RSElenco.Close()
                ' The image is loaded before the stream is closed, but it comes from the file on
                ' disk. Closing the stream afterwards does not affect the picture.
                If StreamLettera.Size > 0 Then PictureBox6.Image = Image.FromFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg")
                StreamLettera.Close()
                '*****************************************************************
                _PDoc.DocumentName = "Stampa carta intestata"
                ' FormCarta is created at the top of this branch but only applied here, after the
                ' letterhead work, with portrait orientation.
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                PrintPreviewControl1.Document.DocumentName = "Stampa carta intestata"
                QuerySet()
            Case 7002, 7003, 7004
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Stampa elenco scadenze"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrimaRigaOrdine = True
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco scadenze"
                QuerySet()
            Case 7013
                ' A3, the larger sheet, for this list.
                Dim FormCarta = New Printing.PaperSize("A3", 1169, 1654)
                _PDoc.DocumentName = "Stampa elenco polizze"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrimaRigaOrdine = True
                ' UltimoR is reset to zero only in this branch.
                UltimoR = 0
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco polizze"
                QuerySet()
            Case 8000
                '*****************************************************************
                Dim StreamLettera As New ADODB.Stream
                StreamLettera.Type = StreamTypeEnum.adTypeBinary
                StreamLettera.Open()
                ' The letterhead code is the first two characters of Frm_Pagamenti.ComboBox1,
                ' which must hold at least two characters. It is stored in the shared
                ' CartaAzienda, so branches 6000 and 7001 on a later load would read this value.
                CartaAzienda = Frm_Pagamenti.ComboBox1.Text.Substring(0, 2)
                RSElenco.Open("Select * from AA_Aziende_Lettere where Codice = '" & Replace(CartaAzienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                ' With no matching row the stream stays empty and its Size of 0 skips both the
                ' save and the image load further on.
                If Not RSElenco.EOF Then StreamLettera.Write(RSElenco.Fields("Lettera").Value)
                Dim i As Integer
                Try
                    Kill("c:\windows\temp\lettera*.jpg")
                Catch ex As Exception
                End Try
3:
                Try
                    If StreamLettera.Size > 0 Then StreamLettera.SaveToFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Catch ex As Exception
                    If Not File.Exists("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg") Then Throw
                    i = i + 1
                    GoTo 3
                End Try
                RSElenco.Close()
                ' Shows the letterhead saved above under whichever index succeeded. The document
                ' settings are applied only after the letterhead step finishes.
                If StreamLettera.Size > 0 Then PictureBox6.Image = Image.FromFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg")
                StreamLettera.Close()
                '*****************************************************************
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Tesoreria - Mandati pagamwento"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                PrintPreviewControl1.Document.DocumentName = "Tesoreria - Mandati pagamwento"
                QuerySet()
            Case 8005
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Direzione Cantieri - Autorizzato/Ordinato"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Autorizzato/Ordinato"
                QuerySet()
            Case 8008
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Direzione Cantieri - Ordinato/Eseguito"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Ordinato/Eseguito"
                QuerySet()
            Case 8100
                '*****************************************************************
                Dim StreamLettera As ADODB.Stream = New ADODB.Stream
                StreamLettera.Type = StreamTypeEnum.adTypeBinary
                StreamLettera.Open()
                ' Same letterhead steps as the payment branch, but the code comes from the first
                ' two characters of Frm_RichiestaFatture.ComboBox1, which must hold at least two
                ' characters. It also overwrites the shared CartaAzienda.
                CartaAzienda = Frm_RichiestaFatture.ComboBox1.Text.Substring(0, 2)
                RSElenco.Open("Select * from AA_Aziende_Lettere where Codice = '" & Replace(CartaAzienda, "'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                If Not RSElenco.EOF Then StreamLettera.Write(RSElenco.Fields("Lettera").Value)
                Dim i As Integer
                Try
                    Kill("c:\windows\temp\lettera*.jpg")
                Catch ex As Exception
                End Try
4:
                Try
                    If StreamLettera.Size > 0 Then StreamLettera.SaveToFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Catch ex As Exception
                    If Not File.Exists("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg") Then Throw
                    i = i + 1
                    GoTo 4
                End Try
                RSElenco.Close()
                ' Loads the image only when bytes were saved, so a missing letterhead row leaves
                ' PictureBox6 unchanged rather than failing.
                If StreamLettera.Size > 0 Then PictureBox6.Image = Image.FromFile("C:\windows\temp\Lettera_" & Format(i, "000") & ".jpg")
                StreamLettera.Close()
                '*****************************************************************
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Tesoreria - Richiesta emissione fattura"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = False
                PrintPreviewControl1.Document.DocumentName = "Tesoreria - Richiesta emissione fattura"
                QuerySet()
            Case 9002
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - Riepilogo economico - Direzione Cantiere"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico - Direzione Cantiere"
                QuerySet()
            Case 9010
                Dim FormCarta = New Printing.PaperSize("A4", 830, 1169)
                _PDoc.DocumentName = "Operativo - CME/Autorizzato"
                _PDoc.DefaultPageSettings.PaperSize = FormCarta
                PageSetupDialog1.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Operativo - CME/Autorizzato"
                ' As in the other branches, QuerySet is the last step, after paper size,
                ' orientation and both name assignments are final.
                QuerySet()
        End Select
    End Sub

End Class
