' Provides a page for creating or editing one row of the SQL Server Compact table notes. When the
' page loads, it reads a note id from the application properties, then either fills the title and
' body boxes from that row or clears them for a new note. Saving is triggered by the button or by
' Ctrl+S. It checks the fields, runs an UPDATE or INSERT, then shows a coloured notice and returns
' focus to the box that last had it. The TextChanged handlers keep a shared EntryChanged flag that
' the Back button checks before leaving, and the mouse and focus handlers drive glow storyboards.
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class pageEditNote
    ''' <summary>
    ''' Holds the id as text, with -1 meaning a new note; checks such as NoteID &gt; 0 rely on VB
    ''' converting the string to a number.
    ''' </summary>
    Dim NoteID As String = -1
    ''' <summary>
    ''' Set by either TextChanged handler and cleared after a load or a successful save;
    ''' btnBack_Click reads it to decide whether to ask before leaving.
    ''' </summary>
    Dim EntryChanged As Boolean = False
    ''' <summary>
    ''' Set by the GotFocus handlers so that SaveClick can put focus back where the user was typing.
    ''' </summary>
    Dim CurrentFocus As Integer = 0
    '0=txtTitle
    '1=txtNote

    Public WriteOnly Property _NoteID() As String
        Set(ByVal value As String)
            ' LoadSettings always reassigns NoteID from Application.Current.Properties, so a value
            ' set here is replaced when the page loads.
            NoteID = value
        End Set
    End Property
    Private Sub LoadSettings()
        'routine which gets called when page is shown. This routine is executed before page is shown
        Dim storyboard As Storyboard
        NoteID = Application.Current.Properties("NoteID").ToString

        ' For example, "12" loads row 12, while "-1" or "0" starts a blank note; EntryChanged is
        ' reset after clearing because setting Text can raise TextChanged.
        If NoteID > 0 Then
            LoadNote()
        Else
            txtTitle.Text = ""
            txtNote.Text = ""
            EntryChanged = False
        End If

        ' Runs the zoom storyboard on the whole page each time it loads, then puts the cursor in
        ' the title box.
        storyboard = CType(FindResource("ZoomInAnimation"), Storyboard)
        storyboard.Begin(Me)

        txtTitle.Focus()

    End Sub
    Private Sub LoadNote()
        Dim dt As New DataTable
        Dim sqlAdapter As New SqlCeDataAdapter
        Dim sqlCommand As New SqlCeCommand

        ' If no row has this id, the boxes keep whatever text they already held.
        sqlCommand.CommandText = "SELECT * FROM notes WHERE id=@id"
        sqlCommand.Parameters.AddWithValue("@id", NoteID)
        sqlCommand.Connection = sqlconn
        sqlAdapter.SelectCommand = sqlCommand
        sqlAdapter.Fill(dt)

        If dt.Rows.Count > 0 Then
            txtTitle.Text = dt.Rows(0)("subject").ToString
            txtNote.Text = dt.Rows(0)("note").ToString
        End If

        ' Cleared after the boxes are filled because assigning Text fires the TextChanged
        ' handlers, which set the flag.
        EntryChanged = False

    End Sub
    ''' <summary>
    ''' Fails with a message in SavedNotice when the licence check fails or the title is blank; Trim
    ''' means a title of only spaces, such as "   ", counts as blank.
    ''' </summary>
    Private Function CheckFields() As Boolean
        Try
            If Licenced = False Then
                SavedNotice.Content = "Trial period expired. Please licence program." & vbNewLine & "Visit: http://www.vendor-site.example"
                Return False
            End If

            If Trim(txtTitle.Text) = "" Then
                SavedNotice.Content = "Enter note subject!"
                Return False
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            Return False

        End Try
    End Function
    Private Function SaveNote() As Boolean
        Try
            If CheckFields() = False Then
                Return False
            End If

            Dim sqlCommand As New SqlCeCommand
            ' CDbl decides the branch, so "7" updates row 7 and "-1" inserts a new row.
            If CDbl(NoteID) > 0 Then 'update
                sqlCommand.CommandText = "UPDATE notes SET subject=@subject, note=@note WHERE id=@id"
                sqlCommand.Parameters.AddWithValue("@subject", txtTitle.Text)
                sqlCommand.Parameters.AddWithValue("@note", txtNote.Text)
                sqlCommand.Parameters.AddWithValue("@id", NoteID)

            Else 'new
                sqlCommand.CommandText = "INSERT INTO notes (subject, note) VALUES (@subject, @note)"
                sqlCommand.Parameters.AddWithValue("@subject", txtTitle.Text)
                sqlCommand.Parameters.AddWithValue("@note", txtNote.Text)

            End If
            sqlCommand.Connection = sqlconn
            ' Runs directly on the shared sqlconn; any database error jumps to the Catch, so
            ' EntryChanged stays True and the notice reports failure.
            sqlCommand.ExecuteNonQuery()

            EntryChanged = False

            SavedNotice.Content = "Successfully saved!"

            ' A new note (an id not above zero) picks up the new id. Later saves then take the
            ' UPDATE branch and rewrite the same row instead of inserting another.
            If CDbl(NoteID) <= 0 Then
                NoteID = GetLastID("Notes")
            End If

            Return True

        Catch ex As Exception
            ' Every failure returns False, which makes SaveClick paint the notice with the
            ' FailedColor brush.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
            SavedNotice.Content = "Note not saved!"
            Return False

        End Try
    End Function
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBack.Click
        If EntryChanged = True Then
            ' Only a Yes answer leaves the page; No keeps the unsaved text in place.
            If MsgBox("You made changes to note." & vbNewLine & "Are you sure you want to abandon changes?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                NavigationService.GoBack()
            Else
                'don't go back
            End If
        Else
            NavigationService.GoBack()
        End If
    End Sub
    Private Sub txtTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtTitle.TextChanged
        EntryChanged = True

    End Sub
    Private Sub txtNote_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtNote.TextChanged
        EntryChanged = True
        ' The counter turns red at 3500 characters or more (3499 stays black, 3500 is red); only
        ' the label changes, and typing is not blocked.
        If Len(txtNote.Text) >= 3500 Then
            lblCharsLeft.Foreground = New SolidColorBrush(Colors.Red)
        Else
            lblCharsLeft.Foreground = New SolidColorBrush(Colors.Black)
        End If
        lblCharsLeft.Content = Len(txtNote.Text) & "/3500"

    End Sub
    Private Sub SaveClick()
        Dim storyboard As Storyboard

        ' Shared by the Save button and the Ctrl+S shortcut, so both give the same notice and the
        ' same focus behaviour.
        If SaveNote() Then
            SavedNotice.Background = CType(FindResource("SuccessColor"), SolidColorBrush)
        Else
            SavedNotice.Background = CType(FindResource("FailedColor"), SolidColorBrush)
        End If

        storyboard = CType(FindResource("FadeInOutAnimation"), Storyboard)
        storyboard.Begin(SavedNotice)

        ' The notice stays visible until it is clicked or loses focus; the handlers below hide it
        ' again.
        SavedNotice.Visibility = Windows.Visibility.Visible

        ' After editing the body, CurrentFocus is 1, so focus goes back to txtNote rather than the
        ' title.
        If CurrentFocus = 0 Then
            txtTitle.Focus()
        Else
            txtNote.Focus()
        End If

    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSave.Click
        SaveClick()

    End Sub
    Private Sub SavedNotice_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SavedNotice.LostFocus
        SavedNotice.Visibility = Windows.Visibility.Hidden
    End Sub
    Private Sub SavedNotice_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles SavedNotice.MouseDown
        SavedNotice.Visibility = Windows.Visibility.Hidden
    End Sub
    Private Sub txtTitle_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseEnter
        Dim storyboard As Storyboard

        ' The glow only starts on hover when the box is not focused, because GotFocus already
        ' starts it for a focused box and MouseLeave must not remove it.
        If sender.IsFocused = False Then
            storyboard = CType(FindResource("txtTitleGlow"), Storyboard)
            storyboard.Begin(txtTitle)
        End If

    End Sub
    Private Sub txtTitle_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtTitle.MouseLeave
        Dim storyboard As Storyboard

        If sender.IsFocused = False Then
            storyboard = CType(FindResource("txtTitleNotGlow"), Storyboard)
            storyboard.Begin(sender)

        End If
    End Sub
    ''' <summary>
    ''' Focus always shows the glow and records the title box as the one to return to after saving.
    ''' </summary>
    Private Sub txtTitle_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtTitle.GotFocus
        Dim storyboard As Storyboard

        storyboard = CType(FindResource("txtTitleGlow"), Storyboard)
        storyboard.Begin(sender)

        CurrentFocus = 0

    End Sub
    ''' <summary>
    ''' The glow is removed on losing focus wherever the mouse is.
    ''' </summary>
    Private Sub txtTitle_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtTitle.LostFocus
        Dim storyboard As Storyboard

        storyboard = CType(FindResource("txtTitleNotGlow"), Storyboard)
        storyboard.Begin(sender)

    End Sub
    Private Sub txtNote_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtNote.MouseEnter
        Dim storyboard As Storyboard

        ' Follows the same hover rule as the title box, so a focused note box keeps its glow.
        If sender.IsFocused = False Then
            storyboard = CType(FindResource("txtNoteGlow"), Storyboard)
            storyboard.Begin(txtNote)
        End If

    End Sub
    Private Sub txtNote_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtNote.MouseLeave
        Dim storyboard As Storyboard

        If sender.IsFocused = False Then
            storyboard = CType(FindResource("txtNoteNotGlow"), Storyboard)
            storyboard.Begin(sender)

        End If
    End Sub
    ''' <summary>
    ''' Records the note box so that SaveClick refocuses it.
    ''' </summary>
    Private Sub txtNote_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtNote.GotFocus
        Dim storyboard As Storyboard

        storyboard = CType(FindResource("txtNoteGlow"), Storyboard)
        storyboard.Begin(sender)

        CurrentFocus = 1

    End Sub
    Private Sub txtNote_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtNote.LostFocus
        Dim storyboard As Storyboard

        storyboard = CType(FindResource("txtNoteNotGlow"), Storyboard)
        storyboard.Begin(sender)

    End Sub
    ''' <summary>
    ''' Loaded runs every time the page is shown, so LoadSettings rereads the id on each visit.
    ''' </summary>
    Private Sub pageEditNote_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadSettings()

    End Sub
    Private Sub pageEditNote_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown

        ' Because e.Key cannot be both Ctrl and S, the save runs in practice when S is pressed
        ' while Control is the only modifier held; Ctrl+Shift+S does not save. PreviewKeyDown
        ' reaches the page before either text box, so the shortcut works in both.
        If (e.Key = Key.RightCtrl Or e.Key = Key.LeftCtrl Or Keyboard.Modifiers = ModifierKeys.Control) And e.Key = Key.S Then
            SaveClick()
        End If

    End Sub

End Class
