Public Class Setup

    ''' <summary>
    ''' Reads the dispenser setup file SetupFileName of the current location into SetupFileData,
    ''' one line a slot (digits decoded as in the report files), and lists each line under the
    ''' name of the Globals field constant at or before its line number. Nothing is saved.
    ''' </summary>
    Private Sub Setup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim infile As Integer
        Dim i As Integer
        Dim FieldName As String = ""
        Dim Fields As New SortedList(Of Integer, String)

        Me.Icon = Main.Icon
        Me.Text = "Setup - " & SetupFileName

        ' The field constants of Globals (sUserPass ... sPumpName) by their line numbers.
        For Each f As Reflection.FieldInfo In GetType(Globals).GetFields()
            If f.IsLiteral And f.Name Like "s[A-Z]*" Then
                Fields.Add(f.GetValue(Nothing), f.Name)
            End If
        Next

        For i = 0 To 100
            SetupFileData(i) = ""
        Next

        infile = FreeFile()
        FileOpen(infile, SetupFilePath & LocationName & "\" & SetupFileName, OpenMode.Input)
        i = 0
        Do While Not EOF(infile) And i <= 100
            SetupFileData(i) = ConvertBinNumtoAscii(LineInput(infile))
            If Fields.ContainsKey(i) Then FieldName = Fields(i)
            ListView1.Items.Add(New ListViewItem(New String() {FieldName, SetupFileData(i)}))
            i = i + 1
        Loop
        FileClose(infile)
    End Sub

End Class
