''' <summary>
''' Asks whether to delete the file named in DeleteFileName. Yes sets the shared DeleteFile flag to
''' True and closes the form; No only closes it, so DeleteFile keeps whatever value it already had.
''' </summary>
Public Class ConfirmDelete

    Private Sub ConfirmDelete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Main.Icon
        Label1.Text = "Delete " & DeleteFileName & "?"
    End Sub

    ' Yes: the caller deletes DeleteFileName.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DeleteFile = True
        Me.Close()
    End Sub

    ' No: the file is kept.
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
