' Stand-in for BaiqiSoft.GridControl.MstGrid, the commercial grid control of Frm_GHInput (and of the
' grids other forms read late-bound as .GrdN.Cell(r, c).Text and .GrdN.RowCount). It is a
' DataGridView with the MstGrid members the program uses. Row 0 is the fixed header row and the
' first FixedCols columns are fixed: both are frozen, read-only and drawn in the theme colour.
Namespace BaiqiSoft.GridControl

    Public Enum FocusRectMode
        None
        Solid
    End Enum

    Public Enum DecimalSeparator
        Point
    End Enum

    Public Enum EditMask
        None
        DecimalNumber
    End Enum

    Public Enum TextAlignment
        CenterLeft
        CenterRight
    End Enum

    Public Class CellEventArgs
        Inherits EventArgs

        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Class MstGrid
        Inherits DataGridView

        Private mFocusRect As FocusRectMode = FocusRectMode.Solid
        Private mFixedCols As Integer
        Private mThemeFrom As Color = SystemColors.Control

        Public Event AfterEdit(ByVal sender As Object, ByVal e As CellEventArgs)
        Public Shadows Event CellLeave(ByVal sender As Object, ByVal e As CellEventArgs)

        Public Property AutoRedraw As Boolean = True
        Public Property DecimalSeparator As DecimalSeparator = DecimalSeparator.Point
        Public Property HighlightHeaders As Boolean
        Public Property LanguageConfig As Object
        Public Property LicenseKey As String
        Public Property ThemeCustomColorTo As Color

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            ColumnHeadersVisible = False
            RowHeadersVisible = False
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
        End Sub

        Public Property ColCount As Integer
            Get
                Return Columns.Count
            End Get
            Set(ByVal value As Integer)
                Do While Columns.Count > value
                    Columns.RemoveAt(Columns.Count - 1)
                Loop
                Do While Columns.Count < value
                    Columns.Add(New Column)
                Loop
                Fissa()
            End Set
        End Property

        Public Shadows Property RowCount As Integer
            Get
                Return MyBase.RowCount
            End Get
            Set(ByVal value As Integer)
                MyBase.RowCount = value
                Fissa()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return mFixedCols
            End Get
            Set(ByVal value As Integer)
                mFixedCols = value
                Fissa()
            End Set
        End Property

        Public Property ThemeCustomColorFrom As Color
            Get
                Return mThemeFrom
            End Get
            Set(ByVal value As Color)
                mThemeFrom = value
                Fissa()
            End Set
        End Property

        Public Property FocusRect As FocusRectMode
            Get
                Return mFocusRect
            End Get
            Set(ByVal value As FocusRectMode)
                mFocusRect = value
                Invalidate()
            End Set
        End Property

        Public Property FormatProvider As IFormatProvider
            Get
                Return DefaultCellStyle.FormatProvider
            End Get
            Set(ByVal value As IFormatProvider)
                DefaultCellStyle.FormatProvider = value
            End Set
        End Property

        Public ReadOnly Property Cell(ByVal row As Integer, ByVal col As Integer) As Cell
            Get
                Return New Cell(Me, row, col)
            End Get
        End Property

        Public ReadOnly Property Column(ByVal col As Integer) As Column
            Get
                Return CType(Columns(col), Column)
            End Get
        End Property

        ' The current cell, the first row and column scrolled into view and the text in the cell
        ' editor. Values outside the grid (as the designer sets them before the rows exist) are
        ' ignored.
        Public Property CurrentRowIndex As Integer
            Get
                Return CurrentCellAddress.Y
            End Get
            Set(ByVal value As Integer)
                Cell(value, Math.Max(CurrentCellAddress.X, 0)).SetFocus()
            End Set
        End Property

        Public Property CurrentColIndex As Integer
            Get
                Return CurrentCellAddress.X
            End Get
            Set(ByVal value As Integer)
                Cell(Math.Max(CurrentCellAddress.Y, 0), value).SetFocus()
            End Set
        End Property

        Public Property TopRow As Integer
            Get
                Return FirstDisplayedScrollingRowIndex
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < MyBase.RowCount AndAlso Not Rows(value).Frozen Then FirstDisplayedScrollingRowIndex = value
            End Set
        End Property

        Public Property LeftCol As Integer
            Get
                Return FirstDisplayedScrollingColumnIndex
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < Columns.Count AndAlso Not Columns(value).Frozen Then FirstDisplayedScrollingColumnIndex = value
            End Set
        End Property

        Public Property EditText As String
            Get
                Return If(Editor Is Nothing, Nothing, Editor.Text)
            End Get
            Set(ByVal value As String)
                If Editor IsNot Nothing Then Editor.Text = value
            End Set
        End Property

        Public Property EditSelectedText As String
            Get
                Return If(Editor Is Nothing, Nothing, Editor.SelectedText)
            End Get
            Set(ByVal value As String)
                If Editor IsNot Nothing AndAlso value IsNot Nothing Then Editor.SelectedText = value
            End Set
        End Property

        Public Property EditSelectionStart As Integer
            Get
                Return If(Editor Is Nothing, 0, Editor.SelectionStart)
            End Get
            Set(ByVal value As Integer)
                If Editor IsNot Nothing Then Editor.SelectionStart = value
            End Set
        End Property

        Public Property EditSelectionLength As Integer
            Get
                Return If(Editor Is Nothing, 0, Editor.SelectionLength)
            End Get
            Set(ByVal value As Integer)
                If Editor IsNot Nothing Then Editor.SelectionLength = value
            End Set
        End Property

        Private ReadOnly Property Editor As TextBox
            Get
                Return TryCast(EditingControl, TextBox)
            End Get
        End Property

        ' Row 0 and the first FixedCols columns are headers: frozen, not editable, theme coloured.
        Private Sub Fissa()
            For c As Integer = 0 To Columns.Count - 1
                Dim fissa As Boolean = c < mFixedCols
                Columns(c).Frozen = fissa
                Columns(c).ReadOnly = fissa
                Columns(c).DefaultCellStyle.BackColor = If(fissa, mThemeFrom, Color.Empty)
            Next
            If MyBase.RowCount > 0 Then
                Rows(0).Frozen = True
                Rows(0).ReadOnly = True
                Rows(0).DefaultCellStyle.BackColor = mThemeFrom
            End If
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellEndEdit(e)
            RaiseEvent AfterEdit(Me, New CellEventArgs(e.RowIndex, e.ColumnIndex))
        End Sub

        Protected Overrides Sub OnCellLeave(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellLeave(e)
            RaiseEvent CellLeave(Me, New CellEventArgs(e.RowIndex, e.ColumnIndex))
        End Sub

        ' A DecimalNumber column takes digits, a minus sign and the decimal separator only.
        Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            RemoveHandler e.Control.KeyPress, AddressOf FiltraTasti
            If Column(CurrentCellAddress.X).EditMask = EditMask.DecimalNumber Then AddHandler e.Control.KeyPress, AddressOf FiltraTasti
        End Sub

        Private Sub FiltraTasti(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = "-"c OrElse e.KeyChar = "."c) Then e.Handled = True
        End Sub

        Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If mFocusRect = FocusRectMode.Solid AndAlso e.RowIndex = CurrentCellAddress.Y AndAlso e.ColumnIndex = CurrentCellAddress.X Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                Dim r As Rectangle = e.CellBounds
                r.Width -= 2
                r.Height -= 2
                e.Graphics.DrawRectangle(New Pen(ForeColor, 2), r)
                e.Handled = True
            End If
        End Sub
    End Class

    ' A column of MstGrid: the width comes from DataGridViewColumn.
    Public Class Column
        Inherits DataGridViewTextBoxColumn

        Private mAlignment As TextAlignment = TextAlignment.CenterLeft

        Public Property EditMask As EditMask

        Public Property Alignment As TextAlignment
            Get
                Return mAlignment
            End Get
            Set(ByVal value As TextAlignment)
                mAlignment = value
                DefaultCellStyle.Alignment = If(value = TextAlignment.CenterRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleLeft)
            End Set
        End Property

        Public Overrides Function Clone() As Object
            Dim c As Column = CType(MyBase.Clone(), Column)
            c.EditMask = EditMask
            c.Alignment = Alignment
            Return c
        End Function
    End Class

    ' One cell of MstGrid, by row and column. Text is never Nothing: an empty cell gives "".
    Public Class Cell
        Private ReadOnly mGrid As MstGrid
        Private ReadOnly mRow As Integer
        Private ReadOnly mCol As Integer

        Friend Sub New(ByVal grid As MstGrid, ByVal row As Integer, ByVal col As Integer)
            mGrid = grid
            mRow = row
            mCol = col
        End Sub

        Private ReadOnly Property Dgv As DataGridViewCell
            Get
                Return mGrid.Rows(mRow).Cells(mCol)
            End Get
        End Property

        Public Property Text As String
            Get
                Return If(Dgv.Value Is Nothing, "", CStr(Dgv.Value))
            End Get
            Set(ByVal value As String)
                Dgv.Value = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return Dgv.Style.BackColor
            End Get
            Set(ByVal value As Color)
                Dgv.Style.BackColor = value
            End Set
        End Property

        ' Makes this the current cell; a cell outside the grid leaves the current cell as it is.
        Public Sub SetFocus()
            If mRow >= 0 AndAlso mRow < mGrid.RowCount AndAlso mCol >= 0 AndAlso mCol < mGrid.ColCount AndAlso mGrid.Columns(mCol).Visible Then
                mGrid.CurrentCell = Dgv
            End If
        End Sub
    End Class

End Namespace
