' Edits one row of the appointments table through SQL Server Compact, either loading an existing
' record or preparing a new one with default times. When the page loads, it reads the record id
' and a suggested time from application-wide properties, fills the fields and clears the
' unsaved-changes flag. Text edits set that flag again, and Back asks before discarding. Saving
' (Save button or Ctrl+S) checks the fields, builds start and end DateTimes from the date pickers
' and HH:mm time boxes, and runs an UPDATE or INSERT depending on whether the id is positive. Time
' boxes are reformatted to HH:mm when they lose focus, which the save step relies on. Each input
' glows through named storyboards while hovered or focused.
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Public Class pageEditAppointment

    ''' <summary>
    ''' Sets the record id, but LoadSettings overwrites EntryID from the AppointmentID application
    ''' property when the page loads, so a value set here does not survive the load.
    ''' </summary>
    Public WriteOnly Property _EntryID As String
        Set(value As String)
            EntryID = value
        End Set
    End Property

    ''' <summary>
    ''' Id of the row being edited, held as text. A value of zero or less (the default is -1) means
    ''' the row does not exist yet, so saving inserts instead of updating.
    ''' </summary>
    Private EntryID As String = -1
    ''' <summary>
    ''' True once the user has edited text since the last load or save; btnBack_Click asks for
    ''' confirmation while it is set.
    ''' </summary>
    Private EntryChanged As Boolean = False
    ''' <summary>
    ''' Decides which box SaveClick gives focus back to. Every focus handler except txtTitle's sets
    ''' 1, so saving from location, date or time fields sends focus to txtNote.
    ''' </summary>
    Private CurrentFocus As Integer = 0 '0 = txtTitle, 1 = txtNote
    Private dataStatus As New DataTable

    Private Sub pageBase_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        LoadSettings()
    End Sub

    Private Sub LoadSettings()
        ' If the property is unset, the conversion yields the default DateTime; the Nothing test
        ' below picks that case out before the value is used.
        Dim _AppointmentTime As DateTime = Application.Current.Properties("AppointmentTime")
        EntryID = Application.Current.Properties("AppointmentID").ToString

        ' VB compares the string numerically here, so "12" counts as 12 and loads that row, while
        ' "-1" or "0" starts a blank entry.
        If EntryID > 0 Then
            LoadEntry()
        Else
            txtTitle.Text = ""
            txtNote.Text = ""

            ' With no suggested time, a new entry defaults to 07:00-07:30 today. Otherwise it gets
            ' a half-hour slot from the given time: 23:45 gives end time 00:15 with the end date
            ' moved to the next day.
            If Application.Current.Properties("AppointmentTime") = Nothing Then
                cboStartTime.Text = "07:00"
                cboEndTime.Text = "07:30"

                dtpStartDate.SelectedDate = Now()
                dtpEndDate.SelectedDate = Now()
            Else
                cboStartTime.Text = Format(_AppointmentTime, "HH:mm")
                cboEndTime.Text = Format(DateAdd(DateInterval.Minute, 30, _AppointmentTime), "HH:mm")

                dtpStartDate.SelectedDate = _AppointmentTime
                dtpEndDate.SelectedDate = DateAdd(DateInterval.Minute, 30, _AppointmentTime)
            End If

            ' Clearing the text boxes above fires txtTitle_TextChanged and txtNote_TextChanged,
            ' which set the flag; resetting it here keeps a fresh page from looking edited.
            EntryChanged = False
        End If

        Dim fadeInStoryboard As Storyboard = Me.FindResource("ZoomInAnimation")
        fadeInStoryboard.Begin(Me)

        Call txtTitle.Focus()
    End Sub

    ''' <summary>
    ''' Fills the form from the row whose id equals EntryID; if no row matches, the fields keep
    ''' whatever they held.
    ''' </summary>
    Private Sub LoadEntry()
        Dim dt As New DataTable
        Dim da As New SqlCeDataAdapter
        Dim cmd As New SqlCeCommand

        cmd.CommandText = "SELECT * FROM appointments WHERE id=@id"
        cmd.Parameters.AddWithValue("@id", EntryID)
        cmd.Connection = sqlconn
        da.SelectCommand = cmd
        da.Fill(dt)

        If dt.Rows.Count > 0 Then
            txtTitle.Text = dt.Rows(0).Item("subject").ToString
            txtNote.Text = dt.Rows(0).Item("note").ToString
            txtLocation.Text = dt.Rows(0).Item("location").ToString

            ' A NULL start or end leaves that picker and time box untouched rather than failing
            ' the conversion.
            If Not IsDBNull(dt.Rows(0).Item("start_time")) Then
                dtpStartDate.SelectedDate = dt.Rows(0).Item("start_time")
                cboStartTime.Text = Format(dt.Rows(0).Item("start_time"), "HH:mm")
            End If

            If Not IsDBNull(dt.Rows(0).Item("end_time")) Then
                dtpEndDate.SelectedDate = dt.Rows(0).Item("end_time")
                cboEndTime.Text = Format(dt.Rows(0).Item("end_time"), "HH:mm")
            End If

            ' done and all_day are stored as "1"/"0" (see SaveEntry); Val turns the text into a
            ' number, so only a value reading as 1 ticks the box.
            If Val(dt.Rows(0).Item("done").ToString) = 1 Then
                cbDone.IsChecked = True
            Else
                cbDone.IsChecked = False
            End If

            If Val(dt.Rows(0).Item("all_day").ToString) = 1 Then
                cbAllDay.IsChecked = True
            Else
                cbAllDay.IsChecked = False
            End If
        End If

        ' Filling the text boxes fired TextChanged, so the flag is cleared after everything is
        ' loaded.
        EntryChanged = False
    End Sub

    ''' <summary>
    ''' Returns False and puts the reason in SavedNotice when the program is not licensed or the
    ''' subject is blank or only spaces; SaveClick then shows the notice in the failure colour.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Try
            If Not Licenced Then
                Me.SavedNotice.Content = "Trial period expired. Please licence program." & vbNewLine & "Visit: http://www.organizer-vendor.example"
                Return False
            End If

            If Trim(txtTitle.Text) = "" Then
                Me.SavedNotice.Content = "Enter appointment subject!"
                Return False
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates, writes the form to the database and reports the result in SavedNotice. Any
    ''' exception, including a time box that does not parse, shows a message box and returns False.
    ''' </summary>
    Private Function SaveEntry() As Boolean
        Try
            If CheckFields() = False Then Return False
            Dim cmd As New SqlCeCommand, title As String = "", location As String = "", _AllDay As String = "0", _note As String = "", _done As String = "0", _
            _StartTime As DateTime, _endTime As DateTime

            title = txtTitle.Text
            location = txtLocation.Text
            _note = txtNote.Text

            ' Takes the hour from the first two and the minute from the last two characters of the
            ' time box. "07:30" gives 7 and 30, but "7:30" would read "7:" as the hour and throw,
            ' so this depends on ReturnTime having reformatted the box on LostFocus.
            _StartTime = New DateTime(dtpStartDate.SelectedDate.Value.Year, dtpStartDate.SelectedDate.Value.Month, dtpStartDate.SelectedDate.Value.Day, CInt(Left(cboStartTime.Text, 2)), CInt(Right(cboStartTime.Text, 2)), 0)
            _endTime = New DateTime(dtpEndDate.SelectedDate.Value.Year, dtpEndDate.SelectedDate.Value.Month, dtpEndDate.SelectedDate.Value.Day, CInt(Left(cboEndTime.Text, 2)), CInt(Right(cboEndTime.Text, 2)), 0)

            If cbAllDay.IsChecked = True Then _AllDay = "1" Else _AllDay = "0"

            ' The date parameters are typed as DateTime so the column gets a date value; a picker
            ' with empty text sends NULL instead.
            If dtpStartDate.Text <> "" Then
                cmd.Parameters.Add(New SqlCeParameter("@start_time", SqlDbType.DateTime)).Value = _StartTime
            Else
                cmd.Parameters.Add(New SqlCeParameter("@start_time", SqlDbType.DateTime)).Value = DBNull.Value
            End If

            If dtpEndDate.Text <> "" Then
                cmd.Parameters.Add(New SqlCeParameter("@end_time", SqlDbType.DateTime)).Value = _endTime
            Else
                cmd.Parameters.Add(New SqlCeParameter("@end_time", SqlDbType.DateTime)).Value = DBNull.Value
            End If

            If cbDone.IsChecked = True Then _done = "1" Else _done = "0"

            cmd.Parameters.AddWithValue("@subject", title)
            cmd.Parameters.AddWithValue("@location", location)
            cmd.Parameters.AddWithValue("@all_day", _AllDay)
            cmd.Parameters.AddWithValue("@note", _note)
            cmd.Parameters.AddWithValue("@done", _done)

            ' A positive id updates that row and adds @id; otherwise a new row is inserted and @id
            ' is never added.
            If EntryID > 0 Then
                cmd.CommandText = "UPDATE appointments SET subject=@subject, location=@location, start_time=@start_time, end_time=@end_time, all_day=@all_day, note=@note, done=@done WHERE id=@id"
                cmd.Parameters.AddWithValue("@id", EntryID)
            Else
                cmd.CommandText = "INSERT INTO appointments (subject, location, start_time, end_time, all_day, note, done) VALUES (@subject, @location, @start_time, @end_time, @all_day, @note, @done)"
            End If

            cmd.Connection = sqlconn
            cmd.ExecuteNonQuery()

            EntryChanged = False

            Me.SavedNotice.Content = "Successfully saved!"
            ' After an insert, EntryID takes the value from GetLastID, so when that value is
            ' positive a second save of the same page updates the new row instead of inserting
            ' another.
            If EntryID <= 0 Then EntryID = GetLastID("Appointments")
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Me.SavedNotice.Content = "Entry not saved!"
            Return False
        End Try
    End Function

    Private Sub btnBack_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnBack.Click
        If EntryChanged = True Then
            ' Navigates back only when the user confirms; answering No keeps the page and its
            ' unsaved edits.
            If MsgBox("You made changes." & vbNewLine & "Are you sure you want to abandon changes?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.Yes Then Me.NavigationService.GoBack()
        Else
            Me.NavigationService.GoBack()
        End If
    End Sub

    Private Sub txtTitle_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txtTitle.TextChanged
        EntryChanged = True
    End Sub

    Private Sub txtNote_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txtNote.TextChanged
        EntryChanged = True

        ' The counter only warns: at 3600 characters it shows "3600/3500" in red, and typing is
        ' not blocked.
        If Len(txtNote.Text) >= 3500 Then
            lblCharsLeft.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red)
        Else
            lblCharsLeft.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
        End If
        lblCharsLeft.Content = Len(txtNote.Text) & "/3500"
    End Sub

    ''' <summary>
    ''' Shared by the Save button and Ctrl+S. It colours the notice by the result, plays its fade
    ''' animation, shows it, and then returns focus to the title or note box according to
    ''' CurrentFocus.
    ''' </summary>
    Private Sub SaveClick()
        If SaveEntry() Then
            SavedNotice.Background = FindResource("SuccessColor")
        Else
            SavedNotice.Background = FindResource("FailedColor")
        End If

        Dim fadeInStoryboard As Storyboard = Me.FindResource("FadeInOutAnimation")
        fadeInStoryboard.Begin(SavedNotice)
        SavedNotice.Visibility = Windows.Visibility.Visible
        If CurrentFocus = 0 Then
            Call txtTitle.Focus()
        Else
            Call txtNote.Focus()
        End If
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSave.Click
        SaveClick()
    End Sub

    ''' <summary>
    ''' The notice is hidden again when it loses focus or is clicked.
    ''' </summary>
    Private Sub SavedNotice_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles SavedNotice.LostFocus
        Me.SavedNotice.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub SavedNotice_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles SavedNotice.MouseDown
        Me.SavedNotice.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' The glow handlers all follow one pattern. GotFocus starts the glow and LostFocus removes it,
    ''' while hovering adds or removes it only when the control is not focused, so a focused field
    ''' keeps glowing after the mouse leaves.
    ''' </summary>
    Private Sub txtTitle_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("TitleGlow")
            GlowStoryboard.Begin(txtTitle)
        End If
    End Sub

    Private Sub txtTitle_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("TitleNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub txtTitle_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtTitle.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("TitleGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 0
    End Sub

    Private Sub txtTitle_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtTitle.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("TitleNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub txtNote_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtNote.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("TextGlow")
            GlowStoryboard.Begin(txtNote)
        End If
    End Sub

    Private Sub txtNote_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtNote.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("TextNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub txtNote_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtNote.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("TextGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    Private Sub txtNote_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtNote.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("TextNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub txtLocation_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtLocation.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("txtLocationTextGlow")
            GlowStoryboard.Begin(txtLocation)
        End If
    End Sub

    Private Sub txtLocation_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtLocation.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("txtLocationTextNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub txtLocation_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtLocation.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("txtLocationTextGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    Private Sub txtLocation_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtLocation.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("txtLocationTextNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    Private Sub dtpStartDate_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles dtpStartDate.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("dtpStartDateGlow")
            GlowStoryboard.Begin(dtpStartDate)
        End If
    End Sub

    Private Sub dtpStartDate_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles dtpStartDate.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("dtpStartDateNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub dtpStartDate_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles dtpStartDate.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("dtpStartDateGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    Private Sub dtpStartDate_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles dtpStartDate.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("dtpStartDateNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    ''' <summary>
    ''' Keeps the end date no earlier than the start date by moving the end date up. If either
    ''' picker is empty, the nullable comparison yields Nothing, the If treats it as false, and
    ''' nothing changes.
    ''' </summary>
    Private Sub dtpStartDate_SelectedDateChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles dtpStartDate.SelectedDateChanged
        If dtpStartDate.SelectedDate > dtpEndDate.SelectedDate = True Then dtpEndDate.SelectedDate = dtpStartDate.SelectedDate
    End Sub

    Private Sub dtpEndDate_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles dtpEndDate.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("dtpEndDateGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub dtpEndDate_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles dtpEndDate.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("dtpEndDateNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub dtpEndDate_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles dtpEndDate.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("dtpEndDateGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    Private Sub dtpEndDate_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles dtpEndDate.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("dtpEndDateNotGlow")
        GlowStoryboard.Begin(sender)
    End Sub

    ''' <summary>
    ''' Same rule when the end date changes: picking an end before the start snaps it back to the
    ''' start date.
    ''' </summary>
    Private Sub dtpEndDate_SelectedDateChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles dtpEndDate.SelectedDateChanged
        If dtpStartDate.SelectedDate > dtpEndDate.SelectedDate = True Then dtpEndDate.SelectedDate = dtpStartDate.SelectedDate
    End Sub

    Private Sub cboStartTime_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles cboStartTime.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("cboStartTimeGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboStartTime_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles cboStartTime.MouseLeave
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("cboStartTimeNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboStartTime_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboStartTime.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("cboStartTimeGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    ''' <summary>
    ''' Reformats the typed time to HH:mm (an empty string if it cannot be read), then copies
    ''' whichever time box is filled into the empty one. Example: start "9:15" with end blank
    ''' becomes "09:15" in both.
    ''' </summary>
    Private Sub cboStartTime_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboStartTime.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("cboStartTimeNotGlow")
        GlowStoryboard.Begin(sender)

        cboStartTime.Text = ReturnTime(cboStartTime.Text)

        If cboStartTime.Text <> "" And cboEndTime.Text = "" Then cboEndTime.Text = cboStartTime.Text
        If cboStartTime.Text = "" And cboEndTime.Text <> "" Then cboStartTime.Text = cboEndTime.Text
    End Sub

    Private Sub cboEndTime_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles cboEndTime.MouseEnter
        If sender.IsFocused = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("cboEndTimeGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboEndTime_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles cboEndTime.MouseLeave
        ' Unlike the other leave handlers, this tests IsKeyboardFocusWithin, so the glow also
        ' stays when focus sits inside the combo box's own text part.
        If sender.IsKeyboardFocusWithin = False Then
            Dim GlowStoryboard As Storyboard = Me.FindResource("cboEndTimeNotGlow")
            GlowStoryboard.Begin(sender)
        End If
    End Sub

    Private Sub cboEndTime_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboEndTime.GotFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("cboEndTimeGlow")
        GlowStoryboard.Begin(sender)

        CurrentFocus = 1
    End Sub

    ''' <summary>
    ''' Same normalization and copying as cboStartTime_LostFocus, seen from the end box.
    ''' </summary>
    Private Sub cboEndTime_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboEndTime.LostFocus
        Dim GlowStoryboard As Storyboard = Me.FindResource("cboEndTimeNotGlow")
        GlowStoryboard.Begin(sender)

        cboEndTime.Text = ReturnTime(cboEndTime.Text)

        If cboEndTime.Text <> "" And cboStartTime.Text = "" Then cboStartTime.Text = cboEndTime.Text
        If cboEndTime.Text = "" And cboStartTime.Text <> "" Then cboEndTime.Text = cboStartTime.Text
    End Sub

    Private Sub cboStartTime_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles cboStartTime.KeyDown
        ' Setting Handled discards the key before it reaches the box. Only keys accepted by IsNum,
        ' Shift with OemPeriod, right Shift and Tab get through.
        If Not IsNum(e.Key) And Not (e.Key = Key.OemPeriod And Keyboard.Modifiers = ModifierKeys.Shift) And Not (e.Key = Key.RightShift) And Not (e.Key = Key.Tab) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Splits at the first colon and pads both numbers to two digits: "7:5" gives "07:05" and
    ''' "12:30" stays "12:30". Input shorter than three characters, with no colon, or with a
    ''' non-numeric side gives an empty string. Ranges are not checked, so "25:70" passes through
    ''' and makes the DateTime constructor in SaveEntry fail.
    ''' </summary>
    Private Function ReturnTime(ByVal strTime As String) As String
        Try
            If strTime = "" Then Return ""

            Dim tmpTimeLeft As Integer, tmpTimeRight As Integer, lastLeft As Integer = InStr(strTime, ":")

            If Len(strTime) < 3 Then Return ""

            If lastLeft > 0 Then
                If IsNumeric(Left(strTime, InStr(strTime, ":") - 1)) Then
                    tmpTimeLeft = Left(strTime, InStr(strTime, ":") - 1)
                Else
                    Return ""
                End If

                If IsNumeric(Right(strTime, Len(strTime) - InStr(strTime, ":"))) Then
                    tmpTimeRight = Right(strTime, Len(strTime) - InStr(strTime, ":"))
                Else
                    Return ""
                End If

                If IsNumeric(tmpTimeLeft) And IsNumeric(tmpTimeRight) Then
                    Return Format(tmpTimeLeft, "00") & ":" & Format(tmpTimeRight, "00")
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' PreviewKeyDown tunnels down from the page, so this sees the key before the focused text box
    ''' does. The grouping means the key must be S with Control as the only modifier: Ctrl+S saves,
    ''' while Ctrl+Shift+S and Ctrl alone do not.
    ''' </summary>
    Private Sub pageEditAppointment_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If (e.Key = Key.RightCtrl Or e.Key = Key.LeftCtrl Or Keyboard.Modifiers = ModifierKeys.Control) And _
            e.Key = Key.S Then Call SaveClick()
    End Sub
End Class
