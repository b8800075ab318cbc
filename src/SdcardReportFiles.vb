#Region "Imports"

Imports System.IO

#End Region

Public Class SdcardReportFiles

#Region "Form Events"

    ''' <summary>
    ''' Form Closed Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdcardReportFiles_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Main is hidden on load, so it is shown again here whenever this form closes.
        Main.Show()
    End Sub

    ''' <summary>
    ''' Form Load Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SdcardReportFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Main.Hide()
        Me.Icon = Main.Icon

        FileListBox1.Path = ""

        '   Find the SDCARD Locations and load into combo box
        LoadSDcardLocations()

        '   Set the LocationNames combo box selection to Current Location Name
        ComboBox1.Text = LocationName

        '   disable the copy button and set it enable when file is selected by the user
        Button1.Enabled = False

        ' SetupToSDCard copies setup files from the location folder to the card; other modes list
        ' the card's files for copying to the location.
        If SDCardFileMode = SetupToSDCard Then
            GroupBox1.Text = "Copy from Location:"
            Me.Text = "Copy Setup to SDCard"
            FileListBox1.Path = SetupFilePath & LocationName & "\"
        Else
            GroupBox1.Text = "Copy to Location:"
            Me.Text = "Copy Files from SDCard"
        End If

        ' If the saved drive from Default.INI is not available, setting it raises an error; the
        ' user is told and the form still opens on the default drive.
        On Error GoTo DriveError
        '   Display Drive Letter Selected from Default.ini
        DriveListBox1.Drive = iDrive

        On Error GoTo 0
        Return

        '   Drive Not Available, Ask for another Drive
DriveError:
        MsgBox("Selected Drive is not Availiable")
        On Error GoTo 0
    End Sub

#End Region

#Region "Controls"

    ''' <summary>
    ''' Drive List box Change Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriveListBox1.SelectedIndexChanged
        ' In SetupToSDCard mode the file list stays on the location's setup folder, so a drive
        ' change must not repoint it.
        If SDCardFileMode = ReportFromSDCard Or SDCardFileMode = SetupFromSDCard Then
            ' A drive entry containing "\\" is used as it stands; other entries get a trailing
            ' backslash so file names can be appended directly.
            FileListBox1.Path = DriveListBox1.Drive & IIf(InStr(DriveListBox1.Drive, "\\") > 0, "", "\")
        End If
        SelectReportStatusLabel.Text = "Select File to Copy"
    End Sub

#End Region

#Region "Copy Button"

    ''' <summary>
    ''' Copy Button Click Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim myStyle As FileIO.UIOption = FileIO.UIOption.AllDialogs
        ' On cancel the copy simply stops, without raising an exception.
        Dim MyCancel As FileIO.UICancelOption = FileIO.UICancelOption.DoNothing

        Dim RetString As String
        Dim DotPosition As Integer
        Dim nName As String


        ' check if media is available
        RetString = CheckDiskInfo(DriveListBox1.Drive)

        If InStr(RetString, "Drive not ready") > 0 Then
            MsgBox(RetString)
            Exit Sub
        End If


        ' check if SD Card is formated correctly and is Removable
        If InStr(RetString, "Removable") > 0 And InStr(RetString, "FAT32") = 0 Then
            MsgBox("SD Card must be Formated as FAT32" & Chr(13) & "See Instruction Manual for Formatting Procedures")
            Exit Sub
        End If

        If SDCardFileMode = SetupToSDCard Then
            CopyFile(SetupFilePath & LocationName & "\" & FileListBox1.SelectedItem, DriveListBox1.Drive & IIf(InStr(DriveListBox1.Drive, "\\") > 0, "", "\") & FileListBox1.SelectedItem, myStyle, MyCancel)
            SelectReportStatusLabel.Text = "File Copied"
        Else
            '   Select Report File Type
            DotPosition = InStr(FileListBox1.SelectedItem, ".")
            If DotPosition > 1 Then

                ' The character just before the first dot picks the file type: "R" goes to the
                ' report folder renamed, "S" goes to the setup folder unchanged, and anything else,
                ' or a name that starts with the dot, is not copied.
                If Mid(FileListBox1.SelectedItem, DotPosition - 1, 1) = "R" Then
                    nName = ConvertReportFileName(FileListBox1.Path, FileListBox1.SelectedItem)
                    CopyFile(FileListBox1.Path & FileListBox1.SelectedItem, ReportFilePath & LocationName & "\" & nName, myStyle, MyCancel)
                    SelectReportStatusLabel.Text = "File Copied"

                ElseIf Mid(FileListBox1.SelectedItem, DotPosition - 1, 1) = "S" Then

                    CopyFile(FileListBox1.Path & FileListBox1.SelectedItem, SetupFilePath & LocationName & "\" & FileListBox1.SelectedItem, myStyle, MyCancel)
                    SelectReportStatusLabel.Text = "File Copied"

                End If

            End If
        End If
        ' The drive is saved even when no file was copied, and it is restored on the next load.
        iDrive = DriveListBox1.Drive
        WritePrivateProfileString("SDCard", "Drive", iDrive, AppPath & "Default.INI")
    End Sub

    ''' <summary>
    ''' File List Box Change Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileListBox1.SelectedIndexChanged
        SelectReportStatusLabel.Text = "Select File to Copy"
        Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' Location combo box Change Event: the chosen location becomes the current one as on the
    ''' main window, and in SetupToSDCard mode its setup files are listed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If LoadingSkipUpdates Then Exit Sub
        Main.ComboBox1.SelectedIndex = ComboBox1.SelectedIndex
        If SDCardFileMode = SetupToSDCard Then FileListBox1.Path = SetupFilePath & LocationName & "\"
    End Sub

    ''' <summary>
    ''' Load Location Names combo box with program Locations
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadSDcardLocations()
        Dim i As Short
        LoadingSkipUpdates = True
        'Select Report Location
        ComboBox1.Text = ""
        ComboBox1.Items.Clear()
        ' Slots 0 to 100 are scanned and empty names skipped, so the combo box holds only the used
        ' locations.
        For i = 0 To 100
            If LocationNames(i) <> "" Then
                ComboBox1.Items.Add(LocationNames(i))
                ComboBox1.Text = LocationNames(i)
                LocationNames(i) = ComboBox1.Text
            End If
        Next i
        LoadingSkipUpdates = False
    End Sub

#End Region

End Class
