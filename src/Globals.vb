''' <summary>
''' Holds the application's shared state and helpers: file paths, the current location, the location
''' name table and setup field indices, with location data read from and written to Default.INI in
''' the application folder. MainLocations runs InitLocations, LoadMainLocations and
''' GetCurrentLocation in that order. Together they fill LocationNames, load the names into
''' Main.ComboBox1 and select the current location. Other helpers map clock times to shift numbers
''' and create per-location folders under the setup, report and Excel paths. They also convert digit
''' characters to and from control codes 0-9 and build report file names from a timestamp line
''' inside the report.
''' </summary>
Module Globals


    Public iDrive As String
    Public Cryptcode As Byte

    Public AppPath As String
    Public IniPath As String
    Public SetupFilePath As String
    Public ReportFilePath As String
    Public ExcelFilePath As String

    Public LocationName As String
    Public NextLocation As Integer

    Public LoadingSkipUpdates As Boolean

    Public ReportFileName As String
    Public SetupFileName As String
    Public TimerTick As UShort

    ''' <summary>
    ''' Index 0 is never filled by InitLocations; the name from key LocN lands at index N.
    ''' </summary>
    Public LocationNames(100) As String
    Public ChemicalNames(6) As String

    Public SetupFileData(100) As String
    Public SDCardFileMode As Integer


    Public Const ReportFromSDCard = 0
    Public Const SetupFromSDCard = 1
    Public Const SetupToSDCard = 2

    Public DeleteFileName As String
    Public DeleteFile As Boolean

    '__________________________________________________ LOCATION DB FIELDS
    Public Const sUserPass = 0
    Public Const sMainPass = 1
    Public Const sLangSel = 2
    ''' <summary>
    ''' sLangs resolves to 3 and sTempHold to 30.
    ''' </summary>
    Public Const sLangs = sLangSel + 1
    Public Const sUnitofMeasure = 4
    Public Const sFarmName = 5
    Public Const sShiftTimes = 6
    '__________________________________________________ FORMULA DB FIELDS
    Public Const sFormulaName = 10
    Public Const sBlendVolume = 11
    Public Const sBlendIncrement = 12
    ''' <summary>
    ''' Indices 14-16, 19-21 and 24-26 have no names here, so sPumpParts, sConcentrateCost and
    ''' sFlowMeterTol are each followed by unnamed slots.
    ''' </summary>
    Public Const sPumpParts = 13
    Public Const sRefillControl = 17
    Public Const sConcentrateCost = 18
    Public Const sRTUCost = 22
    Public Const sFlowMeterTol = 23
    Public Const sFlowMeterAlarm = 27
    Public Const sFlowErrBatchCount = 28
    Public Const sTempTolerance = 29
    Public Const sTempHold = sTempTolerance + 1
    Public Const sTempAlarm = 31
    Public Const sRTUflowLimit = 32
    Public Const sWhat1 = 33
    Public Const sRTUflowAlarm = 34
    Public Const sTeatPump = 35
    Public Const sRTUsystemStop = 36
    Public Const sWhat2 = 37
    Public Const sPumpName = 38

    Public Declare Function GetTempPath Lib "kernel32" Alias _
    "GetTempPathA" (ByVal nBufferLength As Integer, _
    ByVal lpBuffer As String) As Integer

    Public Declare Function GetTempFileName Lib "kernel32" Alias _
         "GetTempFileNameA" (ByVal lpszPath As String, _
         ByVal lpPrefixString As String, ByVal wUnique As Integer, _
         ByVal lpTempFileName As String) As Integer

    Public Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Short, ByVal lpFileName As String) As Short

    Public Function GetCurrentLocation()
        ' The API writes into this 16-character buffer, and the size of 16 includes the
        ' terminating null, so at most 15 characters of a name come back.
        Dim sLocation As String = Space(16)

        If GetPrivateProfileString("Locations", "Curr", "", sLocation, 16, AppPath & "Default.INI") > 0 Then
            LocationName = Trim(sLocation)
        Else
            LocationName = ""
        End If
        Return LocationName
    End Function

    Public Sub InitLocations()

        Dim Done As Boolean = False
        Dim i As Short
        Dim sLocation As String = Space(16)

        For i = 0 To 100
            LocationNames(i) = ""
        Next

        ' Keys are read as Loc1, Loc2 and so on until the first missing one. With Loc1 and Loc2
        ' present, Loc3 fails and NextLocation ends at 3, the next free key.
        i = 1
        While Not Done

            If GetPrivateProfileString("Locations", "Loc" & i, "", sLocation, 16, AppPath & "Default.INI") > 0 Then
                If sLocation <> "" Then
                    LocationNames(i) = Trim(sLocation)
                    i += 1
                End If
            Else

                ' An empty list is seeded with Default, which is written both as the current
                ' location and as Loc1, leaving NextLocation at 2.
                If i = 1 Then
                    LocationName = "Default"
                    LocationNames(i) = LocationName
                    WritePrivateProfileString("Locations", "Curr", LocationName, AppPath & "Default.INI")
                    WritePrivateProfileString("Locations", "Loc" & i, LocationNames(i), AppPath & "Default.INI")
                    i += 1
                End If

                Done = True

            End If

        End While

        NextLocation = i

    End Sub

    Public Sub MainLocations()

        ' The order matters: the names must be in LocationNames before the combo box is filled,
        ' and the combo box must be filled before the current location is selected.
        InitLocations()
        LoadMainLocations()
        GetCurrentLocation()

        ' Writing and then reading back the combo text makes LocationName match what the combo box
        ' holds.
        Main.ComboBox1.Text = LocationName
        LocationName = Main.ComboBox1.Text

    End Sub

    Public Sub LoadMainLocations()

        Dim i As Short

        ' The flag stays raised for the whole fill, while Items and Text change, and is dropped at
        ' the end.
        LoadingSkipUpdates = True
        Main.ComboBox1.Text = ""
        Main.ComboBox1.Items.Clear()

        For i = 0 To 100

            If LocationNames(i) <> "" Then
                Main.ComboBox1.Items.Add(LocationNames(i))
                ' After the loop the combo text shows the last non-empty name until MainLocations
                ' sets it to the current location.
                Main.ComboBox1.Text = LocationNames(i)
                LocationNames(i) = Main.ComboBox1.Text
            End If

        Next
        LoadingSkipUpdates = False

    End Sub

    Public Sub CheckMakeDir()

        Dim newdir As String

        ' Each ChDir that fails because a folder is missing jumps to MkDirs. MkDirs creates that
        ' folder and resumes at the line after the failing ChDir, so all three folders are checked
        ' in turn. Only the final path level is created.
        On Error GoTo MkDirs

