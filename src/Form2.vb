''' <summary>
''' Version window: the program's title, its version and its copyright, as the report header
''' prints them.
''' </summary>
Public Class Form2

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class
