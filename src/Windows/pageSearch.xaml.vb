' Looks up appointments, tasks and notes in a SQL Server Compact database by a text fragment and
' shows each kind in its own list box. On load it takes the search text from
' Application.Current.Properties and sets a date window, then runs the search if the text is not
' empty; the search button reruns it. Each loader replaces its DataTable, adds display columns and
' binds its list to the table's DefaultView, so the list's SelectedIndex serves as a row index
' everywhere else. Deleting takes two steps: a drop on a delete target or a context-menu choice
' stores the entry id and type in shared fields, and the confirm button passes them to
' DeleteEntry, which deletes and reloads only that kind. Opening an entry stores its id in
' Application.Current.Properties and navigates to the matching edit page.
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.IO.Path
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.ComponentModel
Imports System.Data.OleDb

Public Class pageSearch
    ''' <summary>
    ''' Each load replaces these tables with new ones. Handlers read rows by the list's
    ''' SelectedIndex, which matches the table row only while the bound view stays unsorted and
    ''' unfiltered.
    ''' </summary>
    Dim dataAppointments As New DataTable
    Dim dataTasks As New DataTable
    Dim dataNotes As New DataTable

    Dim draggedItem As ListBoxItem
    Dim startDragPoint As Point

    ''' <summary>
    ''' Holds the entry chosen for deletion. A drop or context-menu handler sets it and
    ''' btnConfirmDeleteEntry_Click reads it; -1 and the empty type mean nothing has been chosen
    ''' yet. After a cancel the values stay until the next choice overwrites them.
    ''' </summary>
    Dim DeleteEntryID As Integer = -1
    Dim DeleteEntryType As String = ""

#Region "Load Settings"
    Private Sub LoadSettings()
        ' SearchString must already be in Application.Current.Properties when the page loads; a
        ' missing key yields Nothing, and ToString then throws.
        txtContaining.Text = Application.Current.Properties.Item("SearchString").ToString
        ' The default window runs from three months before the current moment to three months
        ' after it; the loaders then widen both ends to whole days.
        dtpFromDate.SelectedDate = DateAdd(DateInterval.Month, -3, Now)
        dtpToDate.SelectedDate = DateAdd(DateInterval.Month, 3, Now)

        ' The storyboard comes from the page's resources and is started with the page as its
        ' scope.
        Dim ZoomIn As Storyboard = DirectCast(Me.FindResource("ZoomInAnimation"), Storyboard)
        ZoomIn.Begin(Me)

        ' With empty text no search runs, and the lists stay unbound until the button is pressed.
        If Not (txtContaining.Text = "") Then StartSearch()
    End Sub
#End Region

#Region "Buttons"
    Private Sub pageSearch_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadSettings()
    End Sub

    Private Sub btnStartSearch_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnStartSearch.Click
        StartSearch()
    End Sub

#End Region

