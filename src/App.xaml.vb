Imports System.Windows

''' <summary>
''' StartupUri in App.xaml opens MainWindow, so this handler need not show it.
''' </summary>
Class App

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.

    Private Sub App_Startup(sender As System.Object, e As StartupEventArgs) Handles MyBase.Startup

    End Sub
End Class
