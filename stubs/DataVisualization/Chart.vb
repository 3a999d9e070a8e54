' Stand-in for System.Windows.Forms.DataVisualization.Charting, the charting library, which under
' Mono 6.8 is an unfinished stub (creating a Chart throws NotImplementedException). Only the types
' and members the program uses (Frm_Grafici, GraficiHelper) are here. The chart draws its titles,
' its series (columns, bars, lines or a pie, as ChartType asks), the Y grid and the text
' annotations plainly, on screen (OnPaint), into a print Graphics (Printing.PrintPaint) and into an
' image (SaveImage); no renderer is rebuilt.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line = 3
        Bar = 7
        Column = 10
        Pie = 17
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        DashDotDot
        Dot
        Solid
    End Enum

    ''' <summary>A collection whose items are also found by their name.</summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits ObjectModel.Collection(Of T)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                For Each e As T In Me
                    If e.Name = name Then Return e
                Next
                Throw New ArgumentException("Elemento '" & name & "' non trovato")
            End Get
        End Property
    End Class

    Public MustInherit Class ChartNamedElement
        Public Property Name As String = ""
    End Class

    Public Class Chart
        Inherits Control

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Titles As New ChartNamedElementCollection(Of Title)
        Public ReadOnly Property Annotations As New ChartNamedElementCollection(Of TextAnnotation)
        Public Property BorderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property BorderlineWidth As Integer = 1
        Public Property BorderlineColor As Color = Color.Black
        Public ReadOnly Property Printing As PrintingManager

        Private Shared ReadOnly Tavolozza() As Color = {Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick, Color.MediumPurple, Color.Goldenrod}

        Public Sub New()
            Printing = New PrintingManager(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Disegna(e.Graphics, ClientRectangle)
        End Sub

        Public Sub SaveImage(ByVal imageFileName As String, ByVal format As Imaging.ImageFormat)
            Using Img As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                Using g = Graphics.FromImage(Img)
                    Disegna(g, New Rectangle(0, 0, Img.Width, Img.Height))
                End Using
                Img.Save(imageFileName, format)
            End Using
        End Sub

        ''' <summary>Draws the whole chart into the rectangle.</summary>
        Friend Sub Disegna(ByVal g As Graphics, ByVal r As Rectangle)
            g.FillRectangle(Brushes.White, r)
            Dim Area As New Rectangle(r.X + 4, r.Y + 4, r.Width - 8, r.Height - 8)
            For Each T In Titles
                Dim Alto = CInt(g.MeasureString(T.Text, T.Font, Area.Width).Height)
                Using Sf As New StringFormat With {.Alignment = StringAlignment.Center}
                    g.DrawString(T.Text, T.Font, Brushes.Black, New RectangleF(Area.X, Area.Y, Area.Width, Alto), Sf)
                End Using
                Area = New Rectangle(Area.X, Area.Y + Alto, Area.Width, Area.Height - Alto)
            Next
            ' The annotations are placed in percent of the chart; the plot keeps clear of them.
            Dim Fondo = Area.Bottom
            For Each A In Annotations
                Dim Y = r.Y + CInt(r.Height * A.Y / 100)
                If Y > Area.Y Then Fondo = Math.Min(Fondo, Y - 2)
                g.DrawString(A.Text, A.Font, New SolidBrush(A.ForeColor), r.X + CSng(r.Width * A.X / 100), Y)
            Next
            Area = New Rectangle(Area.X, Area.Y, Area.Width, Math.Max(10, Fondo - Area.Y))

            Dim Visibili = Series.Where(Function(s) s.Points.Count > 0).ToList()
            If Visibili.Count > 0 AndAlso Visibili(0).ChartType = SeriesChartType.Pie Then
                DisegnaTorta(g, Area, Visibili(0))
            ElseIf Visibili.Count > 0 Then
                DisegnaAssi(g, Area, Visibili)
            End If

            If BorderlineDashStyle <> ChartDashStyle.NotSet AndAlso BorderlineWidth > 0 Then
                ' The frame is drawn solid whatever BorderlineDashStyle asks, while the library
                ' draws dashes or dots for Dash, Dot and the like.
                Using P As New Pen(BorderlineColor, BorderlineWidth)
                    g.DrawRectangle(P, r.X, r.Y, r.Width - 1, r.Height - 1)
                End Using
            End If
        End Sub

        Private Function ColoreDi(ByVal s As Series, ByVal p As DataPoint, ByVal i As Integer) As Color
            If Not p.Color.IsEmpty Then Return p.Color
            If Not s.Color.IsEmpty Then Return s.Color
            Return Tavolozza(i Mod Tavolozza.Length)
        End Function

        Private Sub DisegnaTorta(ByVal g As Graphics, ByVal a As Rectangle, ByVal s As Series)
            Dim Totale = s.Points.Sum(Function(p) Math.Abs(p.YValues(0)))
            If Totale = 0 Then Return
            Dim Lato = Math.Min(a.Width, a.Height) - 10
            Dim Cerchio As New Rectangle(a.X + (a.Width - Lato) \ 2, a.Y + (a.Height - Lato) \ 2, Lato, Lato)
            Dim Inizio As Single = -90
            For i = 0 To s.Points.Count - 1
                Dim Ampiezza = CSng(360 * Math.Abs(s.Points(i).YValues(0)) / Totale)
                Using B As New SolidBrush(ColoreDi(s, s.Points(i), i))
                    g.FillPie(B, Cerchio, Inizio, Ampiezza)
                End Using
                Dim Mezzo = (Inizio + Ampiezza / 2) * Math.PI / 180
                g.DrawString(s.Points(i).AxisLabel, SystemFonts.DefaultFont, Brushes.Black,
                             CSng(Cerchio.X + Lato / 2 + Math.Cos(Mezzo) * Lato / 3), CSng(Cerchio.Y + Lato / 2 + Math.Sin(Mezzo) * Lato / 3))
                Inizio += Ampiezza
            Next
        End Sub

        ''' <summary>Columns, bars or lines against a value axis with its grid.</summary>
        Private Sub DisegnaAssi(ByVal g As Graphics, ByVal a As Rectangle, ByVal serie As List(Of Series))
            ' Every series is drawn against the axes of the first chart area, or of a default one
            ' when there is none, because Series.ChartArea is not read here, while the library
            ' plots each series in the area it names.
            Dim Assi = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea)
            Dim Orizzontale = serie(0).ChartType = SeriesChartType.Bar
            Dim Valori = serie.SelectMany(Function(s) s.Points.Select(Function(d) d.YValues(0))).ToList()
            Dim Min = Math.Min(0, Valori.Min()), Max = Math.Max(0, Valori.Max())
            If Max = Min Then Max = Min + 1
            Dim Etichette = serie.OrderByDescending(Function(s) s.Points.Count).First().Points.Select(Function(d) If(d.AxisLabel <> "", d.AxisLabel, d.XValue.ToString())).ToList()
            Dim Car = SystemFonts.DefaultFont
            Dim FormatoY = Assi.AxisY.LabelStyle.Format
            Dim LargoY = CInt({Min, Max}.Max(Function(v) g.MeasureString(v.ToString(FormatoY), Car).Width)) + 6
            Dim LargoX = CInt(Etichette.Select(Function(t) g.MeasureString(t, Car).Width).DefaultIfEmpty(0).Max())
            Dim AltoX As Integer
            If Orizzontale Then
                AltoX = Car.Height + 4
            Else
                AltoX = CInt(Math.Abs(Math.Sin(Assi.AxisX.LabelStyle.Angle * Math.PI / 180)) * LargoX) + Car.Height + 4
            End If
            Dim Sinistra = If(Orizzontale, LargoX + 6, LargoY)
            Dim P As New Rectangle(a.X + Sinistra, a.Y + 4, Math.Max(10, a.Width - Sinistra - 8), Math.Max(10, a.Height - AltoX - 4))
            ' Where a value falls along the value axis.
            Dim Lungo = If(Orizzontale, P.Width, P.Height)
            Dim Pos = Function(v As Double) CSng(Lungo * (v - Min) / (Max - Min))

            Using Griglia As New Pen(Assi.AxisY.MajorGrid.LineColor)
                ' Always five equal steps from Min to Max, which gives six grid lines and labels,
                ' while the library picks its own interval, usually at round values.
                For k = 0 To 5
                    Dim v = Min + (Max - Min) * k / 5
                    Dim Testo = v.ToString(FormatoY)
                    If Orizzontale Then
                        g.DrawLine(Griglia, P.X + Pos(v), P.Y, P.X + Pos(v), P.Bottom)
                        g.DrawString(Testo, Car, Brushes.Black, P.X + Pos(v) - g.MeasureString(Testo, Car).Width / 2, P.Bottom + 2)
                    Else
                        g.DrawLine(Griglia, P.X, P.Bottom - Pos(v), P.Right, P.Bottom - Pos(v))
                        g.DrawString(Testo, Car, Brushes.Black, P.X - g.MeasureString(Testo, Car).Width - 2, P.Bottom - Pos(v) - Car.Height / 2)
                    End If
                Next
            End Using
            g.DrawRectangle(Pens.Gray, P)

            Dim Posti = Math.Max(1, Etichette.Count)
            Dim Passo = CSng(If(Orizzontale, P.Height, P.Width) / Posti)
            For i = 0 To Etichette.Count - 1
                Dim Centro = If(Orizzontale, P.Y, P.X) + Passo * (i + 0.5F)
                Dim Dimensione = g.MeasureString(Etichette(i), Car)
                If Orizzontale Then
                    g.DrawString(Etichette(i), Car, Brushes.Black, P.X - Dimensione.Width - 4, Centro - Dimensione.Height / 2)
                Else
                    Dim Stato = g.Save()
                    g.TranslateTransform(Centro, P.Bottom + 4)
                    g.RotateTransform(Assi.AxisX.LabelStyle.Angle)
                    g.DrawString(Etichette(i), Car, Brushes.Black, If(Assi.AxisX.LabelStyle.Angle < 0, -Dimensione.Width, -Dimensione.Width / 2), 0)
                    g.Restore(Stato)
                End If
            Next

            Dim Barre = serie.Where(Function(s) s.ChartType <> SeriesChartType.Line).ToList()
            For n = 0 To serie.Count - 1
                Dim s = serie(n)
                Dim Punti As New List(Of PointF)
                For i = 0 To s.Points.Count - 1
                    Dim Colore = ColoreDi(s, s.Points(i), If(s.Points(i).Color.IsEmpty AndAlso s.Color.IsEmpty, n, i))
                    Dim v = s.Points(i).YValues(0)
                    Dim Da = Math.Min(Pos(0), Pos(v)), Lunghezza = Math.Abs(Pos(v) - Pos(0))
                    If s.ChartType = SeriesChartType.Line Then
                        Punti.Add(If(Orizzontale, New PointF(P.X + Pos(v), P.Y + Passo * (i + 0.5F)), New PointF(P.X + Passo * (i + 0.5F), P.Bottom - Pos(v))))
                        Continue For
                    End If
                    Dim Spessore = Passo * 0.7F / Barre.Count
                    Dim Inizio = Passo * i + Passo * 0.15F + Spessore * Barre.IndexOf(s)
                    Using B As New SolidBrush(Colore)
                        If Orizzontale Then
                            g.FillRectangle(B, P.X + Da, P.Y + Inizio, Lunghezza, Spessore)
                        Else
                            g.FillRectangle(B, P.X + Inizio, P.Bottom - Da - Lunghezza, Spessore, Lunghezza)
                        End If
                    End Using
                Next
                If Punti.Count > 1 Then
                    Using Linea As New Pen(ColoreDi(s, New DataPoint, n), 2)
                        g.DrawLines(Linea, Punti.ToArray())
                    End Using
                End If
            Next
        End Sub
    End Class

    Public Class PrintingManager
        Private ReadOnly Grafico As Chart

        Friend Sub New(ByVal chart As Chart)
            Grafico = chart
        End Sub

        ''' <summary>Draws the chart into a print Graphics, in the given rectangle.</summary>
        Public Sub PrintPaint(ByVal graphics As Graphics, ByVal position As Rectangle)
            Dim Stato = graphics.Save()
            graphics.SetClip(position)
            Grafico.Disegna(graphics, position)
            graphics.Restore(Stato)
        End Sub
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement

        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Axis
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
    End Class

    Public Class LabelStyle
        Public Property Angle As Integer
        Public Property Format As String = ""
    End Class

    Public Class Grid
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class Title
        Inherits ChartNamedElement

        Public Property Text As String = ""
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class TextAnnotation
        Inherits ChartNamedElement

        Public Property Text As String = ""
        Public Property X As Double
        Public Property Y As Double
        Public Property ForeColor As Color = Color.Black
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property LineColor As Color = Color.Black
        Public Property LineWidth As Integer = 1
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Public Overloads Function Add(ByVal name As String) As Series
            Dim s As New Series(name)
            Add(s)
            Return s
        End Function
    End Class

    Public Class Series
        Inherits ChartNamedElement

        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property ChartArea As String = ""
        Public Property Color As Color = Color.Empty
        Public ReadOnly Property Points As New DataPointCollection

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double() = {0}
        Public Property AxisLabel As String = ""
        Public Property Color As Color = Color.Empty
    End Class

    Public Class DataPointCollection
        Inherits ObjectModel.Collection(Of DataPoint)

        ''' <summary>A text X becomes the point's axis label, a number its X value; returns the index.</summary>
        Public Function AddXY(ByVal xValue As Object, ByVal yValue As Object) As Integer
            Dim p As New DataPoint With {.YValues = {Convert.ToDouble(yValue)}}
            If TypeOf xValue Is String Then p.AxisLabel = CStr(xValue) Else p.XValue = Convert.ToDouble(xValue)
            Add(p)
            Return Count - 1
        End Function
    End Class

End Namespace