CheckMkDirs:

        newdir = SetupFilePath & Trim(LocationName)
        ' Each successful ChDir also changes the process's current directory.
        ChDir(newdir)

        newdir = ReportFilePath & Trim(LocationName)
        ChDir(newdir)

        newdir = ExcelFilePath & Trim(LocationName)
        ChDir(newdir)

        On Error GoTo 0
        Exit Sub

MkDirs:

        MkDir(newdir)
        Resume Next

    End Sub

    ''' <summary>
    ''' The untyped parameters are passed straight to FileIO.FileSystem.CopyFile, which picks its
    ''' overload at run time.
    ''' </summary>
    Public Sub CopyFile(sourceFileName, destinationFileName, showUI, onUserCancel)
        FileIO.FileSystem.CopyFile(sourceFileName, destinationFileName, showUI, onUserCancel)

    End Sub

    ''' <summary>
    ''' Shift starts are t1-t4. A time falls in shift n when it lies from tn up to the next start,
    ''' and anything else becomes 4. The later checks pull that back to the last used shift when
    ''' starts are -1. Example: 06:00 AM, 02:00 PM, 10:00 PM and 00:00 AM give 21600, 50400, 79200
    ''' and -1. Then 11:00 PM (82800) fails the three ranges, becomes 4, then 3 because t4 is -1.
    ''' Times before t1 end up in shift 3 the same way.
    ''' </summary>
    Function WhatShift(ByVal TsTime As String, ByVal Shift1 As String, ByVal Shift2 As String, ByVal Shift3 As String, ByVal Shift4 As String)

        Dim newTime As Double = TimetoSeconds(TsTime)
        Dim t1 As Double = TimetoSeconds(Shift1)
        Dim t2 As Double = TimetoSeconds(Shift2)
        Dim t3 As Double = TimetoSeconds(Shift3)
        Dim t4 As Double = TimetoSeconds(Shift4)
        Dim Shift As Integer

        Shift = 1
        If newTime >= t1 And newTime < t2 Then
            Shift = 1
        ElseIf newTime >= t2 And newTime < t3 And t2 <> -1 Then
            Shift = 2
        ElseIf newTime >= t3 And newTime < t4 And t3 <> -1 Then
            Shift = 3
        Else
            Shift = 4
        End If

        If t4 = -1 And Shift >= 4 Then
            Shift = 3
        End If

        If t3 = -1 And Shift >= 3 Then
            Shift = 2
        End If

        If t2 = -1 And Shift >= 2 Then
            Shift = 1
        End If

        Return Shift

    End Function

    Function TimetoSeconds(ByVal convTime As String)

        Dim newTime As Double

        ' Times are "hh:mm" with optional ":ss" in columns 7-8, else Val reads 0 there.
        ' "12:15 AM" gives (-12+12)*3600+15*60 = 900, and "02:30 PM" gives (12+2)*3600+30*60 =
        ' 52200. "00:00 AM" and "00:00 PM" return -1, marking an unused shift.
        If convTime <> "00:00 PM" And convTime <> "00:00 AM" Then

            ' Without AM or PM, newTime starts at 0 and the hour is read as 24-hour time.
            If InStr(convTime, "AM") > 0 Then
                newTime = IIf(Mid(convTime, 1, 2) = "12", -12, 0)
            ElseIf InStr(convTime, "PM") > 0 Then
                newTime = IIf(Mid(convTime, 1, 2) = "12", 0, 12)
            End If

            newTime = newTime + Val(Mid(convTime, 1, 2))
            newTime = newTime * 3600

            newTime = newTime + (Val(Mid(convTime, 4, 2)) * 60)
            newTime = newTime + (Val(Mid(convTime, 7, 2)))

        Else
            newTime = -1
        End If

        Return newTime

    End Function

    ''' <summary>
    ''' Reads Forms.txt line by line and writes Forms.ini in the application folder. Each digit
    ''' character is replaced with the control character of the same value, so "7" becomes Chr(7).
    ''' Other characters pass through unchanged, and every output line ends with CR LF.
    ''' </summary>
    Public Sub ConvertFileNumberstoBin()

        Dim t As String
        Dim infile As Integer
        Dim i As Integer
        Dim crypt As String
        Dim outfile As Integer

        infile = FreeFile()

        FileOpen(infile, AppPath & "Forms.txt", OpenMode.Input)

        outfile = FreeFile()
        FileOpen(outfile, AppPath & "Forms.ini", OpenMode.Output)

        Do While Not EOF(infile)

            t = LineInput(infile)
            For i = 1 To Len(t)
                crypt = Mid(t, i, 1)
                If crypt >= "0" And crypt <= "9" Then
                    Mid(t, i, 1) = Chr(Val(crypt))
                End If
            Next

            Print(outfile, t & Chr(13) & Chr(10))

        Loop

        FileClose(infile)
        FileClose(outfile)

    End Sub

    ''' <summary>
    ''' Reverses the digit mapping: characters with codes 0-9 become "0"-"9" by adding 48, so Chr(5)
    ''' becomes "5".
    ''' </summary>
    Function ConvertBinNumtoAscii(ByVal ConvertData As String)

        Dim Check As Integer
        Dim i As Integer

        For i = 1 To Len(ConvertData)


            Check = Asc(Mid(ConvertData, i, 1))

            If (Check >= 0) And (Check <= 9) Then

                Mid(ConvertData, i, 1) = Chr(Check + 48)

            End If
        Next

        Return ConvertData

    End Function

    ''' <summary>
    ''' Lines are decoded with ConvertBinNumtoAscii and counted from 0. A line reading TEST is
    ''' replaced by the next line without advancing the count, and the line at index 19 supplies the
    ''' timestamp. If the file is shorter, newname stays empty and the result is "__" plus the file
    ''' name.
    ''' </summary>
    Function ConvertReportFileName(ByVal source As String, ByVal filename As String)

        Dim textline As String
        Dim Blendtime As String
        Dim lines_rd As Double
        Dim infile As Integer
        Dim newname As String

        newname = ""

        lines_rd = 0

        infile = FreeFile()

        FileOpen(infile, source & filename, OpenMode.Input)

        While Not EOF(infile)

            textline = LineInput(infile)

            textline = ConvertBinNumtoAscii(textline)

            If UCase(textline) = "TEST" Then
                textline = LineInput(infile)
                textline = ConvertBinNumtoAscii(textline)
            End If

            Select Case lines_rd
                Case 19
                    newname = Trim(textline)
                    Exit While
            End Select

            lines_rd = lines_rd + 1

        End While

        FileClose(infile)

        ' Characters 1-2, 4-5, 7-8 and 10-11, 13-14, 16-17 are kept and the separators dropped. So
        ' "ab-cd-ef gh:ij:kl" becomes "abcdef_ghijkl_" before the original file name is appended.
        Blendtime = Mid(newname, 1, 2)
        Blendtime = Blendtime + Mid(newname, 4, 2)
        Blendtime = Blendtime + Mid(newname, 7, 2)
        Blendtime = Blendtime & "_" & Mid(newname, 10, 2)
        Blendtime = Blendtime + Mid(newname, 13, 2)
        Blendtime = Blendtime + Mid(newname, 16, 2)
        Blendtime = Blendtime & "_"

        Return Blendtime & filename

    End Function

    Function CheckDiskInfo(ByVal disk As String)

        Dim di As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(disk)
        Dim dn As String

        ' IsReady is checked first because DriveFormat throws for a drive that is not ready. A
        ' ready drive gives text such as "Removable,FAT32".
        If di.IsReady Then
            dn = di.DriveType.ToString & "," & di.DriveFormat
        Else
            dn = "Drive not ready"
        End If

        Return dn

    End Function

End Module
