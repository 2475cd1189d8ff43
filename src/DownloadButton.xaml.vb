' Closes this window when the left mouse button is released over it.
Imports System.Windows

Public Class DownloadButton

    Private Sub Window_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs) Handles Window.MouseLeftButtonUp
        Close()
    End Sub
End Class
