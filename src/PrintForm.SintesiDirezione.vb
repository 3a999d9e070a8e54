' Draws one printed page summarising variable costs per job or job group: a right-aligned heading
' and timestamp, a framed title, a two-line column header, one row per record of the shared
' recordset RS, a totals row and the table frame. Each row combines the fields of RS with three
' lookups on Db: a description, a summed amount that overrides the budget, and paid / to-pay sums.
' Row values are added into the shared TotOrdine array, and the totals row is printed from it
' after the loop. Layout depends on the shared LCol widths set here and on CurrentX, CurrentY, Y1
' and Y2. The shared _Font is replaced many times, and each replacement disposes the previous font
' first.
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Private Sub RiepilogoFinanziarioDiCommessa_Direzione_Riepilogo(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Gruppo As String)
        Dim i, Riga, Parag As Integer
        ' The shared page counter is advanced once per call, before anything is drawn.
        _currentPage += 1
        Dim ParagrafoIntestazione As String = "Intestazione"

        Dim CurrentX_Img As Single = 0
        Dim TextAreaUtil As Single = 0
        Dim CenterX_Img As Single = 0
        Dim CurrentY_Img As Single = 0
        Dim ScaleWidth_Img As Single = 0


        Dim margins As MarginInfo

        ' Access the graphics' context and set up margins
        Dim hDC = e.Graphics.GetHdc()
        Dim RS_1 As New ADODB.Recordset
        Try
            margins = New MarginInfo(hDC.ToInt32())
        Finally
            e.Graphics.ReleaseHdc(hDC)
        End Try

        Dim FillBrush As Brush = Brushes.LightGray
        Dim FillPen As New Pen(Brushes.Black, 1)
        FillPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim SolidBrush As Brush = Brushes.Black
        Dim CampoPerc As String = ""
        Dim Perc As Double = 0
        Dim sSQL As String = ""
        ' This sets a shared field that other members of the form can read; the queries in this
        ' method name their tables directly.
        SuffissoTabelle = "CC"

        Dim RS_Pagato As New ADODB.Recordset
        _Font = New Font("Arial", 11, GraphicsUnit.World)

        ' The logo is drawn into a fixed 100 by 54 box at (50, 415), just left of the title drawn
        ' at y 430.
        e.Graphics.DrawImage(PictureBox4.Image, 50, 415, 100, 54)

        Dim Descrizione As String = ""
        ' An empty Gruppo skips the lookup, and the heading then falls back to the combo box text.
        If Gruppo <> "" Then
            ' Single quotes in the code are doubled so the value stays inside the SQL literal.
            RS_1.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Descrizione = RS_1.Fields("Description").Value
            RS_1.Close()
        End If

        _Font.Dispose()
        _Font = New Font("Arial", 13, FontStyle.Bold, GraphicsUnit.World)
        If Gruppo = "" Then
            TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
            ' Subtracting the measured width right-aligns the text at x 1130; a 200-unit-wide
            ' heading starts at 930.
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 60)
        Else
            TextMeasurement = e.Graphics.MeasureString(Gruppo & " - " & Descrizione, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Gruppo & " - " & Descrizione, _Font, _defaultBrush, CurrentX_D, 60)
        End If

        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.World)
        ' The place-and-date line uses the same right edge at 1130, 25 units above the heading.
        TextMeasurement = e.Graphics.MeasureString("Milano, " & Format(Now, "dd/MM/yyyy"), _Font)
        CurrentX_D = 1130 - TextMeasurement.Width
        e.Graphics.DrawString("Milano, " & Format(Now, "dd/MM/yyyy"), _Font, _defaultBrush, CurrentX_D, 35)

        ' *****************************************
        ' PAGATO E DAPAGARE
        ' *****************************************

        Dim Pos As Integer = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")

        ' *****************************************

        _Font.Dispose()
        _Font = New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 400
        e.Graphics.DrawString("Quadro Economico Finanziario PASSIVO", _Font, Brushes.DarkBlue, CurrentX, 430)
        ' This runs before CurrentY is set to 500 below, so it uses whatever CurrentY held on
        ' entry and the height of the last text measured.
        Y2 = CurrentY + TextMeasurement.Height + 1
        ' The arguments cover the area of the title drawn at x 400, y 430.
        DisegnaBordo(e, _defaultPen, 350, 428, 500, 25, 0)


        ' Y1 sits 2 units above the first header line and is the top of every frame and grid line
        ' drawn later.
        CurrentY = 500
        Y1 = 498

        ' These are the column widths, indexed 1 to 24; the entries of 1 (and 0 for column 24) act
        ' as near-empty spacer columns between the groups labelled below.
        LCol(1) = 1
        LCol(2) = 115 + 38
        LCol(3) = 5

        LCol(4) = 55 + 20
        LCol(5) = 55 + 10
        LCol(6) = 1
        LCol(7) = 55 + 10
        LCol(8) = 50 + 12
        LCol(9) = 1
        LCol(10) = 45 + 13
        LCol(11) = 55 + 10
        LCol(12) = 1
        LCol(13) = 1
        LCol(14) = 45 + 10
        LCol(15) = 1
        LCol(16) = 55 + 10
        LCol(17) = 45 + 10
        LCol(18) = 55 + 10
        LCol(19) = 50 + 10
        LCol(20) = 45 + 10
        LCol(21) = 55 + 10
        LCol(22) = 55 + 10
        LCol(23) = 50 + 10
        LCol(24) = 0

        _Font.Dispose()
        _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 50
        TextMeasurement = e.Graphics.MeasureString("OPERE", _Font)
        ' Each group label is centred over its columns: with LCol(1) + LCol(2) = 154, the centre
        ' is 50 + 77 = 127, and the measured half-width is subtracted from it.
        e.Graphics.DrawString("OPERE", _Font, _defaultBrush, CurrentX + (LCol(1) + LCol(2)) / 2 - (TextMeasurement.Width / 2), CurrentY)

        ' LRiga starts at 50 + 1 + 153 - 5 = 199 and grows by each group's width; it is reset to
        ' the same value before the first data section.
        LRiga = 50 + LCol(1) + LCol(2) - 5

        ' Advancing by the group width plus 2 moves to the next group, here to 50 + 154 + 2 = 206.
        CurrentX += LCol(1) + LCol(2) + 2
        TextMeasurement = e.Graphics.MeasureString("BUDGET/CME", _Font)
        e.Graphics.DrawString("BUDGET/CME", _Font, _defaultBrush, CurrentX + (LCol(3) + LCol(4)) / 2 - (TextMeasurement.Width / 2), CurrentY)
        LRiga += (LCol(3) + LCol(4))
        CurrentX += LCol(3) + LCol(4) + 2
        TextMeasurement = e.Graphics.MeasureString("AUTORIZZAZIONI", _Font)
        e.Graphics.DrawString("AUTORIZZAZIONI", _Font, _defaultBrush, CurrentX + (LCol(5) + LCol(6) + LCol(7)) / 2 - (TextMeasurement.Width / 2), CurrentY)
        LRiga += (LCol(5) + LCol(6) + LCol(7))
        CurrentX += LCol(5) + LCol(6) + LCol(7) + 2
        TextMeasurement = e.Graphics.MeasureString("ORDINATO", _Font)
        e.Graphics.DrawString("ORDINATO", _Font, _defaultBrush, CurrentX + (LCol(8) + LCol(9) + LCol(10)) / 2 - (TextMeasurement.Width / 2), CurrentY)
        LRiga += (LCol(8) + LCol(9) + LCol(10))
        CurrentX += LCol(8) + LCol(9) + LCol(10)
        TextMeasurement = e.Graphics.MeasureString("ESEGUITO", _Font)
        ' The ESEGUITO label is centred over columns 11 to 14, while LRiga and CurrentX first
        ' advance over 11 to 13 and column 14 is added on the next line.
        e.Graphics.DrawString("ESEGUITO", _Font, _defaultBrush, CurrentX + (LCol(11) + LCol(12) + LCol(13) + LCol(14)) / 2 - (TextMeasurement.Width / 2), CurrentY)
        LRiga += (LCol(11) + LCol(12) + LCol(13))
        CurrentX += LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(14) + LCol(15) + 2
        ' The width given is the sum of columns 16 to 21 (365) minus 8, so 357, starting 5 units
        ' left of CurrentX.
        StampaIntestazione(e, CurrentX - 5, LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) - 8, _Font, _defaultBrush, "C", "                   FATTURATO IMPONIBILE", CurrentY, True, Nothing, False)
        LRiga += (LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21))
        CurrentX += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 2
        TextMeasurement = e.Graphics.MeasureString("PAGATO", _Font)
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX + (LCol(22) + LCol(23) + LCol(24)) / 2 - (TextMeasurement.Width / 2), CurrentY)
        LRiga += (LCol(22) + LCol(23) + LCol(24))
        _Font.Dispose()
        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' TextMeasurement still holds the 8-point PAGATO measurement, so the step uses that height
        ' and not the 10-point font just created.
        CurrentY += (TextMeasurement.Height + 10)
        CurrentX = 50
        ' The numbers passed to Stampa match the LCol indexes; both header lines pass only "C" and
        ' "S" as the letter code, and data rows pass "D".
        Stampa(e, 4, 0, _Font, _defaultBrush, "C", "Ultima", CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "C", "Da", CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "C", "Da", CurrentY, False, Nothing, False)
        Stampa(e, 11, 0, _Font, _defaultBrush, "C", "SAL", CurrentY, False, Nothing, False)
        Stampa(e, 14, 0, _Font, _defaultBrush, "C", "di cui", CurrentY, False, Nothing, False)
        Stampa(e, 16, 0, _Font, _defaultBrush, "C", "Fatt.lordo", CurrentY, False, Nothing, False)
        Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Chiusura", CurrentY, False, Nothing, False)
        Stampa(e, 20, 0, _Font, _defaultBrush, "C", "Svincolo", CurrentY, False, Nothing, False)
        Stampa(e, 21, 0, _Font, _defaultBrush, "C", "Fatturato", CurrentY, False, Nothing, False)
        ' The second header line sits one PAGATO text height plus 5 below the first.
        CurrentY += (TextMeasurement.Height + 5)
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione", CurrentY, False, Nothing, False)
        Stampa(e, 4, 0, _Font, _defaultBrush, "C", "versione", CurrentY, False, Nothing, False)
        Stampa(e, 5, 0, _Font, _defaultBrush, "C", "Autorizzato", CurrentY, False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "C", "autorizzare", CurrentY, False, Nothing, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "C", "Ordinato", CurrentY, False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "C", "ordinare", CurrentY, False, Nothing, False)
        Stampa(e, 11, 0, _Font, _defaultBrush, "C", "Lordo", CurrentY, False, Nothing, False)
        Stampa(e, 14, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Stampa(e, 16, 0, _Font, _defaultBrush, "C", "da SAL", CurrentY, False, Nothing, False)
        Stampa(e, 17, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY, False, Nothing, False)
        Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY, False, Nothing, False)
        Stampa(e, 19, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Stampa(e, 20, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Stampa(e, 21, 0, _Font, _defaultBrush, "C", "netto", CurrentY, False, Nothing, False)

        _Font.Dispose()
        _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
        ' The two payment headers use a 9-point font, one size below the other header labels.
        Stampa(e, 22, 0, _Font, _defaultBrush, "C", "Pagato", CurrentY, False, Nothing, False)
        Stampa(e, 23, 0, _Font, _defaultBrush, "C", "Da pagare", CurrentY, False, Nothing, False)
        _Font.Dispose()
        _Font = New Font("Calibri", 10, FontStyle.Bold, GraphicsUnit.World)

        CurrentY += (TextMeasurement.Height + 10)
        CurrentX = 50
        ' LRiga is restored to its first-group value (199) so the section label uses the same
        ' start as the header.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "COSTI VARIABILI", CurrentY, True, Nothing, False)

        ' These lines close the header band: a horizontal line at Y1 + 55 = 553 and vertical
        ' separators at the first group boundaries, from 498 to 553.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 55, 1150, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 207, Y1, 207, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 284, Y1, 284, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 415, Y1, 415, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 536, Y1, 536, Y1 + 55)
        ' YTesta is Y1 + 37 = 535.
        YTesta = Y1 + 37

        _Font.Dispose()
        _Font = New Font("Calibri", 11, GraphicsUnit.World)
        ' Row spacing is derived from the height of "X" in the current font rather than from a
        ' fixed value.
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += (TextMeasurement.Height + 10)

        ' RS must be open and positioned at the first row to print; the loop consumes it up to
        ' EOF, so a second call on the same recordset prints no rows unless RS is repositioned.
        Do While RS.EOF = False
            _Font.Dispose()
            _Font = New Font("Calibri", 9, GraphicsUnit.World)
            ' The description is looked up first as a job group; only when no group row comes back
            ' is the same code looked up as a single job.
            RS_1.Open("Select ISNULL(Description, '') as Description from Briririo_Net.dbo.MA_JobGroups where GroupCode = '" & Replace(RS.Fields("Commessa").Value.ToString, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If RS_1.EOF = True Then
                RS_1.Close()
                RS_1.Open("Select ISNULL(Description, '') as Description from Briririo_Net.dbo.MA_Jobs where Job = '" & Replace(RS.Fields("Commessa").Value.ToString, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            End If
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS_1.Fields("Description").Value, CurrentY, False, Nothing, False)
            RS_1.Close()
            _Font.Dispose()
            _Font = New Font("Calibri", 10, GraphicsUnit.World)
            ' Appoggio starts as the row's Budget and is replaced by the summed Importo when the
            ' grouped query returns a row, so that amount wins over Budget.
            Dim Appoggio As Double = RS.Fields("Budget").Value

            ' Only level-1 rows are summed, grouped by GroupCode and filtered with HAVING on the
            ' upper-cased code.
            sSQL = "Select Sum(Importo) as Importo " &
            "from DorbeVan_Net.dbo.MA_Jobs as A Left Join CC_CME as B on A.Job = B.Commessa Left Join CC_CentriDiCosto as C on B.Codice = C.CME " &
            "where B.Livello = 1 Group By GroupCode having GroupCode = '" & Replace(RS.Fields("Commessa").Value.ToString.ToUpper, "'", "''") & "'"

            RS_1.Open(sSQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            If RS_1.EOF = False Then Appoggio = RS_1.Fields("Importo").Value
            RS_1.Close()

            ' With this format pattern, negatives appear in parentheses without a sign and values
            ' are rounded to whole units, so -1234.6 prints as (1,235).
            Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(Appoggio, "#,##0;(#,##0)"), CurrentY, True, Nothing, False) ' versione
            Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Each percentage follows the same rule: a zero divisor gives "100%", or "" when the
            ' dividend is zero too; otherwise the ratio is used, for example 150 over 200 gives
            ' "75%".
            If Appoggio = 0 Then
                CampoPerc = "100%"
                If Appoggio = 0 And RS.Fields("Autorizzazioni").Value = 0 Then CampoPerc = ""
            Else
                Perc = (RS.Fields("Autorizzazioni").Value / Appoggio) * 100
                CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
            End If
            ' The amount still to authorise is Appoggio minus Autorizzazioni, so authorisations
            ' above Appoggio print in parentheses.
            Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(Appoggio - RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
            Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            If RS.Fields("Autorizzazioni").Value = 0 Then
                CampoPerc = "100%"
                If RS.Fields("Autorizzazioni").Value = 0 And RS.Fields("Contratti").Value = 0 Then CampoPerc = ""
            Else
                Perc = (RS.Fields("Contratti").Value / RS.Fields("Autorizzazioni").Value) * 100
                CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
            End If
            ' The amount still to order is Autorizzazioni minus Contratti.
            Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value - RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
            Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(RS.Fields("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            If RS.Fields("Contratti").Value = 0 Then
                CampoPerc = "100%"
                If RS.Fields("Contratti").Value = 0 And RS.Fields("SAL").Value = 0 Then CampoPerc = ""
            Else
                Perc = (RS.Fields("SAL").Value / RS.Fields("Contratti").Value) * 100
                CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
            End If
            ' This check is on Budget, while the ratio below divides by Appoggio.
            If RS.Fields("Budget").Value = 0 Then
                CampoPerc = "100%"
                If RS.Fields("Budget").Value = 0 And RS.Fields("SAL").Value = 0 Then CampoPerc = ""
            Else
                Perc = (RS.Fields("SAL").Value / Appoggio) * 100
                CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
            End If
            ' This is the only data cell given 2 instead of 0 as Stampa's second argument.
            Stampa(e, 14, 2, _Font, _defaultBrush, "D", Format(RS.Fields("TAGx").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' The ratio adds Acconti to Fatturato before dividing by SAL.
            If RS.Fields("SAL").Value = 0 Then
                CampoPerc = "100%"
                If RS.Fields("SAL").Value = 0 And RS.Fields("Fatturato").Value = 0 Then CampoPerc = ""
            Else
                Perc = ((RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value) / RS.Fields("SAL").Value) * 100
                CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
            End If
            Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Fatturato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Acconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Stampa(e, 18, 0, _Font, _defaultBrush, "D", Format(RS.Fields("ResoAcconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Stampa(e, 19, 0, _Font, _defaultBrush, "D", Format(RS.Fields("TAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Stampa(e, 20, 0, _Font, _defaultBrush, "D", Format(RS.Fields("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' Net invoiced is the sum of five fields; 1000 + 200 + (-50) + 30 + (-10) prints as
            ' 1,170.
            Stampa(e, 21, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            ' The numbers 3 and 1 are the ADODB values for a static cursor and a read-only lock,
            ' the same options the other queries name. Only rows whose ProjectCode is 'ATTIVO' are
            ' summed for the group.
            RS_Pagato.Open("Select GroupCode, Sum(Pagato) as Pagato, Sum(DaPagare) as DaPagare " &
            "from CC_PAGATO_DAPAGARE_CC as A Left Join Briririo_Net.dbo.MA_Jobs as B on A.Job = B.Job " &
            "where B.GroupCode = '" & Replace(RS.Fields("Commessa").Value.ToString, "'", "''") & "' and ProjectCode = 'ATTIVO' Group By GroupCode", Db, 3, 1)
            ' When there is no payment row, or Pagato is null, the row shows 0 paid and the whole
            ' Contratti amount as still to pay.
            If RS_Pagato.EOF = False Then
                If IsDBNull(RS_Pagato.Fields("Pagato").Value) = True Then
                    Stampa(e, 22, 0, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                    Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                    TotOrdine(23) += RS.Fields("Contratti").Value
                    TotOrdine(24) += RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
                Else
                    ' Pagato is printed and totalled with its sign flipped.
                    Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(-RS_Pagato.Fields("Pagato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                    Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS_Pagato.Fields("DaPagare").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                    TotOrdine(22) += -RS_Pagato.Fields("Pagato").Value
                    TotOrdine(23) += RS_Pagato.Fields("DaPagare").Value
                    ' Column 24 collects Fatturato - Pagato - DaPagare; with Fatturato 1000,
                    ' Pagato -600 and DaPagare 300 that adds 1300.
                    TotOrdine(24) += RS.Fields("Fatturato").Value - RS_Pagato.Fields("Pagato").Value - RS_Pagato.Fields("DaPagare").Value
                End If
            Else
                Stampa(e, 22, 0, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                TotOrdine(23) += RS.Fields("Contratti").Value
                TotOrdine(24) += RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
            End If
            RS_Pagato.Close()

            ' TotOrdine is only ever added to here, so totals include whatever the array held when
            ' the method started.
            TotOrdine(3) += RS.Fields("BudgetIniziale").Value
            ' The totals use Appoggio, the overridden budget, and not the raw Budget field.
            TotOrdine(4) += Appoggio
            TotOrdine(5) += RS.Fields("Autorizzazioni").Value
            TotOrdine(7) += Appoggio - RS.Fields("Autorizzazioni").Value
            TotOrdine(8) += RS.Fields("Contratti").Value
            TotOrdine(10) += RS.Fields("Autorizzazioni").Value - RS.Fields("Contratti").Value
            TotOrdine(11) += RS.Fields("SAL").Value
            TotOrdine(14) += RS.Fields("TAGx").Value
            TotOrdine(16) += RS.Fields("Fatturato").Value
            TotOrdine(17) += RS.Fields("Acconti").Value
            TotOrdine(18) += RS.Fields("ResoAcconti").Value
            TotOrdine(19) += RS.Fields("TAG").Value
            TotOrdine(20) += RS.Fields("ResoTAG").Value
            TotOrdine(21) += RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value

            ' MoveNext comes before the spacing step, and the loop condition re-reads EOF on the
            ' next pass.
            RS.MoveNext()
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            CurrentY += (TextMeasurement.Height + 5)
        Loop
        Y2 += 25
        ' CurrentY is rounded to a whole number for the separator under the last row.
        Dim YLinea As Long = CLng(CurrentY)
        e.Graphics.DrawLine(Pens.Black, 45, YLinea, 1150, YLinea)

        ' The totals row sits 35 units below that separator.
        CurrentY += 35
        CurrentX = 50

        _Font.Dispose()
        _Font = New Font("Calibri", 10, GraphicsUnit.World)
        e.Graphics.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, _defaultBrush, CurrentX, CurrentY)
        Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, Nothing, False) ' versione
        Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' The total percentages repeat the per-row rules, using the accumulated TotOrdine entries
        ' in place of the record fields.
        If TotOrdine(4) = 0 Then
            CampoPerc = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then CampoPerc = ""
        Else
            Perc = (TotOrdine(5) / TotOrdine(4)) * 100
            CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 7, 0, _Font, _defaultBrush, "D", Format(TotOrdine(7), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(5) = 0 Then
            CampoPerc = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then CampoPerc = ""
        Else
            Perc = (TotOrdine(8) / TotOrdine(5)) * 100
            CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, False, Nothing, False)
        Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        If TotOrdine(8) = 0 Then
            CampoPerc = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then CampoPerc = ""
        Else
            Perc = (TotOrdine(11) / TotOrdine(8)) * 100
            CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
        End If
        If TotOrdine(4) = 0 Then
            CampoPerc = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then CampoPerc = ""
        Else
            Perc = (TotOrdine(11) / TotOrdine(4)) * 100
            CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 14, 0, _Font, _defaultBrush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(11) = 0 Then
            CampoPerc = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then CampoPerc = ""
        Else
            Perc = (TotOrdine(14) / TotOrdine(11)) * 100
            CampoPerc = Format(Perc, "#,##0;(#,##0)") & "%"
        End If
        Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' Columns 18 to 21 are printed in a loop because their format and arguments are identical.
        For i = 18 To 21
            Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Next
        Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        For i = 23 To 23
            Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Next

        ' The bottom of the frame is 20 units below the totals row; this replaces the earlier Y2
        ' value.
        Y2 = CurrentY + 20
        e.Graphics.DrawLine(Pens.Black, 45, Y2, 1150, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 1150, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        ' The outer frame runs from Y1 to Y2 at x 45 and 1150, with inner verticals at 658 and
        ' 1025 over the whole height.
        e.Graphics.DrawLine(Pens.Black, 658, Y1, 658, Y2)
        e.Graphics.DrawLine(Pens.Black, 1025, Y1, 1025, Y2)
        e.Graphics.DrawLine(Pens.Black, 1150, Y1, 1150, Y2)
        ' _Font keeps its last font, Calibri 10, when the method returns.
        FillPen.Dispose()
    End Sub

End Class