#Region "Search"
    ''' <summary>
    ''' Each loader catches and reports its own errors, so one failing query does not stop the other
    ''' two lists from loading.
    ''' </summary>
    Private Sub StartSearch()
        Try
            LoadAppointments()
            LoadTasks()
            LoadNotes()
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Load"
    Private Sub LoadAppointments()
        Try
            ' A fresh table on every run means the display columns added below are never already
            ' present when the search is repeated.
            dataAppointments = New DataTable
            Dim sqldatadapter As New SqlCeDataAdapter
            Dim sqlcmd As New SqlCeCommand

            ' DateSerial drops the time of day: the range runs from midnight of the from day to
            ' the last second of the to day. BETWEEN includes both ends.
            sqlcmd.Parameters.Add(New SqlCeParameter("@from_date", SqlDbType.DateTime)).Value = DateSerial(dtpFromDate.SelectedDate.Value.Year, dtpFromDate.SelectedDate.Value.Month, dtpFromDate.SelectedDate.Value.Day)
            sqlcmd.Parameters.Add(New SqlCeParameter("@to_date", SqlDbType.DateTime)).Value = DateSerial(dtpToDate.SelectedDate.Value.Year, dtpToDate.SelectedDate.Value.Month, dtpToDate.SelectedDate.Value.Day).AddDays(1).AddSeconds(-1)
            ' Wildcards on both sides give a contains match: "lunch" becomes "%lunch%". Empty text
            ' matches every non-null subject or note, and any % or _ the user types also acts as a
            ' wildcard.
            sqlcmd.Parameters.AddWithValue("@search", "%" & txtContaining.Text & "%")

            sqlcmd.CommandText = "SELECT * FROM appointments WHERE start_time BETWEEN @from_date AND @to_date AND (subject LIKE @search OR note LIKE @search) ORDER BY start_time"
            ' Uses the shared sqlconn. Fill opens it if it is closed and leaves it in the state it
            ' found it.
            sqlcmd.Connection = sqlconn

            sqldatadapter.SelectCommand = sqlcmd
            sqldatadapter.Fill(dataAppointments)

            ' These text columns exist only for display and are filled row by row below; nothing
            ' in this table is written back to the database.
            dataAppointments.Columns.Add("time1", GetType(String))
            dataAppointments.Columns.Add("time2", GetType(String))
            dataAppointments.Columns.Add("done_text", GetType(String))

            For x As Integer = 0 To dataAppointments.Rows.Count - 1
                dataAppointments.Rows(x).Item("time1") = Format(dataAppointments.Rows(x).Item("start_time"), "dd.MM.yyyy HH:mm")
                dataAppointments.Rows(x).Item("time2") = Format(dataAppointments.Rows(x).Item("end_time"), "dd.MM.yyyy HH:mm")
                ' The two leading spaces change only this in-memory copy of subject, not the
                ' stored row.
                dataAppointments.Rows(x).Item("subject") = "  " & dataAppointments.Rows(x).Item("subject")

                ' Val reads the done value as a number; only 1 gives Yes, and any other value
                ' gives No.
                If Val(dataAppointments.Rows(x).Item("done")) = 1 Then
                    dataAppointments.Rows(x).Item("done_text") = "Yes"
                Else
                    dataAppointments.Rows(x).Item("done_text") = "No"
                End If
            Next

            ' The header shows how many rows the query returned, for example "Appointments (3)".
            lblAppointments.Content = $"Appointments ({dataAppointments.Rows.Count})"
            lstAppointments.ItemsSource = dataAppointments.DefaultView
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadTasks()
        Try
            dataTasks = New DataTable
            Dim sqldatadapter As New SqlCeDataAdapter
            Dim sqlcmd As New SqlCeCommand

            sqlcmd.Parameters.Add(New SqlCeParameter("@from_date", SqlDbType.DateTime)).Value = DateSerial(dtpFromDate.SelectedDate.Value.Year, dtpFromDate.SelectedDate.Value.Month, dtpFromDate.SelectedDate.Value.Day)
            sqlcmd.Parameters.Add(New SqlCeParameter("@to_date", SqlDbType.DateTime)).Value = DateSerial(dtpToDate.SelectedDate.Value.Year, dtpToDate.SelectedDate.Value.Month, dtpToDate.SelectedDate.Value.Day).AddDays(1).AddSeconds(-1)
            sqlcmd.Parameters.AddWithValue("@search", "%" & txtContaining.Text & "%")

            ' The join keeps only tasks whose status value matches a row in status, and it adds
            ' that row's title as status_title.
            sqlcmd.CommandText = "SELECT tasks.*, status.title AS status_title FROM tasks, status WHERE tasks.status=status.id AND tasks.start_date BETWEEN @from_date AND @to_date AND (subject LIKE @search OR note LIKE @search) ORDER BY start_date"
            sqlcmd.Connection = sqlconn

            sqldatadapter.SelectCommand = sqlcmd
            sqldatadapter.Fill(dataTasks)

            dataTasks.Columns.Add("time1", GetType(String))
            dataTasks.Columns.Add("time2", GetType(String))
            dataTasks.Columns.Add("completed", GetType(String))

            For x As Integer = 0 To dataTasks.Rows.Count - 1
                If dataTasks.Rows(x).Item("start_date").ToString = "" Then
                    dataTasks.Rows(x).Item("time1") = "None"
                Else
                    dataTasks.Rows(x).Item("time1") = Format(dataTasks.Rows(x).Item("start_date"), "dd.MM.yyyy")
                End If

                ' A null date reads as empty text through DBNull.ToString and shows as None;
                ' otherwise only the day part is formatted.
                If dataTasks.Rows(x).Item("end_date").ToString = "" Then
                    dataTasks.Rows(x).Item("time2") = "None"
                Else
                    dataTasks.Rows(x).Item("time2") = Format(dataTasks.Rows(x).Item("end_date"), "dd.MM.yyyy")
                End If

                ' Val reads complete as a number and a percent sign is appended, so 40 shows as
                ' "40%".
                dataTasks.Rows(x).Item("completed") = Val(dataTasks.Rows(x).Item("complete")) & "%"
            Next

            lblTasks.Content = $"Tasks ({dataTasks.Rows.Count})"
            lstTasks.ItemsSource = dataTasks.DefaultView
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadNotes()
        Try
            dataNotes = New DataTable
            Dim sqldatadapter As New SqlCeDataAdapter
            Dim sqlcmd As New SqlCeCommand

            ' Notes carry no date, so only the text filter applies and the date pickers have no
            ' effect on this list.
            sqlcmd.Parameters.AddWithValue("@search", "%" & txtContaining.Text & "%")
            sqlcmd.CommandText = "SELECT * FROM notes WHERE subject LIKE @search OR note LIKE @search"
            sqlcmd.Connection = sqlconn

            sqldatadapter.SelectCommand = sqlcmd
            sqldatadapter.Fill(dataNotes)

            For x As Integer = 0 To dataNotes.Rows.Count - 1
                ' A note longer than 100 characters is cut to its first 100 plus "...", so a
                ' 250-character note displays as 103 characters; the stored note is unchanged.
                If Len(dataNotes.Rows(x).Item("note").ToString) > 100 Then
                    dataNotes.Rows(x).Item("note") = Microsoft.VisualBasic.Left(dataNotes.Rows(x).Item("note").ToString, 100) & "..."
                End If
            Next

            lblNotes.Content = $"Notes ({dataNotes.Rows.Count})"
            lstNotes.ItemsSource = dataNotes.DefaultView
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one entry of the given type by id, then reloads only that type's list so its rows
    ''' and indexes match the database again. Returns False when either argument is empty or the
    ''' statement throws, and True otherwise.
    ''' </summary>
    Private Function DeleteEntry(EntryID As String, EntryType As String) As Boolean
        Try
            Dim sqlcmd As New SqlCeCommand

            ' The type field starts as empty text, so confirming with nothing chosen returns here
            ' before any SQL runs.
            If EntryID = "" Or EntryType = "" Then Return False

            ' Only these three type names set command text, and the id parameter is bound the same
            ' way for each.
            If EntryType = "Appointment" Then sqlcmd.CommandText = "DELETE FROM Appointments WHERE id=@id"
            If EntryType = "Task" Then sqlcmd.CommandText = "DELETE FROM Tasks WHERE id=@id"
            If EntryType = "Note" Then sqlcmd.CommandText = "DELETE FROM Notes WHERE id=@id"
            sqlcmd.Parameters.AddWithValue("@id", EntryID)
            sqlcmd.Connection = sqlconn

            ' Unlike Fill, ExecuteNonQuery needs sqlconn to be open already.
            sqlcmd.ExecuteNonQuery()

            If EntryType = "Appointment" Then LoadAppointments()
            If EntryType = "Task" Then LoadTasks()
            If EntryType = "Note" Then LoadNotes()

            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

#Region "Edit Entry"
    Private Sub EditNote_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditNote()
    End Sub

    Private Sub EditNote()
        ' Assigning -1 to a String stores the text "-1", which is passed on unchanged when no note
        ' is selected.
        Dim NoteID As String = -1
        If Not lstNotes.SelectedIndex = -1 Then
            ' The selected list position is used directly as the row index into dataNotes, which
            ' works while the bound view keeps table order.
            NoteID = dataNotes.Rows(lstNotes.SelectedIndex).Item("id").ToString
        End If

        ' Navigating by URI carries no arguments, so the id goes through the application-wide
        ' property bag for the edit page to read.
        Application.Current.Properties.Item("NoteID") = NoteID
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditNote.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewNote()
        ' Stores -1 under NoteID, the same key EditNote uses for a chosen note, before navigating
        ' to the same page.
        Application.Current.Properties.Item("NoteID") = -1
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditNote.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub EditTask_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditTask()
    End Sub

    Private Sub EditTask()
        Dim TaskID As String = -1
        If Not lstTasks.SelectedIndex = -1 Then
            TaskID = dataTasks.Rows(lstTasks.SelectedIndex).Item("id").ToString
        End If

        ' The TaskID key and the Source-based navigation follow the same pattern as EditNote.
        Application.Current.Properties.Item("TaskID") = TaskID
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewTask()
        Application.Current.Properties.Item("TaskID") = -1
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub EditAppointment_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditAppointment()
    End Sub

    Private Sub EditAppointment()
        Dim AppointmentID As String = -1
        If Not lstAppointments.SelectedIndex = -1 Then
            AppointmentID = dataAppointments.Rows(lstAppointments.SelectedIndex).Item("id").ToString
        End If

        ' The AppointmentID key is passed through the application property bag, as for notes and
        ' tasks.
        Application.Current.Properties.Item("AppointmentID") = AppointmentID
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewAppointment()
        Application.Current.Properties.Item("AppointmentID") = -1
        Me.NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)
    End Sub
#End Region

#Region "Drag Delete"
    Private Sub basePage_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadSettings()
    End Sub

#Region "Appointments"
    ''' <summary>
    ''' A drag starts only with the left button down and a row selected, and its payload is that
    ''' row's id as text. The delete target is shown before DoDragDrop so it can receive the drop;
    ''' the call returns only when the drag ends.
    ''' </summary>
    Private Sub lstAppointments_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        'If the left mouse button is pressed
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstAppointments.SelectedIndex = -1 Then Exit Sub
            DropDeleteAppointment.Visibility = Visibility.Visible
            DragDrop.DoDragDrop(sender, dataAppointments.Rows(lstAppointments.SelectedIndex).Item("id").ToString, DragDropEffects.Copy)
        Else
            ' Moving with the button released hides the delete target again.
            DropDeleteAppointment.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Any mouse move over the list itself hides the appointment delete target.
    ''' </summary>
    Private Sub lstAppointments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstAppointments.MouseMove
        DropDeleteAppointment.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Dropping back onto the list hides the target and starts no delete.
    ''' </summary>
    Private Sub lstAppointments_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstAppointments.PreviewDrop
        DropDeleteAppointment.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' A drop on the delete target does not delete yet. It dims the page, shows the confirmation
    ''' box and stores the dragged id and its type for btnConfirmDeleteEntry_Click.
    ''' </summary>
    Private Sub DeleteAppointment_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteAppointment.Drop
        DropDeleteAppointment.Visibility = Visibility.Hidden

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible

        ' The payload is the id text set in lstAppointments_List_MouseMove, turned back into an
        ' integer; CInt throws on text that is not a number.
        DeleteEntryID = CInt(e.Data.GetData(DataFormats.Text))
        DeleteEntryType = "Appointment"
    End Sub
