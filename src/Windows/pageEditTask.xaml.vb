' Edits one row of the tasks table through the shared sqlconn connection. On load it fills the
' status list, then either fills the form from an existing task or clears it for a new one. The
' task id and an optional preset time come from Application.Current.Properties under TaskID and
' TaskTime. Saving goes through SaveClick, which calls SaveEntry (and through it CheckFields),
' shows the outcome in the SavedNotice banner and returns focus according to CurrentFocus.
' EntryChanged, raised by edits to the title and note, decides whether the back button asks before
' leaving. The remaining handlers run glow storyboards and keep the date range and completion
' value consistent.
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class pageEditTask

    ''' <summary>
    ''' Id of the task being edited, held as text. The initial -1, or any value not above zero,
    ''' means a new task, so SaveEntry inserts instead of updating.
    ''' </summary>
    Dim EntryID As String = -1
    ''' <summary>
    ''' Set by typing in the title or note, and cleared after loading or after a successful save.
    ''' btnBack_Click asks for confirmation while it is set.
    ''' </summary>
    Dim EntryChanged As Boolean = False
    ''' <summary>
    ''' 0 when the title box last took focus, 1 after any other field took it. SaveClick reads it to
    ''' put focus back on the title or the note.
    ''' </summary>
    Dim CurrentFocus As Integer = 0
    ''' <summary>
    ''' Status rows in the same order as the cboStatus items, so a combo index maps directly to a
    ''' row and its id in LoadEntry and SaveEntry.
    ''' </summary>
    Dim dataStatus As New DataTable

#Region "Variables"
    ''' <summary>
    ''' Only writes EntryID. LoadSettings replaces it with the TaskID application property when the
    ''' page loads, so that property decides between editing and creating.
    ''' </summary>
    Public WriteOnly Property _EntryID() As String
        Set(ByVal value As String)
            EntryID = value
        End Set
    End Property
#End Region

