' Renders one page of a payables summary for job groups: a title block, a two-line column header,
' one line of amounts per job group from the shared recordset RS, a totals line, and a ruled frame
' around the whole table. It draws all of this straight onto the print page's Graphics. Amounts
' come from RS plus per-row lookups: a description, a level-1 budget sum, and paid/to-pay sums.
' Columns are placed through the shared width array LCol and the helpers Stampa and
' StampaIntestazione. Running sums build up in the shared array TotOrdine, and the totals line
' prints them at the end.
Imports System.Drawing.Printing
Imports MstGrid
Imports System.Drawing.Drawing2D

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole page in a single pass. It reads RS from its current position to EOF, so RS
    ''' must be open and positioned before the call, and a second call without requerying prints no
    ''' data rows. An empty Gruppo makes the title show the selected job text instead of a group
    ''' code and description.
    ''' </summary>
    Private Sub RiepilogoFinanziarioDiCommessa_Direzione_RiepilogoVer2(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Gruppo As String)

        Dim Descrizione As String
        Dim LRigaTesta As Integer
        Dim PrimaRigaScritturaTabella As Double
        Dim x As Single = 0
        Dim hr As System.IntPtr
        Dim Margin As MarginInfo
        ' The shared page counter goes up once per call, so each rendered page counts once.
        _CurrentPage += 1
        Descrizione = "Intestazione"
        Dim Importo As Double
        Dim SQLTestata As String
        Dim BurroghBrush As Brush
        Dim BurroghPen As Pen
        Dim InBRush As Brush
        Dim Testo As String
        Dim Perc As Double
        Dim TestoPerc As String
        Dim SQLBudget As String
        Dim RsLookFor As ADODB.Recordset
        Dim RsDescrizione As ADODB.Recordset
        Dim Co As String
        Dim NIniziale As Integer
        Dim scr As Long

        Dim m As Single = 0
        Dim Q As Single = 0
        Dim p As Single = 0
        Dim s As Single = 0

        Dim lista As ListBox

        ' The device context is taken only to build MarginInfo. Graphics cannot be used for
        ' drawing while the handle is held.
        hr = e.Graphics.GetHdc()

        RsLookFor = New ADODB.Recordset

        Try
            Margin = New MarginInfo(hr.ToInt32())
        Finally
            ' Releasing in Finally frees the handle even if MarginInfo throws, so e.Graphics can
            ' still be used for the drawing below.
            e.Graphics.ReleaseHdc(hr)
        End Try

        BurroghBrush = Brushes.LightGray
        BurroghPen = New Pen(System.Drawing.Brushes.Black, 1)
        BurroghPen.DashStyle = Drawing2D.DashStyle.Dot

        InBRush = Brushes.Black

        SuffissoTabelle = "CC"

        RsDescrizione = New ADODB.Recordset

        _Font = New System.Drawing.Font("Arial", 11, GraphicsUnit.World)

        ' The logo goes at a fixed spot just left of the title row at Y=430.
        e.Graphics.DrawImage(PictureBox4.Image, 50, 415, 100, 54)

        Co = ""

        If Gruppo <> "" Then

            ' Single quotes in the group code are doubled so the code stays one SQL string
            ' literal.
            RsLookFor.Open("Select * from " & NDataBase & ".dbo.MA_JobGroups where GroupCode = '" & Replace(Gruppo, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            Co = RsLookFor.Fields("Description").Value

            RsLookFor.Close()

        End If

        _Font = New System.Drawing.Font("Arial", 13, FontStyle.Bold, GraphicsUnit.World)

        ' Both branches right-align the title so it ends at X=1130. For example, a 200-unit-wide
        ' text starts at 1130-200=930.
        If Gruppo = "" Then
            TextMeasurement = e.Graphics.MeasureString(Frm_Operativo.ComboBox1.Text, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Frm_Operativo.ComboBox1.Text, _Font, _defaultBrush, CurrentX_D, 50)
        Else
            TextMeasurement = e.Graphics.MeasureString(Gruppo & " - " & Co, _Font)
            CurrentX_D = 1130 - TextMeasurement.Width
            e.Graphics.DrawString(Gruppo & " - " & Co, _Font, _defaultBrush, CurrentX_D, 50)
        End If

        NIniziale = Frm_Operativo.ComboBox1.Text.IndexOf(" - ")

        _Font = New System.Drawing.Font("Arial", 18, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 400

        e.Graphics.DrawString("Quadro Economico Finanziario PASSIVO", _Font, Brushes.DarkBlue, CurrentX, 430)

        Y2 = CurrentY + TextMeasurement.Height + 1

        ' These coordinates give a 500x25 frame starting at (350,428), around the title drawn at
        ' (400,430).
        Call DisegnaBordo(e, _defaultPen, 350, 428, 500, 25, 0)

        ' Y1 is the top rule of the table. The header text starts 2 units below it, and the
        ' vertical separators below are drawn down from Y1.
        CurrentY = 500
        Y1 = 498

        ' LCol holds the width of each of the 24 columns that Stampa addresses by index. Widths of
        ' 1 make almost empty spacer columns. The running sums explain the fixed separators: 50 +
        ' sum of 1..2 (136) ≈ 187, 50 + sum of 1..4 (211) ≈ 262, 50 + sum of 1..9 = 409, 50 + sum
        ' of 1..14 = 621, 50 + sum of 1..21 = 1007.
        LCol(1) = 1
        LCol(2) = 135
        LCol(3) = 5
        LCol(4) = 70
        LCol(5) = 70
        LCol(6) = 1
        LCol(7) = 1
        LCol(8) = 75
        LCol(9) = 1
        LCol(10) = 80
        LCol(11) = 70
        LCol(12) = 1
        LCol(13) = 1
        LCol(14) = 60
        LCol(15) = 1
        LCol(16) = 70
        LCol(17) = 55
        LCol(18) = 70
        LCol(19) = 70
        LCol(20) = 55
        LCol(21) = 65
        LCol(22) = 75
        LCol(23) = 65
        LCol(24) = 0

        _Font = New System.Drawing.Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)

        CurrentX = 50
        TextMeasurement = e.Graphics.MeasureString("OPERE", _Font)
        ' Centres the label over columns 1-2: X = 50 + 136/2 - width/2, which is 118 minus half
        ' the text width.
        e.Graphics.DrawString("OPERE", _Font, _defaultBrush, CurrentX + (LCol(1) + LCol(2)) / 2 - TextMeasurement.Width / 2, CurrentY)

        ' LRiga tracks the right edge of the header band so far, 5 units inside the first group's
        ' boundary. CurrentX adds a 2-unit gap after each group.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        CurrentX += LCol(1) + LCol(2) + 2

        TextMeasurement = e.Graphics.MeasureString("BUDGET/CME", _Font)
        e.Graphics.DrawString("BUDGET/CME", _Font, _defaultBrush, CurrentX + (LCol(3) + LCol(4)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(3) + LCol(4)

        CurrentX += LCol(3) + LCol(4) + 2

        ' Columns 5-9 get no group caption. Both trackers just skip their widths.
        LRiga += LCol(5) + LCol(6) + LCol(7)

        CurrentX += LCol(5) + LCol(6) + LCol(7) + 2

        LRiga += LCol(8) + LCol(9)

        CurrentX += LCol(8) + LCol(9)

        TextMeasurement = e.Graphics.MeasureString("ESEGUITO", _Font)
        e.Graphics.DrawString("ESEGUITO", _Font, _defaultBrush, CurrentX + (LCol(10) + LCol(11) + LCol(12) + LCol(13) + LCol(14)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(10) + LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(10) + LCol(11) + LCol(12) + LCol(13)
        CurrentX += LCol(14) + LCol(15) + 2

        ' The span passed is columns 16-21 (70+55+70+70+55+65 = 385) minus 8, so 377. The leading
        ' spaces in the caption shift the text inside that span.
        Call StampaIntestazione(e, CurrentX - 5, LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) - 8, _Font, _defaultBrush, "C", "                   FATTURATO IMPONIBILE", CurrentY, True, Nothing, False)
        LRiga += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21)
        CurrentX += LCol(16) + LCol(17) + LCol(18) + LCol(19) + LCol(20) + LCol(21) + 2

        TextMeasurement = e.Graphics.MeasureString("PAGATO", _Font)
        e.Graphics.DrawString("PAGATO", _Font, _defaultBrush, CurrentX + (LCol(22) + LCol(23) + LCol(24)) / 2 - TextMeasurement.Width / 2, CurrentY)
        LRiga += LCol(22) + LCol(23) + LCol(24)

        _Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' Line spacing uses the height of the last measured caption, not the 10-unit font just
        ' created.
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50

        ' The first of the two header lines. Each label is placed by column index, and "C" centres
        ' it in that column.
        Call Stampa(e, 4, 0, _Font, _defaultBrush, "C", "Ultima", CurrentY, False, Nothing, False)
        Call Stampa(e, 10, 0, _Font, _defaultBrush, "C", "Ultimi SAL", CurrentY, False, Nothing, False)
        Call Stampa(e, 11, 0, _Font, _defaultBrush, "C", "SAL", CurrentY, False, Nothing, False)
        Call Stampa(e, 14, 0, _Font, _defaultBrush, "C", "di cui", CurrentY, False, Nothing, False)
        Call Stampa(e, 16, 0, _Font, _defaultBrush, "C", "Fatt.lordo", CurrentY, False, Nothing, False)
        Call Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Chiusura", CurrentY, False, Nothing, False)
        Call Stampa(e, 20, 0, _Font, _defaultBrush, "C", "Svincolo", CurrentY, False, Nothing, False)
        Call Stampa(e, 21, 0, _Font, _defaultBrush, "C", "Fatturato", CurrentY, False, Nothing, False)
        CurrentY += TextMeasurement.Height + 5
        Call Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Descrizione", CurrentY, False, Nothing, False)
        Call Stampa(e, 4, 0, _Font, _defaultBrush, "C", "versione", CurrentY, False, Nothing, False)
        Call Stampa(e, 5, 0, _Font, _defaultBrush, "C", "Autorizzato", CurrentY, False, Nothing, False)
        Call Stampa(e, 8, 0, _Font, _defaultBrush, "C", "Ordinato", CurrentY, False, Nothing, False)
        ' Column 10's second header line shows the SAL reference date as day/month/year.
        Call Stampa(e, 10, 0, _Font, _defaultBrush, "C", "dal " & Format(DocDateSAL, "dd/MM/yyyy"), CurrentY, False, Nothing, False)
        Call Stampa(e, 11, 0, _Font, _defaultBrush, "C", "Lordo", CurrentY, False, Nothing, False)
        Call Stampa(e, 14, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Call Stampa(e, 16, 0, _Font, _defaultBrush, "C", "da SAL", CurrentY, False, Nothing, False)
        Call Stampa(e, 17, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY, False, Nothing, False)
        Call Stampa(e, 18, 0, _Font, _defaultBrush, "C", "Acconto", CurrentY, False, Nothing, False)
        Call Stampa(e, 19, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Call Stampa(e, 20, 0, _Font, _defaultBrush, "C", "TAG", CurrentY, False, Nothing, False)
        Call Stampa(e, 21, 0, _Font, _defaultBrush, "C", "netto", CurrentY, False, Nothing, False)

        ' A smaller font for the last two headers, used only for these two calls.
        _Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)

        Call Stampa(e, 22, 0, _Font, _defaultBrush, "C", "Pagato", CurrentY, False, Nothing, False)
        Call Stampa(e, 23, 0, _Font, _defaultBrush, "C", "Da pagare", CurrentY, False, Nothing, False)
        _Font = New System.Drawing.Font("Calibri", 10, FontStyle.Bold, GraphicsUnit.World)
        CurrentY += TextMeasurement.Height + 10
        CurrentX = 50
        ' LRiga goes back to the first-group value before the section title, which is drawn at the
        ' data start position.
        LRiga = 50 + LCol(1) + LCol(2) - 5
        Call Stampa(e, 2, 0, _Font, _defaultBrush, "S", "COSTI VARIABILI", CurrentY, True, Nothing, False)
        ' A rule at Y1+55 closes the header band across the full width, from X=45 to X=1155.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 55, 50 + 1100 + 5, Y1 + 55)

        ' These three separators cover only the header band (Y1 to Y1+55). The full-height
        ' separators are drawn after the totals.
        e.Graphics.DrawLine(Pens.Black, 187, Y1, 187, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 262, Y1, 262, Y1 + 55)
        e.Graphics.DrawLine(Pens.Black, 409, Y1, 409, Y1 + 55)

        ' YTesta is the header baseline, 37 units below the top rule: with Y1=498 it is 535.
        YTesta = Y1 + 37

        _Font = New System.Drawing.Font("Calibri", 11, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += TextMeasurement.Height + 10

        ' One printed line per RS row. Each pass ends with MoveNext and a fixed row-height step.
        Do Until RS.EOF

            ' The font alternates each row: 9 units for the description, 11 for the amounts. The
            ' previous font is disposed before each swap.
            _Font.Dispose()
            _Font = New System.Drawing.Font("Calibri", 9, GraphicsUnit.World)

            ' Appending "" turns a DBNull code into an empty string before quotes are doubled.
            ' ISNULL keeps a null description from reaching Stampa.
            RsDescrizione.Open("Select ISNULL(Description, '') as Description from Briririo_Net.dbo.MA_JobGroups where GroupCode = '" & Replace(RS.Fields("Commessa").Value & "", "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            ' If no group matches the code, it is looked up again as a single job in the jobs
            ' table.
            If RsDescrizione.EOF Then
                RsDescrizione.Close()
                RsDescrizione.Open("Select ISNULL(Description, '') as Description from Briririo_Net.dbo.MA_Jobs where Job = '" & Replace(RS.Fields("Commessa").Value & "", "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            End If

            Call Stampa(e, 2, 0, _Font, _defaultBrush, "S", RsDescrizione.Fields("Description").Value, CurrentY, False, Nothing, False)

            RsDescrizione.Close()

            _Font.Dispose()
            _Font = New System.Drawing.Font("Calibri", 11, GraphicsUnit.World)

            ' Budget is the fallback. If the grouped query returns a row, the sum of level-1
            ' cost-centre amounts for that group replaces it. The code is upper-cased before the
            ' HAVING comparison.
            Importo = RS.Fields("Budget").Value

            SQLBudget = "Select Sum(Importo) as Importo from DorbeVan_Net.dbo.MA_Jobs as A Left Join CC_CME as B on A.Job = B.Commessa Left Join CC_CentriDiCosto as C on B.Codice = C.CME where B.Livello = 1 Group By GroupCode having GroupCode = '" & Replace(RS.Fields("Commessa").Value.ToString.ToUpper, "'", "''") & "'"

            RsLookFor.Open(SQLBudget, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            If Not RsLookFor.EOF Then
                Importo = RsLookFor.Fields("Importo").Value
            End If

            RsLookFor.Close()

            ' The format prints no decimals, with the thousands separator of the current culture
            ' and negatives in parentheses. For example, 1234.6 becomes 1,235 and -500 becomes
            ' (500).
            Call Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(Importo, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Autorizzazioni").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            If Importo = 0 Then
                Testo = "100%"
                If Importo = 0 And RS.Fields("Autorizzazioni").Value = 0 Then
                    Testo = ""
                End If
            Else
                Perc = RS.Fields("Autorizzazioni").Value / Importo * 100
                Testo = Format(Perc, "#,##0;(#,##0)") & "%"
            End If

            Call Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            If RS.Fields("Autorizzazioni").Value = 0 Then
                Testo = "100%"
                If RS.Fields("Autorizzazioni").Value = 0 And RS.Fields("Contratti").Value = 0 Then
                    Testo = ""
                End If
            Else
                Perc = RS.Fields("Contratti").Value / RS.Fields("Autorizzazioni").Value * 100
                Testo = Format(Perc, "#,##0;(#,##0)") & "%"
            End If

            Call Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(RS.Fields("UltimoSAL").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(RS.Fields("SAL").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            If RS.Fields("Contratti").Value = 0 Then
                Testo = "100%"
                If RS.Fields("Contratti").Value = 0 And RS.Fields("SAL").Value = 0 Then
                    Testo = ""
                End If
            Else
                Perc = RS.Fields("SAL").Value / RS.Fields("Contratti").Value * 100
                Testo = Format(Perc, "#,##0;(#,##0)") & "%"
            End If

            If RS.Fields("Budget").Value = 0 Then
                Testo = "100%"
                If RS.Fields("Budget").Value = 0 And RS.Fields("SAL").Value = 0 Then
                    Testo = ""
                End If
            Else
                Perc = RS.Fields("SAL").Value / Importo * 100
                Testo = Format(Perc, "#,##0;(#,##0)") & "%"
            End If

            ' Column 14 is the only data call that passes 2, rather than 0, as the second
            ' argument.
            Call Stampa(e, 14, 2, _Font, _defaultBrush, "D", Format(RS.Fields("TAGx").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            If RS.Fields("SAL").Value = 0 Then
                Testo = "100%"
                If RS.Fields("SAL").Value = 0 And RS.Fields("Fatturato").Value = 0 Then
                    Testo = ""
                End If
            Else
                Perc = (RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value) / RS.Fields("SAL").Value * 100
                Testo = Format(Perc, "#,##0;(#,##0)") & "%"
            End If

            Call Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Fatturato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Acconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 18, 0, _Font, _defaultBrush, "D", Format(RS.Fields("ResoAcconti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 19, 0, _Font, _defaultBrush, "D", Format(RS.Fields("TAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 20, 0, _Font, _defaultBrush, "D", Format(RS.Fields("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
            Call Stampa(e, 21, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

            ' Payments are summed for all jobs of this group, but only rows with ProjectCode
            ' 'ATTIVO' count.
            RsLookFor.Open("Select GroupCode, Sum(Pagato) as Pagato, Sum(DaPagare) as DaPagare from CC_PAGATO_DAPAGARE_CC as A Left Join Briririo_Net.dbo.MA_Jobs as B on A.Job = B.Job where B.GroupCode = '" & Replace(RS.Fields("Commessa").Value & "", "'", "''") & "' and ProjectCode = 'ATTIVO' Group By GroupCode", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

            ' There are three cases. With no payment row, or a row whose Pagato is null, paid
            ' prints 0 and to-pay prints the Contratti amount. Otherwise the stored Pagato is
            ' printed with its sign flipped, and DaPagare is printed as is.
            If Not RsLookFor.EOF Then
                If IsDBNull(RsLookFor.Fields("Pagato").Value) Then
                    Call Stampa(e, 22, 0, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                    Call Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

                    ' In the no-payment case, TotOrdine(22) gets nothing added, which matches the
                    ' 0 printed in column 22.
                    TotOrdine(23) += RS.Fields("Contratti").Value
                    TotOrdine(24) += RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
                Else
                    Call Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(-RsLookFor.Fields("Pagato").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
                    Call Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RsLookFor.Fields("DaPagare").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

                    TotOrdine(22) += -RsLookFor.Fields("Pagato").Value
                    TotOrdine(23) += RsLookFor.Fields("DaPagare").Value
                    ' Because the stored Pagato is subtracted, this adds Fatturato plus the
                    ' printed paid amount, minus DaPagare. For example, 1000 - (-600) - 300 =
                    ' 1300.
                    TotOrdine(24) += RS.Fields("Fatturato").Value - RsLookFor.Fields("Pagato").Value - RsLookFor.Fields("DaPagare").Value
                End If
            Else
                Call Stampa(e, 22, 0, _Font, _defaultBrush, "D", "0", CurrentY, True, Nothing, False)
                Call Stampa(e, 23, 0, _Font, _defaultBrush, "D", Format(RS.Fields("Contratti").Value, "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

                TotOrdine(23) += RS.Fields("Contratti").Value
                TotOrdine(24) += RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
            End If
            RsLookFor.Close()

            ' TotOrdine is only added to, never cleared, in this method. The totals line therefore
            ' includes any values the array held on entry. Its indices match the column each total
            ' prints under.
            TotOrdine(3) += RS.Fields("BudgetIniziale").Value
            TotOrdine(4) += Importo
            TotOrdine(5) += RS.Fields("Autorizzazioni").Value
            ' Column 7 accumulates the unauthorised part of the raw Budget field, not of the
            ' recalculated Importo.
            TotOrdine(7) += RS.Fields("Budget").Value - RS.Fields("Autorizzazioni").Value
            TotOrdine(8) += RS.Fields("Contratti").Value
            TotOrdine(10) += RS.Fields("UltimoSAL").Value
            TotOrdine(11) += RS.Fields("SAL").Value
            TotOrdine(14) += RS.Fields("TAGx").Value
            TotOrdine(16) += RS.Fields("Fatturato").Value
            TotOrdine(17) += RS.Fields("Acconti").Value
            TotOrdine(18) += RS.Fields("ResoAcconti").Value
            TotOrdine(19) += RS.Fields("TAG").Value
            TotOrdine(20) += RS.Fields("ResoTAG").Value
            TotOrdine(21) += RS.Fields("Fatturato").Value + RS.Fields("Acconti").Value + RS.Fields("ResoAcconti").Value + RS.Fields("TAG").Value + RS.Fields("ResoTAG").Value
            ' Advancing here, before the row-height step, lets the EOF test at the loop head end
            ' the loop after the last row.
            RS.MoveNext()

            ' Row pitch is the height of "X" in the current 11-unit font plus 5.
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            CurrentY += TextMeasurement.Height + 5

        Loop

        Y2 += 25

        ' A rule drawn just below the last data row separates it from the totals line, 35 units
        ' further down.
        scr = CurrentY

        e.Graphics.DrawLine(Pens.Black, 45, scr, 50 + 1100, scr)

        CurrentY += 35
        CurrentX = 50

        _Font = New System.Drawing.Font("Calibri", 11, GraphicsUnit.World)

        ' The totals label goes at the left margin, not through Stampa, with the company name
        ' appended.
        e.Graphics.DrawString("TOTALE COSTI VARIABILI " & CompanyNameTesta, _Font, _defaultBrush, CurrentX, CurrentY)

        ' Totals print in the same columns, order and number format as the data rows.
        Call Stampa(e, 4, 0, _Font, _defaultBrush, "D", Format(TotOrdine(4), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Call Stampa(e, 5, 0, _Font, _defaultBrush, "D", Format(TotOrdine(5), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(4) = 0 Then
            Testo = "100%"
            If TotOrdine(4) = 0 And TotOrdine(5) = 0 Then
                Testo = ""
            End If
        Else
            Perc = TotOrdine(5) / TotOrdine(4) * 100
            Testo = Format(Perc, "#,##0;(#,##0)") & "%"
        End If

        Call Stampa(e, 8, 0, _Font, _defaultBrush, "D", Format(TotOrdine(8), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(5) = 0 Then
            Testo = "100%"
            If TotOrdine(5) = 0 And TotOrdine(8) = 0 Then
                Testo = ""
            End If
        Else
            Perc = TotOrdine(8) / TotOrdine(5) * 100
            Testo = Format(Perc, "#,##0;(#,##0)") & "%"
        End If

        Call Stampa(e, 10, 0, _Font, _defaultBrush, "D", Format(TotOrdine(10), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Call Stampa(e, 11, 0, _Font, _defaultBrush, "D", Format(TotOrdine(11), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(8) = 0 Then
            Testo = "100%"
            If TotOrdine(8) = 0 And TotOrdine(11) = 0 Then
                Testo = ""
            End If
        Else
            Perc = TotOrdine(11) / TotOrdine(8) * 100
            Testo = Format(Perc, "#,##0;(#,##0)") & "%"
        End If

        If TotOrdine(4) = 0 Then
            Testo = "100%"
            If TotOrdine(4) = 0 And TotOrdine(11) = 0 Then
                Testo = ""
            End If
        Else
            Perc = TotOrdine(11) / TotOrdine(4) * 100
            Testo = Format(Perc, "#,##0;(#,##0)") & "%"
        End If

        Call Stampa(e, 14, 0, _Font, _defaultBrush, "D", Format(TotOrdine(14), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)

        If TotOrdine(11) = 0 Then
            Testo = "100%"
            If TotOrdine(11) = 0 And TotOrdine(14) = 0 Then
                Testo = ""
            End If
        Else
            Perc = TotOrdine(14) / TotOrdine(11) * 100
            Testo = Format(Perc, "#,##0;(#,##0)") & "%"
        End If

        Call Stampa(e, 16, 0, _Font, _defaultBrush, "D", Format(TotOrdine(16), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Call Stampa(e, 17, 0, _Font, _defaultBrush, "D", Format(TotOrdine(17), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        ' Columns 18-21 print straight from TotOrdine. Column 22 is printed on its own, then
        ' column 23 by a one-pass loop.
        For i = 18 To 21
            Call Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Next i

        Call Stampa(e, 22, 0, _Font, _defaultBrush, "D", Format(TotOrdine(22), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        For i = 23 To 23
            Call Stampa(e, i, 0, _Font, _defaultBrush, "D", Format(TotOrdine(i), "#,##0;(#,##0)"), CurrentY, True, Nothing, False)
        Next i

        ' The frame's bottom rule sits 20 units below the totals line.
        Y2 = CurrentY + 20

        e.Graphics.DrawLine(Pens.Black, 45, Y2, 50 + 1100, Y2)

        ' The top, left and right edges and the separators at X=621 and X=1007 run the full height
        ' from Y1 to Y2. The separators fall after column 14 and after column 21, as the
        ' cumulative LCol widths show.
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 50 + 1100, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, 571 + 50, Y1, 571 + 50, Y2)
        e.Graphics.DrawLine(Pens.Black, 957 + 50, Y1, 957 + 50, Y2)
        e.Graphics.DrawLine(Pens.Black, 1000 + 150, Y1, 1000 + 150, Y2)

    End Sub

End Class
