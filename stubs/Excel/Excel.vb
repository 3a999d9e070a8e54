' Stand-in for Excel automation (Microsoft.Office.Interop.Excel, not to be had): the members the program
' calls, early- and late-bound (CreateObject("Excel.Application") finds Application by its ProgId). It reads
' and writes workbooks through ClosedXML; Visible, DisplayAlerts and ScreenUpdating show nothing.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property Workbooks As Workbooks

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ' Excel's active workbook is the one opened or added last.
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Items.LastOrDefault()
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return ActiveWorkbook.ActiveSheet.Cells
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return ActiveWorkbook.ActiveSheet.Range(Cell1, Cell2)
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Close()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly App As Application
        Friend ReadOnly Items As New List(Of Workbook)

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ' A new workbook has one sheet, named as Italian Excel names it.
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim xl As New XLWorkbook()
            xl.Worksheets.Add("Foglio1")
            Return Adopt(xl)
        End Function

        ' Reads .xlsx/.xlsm files; ClosedXML cannot read the old binary .xls format.
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            ' UpdateLinks and ReadOnly are ignored, while Excel honours both when it opens the
            ' file.
            Return Adopt(New XLWorkbook(Filename))
        End Function

        Public Sub Close()
            Items.Clear()
        End Sub

        Private Function Adopt(xl As XLWorkbook) As Workbook
            Dim wb As New Workbook(App, xl)
            Items.Add(wb)
            Return wb
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly Xl As XLWorkbook
        Friend Active As IXLWorksheet
        Private Made As Integer

        Friend Sub New(app As Application, xl As XLWorkbook)
            Me.App = app
            Me.Xl = xl
            Active = xl.Worksheet(1)
            Made = xl.Worksheets.Count
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return New Worksheet(Me, Active)
            End Get
        End Property

        Public Sub SaveAs(Filename As Object)
            Xl.SaveAs(CStr(Filename))
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is written, unlike Excel, which saves first when
            ' it is True.
            App.Workbooks.Items.Remove(Me)
        End Sub

        ' Sheets.Add: a new sheet before the active one, which it becomes.
        Friend Function NewSheet() As Worksheet
            Dim name As String
            Do
                Made += 1
                name = "Foglio" & Made
            Loop While Xl.Worksheets.Contains(name)
            Active = Xl.Worksheets.Add(name, Active.Position)
            Return ActiveSheet
        End Function
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        ' By 1-based position, or by name when the index is text.
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return New Worksheet(Book, Book.Xl.Worksheet(CStr(Index)))
                Return New Worksheet(Book, Book.Xl.Worksheet(CInt(Index)))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.Xl.Worksheets.Count
            End Get
        End Property

        Public Function Add() As Worksheet
            Return Book.NewSheet()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Book.Xl.Worksheets.OrderBy(Function(w) w.Position).Select(Function(w) New Worksheet(Book, w)).GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Ws As IXLWorksheet

        Friend Sub New(book As Workbook, ws As IXLWorksheet)
            Me.Book = book
            Me.Ws = ws
        End Sub

        Public Property Name As String
            Get
                Return Ws.Name
            End Get
            Set(value As String)
                Ws.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                ' The whole-sheet block of cells stands in for the columns, so Columns(i) with a
                ' single index is not there, while Excel gives a Range whose items are whole
                ' columns.
                Return Cells
            End Get
        End Property

        ' From the first to the last cell holding something (A1 on an empty sheet).
        Public ReadOnly Property UsedRange As Range
            Get
                Dim used = Ws.RangeUsed()
                If used Is Nothing Then Return New Range(Me, 1, 1, 1, 1)
                Dim a = used.RangeAddress
                Return New Range(Me, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber, a.LastAddress.RowNumber, a.LastAddress.ColumnNumber)
            End Get
        End Property

        ' Cell1 is an address ("A1", "C1:C1") or a Range; with Cell2, the block spanning both.
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a As IXLRangeAddress
                If TypeOf Cell1 Is Range Then a = DirectCast(Cell1, Range).Xl.RangeAddress Else a = Ws.Range(CStr(Cell1)).RangeAddress
                Dim r As New Range(Me, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber, a.LastAddress.RowNumber, a.LastAddress.ColumnNumber)
                If Cell2 Is Nothing Then Return r
                Dim b = Range(Cell2)
                Return New Range(Me, Math.Min(r.R1, b.R1), Math.Min(r.C1, b.C1), Math.Max(r.R2, b.R2), Math.Max(r.C2, b.C2))
            End Get
        End Property

        Public Sub Delete()
            Dim wasActive = Book.Active Is Ws
            Ws.Delete()
            ' The first sheet becomes active, while Excel activates a sheet next to the deleted
            ' one. DisplayAlerts is not read either, so no confirmation is asked.
            If wasActive Then Book.Active = Book.Xl.Worksheet(1)
        End Sub

        Public Sub SaveAs(Filename As Object)
            Book.SaveAs(Filename)
        End Sub

        ' ClosedXML 0.95 writes no charts: the chart is kept only while the program holds it.
        Public Function ChartObjects() As ChartObjects
            Return New ChartObjects()
        End Function
    End Class

    ' A block of cells R1..R2 x C1..C2 on a sheet; Cells(r, c) count from its top-left cell.
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.Sheet = sheet : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
        End Sub

        Friend ReadOnly Property Xl As IXLRange
            Get
                Return Sheet.Ws.Range(R1, C1, R2, C2)
            End Get
        End Property

        ' Reading gives the cell; assigning sets its value, as Range._Default does.
        Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Dim r = R1 + CInt(RowIndex) - 1, c = C1 + CInt(ColumnIndex) - 1
                Return New Range(Sheet, r, c, r, c)
            End Get
            Set(value As Object)
                DirectCast(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        ' Only Rows.Count is read: the number of rows of the block.
        Public ReadOnly Property Rows As RangeRows
            Get
                Return New RangeRows With {.Count = R2 - R1 + 1}
            End Get
        End Property

        Public Function Resize(RowSize As Object, ColumnSize As Object) As Range
            Return New Range(Sheet, R1, C1, R1 + CInt(RowSize) - 1, C1 + CInt(ColumnSize) - 1)
        End Function

        ' Value of the top-left cell: Nothing when empty, else Double, Date, Boolean or String. Assigning a
        ' 2-D array fills the block from it (elements beyond the block are ignored), anything else fills
        ' every cell.
        Public Property Value As Object
            Get
                ' Only the top-left cell is read even for a larger block, while Excel returns a
                ' 2-D array of all its values.
                Dim cell = Sheet.Ws.Cell(R1, C1)
                If cell.IsEmpty() Then Return Nothing
                Try
                    Return cell.Value
                Catch ex As Exception
                    Return cell.CachedValue
                End Try
            End Get
            Set(value As Object)
                Dim arr = TryCast(value, Array)
                For r = R1 To R2
                    For c = C1 To C2
                        If arr Is Nothing Then
                            Put(Sheet.Ws.Cell(r, c), value)
                        ElseIf arr.Rank = 2 AndAlso r - R1 <= arr.GetUpperBound(0) - arr.GetLowerBound(0) AndAlso c - C1 <= arr.GetUpperBound(1) - arr.GetLowerBound(1) Then
                            Put(Sheet.Ws.Cell(r, c), arr.GetValue(arr.GetLowerBound(0) + r - R1, arr.GetLowerBound(1) + c - C1))
                        End If
                    Next
                Next
            End Set
        End Property

        Public WriteOnly Property Value2 As Object
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Public WriteOnly Property Formula As Object
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        ' The program writes Italian Excel's SOMMA with R1C1 references.
        Public WriteOnly Property FormulaLocal As Object
            Set(value As Object)
                Dim s = TryCast(value, String)
                ' Only SOMMA is turned into its English name, while Excel reads every function
                ' name and separator of its locale.
                If s IsNot Nothing AndAlso s.StartsWith("=") Then value = Regex.Replace(s, "\bSOMMA\(", "SUM(", RegexOptions.IgnoreCase).Replace(";", ",")
                Me.Value = value
            End Set
        End Property

        ' Text is read as Excel reads what is typed: "=..." a formula (A1 or R1C1), "'..." text, else a
        ' number or a date (en-US, as Excel automation parses) when it reads as one.
        Private Shared Sub Put(cell As IXLCell, v As Object)
            Dim s = TryCast(v, String), d As Double, t As Date
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                cell.Clear(XLClearOptions.Contents)
            ElseIf s Is Nothing Then
                cell.SetValue(v)
            ElseIf s.StartsWith("=") AndAlso Regex.IsMatch(s, "\bR(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?\b") Then
                cell.FormulaR1C1 = s.Substring(1)
            ElseIf s.StartsWith("=") Then
                cell.FormulaA1 = s.Substring(1)
            ElseIf s.StartsWith("'") Then
                cell.SetValue(s.Substring(1))
            ElseIf Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                cell.SetValue(d)
            ElseIf s.Trim() <> "" AndAlso Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then
                cell.SetValue(t)
            Else
                cell.SetValue(s)
            End If
        End Sub

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public Sub BorderAround(Optional LineStyle As Object = 1)
            Xl.Style.Border.OutsideBorder = Border.StyleOf(LineStyle)
        End Sub

        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                Sheet.Ws.Columns(C1, C2).Width = CDbl(value)
            End Set
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(value As Object)
                Xl.Style.NumberFormat.Format = CStr(value)
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ' Widths fitted to the contents, up to the last used column.
        Public Sub AutoFit()
            Dim last = Sheet.Ws.LastColumnUsed()
            If last Is Nothing Then Return
            For c = C1 To Math.Min(C2, last.ColumnNumber())
                Sheet.Ws.Column(c).AdjustToContents()
            Next
        End Sub
    End Class

    Public Class Borders
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        ' XlBordersIndex: 7 left, 8 top, 9 bottom, 10 right, 11 inside vertical, 12 inside horizontal.
        Default Public ReadOnly Property Item(Index As Object) As Border
            Get
                Return New Border(Owner, CInt(Index))
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly Owner As Range
        Private ReadOnly Index As Integer

        Friend Sub New(owner As Range, index As Integer)
            Me.Owner = owner
            Me.Index = index
        End Sub

        ' XlLineStyle: 1 continuous, -4119 double, -4142 none; others drawn continuous.
        Friend Shared Function StyleOf(lineStyle As Object) As XLBorderStyleValues
            Select Case CInt(lineStyle)
                Case -4119 : Return XLBorderStyleValues.Double
                Case -4142 : Return XLBorderStyleValues.None
                Case Else : Return XLBorderStyleValues.Thin
            End Select
        End Function

        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                Dim s = StyleOf(value), o = Owner, ws = o.Sheet.Ws
                Select Case Index
                    Case 7 : ws.Range(o.R1, o.C1, o.R2, o.C1).Style.Border.LeftBorder = s
                    Case 8 : ws.Range(o.R1, o.C1, o.R1, o.C2).Style.Border.TopBorder = s
                    Case 9 : ws.Range(o.R2, o.C1, o.R2, o.C2).Style.Border.BottomBorder = s
                    Case 10 : ws.Range(o.R1, o.C2, o.R2, o.C2).Style.Border.RightBorder = s
                    Case 11 : If o.C2 > o.C1 Then ws.Range(o.R1, o.C1, o.R2, o.C2 - 1).Style.Border.RightBorder = s
                    Case 12 : If o.R2 > o.R1 Then ws.Range(o.R1, o.C1, o.R2 - 1, o.C2).Style.Border.BottomBorder = s
                End Select
            End Set
        End Property
    End Class

    Public Class Font
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        Public WriteOnly Property Bold As Object
            Set(value As Object)
                Owner.Xl.Style.Font.Bold = CBool(value)
            End Set
        End Property
    End Class

    Public Class ChartObjects
        Public Function Add(Left As Double, Top As Double, Width As Double, Height As Double) As ChartObject
            Return New ChartObject()
        End Function
    End Class

    Public Class ChartObject
        Public ReadOnly Property Chart As New Chart()
    End Class

    Public Class Chart
        Public Property ChartType As XlChartType
        Public ReadOnly Property ChartTitle As New ChartTitle()
        Friend Source As Range

        Public Sub SetSourceData(Source As Range)
            Me.Source = Source
        End Sub
    End Class

    Public Class ChartTitle
        Public Property Text As String
    End Class

    Public Enum XlChartType
        xl3DPieExploded = 70
    End Enum

    Public Class RangeRows
        Public Property Count As Integer
    End Class

End Namespace
