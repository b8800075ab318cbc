''' <summary>The main window: start, locations chosen and added, and the shift rules.</summary>
Public Class MainTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each fact, so FreshProgramFolder runs before
    ''' every test and no INI file or location folder carries over from one test to the next.
    ''' </summary>
    Public Sub New()
        FreshProgramFolder()
    End Sub

    <Fact>
    Public Sub FirstRunMakesDefaultLocation()
        Dim m As Main = StartMain()

        Assert.Equal(New Object() {"Default"}, m.ComboBox1.Items.Cast(Of Object).ToArray())
        Assert.Equal("Default", m.ComboBox1.Text)
        Assert.True(IniHas("Loc1=Default") And IniHas("Curr=Default"))
        For Each Folder As String In {"Setup", "Reports", "Excel"}
            Assert.True(IO.Directory.Exists(ProgramFolder() & Folder & "/Default"), Folder)
        Next
    End Sub

    <Fact>
    Public Sub SavedLocationsComeBackWithTheCurrentOneChosen()
        ' The INI file is written before StartMain, so the main window loads these three
        ' locations. NextLocation is 4 because Loc1 to Loc3 are taken.
        IO.File.WriteAllLines(ProgramFolder() & "Default.INI", {"[Locations]", "Loc1=North", "Loc2=South", "Loc3=East", "Curr=South"})
        Dim m As Main = StartMain()

        Assert.Equal(New Object() {"North", "South", "East"}, m.ComboBox1.Items.Cast(Of Object).ToArray())
        Assert.Equal("South", m.ComboBox1.Text)
        Assert.Equal("South", LocationName)
        Assert.Equal(4, NextLocation)
        Assert.True(IO.Directory.Exists(ProgramFolder() & "Reports/South"))
    End Sub

    <Fact>
    Public Sub ChosenAndAddedLocationsAreSaved()
        IO.File.WriteAllLines(ProgramFolder() & "Default.INI", {"[Locations]", "Loc1=North", "Loc2=South", "Curr=North"})
        Dim m As Main = StartMain()

        ' Setting SelectedIndex raises the combo's selection change. That change alone has to
        ' update LocationName, write Curr to the INI file and make the location's Excel folder.
        m.ComboBox1.SelectedIndex = 1
        Assert.Equal("South", LocationName)
        Assert.True(IniHas("Curr=South"))
        Assert.True(IO.Directory.Exists(ProgramFolder() & "Excel/South"))

        ' The new name is only typed into the text part of the combo. Pressing Enter saves it
        ' under the next free key, Loc3 here after Loc1 and Loc2, and also makes it current.
        m.ComboBox1.Text = "West"
        Raise(m.ComboBox1, "KeyDown", New KeyEventArgs(Keys.Enter))
        Assert.True(IniHas("Loc3=West") And IniHas("Curr=West"))
        Assert.Equal(New Object() {"North", "South", "West"}, m.ComboBox1.Items.Cast(Of Object).ToArray())
        Assert.Equal("West", LocationName)
        Assert.True(IO.Directory.Exists(ProgramFolder() & "Setup/West"))
    End Sub

    <Fact>
    Public Sub ShiftRules()
        ' Unused shifts are "00:00 AM"; 12 AM is midnight and 12 PM noon.
        Assert.Equal(-1.0, TimetoSeconds("00:00 AM"))
        ' 12:15 AM is 15 minutes past midnight: 15 × 60 = 900 seconds.
        Assert.Equal(900.0, TimetoSeconds("12:15 AM"))
        Assert.Equal(12 * 3600 + 15 * 60.0, TimetoSeconds("12:15 PM"))
        ' Seconds are kept: 14 × 3600 + 30 × 60 + 5 = 52205.
        Assert.Equal(14 * 3600 + 30 * 60 + 5.0, TimetoSeconds("02:30:05 PM"))

        ' The shifts start at 06:00 AM, 02:00 PM and 10:00 PM, and Shift4 is unused. 07:00 AM lies
        ' between the first two starts, so it falls in shift 1.
        Assert.Equal(1, WhatShift("07:00 AM", "06:00 AM", "02:00 PM", "10:00 PM", "00:00 AM"))
        Assert.Equal(2, WhatShift("03:00 PM", "06:00 AM", "02:00 PM", "10:00 PM", "00:00 AM"))
        ' After the last shift and before Shift1 both fall to the last shift in use.
        Assert.Equal(3, WhatShift("11:00 PM", "06:00 AM", "02:00 PM", "10:00 PM", "00:00 AM"))
        Assert.Equal(3, WhatShift("03:00 AM", "06:00 AM", "02:00 PM", "10:00 PM", "00:00 AM"))
        ' All four shifts are in use, and 11:00 PM comes after Shift4's 10:00 PM start, so the
        ' answer is 4, not 3.
        Assert.Equal(4, WhatShift("11:00 PM", "06:00 AM", "12:00 PM", "06:00 PM", "10:00 PM"))
        ' Only Shift1 is set, so every time of day, even 08:00 PM, belongs to shift 1.
        Assert.Equal(1, WhatShift("08:00 PM", "06:00 AM", "00:00 AM", "00:00 AM", "00:00 AM"))
    End Sub

End Class
