''' <summary>
''' Keeps a form's layout proportional when the form is resized. Each control is remembered, the
''' first time it is seen, as a fraction of its container's client area; every later call puts it
''' back at the same fractions of the container's current size. Containers are scaled first, and
''' their children follow their container.
''' </summary>
Public Class Resizer

    Private ReadOnly Originali As New Dictionary(Of Control, RectangleF)

    Public Sub ResizeAllControls(ByVal Contenitore As Control)
        Dim W As Single = Contenitore.ClientSize.Width
        Dim H As Single = Contenitore.ClientSize.Height
        ' A minimised form has no client area: nothing to scale.
        If W <= 0 Or H <= 0 Then Exit Sub

        For Each c As Control In Contenitore.Controls
            ' Docked controls and tab pages are placed by their container.
            If c.Dock = DockStyle.None And Not TypeOf c Is TabPage Then
                If Originali.ContainsKey(c) Then
                    Dim r As RectangleF = Originali(c)
                    c.SetBounds(CInt(r.X * W), CInt(r.Y * H), CInt(r.Width * W), CInt(r.Height * H))
                Else
                    Originali.Add(c, New RectangleF(c.Left / W, c.Top / H, c.Width / W, c.Height / H))
                End If
            End If
            If c.Controls.Count > 0 Then ResizeAllControls(c)
        Next
    End Sub

End Class