#Region "Load/Save CRUD"
    Private Sub pageBase_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadSettings()
    End Sub

    ''' <summary>
    ''' Statuses must be loaded before LoadEntry, because LoadEntry picks the task's status by
    ''' searching dataStatus. With a TaskID of 7 the row is loaded; with 0 or -1 a blank form is
    ''' shown, dated TaskTime when one was supplied.
    ''' </summary>
    Private Sub LoadSettings()
        Dim timeTask As DateTime = Application.Current.Properties("TaskTime")
        Dim ZoomInStoryboard As Storyboard

        EntryID = Application.Current.Properties("TaskID").ToString

        LoadStatuses()

        ' VB converts the string to a number for this comparison, so "12" loads that row and "-1"
        ' or "0" prepares a new task.
        If EntryID > 0 Then
            LoadEntry()
        Else
            If Application.Current.Properties("TaskTime") <> Nothing Then
                dtpStartDate.SelectedDate = timeTask
                dtpEndDate.SelectedDate = timeTask
            End If
            ' Clearing the title and note raises their TextChanged handlers, which set
            ' EntryChanged. The flag is reset afterwards so that leaving an untouched new task
            ' does not prompt.
            txtTitle.Text = ""
            txtNote.Text = ""
            cboCompleted.SelectedIndex = 0
            EntryChanged = False
        End If

        ' Plays the page's zoom-in storyboard from resources on every load, before focus moves to
        ' the title.
        ZoomInStoryboard = FindResource("ZoomInAnimation")
        ZoomInStoryboard.Begin(Me)

        txtTitle.Focus()
    End Sub

    ''' <summary>
    ''' Replaces dataStatus with every status row whose owner column equals 2, binds its default
    ''' view to cboStatus and selects the first item. With no rows the combo is unbound and has no
    ''' selection, so SaveEntry stores status 0.
    ''' </summary>
    Private Sub LoadStatuses()
        Dim adapter As New SqlCeDataAdapter
        Dim command As New SqlCeCommand

        dataStatus = New DataTable
        command.CommandText = String.Format("SELECT * FROM status WHERE owner='{0}'", 2)
        command.Connection = sqlconn
        adapter.SelectCommand = command
        adapter.Fill(dataStatus)
        If dataStatus.Rows.Count = 0 Then
            cboStatus.ItemsSource = Nothing
        Else
            cboStatus.ItemsSource = dataStatus.DefaultView
            cboStatus.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the task with the parameterised id. If no row matches, the form keeps what
    ''' LoadSettings and LoadStatuses left in it.
    ''' </summary>
    Private Sub LoadEntry()
        Dim adapter As New SqlCeDataAdapter
        Dim command As New SqlCeCommand

        Dim data As New DataTable
        command.CommandText = "SELECT * FROM tasks WHERE id=@id"
        command.Parameters.AddWithValue("@id", EntryID)
        command.Connection = sqlconn
        adapter.SelectCommand = command
        adapter.Fill(data)

        If data.Rows.Count > 0 Then
            Dim i As Integer
            Dim temp As String

            txtTitle.Text = data.Rows(0)("subject").ToString
            txtNote.Text = data.Rows(0)("note").ToString
            ' Null dates are skipped, so the picker keeps its current value instead of failing the
            ' DateTime conversion.
            If Not IsDBNull(data.Rows(0)("start_date")) Then dtpStartDate.SelectedDate = data.Rows(0)("start_date")
            If Not IsDBNull(data.Rows(0)("end_date")) Then dtpEndDate.SelectedDate = data.Rows(0)("end_date")
            temp = ""
            ' Selects the status whose id equals the task's status, by its position in dataStatus.
            ' If none matches, the first item chosen by LoadStatuses stays selected.
            For i = 0 To dataStatus.Rows.Count - 1
                If dataStatus.Rows(i)("id") = data.Rows(0)("status") Then
                    temp = dataStatus.Rows(i)("title")
                    cboStatus.SelectedIndex = i
                    Exit For
                End If
            Next
            ' The stored completion value is shown as the combo's text, not chosen as an item
            ' index.
            cboCompleted.Text() = data.Rows(0)("complete")
        End If

        ' Reset last, because the title and note assignments above raised TextChanged.
        EntryChanged = False
    End Sub

    ''' <summary>
    ''' Blocks saving when Licenced is false or the title is empty or only whitespace. It writes the
    ''' reason into SavedNotice so that SaveClick shows it with the failure colour. An exception
    ''' also counts as a failure and is shown in a message box.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Try
            If Licenced = False Then
                SavedNotice.Content = "Trial period expired. Please licence program." + ControlChars.NewLine + "Visit: http://www.torbevia.com"
                Return False
            End If

            If Trim(txtTitle.Text) = "" Then
                SavedNotice.Content = "Enter task subject!"
                Return False
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.NewLine + ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the form values into command parameters, then runs an UPDATE when EntryID is above
    ''' zero and an INSERT otherwise. Returns True only after the command has run. Validation
    ''' failures return False and leave CheckFields' message in place; exceptions show a message box
    ''' and set the "Entry not saved!" notice.
    ''' </summary>
    Private Function SaveEntry() As Boolean
        Try
            Dim cmd As New SqlCeCommand

            If Not CheckFields() Then Return False
            Dim dDescription As String = ""
            Dim dStatus As String = "0"
            Dim dComplete As String = "0"
            Dim dNote As String = ""

            dDescription = txtTitle.Text

            ' With no selection the status is 0. Otherwise the id comes from the dataStatus row at
            ' the same index; index 1, for example, gives the second status row's id.
            If cboStatus.SelectedIndex = -1 Then
                dStatus = 0
            Else
                dStatus = dataStatus.Rows.Item(cboStatus.SelectedIndex)("id")
            End If

            ' Val keeps only the leading number of the text: "45" and "45%" both give 45, and text
            ' with no leading digits gives 0.
            If cboCompleted.Text = "" Then
                dComplete = 0
            Else
                dComplete = Val(cboCompleted.Text)
            End If

            dNote = txtNote.Text

            ' An empty picker text is written as a database null, not as a date.
            If dtpStartDate.Text <> "" Then
                cmd.Parameters.Add(New SqlCeParameter("@start_date", SqlDbType.DateTime)).Value = dtpStartDate.SelectedDate
            Else
                cmd.Parameters.Add(New SqlCeParameter("@start_date", SqlDbType.DateTime)).Value = DBNull.Value
            End If
            If dtpEndDate.Text <> "" Then
                cmd.Parameters.Add(New SqlCeParameter("@end_date", SqlDbType.DateTime)).Value = dtpEndDate.SelectedDate
            Else
                cmd.Parameters.Add(New SqlCeParameter("@end_date", SqlDbType.DateTime)).Value = DBNull.Value
            End If

            cmd.Parameters.AddWithValue("@subject", dDescription)
            cmd.Parameters.AddWithValue("@status", dStatus)
            cmd.Parameters.AddWithValue("@complete", dComplete)
            cmd.Parameters.AddWithValue("@note", dNote)

            ' Same numeric comparison as in LoadSettings: existing tasks are updated by id, and
            ' everything else is inserted.
            If EntryID > 0 Then
                cmd.Parameters.AddWithValue("@id", EntryID)
                cmd.CommandText = "UPDATE tasks SET subject=@subject, start_date=@start_date, end_date=@end_date, status=@status, complete=@complete, note=@note WHERE id=@id"
            Else
                cmd.CommandText = "INSERT INTO tasks (subject, start_date, end_date, status, complete, note) VALUES (@subject, @start_date, @end_date, @status, @complete, @note)"
            End If
            cmd.Connection = sqlconn
            cmd.ExecuteNonQuery()

            EntryChanged = False
            SavedNotice.Content = "Successfully saved!"

            ' After an insert, EntryID takes the value from modDatabase.GetLastID("Tasks"). When
            ' that value is above zero, a second save from this page updates the new row instead
            ' of inserting another one.
            If EntryID <= 0 Then
                EntryID = modDatabase.GetLastID("Tasks")
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.Message + ControlChars.NewLine + ex.StackTrace)
            SavedNotice.Content = "Entry not saved!"
            Return False
        End Try
    End Function

