Public Class Main

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sDrive As String = Space(255)

        AppPath = My.Application.Info.DirectoryPath & "\"
        SetupFilePath = AppPath & "Setup\"
        ReportFilePath = AppPath & "Reports\"
        ExcelFilePath = AppPath & "Excel\"

        ' CheckMakeDir makes only the location's own folder, so the three base folders are made here.
        My.Computer.FileSystem.CreateDirectory(SetupFilePath)
        My.Computer.FileSystem.CreateDirectory(ReportFilePath)
        My.Computer.FileSystem.CreateDirectory(ExcelFilePath)

        ' The SD card drive last saved by SdcardReportFiles.
        GetPrivateProfileString("SDCard", "Drive", "", sDrive, 255, AppPath & "Default.INI")
        iDrive = Trim(sDrive)

        MainLocations()
        CheckMakeDir()
    End Sub

    ''' <summary>
    ''' A location chosen in the list becomes the current one, is saved as [Locations] Curr and
    ''' gets its folders. A reload (LoadingSkipUpdates) is not a choice.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If LoadingSkipUpdates Or ComboBox1.SelectedIndex < 0 Then Exit Sub
        LocationName = ComboBox1.Text
        WritePrivateProfileString("Locations", "Curr", LocationName, AppPath & "Default.INI")
        CheckMakeDir()
    End Sub

    ''' <summary>
    ''' A new name typed into the list and confirmed with Enter is saved as the next location
    ''' (NextLocation) and becomes the current one, with its folders.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Dim NewLocation As String = Trim(ComboBox1.Text)

        If e.KeyCode = Keys.Enter And NewLocation <> "" And Not ComboBox1.Items.Contains(NewLocation) Then
            WritePrivateProfileString("Locations", "Loc" & NextLocation, NewLocation, AppPath & "Default.INI")
            WritePrivateProfileString("Locations", "Curr", NewLocation, AppPath & "Default.INI")
            MainLocations()
            CheckMakeDir()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ViewFiles.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SDCardFileMode = ReportFromSDCard
        SdcardReportFiles.Show()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SDCardFileMode = SetupFromSDCard
        SdcardReportFiles.Show()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        SDCardFileMode = SetupToSDCard
        SdcardReportFiles.Show()
    End Sub

End Class
