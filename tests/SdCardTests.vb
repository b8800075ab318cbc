''' <summary>The SD card window: files copied from and to the card (a folder here), its drive and location.</summary>
Public Class SdCardTests

    ''' <summary>
    ''' Default.INI names this folder as the card's drive, so copies to and from the card land here.
    ''' </summary>
    Private ReadOnly Card As String = ProgramFolder() & "Card"

    Public Sub New()
        FreshProgramFolder()
        IO.Directory.CreateDirectory(Card)
        ' Two locations are set up with Default current, and the card's drive is set to the Card
        ' folder.
        IO.File.WriteAllLines(ProgramFolder() & "Default.INI", {"[Locations]", "Loc1=Default", "Loc2=North", "Curr=Default", "[SDCard]", "Drive=" & Card})
    End Sub

    ''' <summary>A report file whose 20th line is its blending time and date.</summary>
    Private Sub WriteCardReport(ByVal Name As String)
        Dim Lines As New List(Of String)
        For i As Integer = 0 To 18
            Lines.Add("Header " & i)
        Next
        ' A copied report takes its name prefix from this time and date: "12:34:56 01/02/03"
        ' becomes "123456_010203_".
        Lines.Add("12:34:56 01/02/03")
        WriteDispenserFile(Card & "/" & Name, Lines.ToArray())
    End Sub

    Private Function OpenCardWindow(ByVal Entry As Integer) As SdcardReportFiles
        Dim m As Main = StartMain()
        ' The lookup by name finds only Main's direct child controls, so the entry number must
        ' match one of those buttons.
        CType(m.Controls("Button" & Entry), Button).PerformClick()
        Return My.Forms.SdcardReportFiles
    End Function

    Private Sub CopyEntry(ByVal sd As SdcardReportFiles, ByVal Name As String)
        sd.FileListBox1.SelectedItem = Name
        sd.Button1.PerformClick()
    End Sub

    <Fact>
    Public Sub ReportsAndSetupsComeFromTheCard()
        WriteCardReport("D1R.TXT")
        IO.File.WriteAllText(Card & "/D1S.TXT", "setup")
        IO.File.WriteAllText(Card & "/NOTE.TXT", "other")
        Dim sd As SdcardReportFiles = OpenCardWindow(2)
        ' Every file in the card folder is listed, whatever its ending.
        Assert.Equal(New Object() {"D1R.TXT", "D1S.TXT", "NOTE.TXT"}, sd.FileListBox1.Items.Cast(Of Object).ToArray())

        CopyEntry(sd, "D1R.TXT")
        CopyEntry(sd, "D1S.TXT")
        ' NOTE.TXT ends in neither R nor S, and the checks below find it in neither folder.
        CopyEntry(sd, "NOTE.TXT")

        ' Report files are renamed with their time and date, while setup files keep their name and
        ' contents.
        Assert.Equal({"123456_010203_D1R.TXT"}, IO.Directory.GetFiles(ProgramFolder() & "Reports/Default").Select(AddressOf IO.Path.GetFileName))
        Assert.Equal({"D1S.TXT"}, IO.Directory.GetFiles(ProgramFolder() & "Setup/Default").Select(AddressOf IO.Path.GetFileName))
        Assert.Equal("setup", IO.File.ReadAllText(ProgramFolder() & "Setup/Default/D1S.TXT"))
        Assert.True(IniHas("Drive=" & Card))
    End Sub

    <Fact>
    Public Sub SetupGoesToTheCard()
        IO.Directory.CreateDirectory(ProgramFolder() & "Setup/Default")
        IO.File.WriteAllText(ProgramFolder() & "Setup/Default/F1S.TXT", "setup")
        Dim sd As SdcardReportFiles = OpenCardWindow(4)
        Assert.Equal(New Object() {"F1S.TXT"}, sd.FileListBox1.Items.Cast(Of Object).ToArray())

        CopyEntry(sd, "F1S.TXT")
        Assert.Equal("setup", IO.File.ReadAllText(Card & "/F1S.TXT"))
    End Sub

    <Fact>
    Public Sub MissingDriveIsReported()
        ' The folder that the INI names as the drive is removed before the window opens.
        IO.Directory.Delete(Card)
        Dim Said As List(Of String) = AnswerDialog("OK")
        Dim sd As SdcardReportFiles = OpenCardWindow(3)
        Assert.Contains("Selected Drive is not Availiable", Said)
        Assert.Equal("Copy Files from SDCard", sd.Text)
    End Sub

    <Fact>
    Public Sub CopiesToTheLocationChosenInTheWindow()
        WriteCardReport("D1R.TXT")
        Dim sd As SdcardReportFiles = OpenCardWindow(2)
        ' The location chosen here also becomes the current one in Default.INI and in Main's list.
        sd.ComboBox1.SelectedItem = "North"

        CopyEntry(sd, "D1R.TXT")
        Assert.True(IO.File.Exists(ProgramFolder() & "Reports/North/123456_010203_D1R.TXT"))
        Assert.True(IniHas("Curr=North"))
        Assert.Equal("North", My.Forms.Main.ComboBox1.Text)
    End Sub

End Class
