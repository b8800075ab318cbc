' Stand-in for Microsoft Excel's automation object (ProgId "Excel.Application"), a host
' program that is not to be had here. CreateObject("Excel.Application") makes this class.
' Workbooks.Open keeps a workbook that exists and fails for one that isn't there; making it
' Visible writes one line naming each opened workbook to the console.
Imports System.Runtime.InteropServices

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
                If value Then
                    For Each Book As String In Workbooks.Opened
                        Console.WriteLine("Excel: opened workbook " & Book)
                    Next
                End If
            End Set
        End Property
        Private _Visible As Boolean
    End Class

    Public Class Workbooks
        Friend ReadOnly Opened As New List(Of String)

        Public Sub Open(ByVal Filename As String)
            If Not IO.File.Exists(Filename) Then
                Throw New COMException("'" & Filename & "' could not be found. Check the spelling of the file name, and verify that the file location is correct.")
            End If
            Opened.Add(IO.Path.GetFullPath(Filename))
        End Sub
    End Class

End Namespace
