''' <summary>View Files: the three lists, Delete with its confirmation, the Setup and Excel files.</summary>
Public Class ViewFilesTests

    Public Sub New()
        FreshProgramFolder()
        StartMain()
    End Sub

    ''' <summary>
    ''' The names are returned as Object so they compare with a list box's Items.
    ''' </summary>
    Private Function Names(ByVal Folder As String) As Object()
        ' The lists show the files in the reverse of the order GetFiles gives them.
        Return My.Computer.FileSystem.GetFiles(ProgramFolder() & Folder & "/Default").Select(Function(f) CObj(IO.Path.GetFileName(f))).Reverse().ToArray()
    End Function

    Private Function OpenViewFiles() As ViewFiles
        My.Forms.Main.Button1.PerformClick()
        Return My.Forms.ViewFiles
    End Function

    <Fact>
    Public Sub ListsTheLocationsFiles()
        For Each f As String In {"Setup/Default/A1S.TXT", "Setup/Default/B2S.TXT", "Reports/Default/R1R.TXT", "Excel/Default/R1R.xls"}
            ' The folders are not created here; FreshProgramFolder deleted them, so this relies on
            ' Main's start having created them again.
            IO.File.WriteAllText(ProgramFolder() & f, "x")
        Next
        Dim v As ViewFiles = OpenViewFiles()

        Assert.Equal(Names("Setup"), v.ListBox1.Items.Cast(Of Object).ToArray())
        ' Both setup files are listed, not only one.
        Assert.Equal(2, v.ListBox1.Items.Count)
        Assert.Equal(New Object() {"R1R.TXT"}, v.ListBox2.Items.Cast(Of Object).ToArray())
        Assert.Equal(New Object() {"R1R.xls"}, v.ListBox3.Items.Cast(Of Object).ToArray())
        ' Main stays hidden while View Files is open.
        Assert.False(My.Forms.Main.Visible)
    End Sub

    <Fact>
    Public Sub DeleteAsksFirst()
        IO.File.WriteAllText(ProgramFolder() & "Reports/Default/R1R.TXT", "x")
        Dim v As ViewFiles = OpenViewFiles()
        v.ListBox2.SelectedIndex = 0

        ' The confirmation is answered No first, so the file and its entry must stay.
        Dim Asked As List(Of String) = AnswerDialog("No")
        Raise(v.ListBox2, "KeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Contains("Delete R1R.TXT?", Asked)
        Assert.True(IO.File.Exists(ProgramFolder() & "Reports/Default/R1R.TXT"))

        ' The entry is selected again before the second Delete, which is answered Yes.
        v.ListBox2.SelectedIndex = 0
        AnswerDialog("Yes")
        Raise(v.ListBox2, "KeyDown", New KeyEventArgs(Keys.Delete))
        Assert.False(IO.File.Exists(ProgramFolder() & "Reports/Default/R1R.TXT"))
        Assert.Equal(0, v.ListBox2.Items.Count)
    End Sub

    <Fact>
    Public Sub SetupFileShowsItsFields()
        ' The eight lines are read as the setup fields, in the order the rows list them below.
        WriteDispenserFile(ProgramFolder() & "Setup/Default/F1S.TXT", "1234", "9876", "1", "English", "STANDARD", "Hill Farm", "06:00 AM", "02:00 PM")
        Dim v As ViewFiles = OpenViewFiles()
        v.ListBox1.SelectedIndex = 0
        Dim Rows As String() = Nothing

        Dim Shown As List(Of String) = AnswerDialog("", Sub(f) Rows = CType(f, Setup).ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(0).Text & "=" & r.SubItems(1).Text).ToArray())
        Raise(v.ListBox1, "DoubleClick", EventArgs.Empty)

        Assert.Contains("Setup - F1S.TXT", Shown)
        Assert.Equal("Hill Farm", SetupFileData(sFarmName))
        ' Index 8 lies past the file's eight lines and comes back empty.
        Assert.Equal("", SetupFileData(8))
        ' Both shift times share the field name sShiftTimes.
        Assert.Equal(New String() {"sUserPass=1234", "sMainPass=9876", "sLangSel=1", "sLangs=English", "sUnitofMeasure=STANDARD",
                                   "sFarmName=Hill Farm", "sShiftTimes=06:00 AM", "sShiftTimes=02:00 PM"}, Rows)
    End Sub

    <Fact>
    Public Sub ExcelEntryOpensInExcel()
        IO.File.WriteAllText(ProgramFolder() & "Excel/Default/R1R.xls", "x")
        Dim v As ViewFiles = OpenViewFiles()
        v.ListBox3.SelectedIndex = 0
        ' The double-click's console output is captured and must mention the file; Finally
        ' restores the console even if Raise throws.
        Dim Output As New IO.StringWriter
        Dim Before As IO.TextWriter = Console.Out
        Console.SetOut(Output)
        Try
            Raise(v.ListBox3, "DoubleClick", EventArgs.Empty)
        Finally
            Console.SetOut(Before)
        End Try
        Assert.Contains("R1R.xls", Output.ToString())
    End Sub

End Class
