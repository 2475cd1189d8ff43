' Shows the appointments, tasks and notes from the shared SQL Server Compact connection `sqlconn`
' in three lists, and lets the user open, add, mark done or delete entries. Each Load method
' replaces its DataTable, adds display-only text columns and binds the list to the table's
' DefaultView, so a list's SelectedIndex is used directly as a row index. Opening or adding an
' entry stores an id (or -1 for a new entry) in Application.Current.Properties and navigates to
' the matching edit page. Deleting, by drag onto a drop zone or by context menu, first records a
' pending id and type, shows a confirmation overlay, and only runs DeleteEntry when the user
' confirms.
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Partial Public Class pageSummary
    ''' <summary>
    ''' Rebuilt by each Load method; the lists bind to DefaultView, so row N is the item at list
    ''' index N while the view is neither sorted nor filtered.
    ''' </summary>
    Dim dataAppointments As New DataTable
    Dim dataTasks As New DataTable
    Dim dataNotes As New DataTable

#Region "Page Settings"
    ''' <summary>
    ''' Runs from the Loaded handler, so every visit to the page re-reads all three lists from the
    ''' database.
    ''' </summary>
    Private Sub LoadSettings()
        ' Initialize the page
        LoadAppointments()
        ' Each loader catches its own exceptions, so a failing query for one list still lets the
        ' other lists and the animation run.
        LoadTasks()
        LoadNotes()
        

        ' Transition animation
        Dim ZoomIn As Storyboard = Me.FindResource("ZoomInAnimation")
        ' FindResource throws if no resource with this key is reachable from the page.
        ZoomIn.Begin(Me)

    End Sub
#End Region

