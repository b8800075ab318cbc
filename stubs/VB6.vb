' Stand-in for the DriveListBox and FileListBox controls of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6), which is not to be had here. Only the members
' that the program calls. A folder that exists may be set as a Drive, so a folder can stand
' in for the SD card.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each d As IO.DriveInfo In IO.DriveInfo.GetDrives()
                Items.Add(d.Name)
            Next
            If Items.Count > 0 Then SelectedIndex = 0
        End Sub

        Public Property Drive As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal value As String)
                If Not Items.Contains(value) Then
                    If value = "" OrElse Not IO.Directory.Exists(value) Then
                        Throw New IO.IOException("Device unavailable: " & value)
                    End If
                    Items.Add(value)
                End If
                SelectedItem = value
            End Set
        End Property
    End Class

    Public Class FileListBox
        Inherits ListBox

        Public Property Pattern As String = "*.*"

        Public Property Path As String
            Get
                Return _Path
            End Get
            Set(ByVal value As String)
                _Path = value
                Items.Clear()
                If value = "" Then Exit Property
                Dim Names As New List(Of String)
                For Each f As String In IO.Directory.GetFiles(value, Pattern)
                    Names.Add(IO.Path.GetFileName(f))
                Next
                Names.Sort(StringComparer.OrdinalIgnoreCase)
                Items.AddRange(Names.ToArray())
            End Set
        End Property
        Private _Path As String = ""
    End Class

End Namespace
