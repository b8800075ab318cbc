' Stand-in for the chart parts of the FarPoint Spread for Windows Forms control (FarPoint.Win.Chart and
' FarPoint.Win.Spread.Chart): only the members that the Reports form calls. Not the vendor's code.
' A chart is drawn as a plain line chart: title, axes, lines, category labels and a legend; 3-D walls,
' lights and projection are kept as set and not drawn.
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Chart

Namespace FarPoint.Win.Chart

    ' The four padding widths of a chart area.
    Public Structure PaddingF
        Private ReadOnly _left, _top, _right, _bottom As Single

        Public Sub New(left As Single, top As Single, right As Single, bottom As Single)
            _left = left : _top = top : _right = right : _bottom = bottom
        End Sub
    End Structure

    ' What a chart holds: plot areas (with their series), legends and labels (titles).
    Public Class ChartModel
        Public ReadOnly Property PlotAreas As New List(Of PlotArea)
        Public ReadOnly Property LegendAreas As New List(Of LegendArea)
        Public ReadOnly Property LabelAreas As New List(Of LabelArea)
    End Class

    Public MustInherit Class PlotArea
    End Class

    ' A plot area with value (Y) axes; Location and Size are fractions of the chart.
    Public Class YPlotArea
        Inherits PlotArea

        Public Property Location As PointF = New PointF(0.2F, 0.2F)
        Public Property Size As SizeF = New SizeF(0.6F, 0.6F)
        Public ReadOnly Property Series As New List(Of Series)
        Public Property XAxis As IndexAxis = New IndexAxis()
        Public ReadOnly Property YAxes As New List(Of ValueAxis) From {New ValueAxis()}
        Public Property ZAxis As IndexAxis = New IndexAxis()
        ' 3-D settings: kept, not drawn.
        Public Property BackWall As Wall
        Public Property BottomWall As Wall
        Public Property SideWall As Wall
        Public Property Elevation As Single
        Public Property Rotation As Single
        Public Property GlobalAmbientLight As Color
        Public ReadOnly Property Lights As New List(Of Light)
        Public Property Projection As Object
    End Class

    Public MustInherit Class Series
        Public Property SeriesName As String = ""
    End Class

    ' A list of series points plus where the designer says they come from.
    Public Class SeriesData(Of T)
        Inherits List(Of T)

        Public Property DataSource As Object
        Public Property DataField As String = ""
    End Class

    Public Class LineSeries
        Inherits Series

        Public ReadOnly Property CategoryNames As New SeriesData(Of String)
        Public ReadOnly Property Values As New SeriesData(Of Double)
        Public Property LabelContainsValue As Boolean
    End Class

    ' A text (title) placed at Location (fractions of the chart), anchored by AlignmentX.
    Public Class LabelArea
        Public Property Text As String = ""
        Public Property Location As PointF = New PointF(0.5F, 0.02F)
        Public Property AlignmentX As Single = 0.5F
        Public Property Padding As PaddingF
    End Class

    Public Class LegendArea
        Public Property Location As PointF = New PointF(0.995F, 0.5F)
        Public Property AlignmentX As Single = 1.0F
        Public Property AlignmentY As Single = 0.5F
        Public Property Padding As PaddingF
    End Class

    Public Class IndexAxis
        Public Property MajorGridVisible As Boolean
    End Class

    Public Class ValueAxis
        Public Property Title As String = ""
        Public Property TitleOffset As Single
    End Class

    Public Class Wall
        Public Property Visible As Boolean
        Public Property Width As Single
    End Class

    Public MustInherit Class Light
    End Class

    Public Class DirectionalLight
        Inherits Light

        Public Property AmbientColor As Color
        Public Property DiffuseColor As Color
        Public Property SpecularColor As Color
        Public Property DirectionX As Single
        Public Property DirectionY As Single
        Public Property DirectionZ As Single
    End Class

    Public Class OrthogonalProjection
    End Class

End Namespace

