' Stand-in for the FpSpread control of the FarPoint Spread for Windows Forms control: shows the active
' sheet as a plain grid with a tab per sheet, prints a sheet and saves the sheets as an .xls file (NPOI).
' Only the members that the Reports form calls. Not the vendor's code.
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace FarPoint.Win.Spread

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        ' Raised when ActiveSheetIndex changes (by code or by clicking a sheet tab).
        Public Event ActiveSheetChanged As EventHandler

        Private Const TabStripHeight As Integer = 22
        Private ReadOnly _sheets As SheetViewCollection
        Private ReadOnly _tabStrip As New TabStrip()
        Private ReadOnly _vbar As New VScrollBar()
        Private ReadOnly _hbar As New HScrollBar()
        Private ReadOnly _tabRects As New List(Of Rectangle)
        Private _active As Integer
        Private _initializing As Boolean
        Private _barsDirty As Boolean = True
        Private _resetScroll As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.AppWorkspace
            _sheets = New SheetViewCollection(Me)
            AddHandler _vbar.ValueChanged, AddressOf ScrollChanged
            AddHandler _hbar.ValueChanged, AddressOf ScrollChanged
            _hbar.SmallChange = 20
            Controls.Add(_vbar)
            Controls.Add(_hbar)
        End Sub

        Public ReadOnly Property Sheets As SheetViewCollection
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property TabStrip As TabStrip
            Get
                Return _tabStrip
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As SheetView
            Get
                If _active >= 0 AndAlso _active < _sheets.Count Then Return _sheets(_active)
                Return Nothing
            End Get
        End Property

        Public Property ActiveSheetIndex As Integer
            Get
                Return _active
            End Get
            Set(value As Integer)
                If value = _active Then Return
                If value < 0 OrElse value >= _sheets.Count Then Throw New ArgumentOutOfRangeException("value")
                _active = value
                _resetScroll = True
                _barsDirty = True
                Invalidate()
                RaiseEvent ActiveSheetChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Settings that only the designer sets; kept, not acted on.
        Public Property ClipboardOptions As ClipboardOptions
        Public Property EditModePermanent As Boolean
        Public Property EditModeReplace As Boolean
        Public Property SelectionBlockOptions As SelectionBlockOptions
        Public Property TabStripInsertTab As Boolean
        Public Property TabStripPolicy As TabStripPolicy

        ''' <summary>
        ''' Empty in this stub, so the view does not move; in the real control this call scrolls the
        ''' given viewport so that the given row becomes its top row. Here the top row changes only
        ''' through the scroll bar or the mouse wheel.
        ''' </summary>
        Public Sub SetViewportTopRow(rowViewportIndex As Integer, columnViewportIndex As Integer, row As Integer)
        End Sub

        ''' <summary>
        ''' Empty in this stub; in the real control this call makes the given viewport of the given
        ''' sheet the active one.
        ''' </summary>
        Public Sub SetActiveViewport(sheetIndex As Integer, rowViewportIndex As Integer, columnViewportIndex As Integer)
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            _barsDirty = True
            Invalidate()
        End Sub

        ' ---- called by the sheets ----

        Friend Sub SheetChanged(sheet As SheetView)
            If _initializing OrElse sheet IsNot ActiveSheet Then Return
            _barsDirty = True
            Invalidate()
        End Sub

        Friend Sub SheetsChanged()
            If _active >= _sheets.Count Then _active = 0
            _barsDirty = True
            Invalidate()
        End Sub

        ' ---- layout, scrolling, input ----

        Private Sub ScrollChanged(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim vw = SystemInformation.VerticalScrollBarWidth, hh = SystemInformation.HorizontalScrollBarHeight
            _vbar.SetBounds(Math.Max(0, Width - vw), 0, vw, Math.Max(0, Height - TabStripHeight))
            Dim tabs As Integer = 2
            For i As Integer = 0 To _sheets.Count - 1
                tabs += TabWidth(_sheets(i).SheetName)
            Next
            tabs = Math.Min(tabs + 4, CInt((Width - vw) * 0.6))
            _hbar.SetBounds(tabs, Height - TabStripHeight + (TabStripHeight - hh) \ 2, Math.Max(0, Width - vw - tabs), hh)
            _barsDirty = True
        End Sub

        Private Function TabWidth(name As String) As Integer
            Return TextRenderer.MeasureText(If(name, ""), Font).Width + 20
        End Function

        Private Shared Function HeaderHeight(sheet As SheetView) As Single
            Return If(sheet.ColumnHeader.Visible, sheet.ColumnHeader.Rows(0).Height, 0)
        End Function

        Private Sub UpdateBars()
            _barsDirty = False
            Dim sheet = ActiveSheet
            If sheet Is Nothing Then
                _vbar.Enabled = False : _hbar.Enabled = False
                Return
            End If
            Dim frozen = Math.Min(sheet.FrozenRowCount, sheet.RowCount)
            Dim viewH = Height - TabStripHeight - HeaderHeight(sheet) - sheet.RowTop(frozen)
            ' rows that fit when scrolled to the end
            Dim fit As Integer = 0, acc As Single = 0
            For r As Integer = sheet.RowCount - 1 To frozen Step -1
                acc += sheet.Rows(r).Height
                If acc > viewH AndAlso fit > 0 Then Exit For
                fit += 1
            Next
            Dim top = If(_resetScroll, frozen, _vbar.Value)
            SetBar(_vbar, frozen, sheet.RowCount - 1, Math.Max(1, fit), 1, top)
            _vbar.Enabled = sheet.RowCount - frozen > fit

            Dim total As Single = sheet.VisibleWidth()
            Dim viewW = CInt(Width - _vbar.Width - sheet.RowHeader.Columns(0).Width)
            SetBar(_hbar, 0, CInt(Math.Ceiling(total)) - 1, Math.Max(1, viewW), 20, If(_resetScroll, 0, _hbar.Value))
            _hbar.Enabled = total > viewW
            _resetScroll = False
        End Sub

        Private Shared Sub SetBar(bar As ScrollBar, min As Integer, max As Integer, large As Integer, small As Integer, value As Integer)
            max = Math.Max(min, max)
            Dim top = Math.Max(min, max - large + 1)
            value = Math.Min(Math.Max(value, min), top)
            If bar.Minimum <> min Then bar.Minimum = min
            If bar.Maximum <> max Then bar.Maximum = max
            If bar.LargeChange <> large Then bar.LargeChange = large
            If bar.SmallChange <> small Then bar.SmallChange = small
            If bar.Value <> value Then bar.Value = value
        End Sub

        ''' <summary>
        ''' A click here only switches sheets through the tab rectangles recorded by PaintTabs. The
        ''' stub has no cell selection or editing, unlike the real control, which selects and edits
        ''' cells on a click.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            For i As Integer = 0 To _tabRects.Count - 1
                If _tabRects(i).Contains(e.Location) AndAlso i < _sheets.Count Then
                    ActiveSheetIndex = i
                    Exit For
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _vbar.Enabled Then Return
            Dim v = _vbar.Value - Math.Sign(e.Delta) * 3
            _vbar.Value = Math.Min(Math.Max(v, _vbar.Minimum), Math.Max(_vbar.Minimum, _vbar.Maximum - _vbar.LargeChange + 1))
        End Sub

        ' ---- drawing ----

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _barsDirty Then UpdateBars()
            Dim g = e.Graphics
            g.Clear(BackColor)
            Dim sheet = ActiveSheet
            Dim area As New Rectangle(0, 0, Math.Max(0, Width - _vbar.Width), Math.Max(0, Height - TabStripHeight))
            If sheet IsNot Nothing AndAlso area.Width > 0 AndAlso area.Height > 0 Then
                Dim state = g.Save()
                g.SetClip(area)
                PaintSheet(g, sheet, area)
                g.Restore(state)
            End If
            PaintTabs(g)
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintSheet(g As Graphics, sheet As SheetView, area As Rectangle)
            Dim rowHeaderW As Single = sheet.RowHeader.Columns(0).Width
            Dim headerH = HeaderHeight(sheet)
            Dim xOff As Single = If(_hbar.Enabled, _hbar.Value, 0)
            Dim frozen = Math.Min(sheet.FrozenRowCount, sheet.RowCount)
            Dim top = Math.Max(frozen, _vbar.Value)
            If headerH > 0 Then PaintColumnHeader(g, sheet, area.X, area.Y, rowHeaderW, headerH, xOff)
            Dim nextRow As Integer
            Dim y = DrawRows(g, sheet, 0, frozen, area.X, area.Y + headerH, rowHeaderW, xOff, area.Bottom, False, Font, nextRow)
            Dim bodyTop = y
            DrawRows(g, sheet, top, sheet.RowCount, area.X, y, rowHeaderW, xOff, area.Bottom, False, Font, nextRow)
            DrawCharts(g, sheet, New RectangleF(area.X + rowHeaderW, bodyTop, area.Width - rowHeaderW, area.Bottom - bodyTop),
                       area.X + rowHeaderW - xOff, bodyTop - sheet.RowTop(top))
        End Sub

        Private Sub PaintColumnHeader(g As Graphics, sheet As SheetView, x As Single, y As Single, rowHeaderW As Single, h As Single, xOff As Single)
            Dim state = g.Save()
            g.IntersectClip(New RectangleF(x + rowHeaderW, y, 100000, h))
            Dim cx = x + rowHeaderW - xOff
            For c As Integer = 0 To sheet.ColumnCount - 1
                Dim col = sheet.Columns(c)
                If Not col.Visible Then Continue For
                HeaderCell(g, ColumnLetters(c), New RectangleF(cx, y, col.Width, h), Font)
                cx += col.Width
            Next
            g.Restore(state)
            If rowHeaderW > 0 Then HeaderCell(g, "", New RectangleF(x, y, rowHeaderW, h), Font)
        End Sub

        Private Shared Function ColumnLetters(c As Integer) As String
            Dim s = ""
            c += 1
            Do While c > 0
                Dim m = (c - 1) Mod 26
                s = ChrW(AscW("A"c) + m) & s
                c = (c - 1) \ 26
            Loop
            Return s
        End Function

        Private Shared Sub HeaderCell(g As Graphics, text As String, rect As RectangleF, font As Font)
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            g.FillRectangle(SystemBrushes.Control, rect)
            g.DrawRectangle(Pens.DarkGray, rect.X, rect.Y, rect.Width, rect.Height)
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.Alignment = StringAlignment.Center : sf.LineAlignment = StringAlignment.Center
                g.DrawString(text, font, Brushes.Black, rect, sf)
            End Using
        End Sub

        ' Draws rows fromRow..toRow-1 one under another from y until maxY (with wholeRowsOnly, only rows
        ' that fit, but at least one). Returns the y under the last row drawn; nextRow is the first not drawn.
        Private Shared Function DrawRows(g As Graphics, sheet As SheetView, fromRow As Integer, toRow As Integer, x As Single, y As Single,
                                         rowHeaderW As Single, xOff As Single, maxY As Single, wholeRowsOnly As Boolean,
                                         font As Font, ByRef nextRow As Integer) As Single
            Dim r = fromRow
            Using grid As New Pen(Color.FromArgb(200, 205, 215))
                Do While r < toRow AndAlso y < maxY
                    Dim h = sheet.Rows(r).Height
                    If wholeRowsOnly AndAlso y + h > maxY AndAlso r > fromRow Then Exit Do
                    If h > 0 Then
                        Dim state = g.Save()
                        g.IntersectClip(New RectangleF(x + rowHeaderW, y, 100000, h))
                        DrawRowCells(g, sheet, r, x + rowHeaderW - xOff, y, h, font, grid)
                        g.Restore(state)
                        If rowHeaderW > 0 Then HeaderCell(g, CStr(r + 1), New RectangleF(x, y, rowHeaderW, h), font)
                    End If
                    y += h
                    r += 1
                Loop
            End Using
            nextRow = r
            Return y
        End Function

        Private Shared Sub DrawRowCells(g As Graphics, sheet As SheetView, r As Integer, x As Single, y As Single, h As Single, font As Font, grid As Pen)
            Dim coveredUntil As Integer = -1
            For c As Integer = 0 To sheet.ColumnCount - 1
                Dim col = sheet.Columns(c)
                If Not col.Visible Then Continue For
                Dim w = col.Width
                If c < coveredUntil Then
                    x += w
                    Continue For
                End If
                Dim cell = sheet.Cells.Find(r, c)
                Dim spanW = w
                If cell IsNot Nothing AndAlso cell.ColumnSpan > 1 Then
                    For k As Integer = c + 1 To Math.Min(c + cell.ColumnSpan - 1, sheet.ColumnCount - 1)
                        If sheet.Columns(k).Visible Then spanW += sheet.Columns(k).Width
                    Next
                    coveredUntil = c + cell.ColumnSpan
                End If
                If spanW > 0 Then
                    Dim rect As New RectangleF(x, y, spanW, h)
                    Using back As New SolidBrush(If(cell IsNot Nothing AndAlso Not cell.BackColor.IsEmpty, cell.BackColor, Color.White))
                        g.FillRectangle(back, rect)
                    End Using
                    g.DrawRectangle(grid, rect.X, rect.Y, rect.Width, rect.Height)
                    Dim text = sheet.DisplayText(cell, r, c)
                    If text <> "" Then
                        Using sf As New StringFormat()
                            sf.Alignment = sheet.EffectiveAlignment(cell, r, c)
                            sf.LineAlignment = StringAlignment.Center
                            If Not sheet.WordWrap(cell, r, c) Then sf.FormatFlags = StringFormatFlags.NoWrap
                            g.DrawString(text, If(cell.Font, font), Brushes.Black, New RectangleF(rect.X + 2, rect.Y + 1, rect.Width - 4, rect.Height - 2), sf)
                        End Using
                    End If
                End If
                x += w
            Next
        End Sub

        ' Draws the sheet's charts; (originX, originY) is where sheet pixel (0, 0) lands.
        Private Shared Sub DrawCharts(g As Graphics, sheet As SheetView, clip As RectangleF, originX As Single, originY As Single)
            If clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            For Each o In sheet.DrawingContainer.ContainedObjects
                Dim chart = TryCast(o, Global.FarPoint.Win.Spread.Chart.SpreadChart)
                If chart Is Nothing Then Continue For
                Dim r = chart.Rectangle
                Dim dest As New RectangleF(originX + r.X, originY + r.Y, r.Width, r.Height)
                If Not dest.IntersectsWith(clip) Then Continue For
                Dim state = g.Save()
                g.IntersectClip(clip)
                chart.Draw(g, dest)
                g.Restore(state)
            Next
        End Sub

        Private Sub PaintTabs(g As Graphics)
            Dim y = Height - TabStripHeight
            g.FillRectangle(SystemBrushes.Control, 0, y, Width, TabStripHeight)
            _tabRects.Clear()
            Dim x = 2
            Using bold As New Font(Font, FontStyle.Bold), sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.Alignment = StringAlignment.Center : sf.LineAlignment = StringAlignment.Center
                For i As Integer = 0 To _sheets.Count - 1
                    Dim name = If(_sheets(i).SheetName, "")
                    Dim rect As New Rectangle(x, y, TabWidth(name), TabStripHeight - 3)
                    _tabRects.Add(rect)
                    g.FillRectangle(If(i = _active, Brushes.White, Brushes.Gainsboro), rect)
                    g.DrawRectangle(Pens.Gray, rect)
                    g.DrawString(name, If(i = _active, bold, Font), Brushes.Black, rect, sf)
                    x += rect.Width
                Next
            End Using
        End Sub

        ' ---- printing ----

        ' Prints the sheet's used rows (and its charts), scaled to the page width, paging down; rows frozen
        ' at the top repeat on each page. PrintInfo: PaperSize; Preview shows a PrintPreviewDialog first;
        ' ShowPrintDialog asks with a PrintDialog (after the preview, if any) and prints on OK. Preview
        ' without ShowPrintDialog only previews (Mono's preview window has no working Print button).
        Public Sub PrintSheet(sheet As Integer)
            Dim s = _sheets(sheet)
            Dim info = If(s.PrintInfo, New PrintInfo())
            If info.Preview Then
                Using doc = NewPrintDocument(s, info), dlg As New PrintPreviewDialog()
                    dlg.Document = doc
                    dlg.Size = New Size(900, 700)
                    dlg.StartPosition = FormStartPosition.CenterScreen
                    dlg.ShowDialog()
                End Using
                If Not info.ShowPrintDialog Then Return
            End If
            ' A new document: Mono's preview leaves its preview controller on the one it showed.
            Using doc = NewPrintDocument(s, info)
                If info.ShowPrintDialog Then
                    Using pd As New PrintDialog()
                        pd.Document = doc
                        If pd.ShowDialog() <> DialogResult.OK Then Return
                    End Using
                End If
                doc.Print()
            End Using
        End Sub

        Private Function NewPrintDocument(sheet As SheetView, info As PrintInfo) As PrintDocument
            Dim doc As New PrintDocument()
            doc.DocumentName = If(sheet.SheetName, "Sheet")
            If info.PaperSize IsNot Nothing Then doc.DefaultPageSettings.PaperSize = info.PaperSize
            Dim job As New SheetPrintJob(sheet, Font)
            AddHandler doc.BeginPrint, AddressOf job.BeginPrint
            AddHandler doc.PrintPage, AddressOf job.PrintPage
            Return doc
        End Function

        Private Class SheetPrintJob
            Private ReadOnly _sheet As SheetView
            Private ReadOnly _font As Font
            Private _nextRow, _lastRow, _page As Integer

            Public Sub New(sheet As SheetView, font As Font)
                _sheet = sheet : _font = font
            End Sub

            Public Sub BeginPrint(sender As Object, e As PrintEventArgs)
                _nextRow = 0 : _page = 0
                _lastRow = _sheet.LastUsedRow()
                ' charts reach down to the row under their bottom edge
                For Each o In _sheet.DrawingContainer.ContainedObjects
                    Dim chart = TryCast(o, Global.FarPoint.Win.Spread.Chart.SpreadChart)
                    If chart Is Nothing Then Continue For
                    Dim y As Single = 0, r As Integer = 0
                    Do While r < _sheet.RowCount AndAlso y < chart.Rectangle.Bottom
                        y += _sheet.Rows(r).Height
                        r += 1
                    Loop
                    _lastRow = Math.Max(_lastRow, r - 1)
                Next
            End Sub

            ' The page is drawn into a bitmap (200 dpi) that is then placed on the page: Mono's printer
            ' Graphics misplaces and resizes text (shapes and images land right), a bitmap Graphics does not.
            Public Sub PrintPage(sender As Object, e As PrintPageEventArgs)
                Const Dpi As Single = 200
                Dim mb = e.MarginBounds
                Dim totalW As Single = _sheet.VisibleWidth()
                Dim scale As Single = If(totalW > mb.Width, mb.Width / totalW, 1.0F)
                Dim start = _nextRow
                Using bmp As New Bitmap(Math.Max(1, CInt(mb.Width * Dpi / 100)), Math.Max(1, CInt(mb.Height * Dpi / 100)))
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                        g.ScaleTransform(Dpi / 100 * scale, Dpi / 100 * scale)
                        Dim maxY = mb.Height / scale
                        Dim y As Single = 0, dummy As Integer
                        Dim frozen = Math.Min(_sheet.FrozenRowCount, _sheet.RowCount)
                        If _page > 0 AndAlso frozen > 0 AndAlso start >= frozen Then
                            y = DrawRows(g, _sheet, 0, frozen, 0, 0, 0, 0, maxY, True, _font, dummy)
                        End If
                        Dim bottom = DrawRows(g, _sheet, start, _lastRow + 1, 0, y, 0, 0, maxY, True, _font, _nextRow)
                        DrawCharts(g, _sheet, New RectangleF(0, y, totalW, bottom - y), 0, y - _sheet.RowTop(start))
                    End Using
                    e.Graphics.DrawImage(bmp, mb.X, mb.Y, mb.Width, mb.Height)
                End Using
                _page += 1
                e.HasMorePages = _nextRow <= _lastRow AndAlso _nextRow > start
            End Sub
        End Class

        ' ---- Excel ----

        ' Writes an .xls workbook (NPOI): one worksheet per sheet, named by its SheetName, holding the
        ' cells' texts; a text that is a number becomes a numeric cell. Column widths, hidden columns and
        ' column spans are kept. There are no custom header texts, so the headers flag changes nothing.
        Public Function SaveExcel(fileName As String, flags As Global.FarPoint.Win.Spread.Model.IncludeHeaders) As Boolean
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To _sheets.Count - 1
                Dim s = _sheets(i)
                Dim ws = wb.CreateSheet(SafeSheetName(s.SheetName, i, names))
                For c As Integer = 0 To s.ColumnCount - 1
                    ws.SetColumnWidth(c, CInt(Math.Min(255 * 256, s.Columns(c).Width * 256 / 7)))
                    If Not s.Columns(c).Visible Then ws.SetColumnHidden(c, True)
                Next
                Dim merged As New HashSet(Of Long)
                For Each kv In s.Cells.Used()
                    Dim r = CInt(kv.Key >> 20), c = CInt(kv.Key And &HFFFFFL)
                    Dim cell = kv.Value
                    If r >= s.RowCount OrElse c >= s.ColumnCount Then Continue For
                    Dim xr = If(ws.GetRow(r), ws.CreateRow(r))
                    xr.HeightInPoints = s.Rows(r).Height * 0.75F
                    If cell.Text <> "" Then
                        Dim xc = xr.CreateCell(c)
                        Dim d As Double, isNumber As Boolean = False
                        If IsNumeric(cell.Text) Then
                            Try
                                d = CDbl(cell.Text) : isNumber = True
                            Catch ex As InvalidCastException
                            End Try
                        End If
                        If isNumber Then xc.SetCellValue(d) Else xc.SetCellValue(cell.Text)
                    End If
                    Dim last = Math.Min(c + cell.ColumnSpan - 1, s.ColumnCount - 1)
                    If last > c Then
                        Dim free = True
                        For k As Integer = c To last
                            If merged.Contains(Cells.Key(r, k)) Then free = False
                        Next
                        If free Then
                            For k As Integer = c To last
                                merged.Add(Cells.Key(r, k))
                            Next
                            ws.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(r, r, c, last))
                        End If
                    End If
                Next
            Next
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
                wb.Write(fs)
            End Using
            Return True
        End Function

        Private Shared Function SafeSheetName(name As String, index As Integer, used As HashSet(Of String)) As String
            Dim s = If(name, "")
            For Each ch In ":\/?*[]"
                s = s.Replace(ch, "_"c)
            Next
            s = s.Trim("'"c, " "c)
            If s = "" Then s = "Sheet" & (index + 1)
            If s.Length > 31 Then s = s.Substring(0, 31)
            Dim candidate = s, n = 2
            Do While used.Contains(candidate)
                Dim suffix = " (" & n & ")"
                candidate = If(s.Length + suffix.Length > 31, s.Substring(0, 31 - suffix.Length), s) & suffix
                n += 1
            Loop
            used.Add(candidate)
            Return candidate
        End Function

    End Class

End Namespace
