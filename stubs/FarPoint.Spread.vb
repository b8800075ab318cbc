' Stand-in for the sheet model of the FarPoint Spread for Windows Forms control (sheets, cells, rows,
' columns, headers, cell types, cell ranges, print settings): only the members that the Reports form
' calls. Not the vendor's code.
Imports System.Globalization

Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum CellVerticalAlignment
        Center = 2
    End Enum

    Public Enum ClipboardOptions
        NoHeaders = 1
    End Enum

    Public Enum SelectionBlockOptions
        Cells = 1
    End Enum

    ' The designer only casts numbers to these.
    Public Enum TabStripButtonPolicy
        Policy1 = 1
    End Enum

    Public Enum TabStripPolicy
        Policy0 = 0
    End Enum

    ' Print settings of a sheet; FpSpread.PrintSheet reads them.
    Public Class PrintInfo
        ' Page size in hundredths of an inch; Nothing keeps the printer's default.
        Public Property PaperSize As System.Drawing.Printing.PaperSize
        ' Ask with a PrintDialog before printing (after the preview, if any).
        Public Property ShowPrintDialog As Boolean
        Public Property AbortMessage As String = ""
        ' Show a PrintPreviewDialog first.
        Public Property Preview As Boolean
    End Class

    Public Class TabStrip
        Public Property ButtonPolicy As TabStripButtonPolicy
    End Class

    ' One cell of a sheet. Text and Value go together: setting one sets the other.
    Public Class Cell
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _row As Integer
        Private ReadOnly _column As Integer
        Private _text As String = ""
        Private _value As Object

        Friend Sub New(sheet As SheetView, row As Integer, column As Integer)
            _sheet = sheet : _row = row : _column = column
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                ' A number typed into a number or currency cell is kept as a number.
                Dim d As Double
                If _text = "" Then
                    _value = Nothing
                ElseIf SheetView.IsNumberType(_sheet.EffectiveCellType(Me, _row, _column)) AndAlso SheetView.TryNumber(_text, d) Then
                    _value = d
                Else
                    _value = _text
                End If
                _sheet.Touch()
            End Set
        End Property

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                _text = If(value Is Nothing OrElse IsDBNull(value), "", Convert.ToString(value))
                _sheet.Touch()
            End Set
        End Property

        Public Property BackColor As Color = Color.Empty
        Public Property Border As Global.FarPoint.Win.ComplexBorder
        Public Property CellType As Object
        Public Property ColumnSpan As Integer = 1
        Public Property Font As Font
        Public Property HorizontalAlignment As CellHorizontalAlignment?
        Public Property VerticalAlignment As CellVerticalAlignment?
        Public Property Locked As Boolean
        ''' <summary>
        ''' This stub stores ParseFormatInfo and ParseFormatString but never reads them, because the
        ''' Text setter parses with the current culture. The real Spread cell uses them to turn
        ''' typed text into a value.
        ''' </summary>
        Public Property ParseFormatInfo As IFormatProvider
        Public Property ParseFormatString As String
        Public Property Tag As Object
    End Class

    ' The cells of a sheet: Cells(row, column) and Cells.Get(row, column). Cells are made on first use.
    Public Class Cells
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _store As New Dictionary(Of Long, Cell)

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return [Get](row, column)
            End Get
        End Property

        Public Function [Get](row As Integer, column As Integer) As Cell
            If row < 0 Then Throw New ArgumentOutOfRangeException("row")
            If column < 0 Then Throw New ArgumentOutOfRangeException("column")
            Dim cell As Cell = Nothing
            If Not _store.TryGetValue(Key(row, column), cell) Then
                cell = New Cell(_sheet, row, column)
                _store(Key(row, column)) = cell
            End If
            Return cell
        End Function

        ' The cell if it was ever used, else Nothing (does not make one).
        Friend Function Find(row As Integer, column As Integer) As Cell
            Dim cell As Cell = Nothing
            _store.TryGetValue(Key(row, column), cell)
            Return cell
        End Function

        Friend Function Used() As IEnumerable(Of KeyValuePair(Of Long, Cell))
            Return _store
        End Function

        Friend Shared Function Key(row As Integer, column As Integer) As Long
            Return (CLng(row) << 20) Or CLng(column)
        End Function
    End Class

    Public Class Column
        Friend Sheet As SheetView
        Private _width As Single
        Private _visible As Boolean = True

        Friend Sub New(sheet As SheetView, width As Single)
            Me.Sheet = sheet : _width = width
        End Sub

        Public Property Width As Single
            Get
                Return _width
            End Get
            Set(value As Single)
                _width = Math.Max(0, value)
                If Sheet IsNot Nothing Then Sheet.Touch()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Sheet IsNot Nothing Then Sheet.Touch()
            End Set
        End Property

        Public Property CellType As Object
        Public Property HorizontalAlignment As CellHorizontalAlignment?
        Public Property VerticalAlignment As CellVerticalAlignment?
        Public Property Locked As Boolean
        Public Property Resizable As Boolean = True
    End Class

    Public Class Row
        Friend Sheet As SheetView
        Private _height As Single

        Friend Sub New(sheet As SheetView, height As Single)
            Me.Sheet = sheet : _height = height
        End Sub

        Public Property Height As Single
            Get
                Return _height
            End Get
            Set(value As Single)
                _height = Math.Max(0, value)
                If Sheet IsNot Nothing Then Sheet.Touch()
            End Set
        End Property

        Public Property CellType As Object
        Public Property Locked As Boolean
    End Class

    ' Rows or columns of a sheet or of a header: Item(i) and Get(i), made on first use.
    Public Class Lines(Of T)
        Private ReadOnly _list As New List(Of T)
        Private ReadOnly _make As Func(Of T)

        Friend Sub New(count As Integer, make As Func(Of T))
            _make = make
            Resize(count)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return [Get](index)
            End Get
        End Property

        Public Function [Get](index As Integer) As T
            If index < 0 Then Throw New ArgumentOutOfRangeException("index")
            If _list.Count <= index Then Resize(index + 1)
            Return _list(index)
        End Function

        Friend Sub Resize(count As Integer)
            If _list.Count > count Then _list.RemoveRange(count, _list.Count - count)
            Do While _list.Count < count
                _list.Add(_make())
            Loop
        End Sub
    End Class

    ' Columns of a sheet or of its row header: Columns(c), Columns.Get(c), Columns.Default.
    Public Class Columns
        Inherits Lines(Of Column)

        Friend Sub New(sheet As SheetView, count As Integer, defaultWidth As Single)
            MyBase.New(count, Function() New Column(sheet, defaultWidth))
            Me.Default = New Column(Nothing, defaultWidth)
        End Sub

        ' Settings shared by the columns (the designer sets Resizable on the row header's).
        Public ReadOnly Property [Default] As Column
    End Class

    ' Rows of a sheet or of its column header: Rows(r), Rows.Get(r).
    Public Class Rows
        Inherits Lines(Of Row)

        Friend Sub New(sheet As SheetView, count As Integer, defaultHeight As Single)
            MyBase.New(count, Function() New Row(sheet, defaultHeight))
        End Sub
    End Class

    Public Class RowHeader
        Public ReadOnly Property Columns As New Columns(Nothing, 1, 30)
    End Class

    Public Class ColumnHeader
        Public ReadOnly Property Rows As New Rows(Nothing, 1, 20)
        Public Property Visible As Boolean = True
    End Class

    ' One sheet: its cells, rows, columns, headers, drawings (charts) and print settings.
    Public Class SheetView
        Implements System.ComponentModel.ISupportInitialize

        Friend Owner As FpSpread
        Private _rowCount As Integer
        Private _columnCount As Integer
        Private _cells As Cells
        Private _rows As Rows
        Private _columns As Columns
        Private _rowHeader As RowHeader
        Private _columnHeader As ColumnHeader
        Private _drawingContainer As Global.FarPoint.Win.Spread.DrawingSpace.DrawingContainer

        Public Sub New()
            Reset()
        End Sub

        ' Back to an empty sheet with default sizes.
        Public Sub Reset()
            ' A new or reset sheet has no rows and no columns in this stub, while a new sheet of
            ' the real Spread control starts with 500 rows and 26 columns.
            _rowCount = 0 : _columnCount = 0
            _cells = New Cells(Me)
            _rows = New Rows(Me, 0, 20)
            _columns = New Columns(Me, 0, 60)
            _rowHeader = New RowHeader()
            _columnHeader = New ColumnHeader()
            _drawingContainer = New Global.FarPoint.Win.Spread.DrawingSpace.DrawingContainer()
            PrintInfo = New PrintInfo()
            SheetName = "Sheet"
            FrozenRowCount = 0
            ActiveRowIndex = 0
            Touch()
        End Sub

        Public Property SheetName As String
        Public Property ReferenceStyle As Global.FarPoint.Win.Spread.Model.ReferenceStyle
        Public Property FrozenRowCount As Integer
        Public Property ActiveRowIndex As Integer
        Public Property PrintInfo As PrintInfo

        Public ReadOnly Property RowHeader As RowHeader
            Get
                Return _rowHeader
            End Get
        End Property

        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Return _columnHeader
            End Get
        End Property

        Public ReadOnly Property DrawingContainer As Global.FarPoint.Win.Spread.DrawingSpace.DrawingContainer
            Get
                Return _drawingContainer
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return _cells
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return _columns
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return _rowCount
            End Get
            Set(value As Integer)
                _rowCount = Math.Max(0, value)
                _rows.Resize(_rowCount)
                Touch()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return _columnCount
            End Get
            Set(value As Integer)
                _columnCount = Math.Max(0, value)
                _columns.Resize(_columnCount)
                Touch()
            End Set
        End Property

        Public Sub SetColumnVisible(column As Integer, visible As Boolean)
            _columns.Get(column).Visible = visible
        End Sub

        Private Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Touch()
        End Sub

        ' ---- helpers for drawing, printing and saving ----

        Friend Sub Touch()
            If Owner IsNot Nothing Then Owner.SheetChanged(Me)
        End Sub

        Friend Function EffectiveCellType(cell As Cell, row As Integer, column As Integer) As Object
            If cell IsNot Nothing AndAlso cell.CellType IsNot Nothing Then Return cell.CellType
            If row < _rowCount AndAlso _rows.Get(row).CellType IsNot Nothing Then Return _rows.Get(row).CellType
            If column < _columnCount Then Return _columns.Get(column).CellType
            Return Nothing
        End Function

        Friend Shared Function IsNumberType(cellType As Object) As Boolean
            Return TypeOf cellType Is Global.FarPoint.Win.Spread.CellType.NumberCellType OrElse
                   TypeOf cellType Is Global.FarPoint.Win.Spread.CellType.CurrencyCellType
        End Function

        Friend Shared Function TryNumber(text As String, ByRef d As Double) As Boolean
            If text Is Nothing OrElse text.Trim() = "" Then Return False
            Return Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d)
        End Function

        ' The text as the grid shows it: numbers in number and currency cells with their decimal places.
        Friend Function DisplayText(cell As Cell, row As Integer, column As Integer) As String
            If cell Is Nothing Then Return ""
            Dim t As String = cell.Text
            Dim d As Double
            If t = "" OrElse Not TryNumber(t, d) Then Return t
            Dim ct As Object = EffectiveCellType(cell, row, column)
            If TypeOf ct Is Global.FarPoint.Win.Spread.CellType.NumberCellType Then
                Return d.ToString("F" & Math.Max(0, CType(ct, Global.FarPoint.Win.Spread.CellType.NumberCellType).DecimalPlaces))
            ElseIf TypeOf ct Is Global.FarPoint.Win.Spread.CellType.CurrencyCellType Then
                Dim places = Math.Max(0, CType(ct, Global.FarPoint.Win.Spread.CellType.CurrencyCellType).DecimalPlaces)
                ' The invariant culture's currency sign is a placeholder; then show the plain amount.
                If CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol = ChrW(&HA4) Then Return d.ToString("N" & places)
                Return d.ToString("C" & places)
            End If
            Return t
        End Function

        Friend Function EffectiveAlignment(cell As Cell, row As Integer, column As Integer) As StringAlignment
            Dim a As CellHorizontalAlignment? = Nothing
            If cell IsNot Nothing Then a = cell.HorizontalAlignment
            If Not a.HasValue AndAlso column < _columnCount Then a = _columns.Get(column).HorizontalAlignment
            If a.HasValue Then
                Select Case a.Value
                    Case CellHorizontalAlignment.Center : Return StringAlignment.Center
                    Case CellHorizontalAlignment.Right : Return StringAlignment.Far
                    Case Else : Return StringAlignment.Near
                End Select
            End If
            Dim d As Double
            If cell IsNot Nothing AndAlso IsNumberType(EffectiveCellType(cell, row, column)) AndAlso TryNumber(cell.Text, d) Then Return StringAlignment.Far
            Return StringAlignment.Near
        End Function

        Friend Function WordWrap(cell As Cell, row As Integer, column As Integer) As Boolean
            Dim ct = TryCast(EffectiveCellType(cell, row, column), Global.FarPoint.Win.Spread.CellType.TextCellType)
            Return ct IsNot Nothing AndAlso ct.WordWrap
        End Function

        ' Top of a row in sheet pixels (row 0 at 0).
        Friend Function RowTop(row As Integer) As Single
            Dim y As Single = 0
            For r As Integer = 0 To Math.Min(row, _rowCount) - 1
                y += _rows.Get(r).Height
            Next
            Return y
        End Function

        ' Width of the visible columns in sheet pixels.
        Friend Function VisibleWidth() As Single
            Dim w As Single = 0
            For c As Integer = 0 To _columnCount - 1
                If _columns.Get(c).Visible Then w += _columns.Get(c).Width
            Next
            Return w
        End Function

        ' Last row holding text in a visible column, or -1.
        Friend Function LastUsedRow() As Integer
            Dim last As Integer = -1
            For Each kv In _cells.Used()
                Dim r = CInt(kv.Key >> 20), c = CInt(kv.Key And &HFFFFFL)
                If r < _rowCount AndAlso c < _columnCount AndAlso r > last AndAlso kv.Value.Text <> "" AndAlso _columns.Get(c).Visible Then last = r
            Next
            Return last
        End Function
    End Class

    ' The sheets of an FpSpread: Sheets(i), Sheets.Count, Sheets.AddRange.
    Public Class SheetViewCollection
        Private ReadOnly _owner As FpSpread
        Private ReadOnly _list As New List(Of SheetView)

        Friend Sub New(owner As FpSpread)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As SheetView
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub AddRange(sheets As SheetView())
            For Each s In sheets
                s.Owner = _owner
                _list.Add(s)
            Next
            _owner.SheetsChanged()
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread.CellType

    Public Enum DateTimeEditorValue
        DateTime = 1
    End Enum

    ' The designer only casts numbers to this.
    Public Enum DateTimeFormat
        Format4 = 4
    End Enum

    Public Class TextCellType
        Public Property [Static] As Boolean
        Public Property WordWrap As Boolean
    End Class

    Public Class NumberCellType
        Public Property DecimalPlaces As Integer = 2
        Public Property MaximumValue As Double = Double.MaxValue
        Public Property MinimumValue As Double = Double.MinValue
        Public Property [Static] As Boolean
    End Class

    Public Class CurrencyCellType
        Public Property DecimalPlaces As Integer = 2
        Public Property MinimumValue As Decimal = Decimal.MinValue
    End Class

    Public Class DateTimeCellType
        Public Property Calendar As System.Globalization.Calendar
        Public Property CalendarSurroundingDaysColor As Color
        Public Property DateDefault As Date
        Public Property DateTimeFormat As DateTimeFormat
        Public Property EditorValue As DateTimeEditorValue
        Public Property MaximumTime As TimeSpan
        Public Property [Static] As Boolean
        Public Property TimeDefault As Date
    End Class

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1 = 0
        R1C1 = 1
    End Enum

    Public Enum IncludeHeaders
        BothCustomOnly = 3
    End Enum

    ' A block of cells, zero-based. Parse reads A1 style text: "J1:J5", "$K$1:$K$30", "B2".
    Public Class CellRange
        Private ReadOnly _row, _column, _rowCount, _columnCount As Integer

        Friend Sub New(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            _row = row : _column = column : _rowCount = rowCount : _columnCount = columnCount
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return _column
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return _rowCount
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return _columnCount
            End Get
        End Property

        ' "J1:J0" (no rows) gives RowCount 0 rather than an error.
        Public Shared Function Parse(text As String) As CellRange
            If text Is Nothing Then Throw New ArgumentNullException("text")
            Dim parts = text.Trim().Split(":"c)
            If parts.Length > 2 Then Throw New FormatException("Not a cell range: " & text)
            Dim r1, c1, r2, c2 As Integer
            ParseRef(parts(0), r1, c1)
            If parts.Length = 2 Then ParseRef(parts(1), r2, c2) Else r2 = r1 : c2 = c1
            If r2 >= 0 AndAlso r2 < r1 Then
                Dim t = r1 : r1 = r2 : r2 = t
            End If
            Return New CellRange(r1, Math.Min(c1, c2), Math.Max(0, r2 - r1 + 1), Math.Abs(c2 - c1) + 1)
        End Function

        Private Shared Sub ParseRef(text As String, ByRef row As Integer, ByRef column As Integer)
            Dim s = text.Trim().Replace("$", "").ToUpperInvariant()
            Dim i As Integer = 0
            column = 0
            Do While i < s.Length AndAlso s(i) >= "A"c AndAlso s(i) <= "Z"c
                column = column * 26 + (AscW(s(i)) - AscW("A"c) + 1)
                i += 1
            Loop
            Dim n As Integer
            If i = 0 OrElse i = s.Length OrElse Not Integer.TryParse(s.Substring(i), NumberStyles.None, CultureInfo.InvariantCulture, n) Then
                Throw New FormatException("Not a cell reference: " & text)
            End If
            column -= 1
            row = n - 1
        End Sub
    End Class

End Namespace

Namespace FarPoint.Win.Spread.DrawingSpace

    Public Enum Moving
        None = 0
    End Enum

    ' What is drawn over a sheet (here: its charts).
    Public Class DrawingContainer
        Public ReadOnly Property ContainedObjects As New List(Of Object)
        Public Property FlipHorizontal As Boolean
        Public Property FlipVertical As Boolean
    End Class

End Namespace
