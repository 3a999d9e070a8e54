''' <summary>
''' Gestione delle caselle di testo descritte dal Tag "tipo,lunghezza,decimali,S/D,descrizione,obbligatorio"
''' (tipo 0 = numero, altrimenti testo; S/D = allineamento a sinistra/destra). Le caselle senza Tag
''' restano come sono.
''' </summary>
Module Text

    Private Function Specifica(Casella As Object) As String()
        Dim Tag As String = If(TypeOf Casella Is Control, CStr(CType(Casella, Control).Tag), "")
        If Tag = "" OrElse Not Tag.Contains(",") Then Return Nothing
        Dim Parti() As String = Split(Tag, ",")
        If Parti.Length < 6 Then ReDim Preserve Parti(5)
        Return Parti
    End Function

    ''' <summary>Allineamento, lunghezza massima e colore dei campi obbligatori secondo il Tag.</summary>
    Public Sub AllineaCampi(Casella As TextBox)
        Dim Parti() As String = Specifica(Casella)
        If Parti Is Nothing Then Exit Sub
        If Val(Parti(1)) > 0 Then Casella.MaxLength = CInt(Val(Parti(1)))
        Casella.TextAlign = If(UCase(Trim(Parti(3))) = "D", HorizontalAlignment.Right, HorizontalAlignment.Left)
        If LCase(Trim(Parti(5))) = "true" And Not coloreCampiObbligatori.IsEmpty Then Casella.BackColor = coloreCampiObbligatori
    End Sub

    ''' <summary>All'entrata nel campo il testo è tutto selezionato.</summary>
    Public Sub GotF(sender As Object, Oggetto As Object)
        If TypeOf sender Is TextBox Then CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>Nei campi numerici accetta solo cifre, segno e (con decimali) la virgola.</summary>
    Public Sub KeyP(sender As Object, e As KeyPressEventArgs)
        Dim Parti() As String = Specifica(sender)
        If Parti Is Nothing OrElse Val(Parti(0)) <> 0 Then Exit Sub
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "-"c Then Exit Sub
        If (e.KeyChar = ","c Or e.KeyChar = "."c) And Val(Parti(2)) > 0 Then
            e.KeyChar = CChar(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Exit Sub
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Il campo dove l'Invio premuto (KeyD) ha lasciato il fuoco: il rilascio dello stesso tasto vi
    ''' arriva e KeyU non deve spostare ancora.
    ''' </summary>
    Private Arrivo As Control

    ''' <summary>
    ''' Invio premuto passa al campo successivo, nei campi che non lo fanno al rilascio; dove un
    ''' pulsante accanto registra il valore, Invio lo preme e il fuoco resta nel campo.
    ''' </summary>
    Public Sub KeyD(sender As Object, e As KeyEventArgs, Optional Pulsante As Button = Nothing)
        If e.KeyCode <> Keys.Enter OrElse Not TypeOf sender Is Control Then Exit Sub
        Dim Campo As Control = CType(sender, Control)
        e.SuppressKeyPress = True
        If Pulsante IsNot Nothing Then
            Pulsante.PerformClick()
            Arrivo = Campo
        ElseIf Campo.FindForm IsNot Nothing Then
            Campo.FindForm.SelectNextControl(Campo, True, True, True, True)
            Arrivo = Campo.FindForm.ActiveControl
        End If
    End Sub

    ''' <summary>Invio passa al campo successivo.</summary>
    Public Sub KeyU(sender As Object, e As KeyEventArgs, Oggetto As Object)
        If e.KeyCode = Keys.Enter AndAlso sender Is Arrivo Then
            Arrivo = Nothing
        ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf sender Is Control Then
            Dim Campo As Control = CType(sender, Control)
            If Campo.FindForm IsNot Nothing Then Campo.FindForm.SelectNextControl(Campo, True, True, True, True)
        End If
    End Sub

    ''' <summary>All'uscita un campo numerico prende i suoi decimali (es. 12,5 con 2 decimali: 12,50).</summary>
    Public Sub LostF(sender As Object, Tipo As Double, Oggetto As Object, Decimali As Integer)
        Dim Parti() As String = Specifica(sender)
        If Parti Is Nothing OrElse Tipo <> 0 Then Exit Sub
        Dim Casella As TextBox = CType(sender, TextBox)
        Dim Numero As Double
        If Casella.Text.Trim <> "" AndAlso Double.TryParse(Casella.Text, Numero) Then
            Casella.Text = Format(Numero, If(Decimali > 0, "0." & New String("0"c, Decimali), "0"))
        End If
    End Sub

End Module
