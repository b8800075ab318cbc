Imports FarPoint.Win.Chart
Imports NPOI.HSSF.UserModel

''' <summary>The Reports window: a report read into both sheets, a bad report, sheet switching, Print and Save.</summary>
Public Class ReportsTests

    ' STANDARD units: the dispenser's millilitres are shown in gallons.
    Const Gal As Double = 0.000264172052

    ''' <summary>
    ''' Each test starts from an emptied program folder with Main showing, so files and forms left
    ''' by an earlier test cannot carry over.
    ''' </summary>
    Public Sub New()
        FreshProgramFolder()
        StartMain()
    End Sub

    ''' <summary>A blending record: 16-character columns, the error number in the last two.</summary>
    Private Shared Function Record(ByVal Day As String, ByVal Time As String, ByVal P1 As Integer, ByVal P2 As Integer,
                                   ByVal P4 As Integer, ByVal Temperature As Integer, ByVal ErrorNumber As Integer) As String
        ' Nine fields are each padded to 16 characters, then the error number is padded to 2, so a
        ' record is 146 characters long; the third product's column is always 0 and the eighth
        ' field is blank. In the first record below, P1 = 1000 fills characters 48 to 63 and error
        ' 0 becomes "0 ".
        Return String.Concat(New Object() {Day, Time, "Dip A", P1, P2, 0, P4, "", Temperature}.Select(Function(f) CStr(f).PadRight(16))) & CStr(ErrorNumber).PadRight(2)
    End Function

    ''' <summary>Writes a report of the Default location: a TEST line, header lines 0 to 19, then the records.</summary>
    Private Shared Sub WriteReport(ByVal StartLine As String, ByVal ParamArray Records() As String)
        ' The costs 2.5, 1.5, 0 and 3 line up with Iodine, Glycerin, Water and Conditioner, which
        ' is how the summary's cost row is checked below; StartLine goes between the second "-"
        ' and the end line "01/03/24 11:00 PM,2".
        Dim Header As String() = {"TEST", "Hill Farm", "SN12345", "06:00 AM", "02:00 PM", "10:00 PM", "00:00 AM", "STANDARD", "-",
                                  "Iodine", "Glycerin", "Water", "Conditioner", "2.5", "1.5", "0", "3", "-", StartLine, "01/03/24 11:00 PM,2", "12:34:56 01/02/24"}
        WriteDispenserFile(ProgramFolder() & "Reports/Default/R1R.TXT", Header.Concat(Records).ToArray())
        ' Tests that create Reports directly, without picking it from View Files, rely on this
        ' name.
        ReportFileName = "R1R.TXT"
    End Sub

    Private Shared Sub WriteGoodReport()
        ' Three records in three shifts over two days: 07:00 AM holds 1000+2000+500 = 3500 mL,
        ' 03:00 PM holds 1000 mL with error 10 at 95°, and 11:00 PM the next day holds 2000+1000 =
        ' 3000 mL with error 2.
        WriteReport("01/02/24 06:00 AM,1",
                    Record("01/02/24", "07:00 AM", 1000, 2000, 500, 70, 0),
                    Record("01/02/24", "03:00 PM", 1000, 0, 0, 95, 10),
                    Record("01/03/24", "11:00 PM", 2000, 1000, 0, 70, 2))
    End Sub

    Private Shared Sub AssertVolume(ByVal Millilitres As Double, ByVal Text As String)
        ' The cells hold gallons as text, so the expected millilitres are converted and compared
        ' to nine decimal places.
        Assert.Equal(Millilitres * Gal, CDbl(Text), 9)
    End Sub

    <Fact>
    Public Sub ReportOpensWithBothSheets()
        WriteGoodReport()
        My.Forms.Main.Button1.PerformClick()
        Dim v As ViewFiles = My.Forms.ViewFiles
        v.ListBox2.SelectedIndex = 0
        Dim r As Reports = Nothing
        ' Reports opens as a modal dialog from the DoubleClick. Inspect keeps it in r, and the
        ' dialog is then answered so that Raise returns and the sheets can be read.
        AnswerDialog("", Sub(f) r = f)
        Raise(v.ListBox2, "DoubleClick", EventArgs.Empty)

        Dim s1 = r.FpSpread2_Sheet1, s2 = r.FpSpread2_Sheet2
        Assert.Equal({"Hill Farm", "SN12345", "01/02/24 06:00 AM", "01/03/24 11:00 PM", "Volumes in Gallons", "Iodine"},
                     {s1.Cells(1, 1).Text, s1.Cells(2, 1).Text, s1.Cells(2, 2).Text, s1.Cells(2, 3).Text, s1.Cells(5, 3).Text, s1.Cells(6, 3).Text})
        Assert.Equal({"01/02/24", "07:00 AM", "Dip A"}, {s1.Cells(7, 0).Text, s1.Cells(7, 1).Text, s1.Cells(7, 2).Text})
        AssertVolume(1000, s1.Cells(7, 3).Text)
        ' Column 7 is the record's total: 1000 + 2000 + 0 + 500 = 3500 mL.
        AssertVolume(3500, s1.Cells(7, 7).Text)
        ' Error 0 leaves the cell blank, error 10 names the record's 95° temperature, and error 2
        ' names Glycerin, the second product.
        Assert.Equal({"", "Temperature Error @ 95°F", "Flow Meter Error Glycerin"}, {s1.Cells(7, 9).Text, s1.Cells(8, 9).Text, s1.Cells(9, 9).Text})

        ' Shift totals (rows 6 to 9), product totals (row 10) and their costs (row 11).
        Assert.Equal("   Formula Name:  Dip A", s2.Cells(5, 0).Text)
        ' By shift: 06:00 AM to 02:00 PM holds the 3500 mL record, 02:00 PM to 10:00 PM the 1000
        ' mL one, 10:00 PM to 00:00 AM the 3000 mL one, and the last shift none.
        AssertVolume(3500, s2.Cells(6, 5).Text)
        AssertVolume(1000, s2.Cells(7, 5).Text)
        AssertVolume(3000, s2.Cells(8, 5).Text)
        AssertVolume(0, s2.Cells(9, 5).Text)
        ' Iodine totals 1000+1000+2000 = 4000 mL, and column 5 adds the shifts: 3500+1000+3000 =
        ' 7500 mL.
        AssertVolume(4000, s2.Cells(10, 1).Text)
        AssertVolume(7500, s2.Cells(10, 5).Text)
        ' Each product's total is multiplied by its header cost: Glycerin totals 2000+0+1000 =
        ' 3000 mL and Conditioner 500 mL.
        AssertVolume(4000 * 2.5, s2.Cells(11, 1).Text)
        AssertVolume(4000 * 2.5 + 3000 * 1.5 + 500 * 3, s2.Cells(11, 5).Text)

        ' The daily volume chart.
        Dim Daily = CType(CType(r.FpSpread2_Sheet2_SpreadChart1.Model.PlotAreas(0), YPlotArea).Series(0), LineSeries)
        ' There is one point per day: 3500+1000 = 4500 mL on 01/02/24 and 3000 mL on 01/03/24.
        Assert.Equal({"01/02/24", "01/03/24"}, Daily.CategoryNames)
        Assert.Equal({4500 * Gal, 3000 * Gal}, Daily.Values.ToArray(), New RoundedEquality())
    End Sub

    ''' <summary>
    ''' Compares chart values that went through floating-point arithmetic, to nine decimal places.
    ''' </summary>
    Private Class RoundedEquality
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(ByVal x As Double, ByVal y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Round(x - y, 9) = 0
        End Function
        Public Overloads Function GetHashCode(ByVal obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' A constant hash keeps values that compare equal after rounding from landing in
            ' different buckets.
            Return 0
        End Function
    End Class

    <Fact>
    Public Sub BadReportIsReported()
        ' The start date's line lacks the comma that ends the date.
        WriteReport("01/02/24 06:00 AM", Record("01/02/24", "07:00 AM", 1000, 0, 0, 70, 0))
        ' The answer is set up before Show because the error message box appears while the window
        ' loads.
        Dim Said As List(Of String) = AnswerDialog("OK")
        Dim r As New Reports
        r.Show()
        ' Chr(13) separates the message's two lines.
        Assert.Contains("Error Reading Report File" & Chr(13) & "Report may not be Accurate or Complete", Said)
        r.Close()
    End Sub

    <Fact>
    Public Sub SwitchingSheetsResizesTheGrid()
        WriteGoodReport()
        Dim r As New Reports
        r.Show()
        ' Changing the active sheet makes the window resize the grid to the sheet now shown.
        r.FpSpread2.ActiveSheetIndex = 1

        ' The summary's two hidden chart-data columns are left out.
        Dim Width As Single = 20 + r.FpSpread2_Sheet2.RowHeader.Columns(0).Width
        For c As Integer = 0 To r.FpSpread2_Sheet2.ColumnCount - 3
            Width += r.FpSpread2_Sheet2.Columns(c).Width
        Next
        ' The grid is 20 plus the row header plus the shown columns wide, but never wider than the
        ' form less 20; its height is the form's height less 70.
        Assert.Equal(CInt(Math.Min(Width, r.Width - 20)), r.FpSpread2.Width)
        Assert.Equal(r.Height - 70, r.FpSpread2.Height)
        r.Close()
    End Sub

    <Fact>
    Public Sub PrintPreviewsThenPrints()
        ' The PDF printer that stands in for a real one writes each job to ~/PDF.
        Dim PrintedTo As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        ' Creating the folder first keeps the count taken before printing valid on a first run.
        IO.Directory.CreateDirectory(PrintedTo)
        Dim Before As Integer = IO.Directory.GetFiles(PrintedTo).Length
        WriteGoodReport()
        Dim r As New Reports
        r.Show()
        Dim Preview As Form = Nothing
        ' Print first shows a PrintPreviewDialog; from inside it, the next dialog is answered with
        ' OK, which sends the job on.
        AnswerDialog("", Sub(f)
                             Preview = f
                             AnswerDialog("OK")
                         End Sub)
        r.Button4.PerformClick()
        Assert.IsType(Of PrintPreviewDialog)(Preview)

        Dim Waited As Integer = 0
        ' The job is written on its own schedule, so the folder is polled every 200 ms for up to
        ' 30 s until a new file appears.
        While IO.Directory.GetFiles(PrintedTo).Length = Before And Waited < 30000
            Threading.Thread.Sleep(200)
            Waited += 200
        End While
        Assert.Equal(Before + 1, IO.Directory.GetFiles(PrintedTo).Length)
        r.Close()
    End Sub

    <Fact>
    Public Sub SaveWritesAnExcelFile()
        WriteGoodReport()
        ' Opening View Files first lets the test check that saving adds the workbook to its Excel
        ' list.
        My.Forms.Main.Button1.PerformClick()
        Dim r As New Reports
        r.Show()
        Dim Said As List(Of String) = AnswerDialog("OK")
        r.Button5.PerformClick()
        Assert.Contains("Excel Report Saved", Said)
        Assert.Contains("R1R.xls", My.Forms.ViewFiles.ListBox3.Items.Cast(Of String))

        ' The workbook is written under Excel/ and the location, with the report's name and an
        ' .xls extension.
        Using Saved As IO.Stream = IO.File.OpenRead(ProgramFolder() & "Excel/Default/R1R.xls")
            Dim Book As New HSSFWorkbook(Saved)
            Assert.Equal("Blending Activity Report", Book.GetSheetAt(0).SheetName)
            Assert.Equal("Teat Dip Production Summary", Book.GetSheetAt(1).SheetName)
            Assert.Equal("Hill Farm", Book.GetSheetAt(0).GetRow(1).GetCell(1).StringCellValue)
            ' This is the same cell as the first sheet's first volume, stored as a number rather
            ' than as text.
            Assert.Equal(1000 * Gal, Book.GetSheetAt(0).GetRow(7).GetCell(3).NumericCellValue, 9)
        End Using
        r.Close()
    End Sub

End Class
