Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation

''' <summary>
''' Window shell that keeps its own maximize, drag and resize state in the fields below.
''' FormMaximized decides which branch RestoreButtonClick takes, and ResizeInProgress is shared by
''' all three resize borders.
''' </summary>
Public Class MainWindow
    Private ResizeInProgress As Boolean
    Private FormMaximized As Boolean = False
    Private OriginalSize As Point
    Private OriginalPosition As Point
    Private TitleClicked As Boolean = False
    Private sbZoomInAnimation As Storyboard = Me.FindResource("ZoomInAnimation")
    Private AnimatedControl As String = ""

    Public Property NextPageToLoad As String = ""

    ''' <summary>
    ''' Runs once from the Initialized handler. It stops the whole process if the database file is
    ''' missing, then opens the shared connection, seeds app-wide properties, styles the navigation
    ''' buttons and loads the summary page. If any step throws, the message box shows the error and
    ''' the remaining steps are skipped, but the window stays open.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            ' End terminates the application right after the message box, so no later step ever
            ' runs without the database file.
            If File.Exists(AppPath + "\Database.sdf") = False Then
                MsgBox("Database not found!")
                End
            End If
            Licenced = True
            ' The data source is built from AppPath, the same folder checked just above, so the
            ' existence check and the connection point at the same file.
            sqlconn.ConnectionString = String.Format("Data Source={0}\Database.sdf; Password={1}; Persist Security Info=False;", AppPath, "123")

            '' Open the connection to the Database.sdf
            sqlconn.Open()


            '' Set initial values of application variables
            Application.Current.Properties("NoteID") = -1
            ' These entries live in Application.Current.Properties, an app-wide dictionary. Any
            ' page loaded into ContentFrame can read them, and they start out as -1 and an empty
            ' string.
            Application.Current.Properties("TaskID") = -1
            Application.Current.Properties("AppointmentID") = -1
            Application.Current.Properties("SearchString") = ""

            '' Navigation menu buttons are skinned
            NavigationSummaryView.Template = Me.FindResource("NavigationSummaryViewActive")
            ' Only the summary button gets its Active template here, matching the summary page
            ' loaded below. Every later change goes through ContentFrame_Navigated.
            NavigationCalendarView.Template = Me.FindResource("NavigationCalendarView")
            NavigationSettingsView.Template = Me.FindResource("NavigationSettingsView")

            '' Navigate to the default summary page
            ContentFrame.Source = New Uri("pageSummary.xaml", UriKind.RelativeOrAbsolute)
        Catch ex As Exception
            MsgBox(ex.ToString & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Function TrialOver() As Boolean
        Try
            Dim tblProgram = New DataTable
            Dim sqlProgramRaw As SqlCeCommand
            Dim sqlProgramAdapter = New SqlCeDataAdapter
            sqlProgramRaw = New SqlCeCommand With {
                .CommandText = "SELECT * FROM program",
                .Connection = sqlconn
            }
            sqlProgramAdapter.SelectCommand = sqlProgramRaw
            sqlProgramAdapter.Fill(tblProgram)
            lblDaysLeft.Content = "Days left: " & (30 - DateDiff(DateInterval.Day, CDate(tblProgram.Rows.Item(0)("first_start")), Now))
            lblDaysLeft.Visibility = Windows.Visibility.Visible
            If DateDiff(DateInterval.Day, CDate(tblProgram.Rows.Item(0)("first_start")), Now) > 30 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            MsgBox(ex.ToString & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function

    Private Sub FirstStart()
        Try
            Dim sqlFirstStartRaw As New SqlCeCommand
            sqlFirstStartRaw.Parameters.Add(New SqlCeParameter("@start_time", SqlDbType.DateTime)).Value = Now
            sqlFirstStartRaw.CommandText = String.Format("UPDATE program SET first_start=@start_time WHERE id='1'")
            sqlFirstStartRaw.Connection = sqlconn
            sqlFirstStartRaw.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.ToString & vbNewLine & ex.StackTrace)
        End Try
    End Sub

#Region "Title bar"

    ''' <summary>
    ''' Resets the title text to its non-hover look before toggling, since the pointer is still over
    ''' the title when this fires.
    ''' </summary>
    Private Sub TitleRestoreClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        lblTitleBarText.Style = Me.FindResource("MetroTitleBarTextNotHover")
        RestoreButtonClick()
    End Sub

    ''' <summary>
    ''' Toggles between a custom maximized state and the saved normal bounds by setting Left, Top,
    ''' Width and Height directly. Styles are swapped on the window, its border, both resize borders
    ''' and the three caption buttons. The restore branch only runs after the maximize branch has
    ''' stored OriginalPosition and OriginalSize, so it always has saved bounds to read.
    ''' </summary>
    Private Sub RestoreButtonClick()
        If FormMaximized = True Then
            Me.Width = OriginalSize.X
            Me.Height = OriginalSize.Y
            Me.Left = OriginalPosition.X
            Me.Top = OriginalPosition.Y
            Me.Style = Me.FindResource("MainWindowNormal")
            Me.WindowBorder.Style = Me.FindResource("MetroWindowBorder")
            Me.BorderResizeHeight.Style = Me.FindResource("AddResizeBorderHeight")
            Me.BorderResizeWidth.Style = Me.FindResource("AddResizeBorderWidth")
            btnMinimize.Style = Me.FindResource("MinimizeButtonNormal")
            btnRestore.Style = Me.FindResource("RestoreButtonNormal")
            btnRestore.Template = Me.FindResource("RestoreButtonNormalTemplate")
            btnClose.Style = Me.FindResource("CloseButtonNormal")
            FormMaximized = False
        Else
            ' The style swaps that remove the border and resize strips come first. The current
            ' bounds are saved before they are overwritten below.
            Me.Style = Me.FindResource("MainWindowMaximized")
            Me.WindowBorder.Style = Me.FindResource("RemoveMetroWindowBorder")
            Me.BorderResizeHeight.Style = Me.FindResource("RemoveResizeBorderHeight")
            Me.BorderResizeWidth.Style = Me.FindResource("RemoveResizeBorderWidth")
            btnMinimize.Style = Me.FindResource("MinimizeButtonMaximized")
            btnRestore.Style = Me.FindResource("RestoreButtonMaximized")
            btnRestore.Template = Me.FindResource("RestoreButtonMaximizedTemplate")
            btnClose.Style = Me.FindResource("CloseButtonMaximized")
            ' OriginalPosition and OriginalSize are Points, so X and Y hold left/top and
            ' width/height respectively.
            OriginalPosition.X = Me.Left
            OriginalPosition.Y = Me.Top
            OriginalSize.X = Me.Width
            OriginalSize.Y = Me.Height
            Me.Top = 0
            Me.Left = 0
            ' WorkArea rather than the full screen size is used, so a maximized window leaves the
            ' taskbar area uncovered.
            Me.Width = System.Windows.SystemParameters.WorkArea.Width
            Me.Height = System.Windows.SystemParameters.WorkArea.Height
            FormMaximized = True
        End If
    End Sub

    ''' <summary>
    ''' Sets TitleClicked so the next MouseLeave on the title border keeps the hover style once.
    ''' Dragging only happens in the normal state, so a maximized window cannot be moved off its
    ''' work-area bounds.
    ''' </summary>
    Private Sub lblTitleBarText_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lblTitleBarText.MouseLeftButtonDown
        TitleClicked = True
        If Me.FormMaximized = False Then

            Me.OnMouseLeftButtonDown(e)
            ' DragMove blocks until the left button is released and needs the button to be down,
            ' which holds inside this handler.
            Me.DragMove()
        End If
    End Sub

    Private Sub TitleBorder_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles TitleBorder.MouseEnter
        Me.lblTitleBarText.Style = Me.FindResource("MetroTitleBarTextHover")
    End Sub

    ''' <summary>
    ''' Consumes the flag set by a title click. The first leave after a click only clears it, and
    ''' the next leave restores the non-hover style.
    ''' </summary>
    Private Sub TitleBorder_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles TitleBorder.MouseLeave
        If TitleClicked = True Then
            TitleClicked = False
        Else
            Me.lblTitleBarText.Style = Me.FindResource("MetroTitleBarTextNotHover")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Capturing the mouse keeps MouseMove and MouseLeftButtonUp coming to this border even after
    ''' the pointer runs past it, which is common while the edge is being dragged.
    ''' </summary>
    Private Sub BorderResizeWidth_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeWidth.MouseLeftButtonDown
        ResizeInProgress = True
        BorderResizeWidth.CaptureMouse()
    End Sub

    Private Sub BorderResizeWidth_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeWidth.MouseLeftButtonUp
        ResizeInProgress = False
        BorderResizeWidth.ReleaseMouseCapture()
    End Sub

    ''' <summary>
    ''' GetPosition(sender) is the pointer offset from the border's own origin, and it is added to
    ''' Width on each move. For example, with Width 400 and the pointer 12 px right of the border,
    ''' Width becomes 412. A change that would leave Width at 50 or less is skipped: Width 60 with X
    ''' = -15 gives 45, so nothing happens.
    ''' </summary>
    Private Sub BorderResizeWidth_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles BorderResizeWidth.MouseMove
        If ResizeInProgress = True Then
            If (Me.Width + e.GetPosition(sender).X > 50) Then
                Me.Width += e.GetPosition(sender).X
            End If
        End If
    End Sub

    Private Sub BorderResizeHeight_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeHeight.MouseLeftButtonDown
        ResizeInProgress = True
        BorderResizeHeight.CaptureMouse()
    End Sub

    Private Sub BorderResizeHeight_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeHeight.MouseLeftButtonUp
        ResizeInProgress = False
        BorderResizeHeight.ReleaseMouseCapture()
    End Sub

    ''' <summary>
    ''' Same scheme as the width border, applied to Height with the Y offset and the same 50-pixel
    ''' floor.
    ''' </summary>
    Private Sub BorderResizeHeight_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles BorderResizeHeight.MouseMove
        If ResizeInProgress = True Then
            If (Me.Height + e.GetPosition(sender).Y > 50) Then
                Me.Height += e.GetPosition(sender).Y
            End If
        End If
    End Sub

    Private Sub BorderResizeAll_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeAll.MouseLeftButtonDown
        ResizeInProgress = True
        BorderResizeAll.CaptureMouse()
    End Sub

    Private Sub BorderResizeAll_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles BorderResizeAll.MouseLeftButtonUp
        ResizeInProgress = False
        BorderResizeAll.ReleaseMouseCapture()
    End Sub

    ''' <summary>
    ''' Height and width are checked and applied independently, so a move can grow one dimension
    ''' while the other is held at its floor.
    ''' </summary>
    Private Sub BorderResizeAll_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles BorderResizeAll.MouseMove
        If ResizeInProgress = True Then
            If (Me.Height + e.GetPosition(sender).Y > 50) Then
                Me.Height += e.GetPosition(sender).Y
            End If
            If (Me.Width + e.GetPosition(sender).X > 50) Then
                Me.Width += e.GetPosition(sender).X
            End If
        End If
    End Sub

    ''' <summary>
    ''' Initialized fires before Loaded, so the connection and first page are set up before the
    ''' window is shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LoadSettings()
    End Sub

    Private Sub btnMinimize_Click(sender As Object, e As RoutedEventArgs) Handles btnMinimize.Click
        Me.WindowState = WindowState.Minimized
    End Sub

    ''' <summary>
    ''' The caption button and the title-bar restore handler both go through RestoreButtonClick, so
    ''' the two share a single toggle.
    ''' </summary>
    Private Sub btnRestore_Click(sender As Object, e As RoutedEventArgs) Handles btnRestore.Click
        RestoreButtonClick()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub NavigationSummaryView_Click(sender As Object, e As RoutedEventArgs) Handles NavigationSummaryView.Click
        ' Marking the routed Click as handled stops it from bubbling to ancestor elements.
        e.Handled = True
        ContentFrame.Source = New Uri("pageSummary.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NavigationCalendarView_Click(sender As Object, e As RoutedEventArgs) Handles NavigationCalendarView.Click
        e.Handled = True
        ContentFrame.Source = New Uri("pageCalendar.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NavigationSettingsView_Click(sender As Object, e As RoutedEventArgs) Handles NavigationSettingsView.Click
    End Sub

    Private Sub NavigationSearch_Click(sender As Object, e As RoutedEventArgs) Handles NavigationSearch.Click
        e.Handled = True
        ContentFrame.Source = New Uri("pageSearch.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    ''' <summary>
    ''' GoBack throws when the frame's journal has no back entry, hence the CanGoBack check first.
    ''' </summary>
    Private Sub imgMainBack_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgMainBack.MouseLeftButtonUp
        If ContentFrame.NavigationService.CanGoBack = True Then
            ContentFrame.GoBack()
        End If
    End Sub

    ''' <summary>
    ''' Highlights the navigation button for the page that was actually reached, including pages
    ''' reached by Back. Matching is on the exact Source string, so any other page leaves the
    ''' current templates unchanged. Each branch sets exactly one Active template and resets the
    ''' other three.
    ''' </summary>
    Private Sub ContentFrame_Navigated(sender As Object, e As Navigation.NavigationEventArgs) Handles ContentFrame.Navigated
        If ContentFrame.Source.ToString = "OrganizeMeWPF;component/windows/pageSummary.xaml" Then
            NavigationSummaryView.Template = Me.FindResource("NavigationSummaryViewActive")
            NavigationCalendarView.Template = Me.FindResource("NavigationCalendarView")
            NavigationSettingsView.Template = Me.FindResource("NavigationSettingsView")
            NavigationSearch.Template = Me.FindResource("NavigationSearch")
        ElseIf ContentFrame.Source.ToString = "OrganizeMeWPF;component/windows/pageCalendar.xaml" Then
            NavigationSummaryView.Template = Me.FindResource("NavigationSummaryView")
            NavigationCalendarView.Template = Me.FindResource("NavigationCalendarViewActive")
            NavigationSettingsView.Template = Me.FindResource("NavigationSettingsView")
            NavigationSearch.Template = Me.FindResource("NavigationSearch")
        ElseIf ContentFrame.Source.ToString = "OrganizeMeWPF;component/windows/pageSearch.xaml" Then
            NavigationSummaryView.Template = Me.FindResource("NavigationSummaryView")
            NavigationCalendarView.Template = Me.FindResource("NavigationCalendarView")
            NavigationSettingsView.Template = Me.FindResource("NavigationSettingsView")
            NavigationSearch.Template = Me.FindResource("NavigationSearchActive")
        End If
    End Sub

    Private Sub lblTrial_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles lblTrial.MouseDown
        ' An empty entry, which is what InputBox returns on Cancel, skips validation and writes
        ' nothing.
        Dim strLic As String = InputBox("Enter licence key:", "Enter licence")
        Dim stringArr(0) As String
        If strLic <> "" Then
            Licenced = CheckLicence(strLic)
            If CheckLicence(strLic) = True Then
                stringArr(0) = strLic
                ' The key is written as a single line to Licence.key in the process's current
                ' directory, which need not be AppPath.
                File.WriteAllLines(Environment.CurrentDirectory & "\Licence.key", stringArr)
                Licenced = True
                MsgBox("Program succesfully licenced!")
                ' Both trial labels are hidden only after a key passes CheckLicence, so an invalid
                ' key leaves them visible.
                lblTrial.Visibility = Windows.Visibility.Hidden
                lblDaysLeft.Visibility = Windows.Visibility.Hidden
            Else
                MsgBox("Invalid licence key.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Enter triggers a search. The text is stored in the app-wide SearchString before
    ''' navigation starts, so it is already set when pageSearch loads, even if the search page is
    ''' the one being shown.
    ''' </summary>
    Private Sub SearchBox_KeyUp(sender As Object, e As KeyEventArgs) Handles SearchBox.KeyUp
        If e.Key = Key.Enter Then
            Application.Current.Properties("SearchString") = SearchBox.Text
            ContentFrame.Source = New Uri("pageSearch.xaml", UriKind.RelativeOrAbsolute)
        End If
    End Sub

End Class