#End Region

#Region "Event handlers"
    ''' <summary>
    ''' Goes back straight away when nothing changed. Otherwise it leaves only if the user answers
    ''' Yes to the abandon prompt.
    ''' </summary>
    Private Sub btnBack_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnBack.Click
        If EntryChanged Then
            If MsgBox("You made changes." + ControlChars.NewLine + "Are you sure you want to abandon changes?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.NavigationService.GoBack()
            End If
        Else
            Me.NavigationService.GoBack()
        End If
    End Sub

    ''' <summary>
    ''' Any change to the title marks the entry as changed, including changes made by the loading
    ''' code, which then resets the flag itself.
    ''' </summary>
    Private Sub txtTitle_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs) Handles txtTitle.TextChanged
        EntryChanged = True
    End Sub

    ''' <summary>
    ''' Marks the entry changed and shows a length counter against 3500. Reaching the limit only
    ''' turns the counter red; 3500 characters, for example, shows "3500/3500" in red. Nothing here
    ''' shortens the text.
    ''' </summary>
    Private Sub txtNote_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs) Handles txtNote.TextChanged
        EntryChanged = True
        Const maxChars As Integer = 3500

        If Len(txtNote.Text) >= maxChars Then
            lblCharsLeft.Foreground = New SolidColorBrush(Colors.Red)
        Else
            lblCharsLeft.Foreground = New SolidColorBrush(Colors.Black)
        End If
        lblCharsLeft.Content = Len(txtNote.Text) & "/" & maxChars
    End Sub

    ''' <summary>
    ''' Shared by the Save button and Ctrl+S. It colours SavedNotice by the save result, starts the
    ''' fade storyboard, makes the notice visible and returns focus. A CurrentFocus of 0 focuses the
    ''' title; any other value focuses the note, even when a date or combo field had focus.
    ''' </summary>
    Private Sub SaveClick()
        If SaveEntry() = True Then
            SavedNotice.Background = CType(FindResource("SuccessColor"), SolidColorBrush)
        Else
            SavedNotice.Background = CType(FindResource("FailedColor"), SolidColorBrush)
        End If

        Dim FadeAnimation As Storyboard = FindResource("FadeInOutAnimation")
        FadeAnimation.Begin(SavedNotice)
        SavedNotice.Visibility = Windows.Visibility.Visible

        If CurrentFocus = 0 Then
            txtTitle.Focus()
        Else
            txtNote.Focus()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As RoutedEventArgs) Handles btnSave.Click
        SaveClick()
    End Sub

    ''' <summary>
    ''' The notice stays visible until it loses focus or is clicked.
    ''' </summary>
    Private Sub SavedNotice_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles SavedNotice.LostFocus
        SavedNotice.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub SavedNotice_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles SavedNotice.MouseDown
        SavedNotice.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Hover glow starts only on an unfocused box; a focused box already glows from its GotFocus
    ''' handler.
    ''' </summary>
    Private Sub txtTitle_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("TaskTitleGlow")
            GlowStoryboard.Begin(txtTitle)
        End If
    End Sub

    ''' <summary>
    ''' The glow is removed only when the box is unfocused, so the focus glow survives the pointer
    ''' moving away.
    ''' </summary>
    Private Sub txtTitle_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("TaskTitleNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    ''' <summary>
    ''' The only place CurrentFocus becomes 0, which makes SaveClick return focus to the title.
    ''' </summary>
    Private Sub txtTitle_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtTitle.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("TaskTitleGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 0
    End Sub

    Private Sub txtTitle_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtTitle.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("TaskTitleNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub txtNote_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtNote.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("TaskTextGlow")
            GlowStoryboard.Begin(txtNote)
        End If
    End Sub

    Private Sub txtNote_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtNote.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("TaskTextNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    ''' <summary>
    ''' Sets CurrentFocus to 1, so after a save focus comes back to the note.
    ''' </summary>
    Private Sub txtNote_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles txtNote.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("TaskTextGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub txtNote_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles txtNote.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("TaskTextNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub txtLocation_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtLocation.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("txtLocationTextGlow")
            GlowStoryboard.Begin(txtLocation)
        End If
    End Sub

    Private Sub txtLocation_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtLocation.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("txtLocationTextNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    ''' <summary>
    ''' Sets CurrentFocus to 1 like the other non-title fields, so after a save focus goes to the
    ''' note, not to this box.
    ''' </summary>
    Private Sub txtLocation_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles txtLocation.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("txtLocationTextGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub txtLocation_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles txtLocation.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("txtLocationTextNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub dtpStartDate_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dtpStartDate.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("dtpStartDateGlow")
            GlowStoryboard.Begin(dtpStartDate)
        End If
    End Sub

    Private Sub dtpStartDate_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dtpStartDate.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("dtpStartDateNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    ''' <summary>
    ''' Like every non-title field, it sets CurrentFocus to 1.
    ''' </summary>
    Private Sub dtpStartDate_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles dtpStartDate.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("dtpStartDateGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub dtpStartDate_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles dtpStartDate.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("dtpStartDateNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    ''' <summary>
    ''' Keeps the end date from falling before the start date. Moving the start to the 10th while
    ''' the end is on the 5th moves the end to the 10th. If either picker is empty the nullable
    ''' comparison gives Nothing, which If treats as false, so nothing changes.
    ''' </summary>
    Private Sub dtpStartDate_SelectedDateChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles dtpStartDate.SelectedDateChanged
        If dtpStartDate.SelectedDate > dtpEndDate.SelectedDate Then
            dtpEndDate.SelectedDate = dtpStartDate.SelectedDate
        End If
    End Sub

    Private Sub dtpEndDate_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dtpEndDate.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("dtpEndDateGlow")
            GlowStoryboard.Begin(dtpEndDate)
        End If
    End Sub

    Private Sub dtpEndDate_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dtpEndDate.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("dtpEndDateNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub dtpEndDate_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles dtpEndDate.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("dtpEndDateGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub dtpEndDate_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles dtpEndDate.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("dtpEndDateNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    ''' <summary>
    ''' Same rule when the end changes: picking an end before the start pulls the end back to the
    ''' start. That assignment raises this handler again, but the dates are then equal, so it stops
    ''' there.
    ''' </summary>
    Private Sub dtpEndDate_SelectedDateChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles dtpEndDate.SelectedDateChanged
        If dtpStartDate.SelectedDate > dtpEndDate.SelectedDate Then
            dtpEndDate.SelectedDate = dtpStartDate.SelectedDate
        End If
    End Sub

    Private Sub cboStatus_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cboStatus.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("cboStatusGlow")
            GlowStoryboard.Begin(cboStatus)
        End If
    End Sub

    Private Sub cboStatus_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cboStatus.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("cboStatusNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboStatus_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cboStatus.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("cboStatusGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub cboStatus_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cboStatus.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("cboStatusNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub cboCompleted_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cboCompleted.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = FindResource("cboCompletedGlow")
            GlowStoryboard.Begin(cboCompleted)
        End If
    End Sub

    ''' <summary>
    ''' Checks IsKeyboardFocusWithin rather than IsFocused, so the glow stays while keyboard focus
    ''' is on any element inside the combo box.
    ''' </summary>
    Private Sub cboCompleted_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cboCompleted.MouseLeave
        If sender.IsKeyboardFocusWithin = False Then
            Dim GlowStoryboard As Storyboard = FindResource("cboCompletedNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboCompleted_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cboCompleted.GotFocus
        Dim GlowStoryboard As Storyboard = FindResource("cboCompletedGlow")
        GlowStoryboard.Begin(sender)
        CurrentFocus = 1
    End Sub

    Private Sub cboCompleted_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cboCompleted.LostFocus
        Dim GlowStoryboard As Storyboard = FindResource("cboCompletedNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    ''' <summary>
    ''' Swallows every key that IsNum rejects, so the completion box accepts only keys that function
    ''' allows.
    ''' </summary>
    Private Sub cboCompleted_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles cboCompleted.KeyDown
        If Not IsNum(e.Key) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Normalises the completion text through Val: "007" becomes "7", and any value above 100
    ''' becomes 100. A value of exactly 100 selects the third status item and 0 selects the first,
    ''' by position in dataStatus.
    ''' </summary>
    Private Sub cboCompleted_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If cboCompleted.Text <> "" Then
            cboCompleted.Text = Val(cboCompleted.Text)
        End If

        If Val(cboCompleted.Text) > 100 Then
            cboCompleted.Text = 100
        End If

        If cboCompleted.Text = "100" Then
            cboStatus.SelectedIndex = 2
        ElseIf cboCompleted.Text = "0" Then
            cboStatus.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Saves on S while Control is the only modifier held. Ctrl+Shift+S does not match, because
    ''' Keyboard.Modifiers then includes Shift. The Ctrl key tests can never be true together with
    ''' e.Key = Key.S.
    ''' </summary>
    Private Sub pageEditTask_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If ((e.Key = Key.RightCtrl) Or (e.Key = Key.LeftCtrl) Or (Keyboard.Modifiers = ModifierKeys.Control)) And (e.Key = Key.S) Then
            SaveClick()
        End If
    End Sub
#End Region

End Class
