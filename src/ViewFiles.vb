''' <summary>
''' Lists the files in three per-location folders (setup, report and Excel) in ListBox1 to ListBox3,
''' and lets the user open or delete them. The lists are rebuilt on Load and again on every
''' Activated, so they track changes made while the form was in the background. Double-click passes
''' the chosen name through the shared SetupFileName or ReportFileName before opening the Setup or
''' Reports dialog, or opens the workbook in Excel. Delete asks ConfirmDelete, and only a True
''' DeleteFile afterwards removes the file; the main form stays hidden until this one closes.
''' </summary>
Public Class ViewFiles

    ''' <summary>
    ''' Runs each time the form regains focus, including after its own modal dialogs close, so all
    ''' three lists are rebuilt then.
    ''' </summary>
    Private Sub ViewFiles_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        InitSetupFiles()
        InitReportFiles()
        InitExcelFiles()
    End Sub

    Private Sub ViewFiles_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Main was hidden in Load, so it must be shown again here or the application would have no
        ' visible window.
        Main.Show()
    End Sub

    Private Sub ViewFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Main.Icon
        Me.Text = "System Files - " & LocationName
        Main.Hide()
        InitSetupFiles()
        InitReportFiles()
        InitExcelFiles()
    End Sub

    Sub InitSetupFiles()
        ' Fills ListBox1 with bare file names in the reverse of the order GetFiles returns them;
        ' CheckMakeDir is called before the folder is read.
        Dim FileName As String
        ' Starts with 1001 slots (indexes 0 to 1000) and grows for a folder with more files.
        Dim SetupFile(1000) As String
        Dim count As Integer
        For count = 0 To 1000
            SetupFile(count) = ""
        Next

        CheckMakeDir()

        ListBox1.ClearSelected()
        ListBox1.Items.Clear()
        count = 0
        For Each FileName In My.Computer.FileSystem.GetFiles(SetupFilePath & Trim(LocationName))
            ' Strips the folder prefix plus one separator: with prefix "D\A" (length 3) and file
            ' "D\A\f.txt", Mid from position 5 gives "f.txt".
            FileName = Mid(FileName, Len(SetupFilePath & Trim(LocationName)) + 2)
            ' The array only grows once more than 1001 files are found, one slot per extra file.
            If count > UBound(SetupFile) Then ReDim Preserve SetupFile(count)
            SetupFile(count) = FileName
            count = count + 1
        Next

        count = count - 1

        ' For an empty folder count is -1 here, so nothing is added and the list stays empty.
        While count >= 0
            ListBox1.Items.Add(SetupFile(count))
            count = count - 1
        End While

    End Sub

    ''' <summary>
    ''' Same steps as InitSetupFiles, for ReportFilePath into ListBox2.
    ''' </summary>
    Sub InitReportFiles()
        Dim FileName As String
        Dim ReportFile(1000) As String
        Dim count As Integer
        For count = 0 To 1000
            ReportFile(count) = ""
        Next
        CheckMakeDir()
        ListBox2.ClearSelected()
        ListBox2.Items.Clear()
        count = 0
        For Each FileName In My.Computer.FileSystem.GetFiles(ReportFilePath & Trim(LocationName))
            FileName = Mid(FileName, Len(ReportFilePath & Trim(LocationName)) + 2)
            If count > UBound(ReportFile) Then ReDim Preserve ReportFile(count)
            ReportFile(count) = FileName
            count = count + 1
        Next

        count = count - 1

        While count >= 0
            ListBox2.Items.Add(ReportFile(count))
            count = count - 1
        End While

    End Sub

    ''' <summary>
    ''' Same steps as InitSetupFiles, for ExcelFilePath into ListBox3.
    ''' </summary>
    Sub InitExcelFiles()
        Dim FileName As String
        Dim ExcelFile(1000) As String
        Dim count As Integer
        For count = 0 To 1000
            ExcelFile(count) = ""
        Next
        CheckMakeDir()
        ListBox3.ClearSelected()
        ListBox3.Items.Clear()
        count = 0
        For Each FileName In My.Computer.FileSystem.GetFiles(ExcelFilePath & Trim(LocationName))
            FileName = Mid(FileName, Len(ExcelFilePath & Trim(LocationName)) + 2)
            If count > UBound(ExcelFile) Then ReDim Preserve ExcelFile(count)
            ExcelFile(count) = FileName
            count = count + 1
        Next

        count = count - 1

        While count >= 0
            ListBox3.Items.Add(ExcelFile(count))
            count = count - 1
        End While

    End Sub

    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        ' Clearing the other two lists keeps a selection in at most one list at a time.
        ListBox2.ClearSelected()
        ListBox3.ClearSelected()
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        SetupFileName = ListBox1.SelectedItem

        ' With no item selected, SelectedItem is Nothing, which VB compares equal to "", so no
        ' dialog opens.
        If SetupFileName <> "" Then
            Dim S As New Setup
            S.ShowDialog()
        End If

    End Sub

    Private Sub ListBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        ListBox1.ClearSelected()
        ListBox3.ClearSelected()
    End Sub

    Private Sub ListBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.DoubleClick
        ReportFileName = ListBox2.SelectedItem

        If ReportFileName <> "" Then
            Dim R As New Reports
            R.ShowDialog()
        End If
        ' Reloaded after the dialog closes, and also when no dialog was opened.
        InitReportFiles()

    End Sub

    Private Sub ListBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.Click
        ListBox1.ClearSelected()
        ListBox2.ClearSelected()
    End Sub

    Private Sub ListBox3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox3.DoubleClick
        Dim excel
        ' The Excel list reuses ReportFileName to hold the chosen workbook name.
        ReportFileName = ListBox3.SelectedItem

        If ReportFileName <> "" Then
            ' Late-bound COM automation starts a new Excel instance; this depends on Excel being
            ' installed.
            excel = CreateObject("Excel.Application")
            excel.WorkBooks.Open(ExcelFilePath & LocationName & "\" & ReportFileName)
            excel.Visible = True
        End If
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        If e.KeyValue = Keys.Delete Then
            ' Reset before the dialog so a stale True from an earlier delete cannot remove this
            ' file; only ConfirmDelete setting it True leads to Kill.
            DeleteFile = False
            DeleteFileName = ListBox1.SelectedItem
            If DeleteFileName <> "" Then
                ConfirmDelete.ShowDialog()
                If DeleteFile = True Then
                    Kill(SetupFilePath & LocationName & "\" & DeleteFileName)
                End If
                ' The list is rebuilt whether or not the file was deleted.
                InitSetupFiles()
            End If

        End If
    End Sub

    Private Sub ListBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox2.KeyDown
        If e.KeyValue = Keys.Delete Then
            DeleteFile = False
            DeleteFileName = ListBox2.SelectedItem
            If DeleteFileName <> "" Then
                ConfirmDelete.ShowDialog()
                If DeleteFile = True Then
                    Kill(ReportFilePath & LocationName & "\" & DeleteFileName)
                End If
                ' Rebuilds ListBox2 the same way whether or not the file was deleted.
                InitReportFiles()
            End If

        End If
    End Sub

    Private Sub ListBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox3.KeyDown
        If e.KeyValue = Keys.Delete Then
            DeleteFile = False
            DeleteFileName = ListBox3.SelectedItem
            If DeleteFileName <> "" Then
                ConfirmDelete.ShowDialog()
                If DeleteFile = True Then
                    Kill(ExcelFilePath & LocationName & "\" & DeleteFileName)
                End If
                ' Rebuilds ListBox3 the same way whether or not the file was deleted.
                InitExcelFiles()
            End If

        End If
    End Sub

End Class