#Region "Load Entries"
    Private Sub LoadAppointments()
        Try
            ' A fresh table per call means the extra columns below are added once, and the subject
            ' padding is applied to freshly read values instead of piling up across reloads.
            dataAppointments = New DataTable
            Dim adapter As New SqlCeDataAdapter()
            Dim command As New SqlCeCommand()

            ' Get the appointments
            command.CommandText = "SELECT * FROM appointments"
            command.Connection = sqlconn
            adapter.SelectCommand = command
            adapter.Fill(dataAppointments)

            ' Load the data
            dataAppointments.Columns.Add("time1", GetType(String))
            dataAppointments.Columns.Add("time2", GetType(String))
            dataAppointments.Columns.Add("done_text", GetType(String))

            For a = 0 To dataAppointments.Rows.Count - 1
                dataAppointments.Rows(a)("time1") = Format(dataAppointments.Rows(a)("start_time"), "dd.MM.yyyy HH:mm")
                dataAppointments.Rows(a)("time2") = Format(dataAppointments.Rows(a)("end_time"), "dd.MM.yyyy HH:mm")

                ' Two leading spaces are added to the displayed subject only; nothing here writes
                ' the table back to the database.
                dataAppointments.Rows(a)("subject") = "  " & dataAppointments.Rows(a)("subject")

                ' Val turns the stored value into a number, so "1" shows "Yes" and "0", an empty
                ' value or any other text shows "No"; MarkDone writes '1', which makes a row show
                ' "Yes" after reload.
                If Val(dataAppointments.Rows(a)("done")) = 1 Then
                    dataAppointments.Rows(a)("done_text") = "Yes"
                Else
                    dataAppointments.Rows(a)("done_text") = "No"
                End If
            Next

            ' The header count is the number of rows read, e.g. 3 rows gives "Appointments (3)".
            lblAppointments.Content = String.Format("Appointments ({0})", dataAppointments.Rows.Count)
            lstAppointments.ItemsSource = dataAppointments.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadTasks()
        Try
            dataTasks = New DataTable
            Dim adapter As New SqlCeDataAdapter()
            Dim command As New SqlCeCommand()

            ' Get the tasks
            command.CommandText = "SELECT tasks.*, status.title AS status_title FROM tasks, status WHERE tasks.status=status.id ORDER BY start_date"
            command.Connection = sqlconn
            adapter.SelectCommand = command
            adapter.Fill(dataTasks)

            ' Load the data
            dataTasks.Columns.Add("time1", GetType(String))
            dataTasks.Columns.Add("time2", GetType(String))
            dataTasks.Columns.Add("completed", GetType(String))

            For a = 0 To dataTasks.Rows.Count - 1
                ' A null date turns into an empty string, so a task without a start date shows
                ' "None"; otherwise only the day part is shown.
                If dataTasks.Rows(a)("start_date").ToString = "" Then dataTasks.Rows(a)("time1") = "None" : Else : dataTasks.Rows(a)("time1") = Format(dataTasks.Rows(a)("start_date"), "dd.MM.yyyy")
                If dataTasks.Rows(a)("end_date").ToString = "" Then dataTasks.Rows(a)("time2") = "None" : Else : dataTasks.Rows(a)("time2") = Format(dataTasks.Rows(a)("end_date"), "dd.MM.yyyy")
                ' The stored completion value gets a percent sign for display, e.g. 40 becomes
                ' "40%".
                dataTasks.Rows(a)("completed") = Val(dataTasks.Rows(a)("complete")) & "%"
            Next

            lblTasks.Content = String.Format("Tasks ({0})", dataTasks.Rows.Count)
            lstTasks.ItemsSource = dataTasks.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadNotes()
        Try
            dataNotes = New DataTable
            Dim adapter As New SqlCeDataAdapter()
            Dim command As New SqlCeCommand()

            ' Determine sql statement
            Dim query As String = txtSearchNotes.Text
            If query = "" Then
                command.CommandText = "SELECT * FROM notes ORDER BY subject"
            Else
                ' The search text is passed as parameters, not spliced into the SQL; wrapping it
                ' in % makes it match anywhere, e.g. "milk" becomes "%milk%" and matches subjects
                ' or note bodies containing it.
                command.CommandText = "SELECT * FROM notes WHERE subject LIKE @subject OR note LIKE @note ORDER BY subject"
                command.Parameters.AddWithValue("@subject", "%" & query & "%")
                command.Parameters.AddWithValue("@note", "%" & query & "%")
            End If

            ' Load the data
            command.Connection = sqlconn
            adapter.SelectCommand = command
            adapter.Fill(dataNotes)

            ' Format the entries
            For a = 0 To dataNotes.Rows.Count - 1
                ' Long notes are cut for the list only: a 250-character note shows its first 100
                ' characters plus "...", 103 in all, while notes of 100 or fewer are left as they
                ' are.
                If Len(dataNotes.Rows(a)("note").ToString) > 100 Then dataNotes.Rows(a)("note") = Left(dataNotes.Rows(a)("note").ToString, 100) & "..."
            Next

            lblNotes.Content = String.Format("Notes ({0})", dataNotes.Rows.Count)
            lstNotes.ItemsSource = dataNotes.DefaultView

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Delete Entry"
    ''' <summary>
    ''' Returns False without touching the database when either argument is empty, and False after
    ''' showing the error if the command or reload throws; True means the delete ran and the
    ''' matching list was reloaded.
    ''' </summary>
    Private Function DeleteEntry(ByVal EntryID As String, ByVal EntryType As String) As Boolean
        Try
            Dim command As New SqlCeCommand()

            If EntryID = "" Or EntryType = "" Then
                Return False
            Else
                If EntryType = "Appointment" Then
                    command.CommandText = "DELETE FROM Appointments WHERE id=@id"
                ElseIf EntryType = "Task" Then
                    command.CommandText = "DELETE FROM Tasks WHERE id=@id"
                ElseIf EntryType = "Note" Then
                    command.CommandText = "DELETE FROM Notes WHERE id=@id"
                End If
                ' The id goes in as a parameter; the type string only picks which table the DELETE
                ' targets.
                command.Parameters.AddWithValue("@id", EntryID)

                command.Connection = sqlconn
                command.ExecuteNonQuery()

                ' Only the list of the deleted type is reloaded, so the other two keep their
                ' current rows and selection.
                If EntryType = "Appointment" Then
                    LoadAppointments()
                ElseIf EntryType = "Task" Then
                    LoadTasks()
                ElseIf EntryType = "Note" Then
                    LoadNotes()
                End If


                Return True
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

#Region "Mark Done"
    ''' <summary>
    ''' Does nothing when no appointment is selected; otherwise sets done on the selected row in the
    ''' database and reloads the list so its done text shows "Yes".
    ''' </summary>
    Private Sub MarkDone()
        Try
            Dim rowID As String = -1

            If lstAppointments.SelectedIndex <> -1 Then
                ' The selected index is used as a row index into dataAppointments, which holds
                ' while the list shows the unsorted DefaultView.
                rowID = dataAppointments.Rows(lstAppointments.SelectedIndex)("id").ToString
            Else
                Exit Sub
            End If

            Dim command As New SqlCeCommand
            command.CommandText = "UPDATE appointments SET done='1' WHERE id=@id"
            command.Parameters.AddWithValue("@id", rowID)
            command.Connection = sqlconn
            command.ExecuteNonQuery()

            LoadAppointments()
        Catch ex As Exception
            MsgBox(ex.ToString & vbNewLine & ex.StackTrace)
        End Try
    End Sub
#End Region


#Region "Notes"
    Private Sub btnAddNote_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnAddNote.Click
        NewNote()
    End Sub
    Private Sub EditNote_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditNote()
    End Sub

    ''' <summary>
    ''' With nothing selected the stored id stays -1, the same value NewNote stores, so the edit
    ''' page gets the same id as for a new note.
    ''' </summary>
    Private Sub EditNote()
        Dim rowID As String = -1

        If lstNotes.SelectedIndex <> -1 Then
            rowID = dataNotes.Rows(lstNotes.SelectedIndex)("id").ToString
        End If
        ' The id is passed to the edit page through the application-wide Properties bag under
        ' "NoteID", which pageEditNote is expected to read after navigation.
        Application.Current.Properties("NoteID") = rowID
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditNote.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewNote()
        ' -1 is the id stored for a new note.
        Application.Current.Properties("NoteID") = -1
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditNote.xaml", UriKind.RelativeOrAbsolute)
    End Sub
#End Region

#Region "Tasks"
    Private Sub btnAddTask_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnAddTask.Click
        NewTask()
    End Sub
    Private Sub EditTask_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditTask()
    End Sub
    ''' <summary>
    ''' Same hand-off as EditNote, using the "TaskID" key and the task edit page.
    ''' </summary>
    Private Sub EditTask()
        Dim rowID As String = -1

        If lstTasks.SelectedIndex <> -1 Then
            rowID = dataTasks.Rows(lstTasks.SelectedIndex)("id").ToString
        End If
        Application.Current.Properties("TaskID") = rowID
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewTask()
        ' -1 is the id stored for a new task.
        Application.Current.Properties("TaskID") = -1
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)
    End Sub