#End Region

#Region "Tasks"
    ''' <summary>
    ''' Same drag flow as for appointments, using the task list, its table and DropDeleteTask.
    ''' </summary>
    Private Sub lstTasks_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        'If the left mouse button is pressed
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstTasks.SelectedIndex = -1 Then Exit Sub
            DropDeleteTask.Visibility = Visibility.Visible
            DragDrop.DoDragDrop(sender, dataTasks.Rows(lstTasks.SelectedIndex).Item("id").ToString, DragDropEffects.Copy)
        Else
            DropDeleteTask.Visibility = Visibility.Hidden
        End If
    End Sub

    Private Sub lstTasks_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstTasks.MouseMove
        DropDeleteTask.Visibility = Visibility.Hidden
    End Sub

    Private Sub lstTasks_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstTasks.PreviewDrop
        DropDeleteTask.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Same confirmation step as for appointments; the type "Task" makes DeleteEntry run against
    ''' the Tasks table and reload only the task list.
    ''' </summary>
    Private Sub DeleteTask_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteTask.Drop
        DropDeleteTask.Visibility = Visibility.Hidden

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible

        DeleteEntryID = CInt(e.Data.GetData(DataFormats.Text))
        DeleteEntryType = "Task"
    End Sub
#End Region

#Region "Notes"
    ''' <summary>
    ''' Same drag flow as for appointments, using the note list, its table and DropDeleteNote.
    ''' </summary>
    Private Sub lstNotes_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        'If the left mouse button is pressed
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstNotes.SelectedIndex = -1 Then Exit Sub
            DropDeleteNote.Visibility = Visibility.Visible
            DragDrop.DoDragDrop(sender, dataNotes.Rows(lstNotes.SelectedIndex).Item("id").ToString, DragDropEffects.Copy)
        Else
            DropDeleteNote.Visibility = Visibility.Hidden
        End If
    End Sub

    Private Sub lstNotes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstNotes.MouseMove
        DropDeleteNote.Visibility = Visibility.Hidden
    End Sub

    Private Sub lstNotes_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstNotes.PreviewDrop
        DropDeleteNote.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Same confirmation step, with the type "Note" so that only the notes list is reloaded after
    ''' deletion.
    ''' </summary>
    Private Sub DeleteNote_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteNote.Drop
        DropDeleteNote.Visibility = Visibility.Hidden

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible

        DeleteEntryID = CInt(e.Data.GetData(DataFormats.Text))
        DeleteEntryType = "Note"
    End Sub
