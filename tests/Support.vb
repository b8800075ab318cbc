Imports System.Reflection

''' <summary>
''' What the tests share: a fresh program folder, events raised as the controls raise them, the
''' answer to a modal dialog, and dispenser files written with their digits hidden.
''' </summary>
Module Support

    ''' <summary>The program's folder (AppPath): the output folder that the runner starts in.</summary>
    Function ProgramFolder() As String
        Return My.Application.Info.DirectoryPath & "/"
    End Function

    Private Janitor As Timer
    Private ModalLastTick As New List(Of Form)

    ''' <summary>Closes every form and removes Default.INI, the data folders and the SD card's folder, as on a first run.</summary>
    Sub FreshProgramFolder()
        ' An error in a form's event fails the test instead of waiting in Mono's error dialog.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        ' A dialog that no test answers is closed after five to ten seconds, so the test goes on and fails.
        If Janitor Is Nothing Then
            Janitor = New Timer With {.Interval = 5000}
            AddHandler Janitor.Tick, Sub()
                                         Dim Modal As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                         For Each f As Form In Modal.Intersect(ModalLastTick).ToList()
                                             f.Close()
                                         Next
                                         ModalLastTick = Modal
                                     End Sub
            Janitor.Start()
        End If
        For Each f As Form In New ArrayList(Application.OpenForms)
            f.Close()
        Next
        My.Forms.Main = Nothing
        My.Forms.ViewFiles = Nothing
        My.Forms.SdcardReportFiles = Nothing
        My.Forms.ConfirmDelete = Nothing
        IO.File.Delete(ProgramFolder() & "Default.INI")
        For Each Folder As String In {"Setup", "Reports", "Excel", "Card"}
            If IO.Directory.Exists(ProgramFolder() & Folder) Then IO.Directory.Delete(ProgramFolder() & Folder, True)
        Next
    End Sub

    ''' <summary>Starts the program's main window as My.Application does.</summary>
    Function StartMain() As Main
        My.Forms.Main.Show()
        Application.DoEvents()
        Return My.Forms.Main
    End Function

    ''' <summary>Raises a control's event through its own On... method, as a user's action does.</summary>
    Sub Raise(ByVal Target As Control, ByVal EventName As String, ByVal e As EventArgs)
        Target.GetType().GetMethod("On" & EventName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, New Object() {e})
    End Sub

    ''' <summary>
    ''' Answers the next modal dialog (a form or a message box): its caption, controls' texts and
    ''' message go into the returned list, then the button with the text Answer is clicked, or
    ''' the dialog is closed when there is none. Inspect, if given, sees the dialog first.
    ''' </summary>
    Function AnswerDialog(ByVal Answer As String, Optional ByVal Inspect As Action(Of Form) = Nothing) As List(Of String)
        Dim Seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In New ArrayList(Application.OpenForms)
                                   If Not f.Modal Then Continue For
                                   t.Stop()
                                   If Inspect IsNot Nothing Then Inspect(f)
                                   Seen.Add(f.Text)
                                   For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                                       If fi.FieldType Is GetType(String) Then Seen.Add(fi.GetValue(f))
                                   Next
                                   Dim Clicked As Boolean = False
                                   For Each c As Control In f.Controls
                                       Seen.Add(c.Text)
                                       If TypeOf c Is Button And c.Text = Answer And Not Clicked Then
                                           CType(c, Button).PerformClick()
                                           Clicked = True
                                       End If
                                   Next
                                   If Not Clicked Then f.Close()
                                   Return
                               Next
                           End Sub
        t.Start()
        Return Seen
    End Function

    ''' <summary>Writes a dispenser file: lines ended by CR LF, digits hidden as Chr(0) to Chr(9).</summary>
    Sub WriteDispenserFile(ByVal Path As String, ByVal ParamArray Lines() As String)
        Dim Text As New Text.StringBuilder
        For Each Line As String In Lines
            For Each ch As Char In Line
                Text.Append(If(Char.IsDigit(ch), ChrW(AscW(ch) - 48), ch))
            Next
            Text.Append(vbCrLf)
        Next
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Path))
        IO.File.WriteAllText(Path, Text.ToString())
    End Sub

    ''' <summary>Whether Default.INI holds this line.</summary>
    Function IniHas(ByVal Line As String) As Boolean
        Return Array.IndexOf(IO.File.ReadAllLines(ProgramFolder() & "Default.INI"), Line) >= 0
    End Function

End Module