#End Region

#Region "Appointments"
    Private Sub btnAddAppointment_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnAddAppointment.Click
        NewAppointment()
    End Sub
    Private Sub EditAppointment_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditAppointment()
    End Sub
    ''' <summary>
    ''' Same hand-off as EditNote, using the "AppointmentID" key and the appointment edit page.
    ''' </summary>
    Private Sub EditAppointment()
        Dim rowID As String = -1

        If lstAppointments.SelectedIndex <> -1 Then
            rowID = dataAppointments.Rows(lstAppointments.SelectedIndex)("id").ToString
        End If
        Application.Current.Properties("AppointmentID") = rowID
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub NewAppointment()
        ' -1 is the id stored for a new appointment.
        Application.Current.Properties("AppointmentID") = -1
        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)
    End Sub
#End Region

#Region "Drag and Drop and Menu"
    Private Sub basePage_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadSettings()
    End Sub

    Dim draggedItem As ListBoxItem
    Dim startDragPoint As Point

    ' ********** APPOINTMENTS *********
    Private Sub lstAppointments_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' Start drag ?
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstAppointments.SelectedIndex = -1 Then Exit Sub
            DropDeleteAppointment.Visibility = Windows.Visibility.Visible
            ' DoDragDrop does not return until the drag ends; the id string becomes the text data
            ' that the delete drop targets read back.
            DragDrop.DoDragDrop(sender, dataAppointments.Rows(lstAppointments.SelectedIndex)("id").ToString, DragDropEffects.Copy)
        Else
            DropDeleteAppointment.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Moving over the list itself hides the delete zone, so it only stays visible during a drag.
    ''' </summary>
    Private Sub lstAppointments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstAppointments.MouseMove
        DropDeleteAppointment.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Dropping back onto the list hides the delete zone and deletes nothing.
    ''' </summary>
    Private Sub lstAppointments_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstAppointments.PreviewDrop
        DropDeleteAppointment.Visibility = Windows.Visibility.Hidden
    End Sub

    ' ********** DELETE APPOINTMENT - DROP **********
    Dim DeleteEntryID As Integer = -1
    Dim DeleteEntryType As String = ""
    ''' <summary>
    ''' Dropping on the zone never deletes directly; it shows the dim layer, shadow and confirmation
    ''' panel and records what to delete if the user confirms.
    ''' </summary>
    Private Sub DeleteAppointment_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteAppointment.Drop
        DropDeleteAppointment.Visibility = Windows.Visibility.Hidden
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible

        ' Confirm delete appointment
        DeleteEntryID = e.Data.GetData(DataFormats.Text)
        DeleteEntryType = "Appointment"
    End Sub

    ' ********** TASKS *********
    Private Sub lstTasks_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' Start drag ?
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstTasks.SelectedIndex = -1 Then Exit Sub
            DropDeleteTask.Visibility = Windows.Visibility.Visible
            DragDrop.DoDragDrop(sender, dataTasks.Rows(lstTasks.SelectedIndex)("id").ToString, DragDropEffects.Copy)
        Else
            DropDeleteTask.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub lstTasks_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstTasks.MouseMove
        DropDeleteTask.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub lstTasks_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstTasks.PreviewDrop
        DropDeleteTask.Visibility = Windows.Visibility.Hidden
    End Sub

    ' ********** DELETE TASKS - DROP **********
    Private Sub DeleteTask_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteTask.Drop
        DropDeleteTask.Visibility = Windows.Visibility.Hidden
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible

        ' Confirm delete task
        DeleteEntryID = e.Data.GetData(DataFormats.Text)
        DeleteEntryType = "Task"
    End Sub

    ' ********** NOTES *********
    Private Sub lstNotes_List_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' Start drag ?
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            If lstNotes.SelectedIndex = -1 Then Exit Sub
            DropDeleteNote.Visibility = Windows.Visibility.Visible
            DragDrop.DoDragDrop(sender, dataNotes.Rows(lstNotes.SelectedIndex)("id").ToString, DragDropEffects.Copy)
        Else
            DropDeleteNote.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub lstNotes_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles lstNotes.MouseMove
        DropDeleteNote.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub lstNotes_PreviewDrop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles lstNotes.PreviewDrop
        DropDeleteNote.Visibility = Windows.Visibility.Hidden
    End Sub

    ' ********** DELETE NOTES - DROP **********
    Private Sub DeleteNote_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles DropDeleteNote.Drop
        DropDeleteNote.Visibility = Windows.Visibility.Hidden
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible

        ' Confirm delete note
        DeleteEntryID = e.Data.GetData(DataFormats.Text)
        DeleteEntryType = "Note"
    End Sub

    ' ********** CONFIRM DELETE ***************
    Private Sub DimWindow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles DimWindow.MouseDown
        DimWindow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub btnCancelDeleteEntry_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCancelDeleteEntry.Click
        DimWindow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' The overlay is hidden first, then the pending id and type are handed to DeleteEntry, which
    ''' reloads the affected list.
    ''' </summary>
    Private Sub btnConfirmDeleteEntry_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnConfirmDeleteEntry.Click
        DimWindow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Hidden
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Hidden

        ' The Integer id is converted to a string for DeleteEntry's parameter, e.g. 12 becomes
        ' "12".
        DeleteEntry(DeleteEntryID, DeleteEntryType)
    End Sub

    ' ********** MENU **********
    Private Sub lstAppointments_MouseRightButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Records the selected appointment as the pending delete on right-click, before a menu
        ' item is chosen.
        DeleteEntryID = dataAppointments.Rows(lstAppointments.SelectedIndex)("id")
        DeleteEntryType = "Appointment"
    End Sub

    ' ********** APPOINTMENT
    Private Sub mnuOpenAppointment(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditAppointment()
    End Sub

    ''' <summary>
    ''' Marks the selected appointment done; with no selection MarkDone returns without a change.
    ''' </summary>
    Private Sub mnuAppointmentDone(ByVal sender As Object, ByVal e As RoutedEventArgs)
        MarkDone()
    End Sub

    ' ********* TASK
    Private Sub mnuOpenTask(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditTask()
    End Sub

    ' ********* NOTE
    Private Sub mnuOpenNote(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EditNote()
    End Sub


    ' ********* DELETE ***********
    Private Sub mnuDeleteAppointment(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Unlike the right-click handler, the menu delete returns early when no appointment is
        ' selected, then opens the same confirmation overlay as a drop.
        If lstAppointments.SelectedIndex = -1 Then Exit Sub
        DeleteEntryID = dataAppointments.Rows(lstAppointments.SelectedIndex)("id")
        DeleteEntryType = "Appointment"
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible
    End Sub
    Private Sub mnuDeleteTask(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Same as mnuDeleteAppointment, for the selected task.
        If lstTasks.SelectedIndex = -1 Then Exit Sub
        DeleteEntryID = dataTasks.Rows(lstTasks.SelectedIndex)("id")
        DeleteEntryType = "Task"
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible
    End Sub
    Private Sub mnuDeleteNote(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Same as mnuDeleteAppointment, for the selected note.
        If lstNotes.SelectedIndex = -1 Then Exit Sub
        DeleteEntryID = dataNotes.Rows(lstNotes.SelectedIndex)("id")
        DeleteEntryType = "Note"
        DimWindow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntryShadow.Visibility = Windows.Visibility.Visible
        ConfirmDropDeleteEntry.Visibility = Windows.Visibility.Visible
    End Sub
#End Region

    Private Sub txtSearchNotes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtSearchNotes.KeyUp
        ' The search runs only on Enter, not on every keystroke; clearing the box and pressing
        ' Enter lists all notes again.
        If e.Key = Key.Enter Then LoadNotes()
    End Sub

End Class
