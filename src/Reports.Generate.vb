Option Strict Off
Option Explicit On
Partial Public Class Reports
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Reads every report file named in ReportFileName from ReportFilePath\LocationName\. Header
	''' lines go into globals and record lines into the Ts arrays. The records are then summed per
	''' product, per day and per shift, and the results fill both sheets: Sheet1 lists each record,
	''' and Sheet2 shows shift and total volumes, costs and the daily-volume chart. Reports_Load
	''' calls it before SetReportSpreadSize, which hides the chart's data columns.
	''' </summary>
	Private Sub GenerateReports()
        Dim FileCount As Integer
        Dim DailyDateRange As FarPoint.Win.Spread.Model.CellRange
        Dim DailyVolumeRange As FarPoint.Win.Spread.Model.CellRange
        ' Holds up to 101 file names, indices 0 to 100.
        Dim TempReportFiles(100) As String
        ReportError = False
        ' Any runtime error from here to On Error GoTo 0 jumps to ReportReadError. That handler
        ' sets ReportError and resumes at the statement after the failing one, so a bad line or
        ' file gives a partial report rather than stopping.
        On Error GoTo ReportReadError
        ' These accumulators live outside this method, so they are cleared here; without that, a
        ' second report would add onto the first one's totals.
        For TS = 0 To 100
            TempReportFiles(TS) = ""
            TempProdName(TS) = ""
            TempDate(TS) = ""
            TempProdVol(TS) = 0
            TempProd1Vol(TS) = 0
            TempProd2Vol(TS) = 0
            TempProd3Vol(TS) = 0
            TempProd4Vol(TS) = 0
            TempFarmPrice(TS) = 0
            TempBatchCount(TS) = 0
        Next TS
        TempTotalProd1Vol = 0
        TempTotalProd2Vol = 0
        TempTotalProd3Vol = 0
        TempTotalProd4Vol = 0
        TempCurDate = ""
        P1Cost = 0
        P2Cost = 0
        P3Cost = 0
        P4Cost = 0
        ' Per-record and per-day slots 0 to 20000 are cleared. TS is only a loop counter here; it
        ' is reset at the start of parsing and then counts records.
        For TS = 0 To 20000
            TsDate(TS) = ""
            TsTime(TS) = ""
            TsProdName(TS) = ""
            TsFarmPrice(TS) = 0
            TsP1Vol(TS) = 0
            TsP2Vol(TS) = 0
            TsP3Vol(TS) = 0
            TsP4Vol(TS) = 0
            TsErrors(TS) = 0
            TsNDays(TS) = 0
            TempDailyTotalVol(TS) = 0
            TempDailyDate(TS) = ""
            TsShift(TS) = 0
            TsTemperature(TS) = 0
        Next TS

        ' One slot for each of four shifts; the loops below index these arrays with TsShift - 1,
        ' so shift numbers 1 to 4 land in slots 0 to 3.
        For TS = 0 To 3
            ShiftMaxVol(TS) = 0
            ShiftMinVol(TS) = 0
            ShiftTotalVol(TS) = 0
            ShiftP1Vol(TS) = 0
            ShiftP2Vol(TS) = 0
            ShiftP3Vol(TS) = 0
            ShiftP4Vol(TS) = 0
            ShiftBatchCount(TS) = 0
        Next TS

        Line = 0
        TS = 0
        FileCount = 0
        SerialNumber = ""
        Dim FileList As String
        FileList = ReportFileName

        ' In a list, each name is taken up to a comma. Text after the last comma is not read, so
        ' "A.rpt,B.rpt," gives two files and "A.rpt,B.rpt" gives only A.rpt.
        If InStr(FileList, ",") > 0 Then
            Do While InStr(FileList, ",")
                i = InStr(FileList, ",")
                TempReportFiles(FileCount) = Mid(FileList, 1, i - 1)
                ' The length Len - i keeps everything after the comma; for "A.rpt,B.rpt," with i =
                ' 6 this leaves "B.rpt,".
                FileList = Mid(FileList, i + 1, Len(FileList) - i)
                FileCount = FileCount + 1
            Loop
        Else
            ' Without any comma, the whole string is the single file name.
            TempReportFiles(FileCount) = FileList
            FileCount = 1
        End If

        For FileIndex As Integer = 0 To FileCount - 1

            FileNumber1 = FreeFile
            ' ReportFilePath already ends with a backslash, so "Usage.rpt" opens
            ' ReportFilePath\LocationName\Usage.rpt.
            FileOpen(FileNumber1, ReportFilePath & LocationName & "\" & TempReportFiles(FileIndex), OpenMode.Input)
            RecordSection = False
            Line = 0

            Do While Not EOF(FileNumber1)
                Data = LineInput(FileNumber1)
                'UPGRADE_WARNING: Couldn't resolve default property of object ConvertBinNumtoAscii(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Data = ConvertBinNumtoAscii(Data)
                ' The first line longer than 60 characters switches the rest of the file to
                ' records, so header lines must be 60 characters or shorter.
                If Len(Data) > 60 Then RecordSection = True
                If Not RecordSection Then

                    ' A "TEST" marker line is replaced by the line after it, which then fills the
                    ' same header slot; the marker does not advance Line.
                    If UCase(Data) = "TEST" Then
                        Data = LineInput(FileNumber1)
                        'UPGRADE_WARNING: Couldn't resolve default property of object ConvertBinNumtoAscii(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Data = ConvertBinNumtoAscii(Data)
                    End If

                    ' Header slots: 0 farm, 1 serial number, 2 to 5 shift times, 6 units, 8 to 11
                    ' chemical names, 12 to 15 costs, 17 and 18 start and end. Slots 7, 16 and any
                    ' after 18 are read but not used.
                    Select Case Line
                        Case 0
                            FarmName = Trim(Data)
                        Case 1
                            SerialNumber = Trim(Data)
                        Case 2 To 5
                            ShiftTimes(Line - 2) = Trim(Data)
                        Case 6
                            ' Any units text other than STANDARD gives liters. A raw 1000 in a
                            ' record becomes 1 liter, or 0.264172052 gallon with STANDARD.
                            ReportUnits = IIf(UCase(Trim(Data)) = "STANDARD", "Gallon", "Liter")
                            VolumeConvert = IIf(UCase(Trim(Data)) = "STANDARD", 0.000264172052, 0.001)
                        Case 8
                            ChemicalNames(1) = Trim(Data)
                        Case 9
                            ChemicalNames(2) = Trim(Data)
                        Case 10
                            ChemicalNames(3) = Trim(Data)
                        Case 11
                            ChemicalNames(4) = Trim(Data)
                        Case 12
                            ' Val gives 0 for text that does not start with a number.
                            P1Cost = Val(Trim(Data))
                        Case 13
                            P2Cost = Val(Trim(Data))
                        Case 14
                            P3Cost = Val(Trim(Data))
                        Case 15
                            P4Cost = Val(Trim(Data))
                        Case 17
                            ReportStartDateTime = Trim(Data)
                            ' Only the text before the first comma is kept, so "start,x" gives
                            ' "start". With no comma, Mid gets length -1 and fails; the handler
                            ' then resumes and leaves the whole trimmed line.
                            ReportStartDateTime = Mid(ReportStartDateTime, 1, InStr(ReportStartDateTime, ",") - 1)
                        Case 18
                            ReportEndDateTime = Trim(Data)
                            ReportEndDateTime = Mid(ReportEndDateTime, 1, InStr(ReportEndDateTime, ",") - 1)
                    End Select

                    ' Line counts header lines only; record lines never advance it.
                    Line = Line + 1

                Else

                    ' Fields are 16 characters wide, starting at 1, 17, 33 and so on up to 129,
                    ' and the error code starts at 145. A longer line keeps only its last 146
                    ' characters, so the fields are counted back from the end and the error code
                    ' is the last two characters.
                    If Len(Data) > 146 Then Data = Mid(Data, Len(Data) - 145)
                    i = 1 : TsDate(TS) = Trim(Mid(Data, i, 16))
                    i = i + 16 : TsTime(TS) = Trim(Mid(Data, i, 16))
                    i = i + 16 : TsProdName(TS) = Trim(Mid(Data, i, 16))
                    i = i + 16 : TsP1Vol(TS) = Val(Mid(Data, i, 16)) * VolumeConvert
                    i = i + 16 : TsP2Vol(TS) = Val(Mid(Data, i, 16)) * VolumeConvert
                    i = i + 16 : TsP3Vol(TS) = Val(Mid(Data, i, 16)) * VolumeConvert
                    i = i + 16 : TsP4Vol(TS) = Val(Mid(Data, i, 16)) * VolumeConvert
                    ' The 16 characters at 113 are skipped, so TsFarmPrice stays 0 for every
                    ' record.
                    i = i + 16
                    i = i + 16 : TsTemperature(TS) = Val(Mid(Data, i, 16))
                    i = i + 16 : TsErrors(TS) = Val(Mid(Data, i, 16))
                    ' The result must be 1 to 4, because the shift sums below use TsShift - 1 as
                    ' the slot.
                    TsShift(TS) = WhatShift(TsTime(TS), ShiftTimes(0), ShiftTimes(1), ShiftTimes(2), ShiftTimes(3))

                    ' Records of all files share one count, with slots 0 to 20000.
                    TS = TS + 1

                End If

            Loop

            FileClose(FileNumber1)
        Next FileIndex
        ' n is the product slot of the current record and n2 the next free product slot. n3 is the
        ' day index; starting at -1 makes the first date index 0.
        n = 0
        n2 = 0
        n3 = -1


        For i = 0 To TS - 1

            'add volume for every product used
            n = 0

            ' Searches the 101 product slots for this record's name. For names A, B, A this gives
            ' slots 0, 1 and then 0 again.
            Do
                If TempProdName(n) = TsProdName(i) Then Exit Do
                n = n + 1
                If n > 100 Then Exit Do
            Loop
            ' n = 101 means the name was not found, so it takes the next free slot n2.
            If n = 101 Then
                n = n2
                n2 = n2 + 1
            End If

            ' Counts days per product slot by changes of date between that product's consecutive
            ' records, so the count is only right if records are in date order.
            If TempDate(n) <> TsDate(i) Then
                TempDate(n) = TsDate(i)
                TsNDays(n) = TsNDays(n) + 1
            End If

            ' make data for volume chart
            If TempCurDate <> TsDate(i) Then
                ' A new day index is opened whenever the date differs from the previous record's.
                ' Dates D1, D1, D2, D1 give indices 0, 0, 1, 2: a date that comes back gets a
                ' second slot.
                n3 = n3 + 1
                TempCurDate = TsDate(i)
                TempDailyDate(n3) = TsDate(i)
            End If

            ' A day's total is all four product volumes of every record on that day.
            TempDailyTotalVol(n3) = TempDailyTotalVol(n3) + TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)

            TempProdName(n) = TsProdName(i)
            TempProdVol(n) = TempProdVol(n) + TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)
            TempProd1Vol(n) = TempProd1Vol(n) + TsP1Vol(i)
            TempProd2Vol(n) = TempProd2Vol(n) + TsP2Vol(i)
            TempProd3Vol(n) = TempProd3Vol(n) + TsP3Vol(i)
            TempProd4Vol(n) = TempProd4Vol(n) + TsP4Vol(i)
            TempTotalProd1Vol = TempTotalProd1Vol + TsP1Vol(i)
            TempTotalProd2Vol = TempTotalProd2Vol + TsP2Vol(i)
            TempTotalProd3Vol = TempTotalProd3Vol + TsP3Vol(i)
            TempTotalProd4Vol = TempTotalProd4Vol + TsP4Vol(i)
            ' The slot keeps the last record's price, which is always 0 here.
            TempFarmPrice(n) = TsFarmPrice(i)
            TempBatchCount(n) = TempBatchCount(n) + 1

            ' shift reports
            If ShiftMaxVol(TsShift(i) - 1) < TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i) Then
                ShiftMaxVol(TsShift(i) - 1) = TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)
            End If
            ' A minimum of 0 means "not set yet", so the first batch of a shift always sets it.
            If ShiftMinVol(TsShift(i) - 1) > TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i) Or ShiftMinVol(TsShift(i) - 1) = 0 Then
                ShiftMinVol(TsShift(i) - 1) = TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)
            End If
            ShiftTotalVol(TsShift(i) - 1) = ShiftTotalVol(TsShift(i) - 1) + TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)
            ShiftP1Vol(TsShift(i) - 1) = ShiftP1Vol(TsShift(i) - 1) + TsP1Vol(i)
            ShiftP2Vol(TsShift(i) - 1) = ShiftP2Vol(TsShift(i) - 1) + TsP2Vol(i)
            ShiftP3Vol(TsShift(i) - 1) = ShiftP3Vol(TsShift(i) - 1) + TsP3Vol(i)
            ShiftP4Vol(TsShift(i) - 1) = ShiftP4Vol(TsShift(i) - 1) + TsP4Vol(i)
            ShiftBatchCount(TsShift(i) - 1) = ShiftBatchCount(TsShift(i) - 1) + 1

        Next i

        i = 0
        TempTotalFarmPrice = 0

        ' print formula report
        FpSpread2_Sheet2.Cells(5, 0).Text = "   Formula Name:  " & TempProdName(0)

        ' Sheet2 rows 6 to 9 hold shifts 1 to 4: columns 1 to 4 are products 1 to 4 and column 5
        ' is their sum.
        For n = 0 To 3
            FpSpread2_Sheet2.Cells(n + 6, 1).Text = ShiftP1Vol(n)
            FpSpread2_Sheet2.Cells(n + 6, 2).Text = ShiftP2Vol(n)
            FpSpread2_Sheet2.Cells(n + 6, 3).Text = ShiftP3Vol(n)
            FpSpread2_Sheet2.Cells(n + 6, 4).Text = ShiftP4Vol(n)
            FpSpread2_Sheet2.Cells(n + 6, 5).Text = ShiftP1Vol(n) + ShiftP2Vol(n) + ShiftP3Vol(n) + ShiftP4Vol(n)
        Next n

        ' Row 10 holds the totals for all records.
        FpSpread2_Sheet2.Cells(10, 1).Text = TempTotalProd1Vol
        FpSpread2_Sheet2.Cells(10, 2).Text = TempTotalProd2Vol
        FpSpread2_Sheet2.Cells(10, 3).Text = TempTotalProd3Vol
        FpSpread2_Sheet2.Cells(10, 4).Text = TempTotalProd4Vol
        FpSpread2_Sheet2.Cells(10, 5).Text = TempTotalProd1Vol + TempTotalProd2Vol + TempTotalProd3Vol + TempTotalProd4Vol

        ' Row 11 holds cost as total volume times the header cost per unit; for example, 100
        ' liters at 0.5 gives 50.
        FpSpread2_Sheet2.Cells(11, 1).Text = TempTotalProd1Vol * P1Cost
        FpSpread2_Sheet2.Cells(11, 2).Text = TempTotalProd2Vol * P2Cost
        FpSpread2_Sheet2.Cells(11, 3).Text = TempTotalProd3Vol * P3Cost
        FpSpread2_Sheet2.Cells(11, 4).Text = TempTotalProd4Vol * P4Cost
        FpSpread2_Sheet2.Cells(11, 5).Text = TempTotalProd1Vol * P1Cost + TempTotalProd2Vol * P2Cost + TempTotalProd3Vol * P3Cost + TempTotalProd4Vol * P4Cost

        ' Sheet1 grows by one row per record, and records start at row 7 below the header rows
        ' that are filled at the end.
        For i = 0 To TS - 1
            FpSpread2_Sheet1.RowCount = FpSpread2_Sheet1.RowCount + 1

            FpSpread2_Sheet1.Cells(i + 7, 0).Text = TsDate(i)
            FpSpread2_Sheet1.Cells(i + 7, 1).Text = TsTime(i)
            FpSpread2_Sheet1.Cells(i + 7, 2).Text = TsProdName(i)
            FpSpread2_Sheet1.Cells(i + 7, 3).Text = TsP1Vol(i)
            FpSpread2_Sheet1.Cells(i + 7, 4).Text = TsP2Vol(i)
            FpSpread2_Sheet1.Cells(i + 7, 5).Text = TsP3Vol(i)
            FpSpread2_Sheet1.Cells(i + 7, 6).Text = TsP4Vol(i)
            FpSpread2_Sheet1.Cells(i + 7, 7).Text = TsP1Vol(i) + TsP2Vol(i) + TsP3Vol(i) + TsP4Vol(i)

            tsErrorText = ""
            ' Codes 1 to 5 name the chemical at that index of ChemicalNames. Code 6 and any
            ' unknown code fall to Case Else.
            Select Case TsErrors(i)
                Case 0
                    tsErrorText = ""
                Case 1, 2, 3, 4, 5
                    tsErrorText = "Flow Meter Error " & ChemicalNames(TsErrors(i))
                Case 7
                    tsErrorText = "Float Switch Error"
                Case 8
                    tsErrorText = "Test Volume"
                Case 9
                    tsErrorText = "Initial Fill"
                Case 10
                    tsErrorText = "Temperature Error @ " & TsTemperature(i) & "°F"
                Case Else
                    tsErrorText = "Error #" & TsErrors(i)
            End Select
            FpSpread2_Sheet1.Cells(i + 7, 9).Text = tsErrorText
        Next i

        ' Sheet2 columns 9 and 10 (J and K) receive each day's date and total; only the first 500
        ' day slots are scanned, and n counts the filled ones.
        n = 0
        For i = 0 To 499
            If TempDailyDate(i) <> "" Then
                FpSpread2_Sheet2.Cells(i, 9).Text = TempDailyDate(i)
                FpSpread2_Sheet2.Cells(i, 10).Text = TempDailyTotalVol(i)
                n = n + 1
            End If
        Next i

        ' A1 references count rows from 1, so for n = 3 "j1:j3" covers rows 0 to 2 as written
        ' above.
        DailyDateRange = FarPoint.Win.Spread.Model.CellRange.Parse("j1:j" & n)
        DailyVolumeRange = FarPoint.Win.Spread.Model.CellRange.Parse("k1:k" & n)
        ' Builds the chart from the date range and the volume range of Sheet2.
        FpSpread2_Sheet2_SpreadChart1.GenerateFromCellRanges(FpSpread2.Sheets(1), New FarPoint.Win.Spread.Model.CellRange() {DailyDateRange, DailyVolumeRange}, True)

        ' Header values are written after the data, so with several files they come from the last
        ' file read.
        FpSpread2_Sheet1.Cells(1, 1).Text = FarmName
        FpSpread2_Sheet2.Cells(1, 1).Text = FarmName
        FpSpread2_Sheet1.Cells(2, 2).Text = ReportStartDateTime
        FpSpread2_Sheet2.Cells(2, 2).Text = ReportStartDateTime
        FpSpread2_Sheet1.Cells(2, 3).Text = ReportEndDateTime
        FpSpread2_Sheet2.Cells(2, 3).Text = ReportEndDateTime
        FpSpread2_Sheet1.Cells(2, 1).Text = SerialNumber
        FpSpread2_Sheet2.Cells(2, 1).Text = SerialNumber
        FpSpread2_Sheet1.Cells(5, 3).Text = "Volumes in " & ReportUnits & "s"
        FpSpread2_Sheet2.Cells(0, 0).Text = "Product Usage in " & ReportUnits & "s"
        FpSpread2_Sheet1.Cells(6, 3).Text = ChemicalNames(1)
        FpSpread2_Sheet1.Cells(6, 4).Text = ChemicalNames(2)
        FpSpread2_Sheet1.Cells(6, 5).Text = ChemicalNames(3)
        FpSpread2_Sheet1.Cells(6, 6).Text = ChemicalNames(4)
        FpSpread2_Sheet2.Cells(5, 1).Text = ChemicalNames(1)
        FpSpread2_Sheet2.Cells(5, 2).Text = ChemicalNames(2)
        FpSpread2_Sheet2.Cells(5, 3).Text = ChemicalNames(3)
        FpSpread2_Sheet2.Cells(5, 4).Text = ChemicalNames(4)
        ' Errors after this point are no longer sent to ReportReadError.
        On Error GoTo 0

        If ReportError Then MsgBox("Error Reading Report File" & Chr(13) & "Report may not be Accurate or Complete")
        ' Keeps the normal path from falling into the handler below.
        Exit Sub

ReportReadError:
        ' The message at the end of parsing uses this flag.
        ReportError = True
        'UPGRADE_NOTE: Resume was changed to Resume Next. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        Resume Next

    End Sub
	
	''' <summary>
	''' Sizes FpSpread2 to fit the first sheet. FpSpread2_ActiveSheetChanged redoes the sizing for
	''' whichever sheet becomes active.
	''' </summary>
	Private Sub SetReportSpreadSize()
		
		Dim Width As Integer
		Dim Height As Integer
		Dim J As Integer
		
		Width = 0
		Height = 0
		
		' Hides Sheet2's chart data columns J and K; the chart still reads their cells.
		FpSpread2_Sheet2.SetColumnVisible(9, False)
		FpSpread2_Sheet2.SetColumnVisible(10, False)
		
		' Only visible columns count toward the width.
		For J = 0 To FpSpread2.Sheets(0).ColumnCount - 1
			If FpSpread2.Sheets(0).Columns(J).Visible Then Width = Width + FpSpread2.Sheets(0).Columns(J).Width
		Next J
		
		Width = Width + FpSpread2.Sheets(0).RowHeader.Columns(0).Width
		' Adds 20 for the vertical scroll bar.
		Width = Width + 20
		' The width is capped at the form width less 20: a form 800 wide with columns totalling
		' 900 gives 780.
		If Width > Me.Width - 20 Then Width = Me.Width - 20
		
		For J = 0 To FpSpread2.Sheets(0).RowCount - 1
			Height = Height + FpSpread2.Sheets(0).Rows(J).Height
		Next J
		
		Height = Height + FpSpread2.Sheets(0).ColumnHeader.Rows(0).Height
		' The height is capped at the form height less 140.
		If Height > Me.Height - 140 Then Height = Me.Height - 140
		
		FpSpread2.Width = Width
		FpSpread2.Height = Height
		
	End Sub
End Class
