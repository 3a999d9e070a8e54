' Prints text into page regions from a PrintPageEventArgs handler, measuring strings with the
' page's Graphics. StampaMultilinea places a cell by column number, draws each line-feed paragraph
' whole or word-wrapped, can paint a coloured frame, and returns the resulting Y.
' StampaIntestazione_New fits or wraps a text inside a given width and draws its frame before the
' text. XAllineata turns an alignment code ("D" right, "C" centre, anything else left) into a
' starting X. Every method writes the shared TextMeasurement field, and later steps read the last
' value stored, so the order of measurements matters.
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Private Function StampaMultilinea(ByVal e As System.Drawing.Printing.PrintPageEventArgs,
                                      ByVal Colonna As Integer, ByVal Sposta As Integer, ByVal XFont As Font,
                                      ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long,
                                      Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As System.Drawing.Color = Nothing, Optional ByVal ombreggiato As Boolean = False) As Double

        Dim CurrentX As Long
        Dim Prima, i, x As Integer
        Dim ArrStringa As Object
        Dim ArrParole As Object
        Dim RStringa As String
        Dim PrimaRiga As Boolean
        PrimaRiga = True 'riga di intestazione

        Dim RigaCornice As Rectangle

        ' The cell's left edge is the 50 margin plus the widths of the earlier, 1-based columns;
        ' for example, Colonna 3 with LCol(1)=80 and LCol(2)=120 starts at 250.
        CurrentX = 50
        For i = 1 To Colonna - 1
            CurrentX = CurrentX + LCol(i)
        Next
        ' A blank text becomes one space, so Split still yields one paragraph and a measurement
        ' exists for the advance and the frame height.
        If Testo = "" Then Testo = " "
        ArrStringa = Testo.Split(vbLf)
        For x = 0 To UBound(ArrStringa)
            Testo = ArrStringa(x)
            RStringa = ""
            PrimaRiga = True
            If Testo.Length Then

                ' The leading space pads the text from the cell edge, and it is included when the
                ' width is tested against the cell.
                TextMeasurement = e.Graphics.MeasureString(" " + Testo, XFont)

                'se lo stempo (con un carattere prima) è minore dalla lunghezza della cella posso stamparlo NORMALMENTE
                If TextMeasurement.Width < LCol(Colonna) Then
                    e.Graphics.DrawString(" " + Testo, XFont, XdefaultBrush, XAllineata(CurrentX, LCol(Colonna), Sposta, Allineamento, TextMeasurement.Width), CurrentY)
                Else
                    'spezzo il testo:
                    'lo stampo mettendo allineato a sinistra tutte le parole
                    'accumulandole a poi quando raggiungo il limite vado a capo (backstage ma altra stringa)
                    'alla fine mi trovo con la parola spezzatta
                    'a questo punto lo faccio allineato a sinistra
                    ArrParole = Testo.Split(" ")
                    Prima = UBound(ArrParole)
                    RStringa = ""
                    For i = 0 To Prima

                        TextMeasurement = e.Graphics.MeasureString(RStringa & ArrParole(i), XFont)
                        ' The RStringa = "" test lets a word wider than the cell start a line on
                        ' its own, so each word is placed and the loop always moves on.
                        If TextMeasurement.Width < LCol(Colonna) Or RStringa = "" Then
                            RStringa &= ArrParole(i) & " "
                        Else
                            e.Graphics.DrawString(" " + RStringa, XFont, XdefaultBrush, CurrentX, CurrentY)
                            ' This advance uses the measurement that includes the overflowing
                            ' word; with one font the height matches the line just drawn.
                            CurrentY = CurrentY + TextMeasurement.Height
                            RStringa = ArrParole(i) & " "
                        End If
                    Next
                    If RStringa <> "" Then
                        ' PrimaRiga is set again for each paragraph, so the last piece follows the
                        ' line drawn before it.
                        If Not (PrimaRiga) Then CurrentY = CurrentY + TextMeasurement.Height
                        PrimaRiga = False
                        e.Graphics.DrawString(" " + RStringa, XFont, XdefaultBrush, CurrentX, CurrentY)
                    End If
                End If

            End If
            ' Every paragraph, drawn or empty, advances by the latest stored measurement, so an
            ' empty paragraph reuses the height of the text measured before it.
            CurrentY += TextMeasurement.Height
        Next

        ' After the loop, x equals the paragraph count. With a single paragraph, Y steps back to
        ' the top of its last line: start 100 with height 15 returns 100, while two one-line
        ' paragraphs return 130.
        If x = 1 Then
            CurrentY -= TextMeasurement.Height
        End If

        If StampaCornice Then

            ' The frame spans only one measured line at the current Y, 2 above and 2 below it,
            ' indented by Sposta from the cell edge.
            RigaCornice = New Rectangle
            RigaCornice.Y = CurrentY - 2
            RigaCornice.X = CurrentX + Sposta
            RigaCornice.Width = LCol(Colonna) - Sposta
            RigaCornice.Height = TextMeasurement.Height + 4

            Dim p As New Pen(colore, 5)
            Dim MyBrush As SolidBrush = New SolidBrush(colore)

            ' The shadow border, offset by 2,2, is drawn before the fill, so only its lower and
            ' right edges stay visible; CurrentX moves 2 so that the redrawn text shifts with the
            ' frame.
            If ombreggiato Then
                Dim RigaOmbra As Rectangle
                RigaOmbra = New Rectangle
                RigaOmbra.Y = RigaCornice.Y + 2
                RigaOmbra.X = RigaCornice.X + 2
                RigaOmbra.Width = RigaCornice.Width
                RigaOmbra.Height = RigaCornice.Height
                ControlPaint.DrawBorder(e.Graphics, RigaOmbra, Color.Black, ButtonBorderStyle.Solid)
                CurrentX += 2
            End If

            e.Graphics.FillRectangle(MyBrush, RigaCornice)
            ControlPaint.DrawBorder(e.Graphics, RigaCornice, Color.Gray, ButtonBorderStyle.Dotted)
            ' A single-piece cell lies under the fill, so its last line is drawn again on top.
            If x = 1 Then e.Graphics.DrawString(" " + If(RStringa <> "", RStringa, Testo), XFont, XdefaultBrush, If(RStringa <> "", CurrentX, XAllineata(CurrentX, LCol(Colonna), Sposta, Allineamento, TextMeasurement.Width)), CurrentY)
            p.Dispose()
            MyBrush.Dispose()

        End If

        Select Case Allineamento

            Case "S"
                CurrentX = CurrentX + Sposta
            Case "D"
                'Metto il punto di inizio del testo secondo l'allineamento del testo
                CurrentX += LCol(Colonna)
                CurrentX = CurrentX - TextMeasurement.Width - 2
            Case "C"
                'Metto il punto di inizio del testo secondo l'allineamento del testo
                CurrentX += Sposta + (LCol(Colonna) - Sposta) / 2
                CurrentX -= TextMeasurement.Width / 2
        End Select

        ' The Long Y is widened to Double as the function result.
        StampaMultilinea = CurrentY
        Exit Function

    End Function

    ''' <summary>
    ''' CurrentX and CurrentY are passed ByVal, so the Y advances only place the wrapped lines
    ''' inside this call. The frame uses CurrentX after alignment, so for "D" and "C" the box moves
    ''' with the text.
    ''' </summary>
    Private Sub StampaIntestazione_New(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal CurrentX As Integer, ByVal Lunghezza As Integer, ByVal XFont As Font, ByVal XdefaultBrush As Brush,
                                   ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As System.Drawing.Color = Nothing, Optional ByVal ombreggiato As Boolean = False)
        Dim LineaIniziale As Long
        Dim TestoSplit As String

        LineaIniziale = CurrentY
        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

        ' Positions with the measurement of this text.
        If Allineamento = "D" Then
            CurrentX += Lunghezza - TextMeasurement.Width - 5
        End If
        If Allineamento = "C" Then
            CurrentX += Lunghezza / 2
            CurrentX -= TextMeasurement.Width / 2
        End If

        If StampaCornice Then
            Dim r As Rectangle
            r = New Rectangle
            r.Y = LineaIniziale - 2
            r.X = CurrentX
            r.Width = Lunghezza
            ' CurrentY still equals LineaIniziale here. A "G" text wraps below at Lunghezza - 5, so
            ' the frame counts its lines, measured wrapped to that width, each one high plus 2.
            Dim Righe As Integer = If(Allineamento = "G", Math.Round(e.Graphics.MeasureString(Testo, XFont, Lunghezza - 5).Height / TextMeasurement.Height), 1)
            ' For example, Lunghezza 100 with a wrapped height of 45 and a line height of 15 gives
            ' Righe 3 and a height of 3*17+2 = 53.
            r.Height = CurrentY - LineaIniziale + Righe * (TextMeasurement.Height + 2) + 2

            Dim p As New Pen(colore, 5)
            Dim MyBrush As SolidBrush = New SolidBrush(colore)

            e.Graphics.FillRectangle(MyBrush, r)

            If ombreggiato Then
                Dim RigaOmbra As Rectangle
                RigaOmbra = New Rectangle
                ' With a shadow, the box grows 2 upward, the shadow sits 2 right and 2 down, and
                ' the box border drawn afterwards stays on top; the text then starts 4 further
                ' right.
                r.Y -= 2
                r.Height += 2
                RigaOmbra.Y = r.Y + 2
                RigaOmbra.X = r.X + 2
                RigaOmbra.Width = r.Width
                RigaOmbra.Height = r.Height
                ControlPaint.DrawBorder(e.Graphics, RigaOmbra, Color.Black, ButtonBorderStyle.Solid)
                CurrentX += 4
            End If

            ControlPaint.DrawBorder(e.Graphics, r, Color.Black, ButtonBorderStyle.Solid)
            p.Dispose()
            MyBrush.Dispose()


        End If

        Do

            TestoSplit = ""
            If Testo.Length Then

                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

                If Allineamento = "G" Then

                    ' Characters move from the end into TestoSplit until the rest fits in
                    ' Lunghezza - 5 and ends with a space, so lines break between words: "ab cd"
                    ' becomes "ab " with "cd" held back. Or evaluates both sides, so the Exit
                    ' While below stops before an empty string would be indexed.
                    While TextMeasurement.Width > Lunghezza - 5 Or Testo(Testo.Length - 1) <> " "
                        TestoSplit = Mid(Testo, Testo.Length) & TestoSplit
                        Testo = Mid(Testo, 1, Testo.Length - 1)
                        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
                        If Testo.Length = 0 Then Exit While
                    End While
                Else
                    ' Other alignments drop end characters until the text fits; the removed part
                    ' is discarded and TestoSplit stays empty.
                    While TextMeasurement.Width > Lunghezza - 5
                        Testo = Mid(Testo, 1, Testo.Length - 1)
                        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
                    End While
                End If

            End If

            e.Graphics.DrawString(Testo, XFont, XdefaultBrush, CurrentX, CurrentY)


            ' "G" continues with the held-back remainder. The loop ends once a pass strips Testo
            ' to nothing, which happens when the remainder has no space left to break at.
            If Allineamento = "G" And Not (Testo.Equals("")) Then
                CurrentY += e.Graphics.MeasureString(Testo, XFont).Height + 2
                Testo = TestoSplit
            Else
                Exit Do
            End If
        Loop

        ' This draws that final piece: in the "ab cd" example, the next pass strips "cd" entirely
        ' into TestoSplit, and it is printed here on its own line.
        e.Graphics.DrawString(TestoSplit, XFont, XdefaultBrush, CurrentX, CurrentY)
        CurrentY += e.Graphics.MeasureString(TestoSplit, XFont).Height + 2

        If Allineamento = "D" Then
            CurrentX += Lunghezza - TextMeasurement.Width - 5
        End If
        If Allineamento = "C" Then
            CurrentX += Lunghezza / 2
            CurrentX -= TextMeasurement.Width / 2
        End If

    End Sub

    ''' <summary>
    ''' With CurrentX 50, Larghezza 200, Sposta 10 and text width 60, "C" gives 50+10+95-30 = 125
    ''' and "D" gives 50+200-60-2 = 188. Any other code, "S" included, returns 50 without adding
    ''' Sposta.
    ''' </summary>
    Private Function XAllineata(ByVal CurrentX As Single, ByVal Larghezza As Single, ByVal Sposta As Single, ByVal Allineamento As String, ByVal LarghezzaTesto As Single) As Single
        Select Case Allineamento
            Case "D"
                Return CurrentX + Larghezza - LarghezzaTesto - 2
            Case "C"
                Return CurrentX + Sposta + (Larghezza - Sposta) / 2 - LarghezzaTesto / 2
        End Select
        Return CurrentX
    End Function

End Class
