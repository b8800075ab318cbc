' Stand-in for the two Windows kernel32 INI functions that the program declared
' (GetPrivateProfileString and WritePrivateProfileString), which are not to be had here.
' It reads and writes a plain INI file: [Section] lines, key=value lines, names compared
' without case. The returned string is ByRef, so the caller's buffer variable gets the value.
Public Module PrivateProfile

    Private Function ReadLines(ByVal lpFileName As String) As List(Of String)
        If Not IO.File.Exists(lpFileName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(lpFileName))
    End Function

    ' Finds the section's header line and the key's line in it; -1 where there is none.
    ' EndLine is the line after the section's last key line.
    Private Sub FindKey(ByVal Lines As List(Of String), ByVal Section As String, ByVal Key As String,
                        ByRef SectionLine As Integer, ByRef KeyLine As Integer, ByRef EndLine As Integer)
        SectionLine = -1 : KeyLine = -1 : EndLine = Lines.Count
        For i As Integer = 0 To Lines.Count - 1
            Dim t As String = Trim(Lines(i))
            If t.StartsWith("[") And t.EndsWith("]") Then
                If SectionLine >= 0 Then EndLine = i : Exit For
                If String.Equals(Trim(Mid(t, 2, Len(t) - 2)), Section, StringComparison.OrdinalIgnoreCase) Then SectionLine = i
            ElseIf SectionLine >= 0 And InStr(t, "=") > 0 Then
                If String.Equals(Trim(Left(t, InStr(t, "=") - 1)), Key, StringComparison.OrdinalIgnoreCase) Then KeyLine = i
                EndLine = i + 1
            End If
        Next
    End Sub

    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String,
                                            ByVal lpDefault As String, ByRef lpReturnedString As String,
                                            ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim Lines As List(Of String) = ReadLines(lpFileName)
        Dim SectionLine, KeyLine, EndLine As Integer
        Dim Value As String = lpDefault

        FindKey(Lines, lpApplicationName, lpKeyName, SectionLine, KeyLine, EndLine)
        If KeyLine >= 0 Then Value = Trim(Mid(Lines(KeyLine), InStr(Lines(KeyLine), "=") + 1))
        If Len(Value) > nSize - 1 Then Value = Left(Value, Math.Max(nSize - 1, 0))
        lpReturnedString = Value
        Return Len(Value)
    End Function

    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String,
                                              ByVal lpString As String, ByVal lplFileName As String) As Long
        Dim Lines As List(Of String) = ReadLines(lplFileName)
        Dim SectionLine, KeyLine, EndLine As Integer

        FindKey(Lines, lpApplicationName, lpKeyName, SectionLine, KeyLine, EndLine)
        If KeyLine >= 0 Then
            Lines(KeyLine) = lpKeyName & "=" & lpString
        ElseIf SectionLine >= 0 Then
            Lines.Insert(EndLine, lpKeyName & "=" & lpString)
        Else
            Lines.Add("[" & lpApplicationName & "]")
            Lines.Add(lpKeyName & "=" & lpString)
        End If
        IO.File.WriteAllLines(lplFileName, Lines)
        Return 1
    End Function

End Module