Namespace FarPoint.Win.Spread.Chart

    ' The designer only casts numbers to these.
    Public Enum EmptyValueStyle
        Style1 = 1
    End Enum

    Public Enum SegmentDataType
        Type0 = 0
        Type1 = 1
    End Enum

    Public Class ChartDataSetting
        Private ReadOnly _emptyValueStyle As EmptyValueStyle
        Private ReadOnly _flag As Boolean

        Public Sub New(emptyValueStyle As EmptyValueStyle, flag As Boolean)
            _emptyValueStyle = emptyValueStyle : _flag = flag
        End Sub
    End Class

    ' Where the designer says a series' data lies (a sheet formula); kept as set.
    Public Class SeriesDataField
        Private ReadOnly _spread As Global.FarPoint.Win.Spread.FpSpread
        Private ReadOnly _fieldName, _formula As String
        Private ReadOnly _dataType As SegmentDataType
        Private ReadOnly _setting As ChartDataSetting

        Public Sub New(spread As Global.FarPoint.Win.Spread.FpSpread, fieldName As String, formula As String, dataType As SegmentDataType, setting As ChartDataSetting)
            _spread = spread : _fieldName = fieldName : _formula = formula : _dataType = dataType : _setting = setting
        End Sub
    End Class

    Public Class SpreadChartContextMenuStrip
        Inherits ContextMenuStrip
    End Class

    ' A chart laid over a sheet at Rectangle (sheet pixels).
    Public Class SpreadChart
        Private ReadOnly _seriesType As Type
        Private ReadOnly _model As New ChartModel()

        Public Sub New(seriesType As Type, flag As Boolean, name As String)
            _seriesType = seriesType
            ChartName = name
        End Sub

        Public ReadOnly Property Model As ChartModel
            Get
                Return _model
            End Get
        End Property

        Public Property ChartName As String
        Public Property SheetName As String
        Public Property Rectangle As Rectangle
        Public Property CanMove As Global.FarPoint.Win.Spread.DrawingSpace.Moving
        Public Property ContextMenuStrip As ContextMenuStrip
        Public Property DataSetting As ChartDataSetting
        Public Property DynamicMove As Boolean
        Public Property DynamicSize As Boolean

        ' Fills the line series from cell ranges of the sheet: the first range gives the category names
        ' (cell texts), each further range the values of one series (numbers read from cell texts).
        ' The series go into the first plot area (made if there is none), reusing its line series in order.
        Public Sub GenerateFromCellRanges(sheet As Global.FarPoint.Win.Spread.SheetView, ranges As Global.FarPoint.Win.Spread.Model.CellRange(), flag As Boolean)
            If sheet Is Nothing OrElse ranges Is Nothing OrElse ranges.Length = 0 Then Return
            Dim plot As YPlotArea = Nothing
            For Each p In _model.PlotAreas
                plot = TryCast(p, YPlotArea)
                If plot IsNot Nothing Then Exit For
            Next
            If plot Is Nothing Then
                plot = New YPlotArea()
                _model.PlotAreas.Add(plot)
            End If
            Dim categories = RangeTexts(sheet, ranges(0))
            For k As Integer = 0 To ranges.Length - 2
                Dim series As LineSeries = Nothing
                If k < plot.Series.Count Then series = TryCast(plot.Series(k), LineSeries)
                If series Is Nothing Then
                    series = New LineSeries() With {.SeriesName = "Series " & (k + 1)}
                    If k < plot.Series.Count Then plot.Series(k) = series Else plot.Series.Add(series)
                End If
                series.CategoryNames.Clear()
                series.CategoryNames.AddRange(categories)
                series.Values.Clear()
                For Each t In RangeTexts(sheet, ranges(k + 1))
                    Dim d As Double
                    If Not Global.FarPoint.Win.Spread.SheetView.TryNumber(t, d) Then d = Val(t)
                    series.Values.Add(d)
                Next
            Next
            sheet.Touch()
        End Sub

        Private Shared Function RangeTexts(sheet As Global.FarPoint.Win.Spread.SheetView, range As Global.FarPoint.Win.Spread.Model.CellRange) As List(Of String)
            Dim list As New List(Of String)
            For r As Integer = range.Row To range.Row + range.RowCount - 1
                For c As Integer = range.Column To range.Column + range.ColumnCount - 1
                    Dim cell = sheet.Cells.Find(r, c)
                    list.Add(If(cell Is Nothing, "", cell.Text))
                Next
            Next
            Return list
        End Function

        ' ---- drawing ----

        Private Shared ReadOnly Palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.SeaGreen, Color.DarkGoldenrod}

        Friend Sub Draw(g As Graphics, b As RectangleF)
            If b.Width < 20 OrElse b.Height < 20 Then Return
            g.FillRectangle(Brushes.White, b)
            g.DrawRectangle(Pens.Gray, b.X, b.Y, b.Width - 1, b.Height - 1)
            Dim smoothing = g.SmoothingMode
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using f As New Font(FontFamily.GenericSansSerif, 8.0F), titleFont As New Font(FontFamily.GenericSansSerif, 11.0F, FontStyle.Bold)
                For Each p In _model.PlotAreas
                    Dim plot = TryCast(p, YPlotArea)
                    If plot Is Nothing Then Continue For
                    DrawPlot(g, plot, New RectangleF(b.X + plot.Location.X * b.Width, b.Y + plot.Location.Y * b.Height,
                                                     plot.Size.Width * b.Width, plot.Size.Height * b.Height), f)
                Next
                For Each label In _model.LabelAreas
                    If String.IsNullOrEmpty(label.Text) Then Continue For
                    Dim size = g.MeasureString(label.Text, titleFont)
                    g.DrawString(label.Text, titleFont, Brushes.Black,
                                 b.X + label.Location.X * b.Width - label.AlignmentX * size.Width, b.Y + label.Location.Y * b.Height)
                Next
                For Each legend In _model.LegendAreas
                    DrawLegend(g, legend, b, f)
                Next
            End Using
            g.SmoothingMode = smoothing
        End Sub

        Private Function AllLineSeries() As List(Of LineSeries)
            Dim list As New List(Of LineSeries)
            For Each p In _model.PlotAreas
                Dim plot = TryCast(p, YPlotArea)
                If plot Is Nothing Then Continue For
                For Each s In plot.Series
                    If TypeOf s Is LineSeries Then list.Add(CType(s, LineSeries))
                Next
            Next
            Return list
        End Function

        Private Shared Sub DrawPlot(g As Graphics, plot As YPlotArea, r As RectangleF, f As Font)
            If r.Width < 10 OrElse r.Height < 10 Then Return
            Dim series As New List(Of LineSeries)
            For Each s In plot.Series
                If TypeOf s Is LineSeries Then series.Add(CType(s, LineSeries))
            Next
            Dim n As Integer = 0
            Dim lo As Double = 0, hi As Double = 0
            For Each s In series
                n = Math.Max(n, Math.Max(s.Values.Count, s.CategoryNames.Count))
                For Each v In s.Values
                    If Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v) Then lo = Math.Min(lo, v) : hi = Math.Max(hi, v)
                Next
            Next
            If hi <= lo Then hi = lo + 1
            Dim stepV = NiceStep((hi - lo) / 5)
            lo = Math.Floor(lo / stepV) * stepV
            hi = Math.Ceiling(hi / stepV) * stepV
            Dim mapY = Function(v As Double) CSng(r.Bottom - (v - lo) / (hi - lo) * r.Height)

            Using grid As New Pen(Color.Gainsboro)
                ' value axis: grid lines and labels
                Dim labelW As Single = 0
                Dim i As Integer = 0
                Do
                    Dim v = lo + i * stepV
                    If v > hi + stepV / 2 Then Exit Do
                    Dim yy = mapY(v)
                    g.DrawLine(grid, r.Left, yy, r.Right, yy)
                    Dim text = v.ToString("G6")
                    Dim size = g.MeasureString(text, f)
                    labelW = Math.Max(labelW, size.Width)
                    g.DrawString(text, f, Brushes.Black, r.Left - size.Width - 4, yy - size.Height / 2)
                    i += 1
                Loop
                ' category axis: grid lines and labels (every k-th if they would overlap)
                If n > 0 Then
                    Dim slot = r.Width / n
                    Dim cats = If(series.Count > 0, series(0).CategoryNames, New SeriesData(Of String))
                    Dim widest As Single = 0
                    For Each c In cats
                        widest = Math.Max(widest, g.MeasureString(c, f).Width)
                    Next
                    Dim k = Math.Max(1, CInt(Math.Ceiling((widest + 6) / slot)))
                    For j As Integer = 0 To n - 1
                        Dim x = r.Left + (j + 0.5F) * slot
                        If plot.XAxis IsNot Nothing AndAlso plot.XAxis.MajorGridVisible Then g.DrawLine(grid, x, r.Top, x, r.Bottom)
                        If j Mod k = 0 AndAlso j < cats.Count Then
                            Dim size = g.MeasureString(cats(j), f)
                            g.DrawString(cats(j), f, Brushes.Black, x - size.Width / 2, r.Bottom + 3)
                        End If
                    Next
                End If
                ' value axis title, turned to read upwards
                If plot.YAxes.Count > 0 AndAlso Not String.IsNullOrEmpty(plot.YAxes(0).Title) Then
                    Dim title = plot.YAxes(0).Title
                    Dim size = g.MeasureString(title, f)
                    Dim state = g.Save()
                    g.TranslateTransform(r.Left - labelW - 8 - size.Height / 2 - Math.Max(0, plot.YAxes(0).TitleOffset - 20), r.Top + r.Height / 2)
                    g.RotateTransform(-90)
                    g.DrawString(title, f, Brushes.Black, -size.Width / 2, -size.Height / 2)
                    g.Restore(state)
                End If
            End Using
            g.DrawLine(Pens.Black, r.Left, r.Top, r.Left, r.Bottom)
            g.DrawLine(Pens.Black, r.Left, r.Bottom, r.Right, r.Bottom)

            ' the lines
            If n = 0 Then Return
            Dim slotW = r.Width / n
            For si As Integer = 0 To series.Count - 1
                Dim pts As New List(Of PointF)
                For j As Integer = 0 To series(si).Values.Count - 1
                    pts.Add(New PointF(r.Left + (j + 0.5F) * slotW, mapY(series(si).Values(j))))
                Next
                Using pen As New Pen(Palette(si Mod Palette.Length), 2), brush As New SolidBrush(Palette(si Mod Palette.Length))
                    If pts.Count > 1 Then g.DrawLines(pen, pts.ToArray())
                    For Each p In pts
                        g.FillRectangle(brush, p.X - 2.5F, p.Y - 2.5F, 5, 5)
                    Next
                End Using
            Next
        End Sub

        Private Sub DrawLegend(g As Graphics, legend As LegendArea, b As RectangleF, f As Font)
            Dim series = AllLineSeries()
            If series.Count = 0 Then Return
            Dim lineH = g.MeasureString("Ag", f).Height
            Dim textW As Single = 0
            For Each s In series
                textW = Math.Max(textW, g.MeasureString(If(s.SeriesName, ""), f).Width)
            Next
            Dim w = textW + 34, h = series.Count * (lineH + 2) + 6
            Dim x = b.X + legend.Location.X * b.Width - legend.AlignmentX * w
            Dim y = b.Y + legend.Location.Y * b.Height - legend.AlignmentY * h
            g.FillRectangle(Brushes.White, x, y, w, h)
            g.DrawRectangle(Pens.Gray, x, y, w, h)
            For i As Integer = 0 To series.Count - 1
                Dim ly = y + 4 + i * (lineH + 2)
                Using pen As New Pen(Palette(i Mod Palette.Length), 2)
                    g.DrawLine(pen, x + 5, ly + lineH / 2, x + 25, ly + lineH / 2)
                End Using
                g.DrawString(If(series(i).SeriesName, ""), f, Brushes.Black, x + 29, ly)
            Next
        End Sub

        Private Shared Function NiceStep(raw As Double) As Double
            If raw <= 0 OrElse Double.IsNaN(raw) OrElse Double.IsInfinity(raw) Then Return 1
            Dim e = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim m = raw / e
            Return If(m <= 1, 1, If(m <= 2, 2, If(m <= 5, 5, 10))) * e
        End Function
    End Class

End Namespace
