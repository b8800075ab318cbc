<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Reports
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents FpSpread2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread2_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpread2_Sheet2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpread2_Sheet2_SpreadChart1 As FarPoint.Win.Spread.Chart.SpreadChart
    Friend WithEvents SpreadChartContextMenuStrip1 As FarPoint.Win.Spread.Chart.SpreadChartContextMenuStrip

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base disposal sits in Finally so the form itself is still released if disposing the
        ' container throws.
        Try
            ' Components are only disposed on an explicit Dispose call; when disposing is False,
            ' other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

    Dim Data As String ' Name of Data (.dat) file being read or written
    Dim FileNumber1 As Integer ' .dat or .bak progress file
    Dim i As Double
    Dim TS As Double
    ''' <summary>
    ''' Each Ts array has an upper bound of 20000, so it holds 20001 entries, indices 0 through
    ''' 20000. An index of 20001 or more throws IndexOutOfRangeException. All of them share this
    ''' bound, so one index can address the matching slot in every array.
    ''' </summary>
    Dim TsDate(20000) As String
    Dim TsTime(20000) As String
    Dim TsProdName(20000) As String
    Dim TsFarmPrice(20000) As Double
    Dim TsP1Vol(20000) As Double
    Dim TsP2Vol(20000) As Double
    Dim TsP3Vol(20000) As Double
    Dim TsP4Vol(20000) As Double
    Dim TsShift(20000) As Double
    Dim TsTemperature(20000) As Double
    Dim TsErrors(20000) As Double
    Dim TsNDays(20000) As Double
    ''' <summary>
    ''' An upper bound of 100 gives 101 entries, indices 0 to 100.
    ''' </summary>
    Dim TempProdName(100) As String 'Variables used to hold the retrieved database fields
    Dim TempDate(100) As String 'Variables used to hold the retrieved database fields
    Dim TempCurDate As String
    Dim TempProdVol(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempProd1Vol(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempProd2Vol(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempProd3Vol(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempProd4Vol(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempTotalProd1Vol As Double
    Dim TempTotalProd2Vol As Double
    Dim TempTotalProd3Vol As Double
    Dim TempTotalProd4Vol As Double

    Dim TempFarmPrice(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempBatchCount(100) As Double 'Variables used to hold the retrieved database fields
    Dim TempTotalFarmPrice As Double
    Dim TempDailyTotalVol(20000) As Double 'Variables used to hold the retrieved database fields
    Dim TempDailyDate(20000) As String 'Variables used to hold the retrieved database fields
    ''' <summary>
    ''' An upper bound of 3 gives four entries, indices 0 to 3.
    ''' </summary>
    Dim ShiftMaxVol(3) As Double
    Dim ShiftMinVol(3) As Double
    Dim ShiftTotalVol(3) As Double
    Dim ShiftP1Vol(3) As Double
    Dim ShiftP2Vol(3) As Double
    Dim ShiftP3Vol(3) As Double
    Dim ShiftP4Vol(3) As Double
    Dim P1Cost As Double
    Dim P2Cost As Double
    Dim P3Cost As Double
    Dim P4Cost As Double
    Dim ShiftBatchCount(3) As Double
    Dim ShiftTimes(3) As String
    Dim MilkingTargetVol As Double
    Dim FarmName As String
    Dim SerialNumber As String
    Dim ReportStartDateTime As String
    Dim ReportEndDateTime As String
    Dim ReportDateTime As String
    Dim ReportUnits As String
    Dim VolumeConvert As Double
    Dim RecordSection As Boolean
    Dim Line As Double
    Dim n As Double
    Dim n2 As Double
    Dim n3 As Double
    Dim tsErrorText As String
    Dim ReportError As Boolean
End Class
