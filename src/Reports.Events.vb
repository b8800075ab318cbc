' Event handlers for the Reports form. On load it takes the main form's icon, hides the main form,
' builds the reports and sizes the grid. Its buttons either print-preview the active sheet or save
' the grid as an .xls file and refresh the file list. Switching sheets resizes the grid to fit the
' sheet's cells, capped by the form's size.
Imports FarPoint.Win.Spread
Partial Public Class Reports
    Inherits System.Windows.Forms.Form

    Private Sub Reports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Main.Icon : Main.Hide() : GenerateReports() : SetReportSpreadSize()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Code added 09-28-11 to print reports
        'code added 07-02-11 to preview report
        Dim pi As New PrintInfo
        ' PaperSize is in hundredths of an inch, so 850 by 1100 is 8.5 by 11 inches.
        pi.PaperSize = New System.Drawing.Printing.PaperSize("Letter", 850, 1100)
        pi.ShowPrintDialog = True
        pi.AbortMessage = "Do you want to cancel the printing?"
        pi.Preview = True
        FpSpread2.ActiveSheet.PrintInfo = pi
        FpSpread2.PrintSheet(FpSpread2.ActiveSheetIndex)
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Keeps the text before the first dot, so "Sales.rpt" gives "Sales"; ReportFileName must
        ' contain a dot.
        Dim FileType As String = Mid(ReportFileName, 1, InStr(ReportFileName, ".") - 1)
        FpSpread2.SaveExcel(ExcelFilePath & "\" & LocationName & "\" & FileType & ".xls", FarPoint.Win.Spread.Model.IncludeHeaders.BothCustomOnly)
        MsgBox("Excel Report Saved")
        'must refresh file list (because it equals just created file)
        ViewFiles.InitExcelFiles()
    End Sub
    Private Sub FpSpread2_ActiveSheetChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FpSpread2.ActiveSheetChanged
        Dim sheetWidth As Integer = 0 : Dim c As Integer : Dim sheetHeight As Integer = 0 : Dim r As Integer
        'adjust width of chart and spread
        For c = 0 To FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).ColumnCount - IIf(FpSpread2.ActiveSheetIndex = 1, 3, 1)
            sheetWidth = sheetWidth + FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).Columns(c).Width
        Next
        sheetWidth = sheetWidth + FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).RowHeader.Columns(0).Width
        sheetWidth = sheetWidth + 20 'add for vertical scroll bar width
        If sheetWidth > Me.Width - 20 Then
            sheetWidth = Me.Width - 20
        End If
        'adjust height of spread and chart
        For r = 0 To FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).RowCount - 1
            sheetHeight = sheetHeight + FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).Rows(r).Height
        Next
        sheetHeight = sheetHeight + FpSpread2.Sheets(FpSpread2.ActiveSheetIndex).ColumnHeader.Rows(0).Height
        ' Height is capped at the form height less 70, and no scroll bar allowance is added.
        If sheetHeight > Me.Height - 70 Then
            sheetHeight = Me.Height - 70
        End If
        FpSpread2.Width = sheetWidth
        FpSpread2.Height = sheetHeight
    End Sub
End Class