#End Region

#Region "Dim window when Deleting Entry"
    ''' <summary>
    ''' Clicking the dimmed area closes the confirmation just as Cancel does; the stored id and type
    ''' are kept until the next choice.
    ''' </summary>
    Private Sub DimWindow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles DimWindow.MouseDown
        DimWindow.Visibility = Visibility.Hidden

        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Visibility.Hidden
    End Sub

    Private Sub btnCancelDeleteEntry_Click(sender As Object, e As RoutedEventArgs) Handles btnCancelDeleteEntry.Click
        DimWindow.Visibility = Visibility.Hidden

        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Hides the dialog first, then deletes using the DeleteEntryID and DeleteEntryType that the
    ''' last drop or menu choice stored; the integer id is converted to text for the call.
    ''' </summary>
    Private Sub btnConfirmDeleteEntry_Click(sender As Object, e As RoutedEventArgs) Handles btnConfirmDeleteEntry.Click
        DimWindow.Visibility = Visibility.Hidden

        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Visibility.Hidden

        DeleteEntry(DeleteEntryID, DeleteEntryType)
    End Sub
#End Region
#End Region

#Region "Right Click Menu Options"
    ''' <summary>
    ''' Marks the selected appointment as the delete candidate without opening the confirmation. It
    ''' reads the row at SelectedIndex, so an item must already be selected when this runs.
    ''' </summary>
    Private Sub lstAppointments_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        DeleteEntryID = CInt(dataAppointments.Rows(lstAppointments.SelectedIndex).Item("id"))
        DeleteEntryType = "Appointment"
    End Sub

    ''' <summary>
    ''' Open from the menu reuses EditAppointment, which acts on the current selection.
    ''' </summary>
    Private Sub mnuOpenAppointment(sender As Object, e As RoutedEventArgs)
        EditAppointment()
    End Sub

    Private Sub mnuOpenTask(sender As Object, e As RoutedEventArgs)
        EditTask()
    End Sub

    Private Sub mnuOpenNote(sender As Object, e As RoutedEventArgs)
        EditNote()
    End Sub

    ''' <summary>
    ''' Deleting from the menu follows the same confirmation path as a drop, but the id comes
    ''' straight from the selected row instead of a drag payload.
    ''' </summary>
    Private Sub mnuDeleteAppointment(sender As Object, e As RoutedEventArgs)
        DeleteEntryID = CInt(dataAppointments.Rows(lstAppointments.SelectedIndex).Item("id"))
        DeleteEntryType = "Appointment"

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Same as the appointment menu delete, reading the id from the selected task row.
    ''' </summary>
    Private Sub mnuDeleteTask(sender As Object, e As RoutedEventArgs)
        DeleteEntryID = CInt(dataTasks.Rows(lstTasks.SelectedIndex).Item("id"))
        DeleteEntryType = "Task"

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Same as the appointment menu delete, reading the id from the selected note row.
    ''' </summary>
    Private Sub mnuDeleteNote(sender As Object, e As RoutedEventArgs)
        DeleteEntryID = CInt(dataNotes.Rows(lstNotes.SelectedIndex).Item("id"))
        DeleteEntryType = "Note"

        DimWindow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Visibility.Visible
    End Sub
#End Region


End Class
