' Shows appointments and tasks from a SQL Server Compact database in three switchable grids: a
' week of hourly slots, a month of days, and a year of per-day counts under each month. Each view
' has a load method that rebuilds its DataTable through a matching ObrisiTablicu method, queries
' the range picked by an offset field counted from today, and fills the cells. The previous,
' current and next buttons only change that offset and reload. The week view also keeps two arrays
' parallel to its grid, holding each cell's first entry id and type and each cell's date and hour;
' the double-click handlers read these to open an entry or start a new one. Double-clicking a year
' cell opens that month with the day selected, a month row opens the week holding that day, and
' editing pages are reached by navigation with the chosen id or time left in
' Application.Current.Properties.
Imports System.Data.SqlServerCe
Imports System.ComponentModel
Imports System.Globalization
Imports System.Data.OleDb
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Partial Public Class pageCalendar

    ''' <summary>
    ''' Set only at the end of LoadSettings; UcitajMjesec does nothing until then.
    ''' </summary>
    Private FormLoaded As Boolean = False
    Private intOznaceniUnosSifra As Integer = -1
    ''' <summary>
    ''' Indexed (column, hour), with columns 1 to 7 for Monday to Sunday as in the week grid; column
    ''' 0 belongs to the Time column and is never written. A filled cell holds the id and type
    ''' letter of its first entry, e.g. "42,a" for appointment 42 or "17,t" for task 17.
    ''' </summary>
    Private Matrica(7, 23) As String
    ''' <summary>
    ''' Same shape as Matrica; each cell holds the date and hour of that slot, e.g. the Tuesday
    ''' column at row 9 holds that Tuesday at 09:00, which NewAppointment and NewTask pass on as the
    ''' start time.
    ''' </summary>
    Private MatricaDatuma(7, 23) As DateTime
    ''' <summary>
    ''' Offsets of the week, month and year shown, counted from the current one, so 0 means the
    ''' period containing today; each keeps its value while the other views are used.
    ''' </summary>
    Private OffsetTjedan As Integer = 0
    Private OffsetMjesec As Integer = 0
    Private OffsetGodina As Integer = 0
    ''' <summary>
    ''' Day of the month that UcitajMjesec selects in the month grid; 0 selects nothing. Set by
    ''' YearMouseDoubleClick.
    ''' </summary>
    Private OznaceniDan As Integer = 0
    Private MatricaMjeseca(1, 30)

    ''' <summary>
    ''' Tables bound to the three grids; each is replaced by a new instance whenever its view is
    ''' rebuilt.
    ''' </summary>
    Private WeekViewData As DataTable
    Private MonthViewData As DataTable
    Private YearViewData As DataTable

    ''' <summary>
    ''' Runs from the page's Loaded event: plays the zoom-in animation on the whole page, builds and
    ''' fills the week view, then marks the page loaded so the month view may load.
    ''' </summary>
    Private Sub LoadSettings()

        ' Load animation
        Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
        sbAnimationZoomIn.Begin(Me)

        ObrisiTablicuTjedan()
        UcitajTjedan()

        FormLoaded = True

    End Sub

    ''' <summary>
    ''' Replaces the week table with 24 empty hour rows under a Time column and seven day columns,
    ''' and clears both slot arrays, so row index equals the hour and column index equals the
    ''' Matrica column. ItemsSource is rebound because a new table instance is created each time.
    ''' </summary>
    Private Sub ObrisiTablicuTjedan()

        Try

            ' Azuriraj matricu za medjuspremanje
            WeekViewData = New DataTable
            Matrica = New String(7, 23) {}
            MatricaDatuma = New DateTime(7, 23) {}

            ' Definiraj kolone
            WeekViewData.Columns.Add("Time", GetType(String))
            ' The names Mon to Sun are read back by UcitajTjedan as the first line of each day
            ' header, so renaming them changes the headers.
            WeekViewData.Columns.Add("Mon", GetType(String))
            WeekViewData.Columns.Add("Tue", GetType(String))
            WeekViewData.Columns.Add("Wed", GetType(String))
            WeekViewData.Columns.Add("Thu", GetType(String))
            WeekViewData.Columns.Add("Fri", GetType(String))
            WeekViewData.Columns.Add("Sat", GetType(String))
            WeekViewData.Columns.Add("Sun", GetType(String))

            ' Definiraj redove
            WeekViewData.Rows.Add(New Object() {"00:00"})
            WeekViewData.Rows.Add(New Object() {"01:00"})
            WeekViewData.Rows.Add(New Object() {"02:00"})
            WeekViewData.Rows.Add(New Object() {"03:00"})
            WeekViewData.Rows.Add(New Object() {"04:00"})
            WeekViewData.Rows.Add(New Object() {"05:00"})
            WeekViewData.Rows.Add(New Object() {"06:00"})
            WeekViewData.Rows.Add(New Object() {"07:00"})
            WeekViewData.Rows.Add(New Object() {"08:00"})
            WeekViewData.Rows.Add(New Object() {"09:00"})
            WeekViewData.Rows.Add(New Object() {"10:00"})
            WeekViewData.Rows.Add(New Object() {"11:00"})
            WeekViewData.Rows.Add(New Object() {"12:00"})
            WeekViewData.Rows.Add(New Object() {"13:00"})
            WeekViewData.Rows.Add(New Object() {"14:00"})
            WeekViewData.Rows.Add(New Object() {"15:00"})
            WeekViewData.Rows.Add(New Object() {"16:00"})
            WeekViewData.Rows.Add(New Object() {"17:00"})
            WeekViewData.Rows.Add(New Object() {"18:00"})
            WeekViewData.Rows.Add(New Object() {"19:00"})
            WeekViewData.Rows.Add(New Object() {"20:00"})
            WeekViewData.Rows.Add(New Object() {"21:00"})
            WeekViewData.Rows.Add(New Object() {"22:00"})
            WeekViewData.Rows.Add(New Object() {"23:00"})

            ' SizeToHeader sizes each column to its header, which UcitajTjedan later overwrites
            ' with a two-line name and date.
            WeekViewGrid.ItemsSource = WeekViewData.DefaultView
            WeekViewGrid.ColumnWidth = DataGridLength.SizeToHeader

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers carry on after a failed
            ' rebuild.
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh month table of 31 rows, one per possible day, whatever the month's length;
    ''' UcitajMjesec fills the day labels, subjects and counts. MonthTotal starts as DBNull in each
    ''' row, which UcitajMjesec turns into 0 through Val.
    ''' </summary>
    Private Sub ObrisiTablicuMjesec()

        Try

            ' Azuriraj matricu za medjuspremanje
            MonthViewData = New DataTable

            ' Definiraj kolone
            MonthViewData.Columns.Add("MonthDay", GetType(String))
            MonthViewData.Columns.Add("MonthName", GetType(String))
            MonthViewData.Columns.Add("MonthTotal", GetType(Integer))

            ' Definiraj redove
            MonthViewData.Rows.Add(New Object() {"01"})
            MonthViewData.Rows.Add(New Object() {"02"})
            MonthViewData.Rows.Add(New Object() {"03"})
            MonthViewData.Rows.Add(New Object() {"04"})
            MonthViewData.Rows.Add(New Object() {"05"})
            MonthViewData.Rows.Add(New Object() {"06"})
            MonthViewData.Rows.Add(New Object() {"07"})
            MonthViewData.Rows.Add(New Object() {"08"})
            MonthViewData.Rows.Add(New Object() {"09"})
            MonthViewData.Rows.Add(New Object() {"10"})
            MonthViewData.Rows.Add(New Object() {"11"})
            MonthViewData.Rows.Add(New Object() {"12"})
            MonthViewData.Rows.Add(New Object() {"13"})
            MonthViewData.Rows.Add(New Object() {"14"})
            MonthViewData.Rows.Add(New Object() {"15"})
            MonthViewData.Rows.Add(New Object() {"16"})
            MonthViewData.Rows.Add(New Object() {"17"})
            MonthViewData.Rows.Add(New Object() {"18"})
            MonthViewData.Rows.Add(New Object() {"19"})
            MonthViewData.Rows.Add(New Object() {"20"})
            MonthViewData.Rows.Add(New Object() {"21"})
            MonthViewData.Rows.Add(New Object() {"22"})
            MonthViewData.Rows.Add(New Object() {"23"})
            MonthViewData.Rows.Add(New Object() {"24"})
            MonthViewData.Rows.Add(New Object() {"25"})
            MonthViewData.Rows.Add(New Object() {"26"})
            MonthViewData.Rows.Add(New Object() {"27"})
            MonthViewData.Rows.Add(New Object() {"28"})
            MonthViewData.Rows.Add(New Object() {"29"})
            MonthViewData.Rows.Add(New Object() {"30"})
            MonthViewData.Rows.Add(New Object() {"31"})

            MonthViewGrid.ItemsSource = MonthViewData.DefaultView
            MonthViewGrid.ColumnWidth = DataGridLength.SizeToHeader

        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub ObrisiTablicuGodina()

        Try

            ' In these header expressions + binds tighter than &, so the year text is added to
            ' OffsetGodina as a number: with year 2026 and offset 1 the January header is
            ' "January", a line break, then "2027.". YearMouseDoubleClick reads the year back from
            ' these last five characters.
            YearViewGrid.Columns(1).Header = "January" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(2).Header = "February" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(3).Header = "March" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(4).Header = "April" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(5).Header = "May" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(6).Header = "June" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(7).Header = "July" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(8).Header = "August" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(9).Header = "September" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(10).Header = "October" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(11).Header = "November" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."
            YearViewGrid.Columns(12).Header = "December" & vbNewLine & Format(Now(), "yyyy") + OffsetGodina & "."

            ' Azuriraj matricu za medjuspremanje
            YearViewData = New DataTable

            ' Definiraj kolone
            YearViewData.Columns.Add("YearDay")
            YearViewData.Columns.Add("YearJan")
            YearViewData.Columns.Add("YearFeb")
            YearViewData.Columns.Add("YearMar")
            YearViewData.Columns.Add("YearApr")
            YearViewData.Columns.Add("YearMay")
            YearViewData.Columns.Add("YearJun")
            YearViewData.Columns.Add("YearJul")
            YearViewData.Columns.Add("YearAug")
            YearViewData.Columns.Add("YearSep")
            YearViewData.Columns.Add("YearOct")
            YearViewData.Columns.Add("YearNov")
            YearViewData.Columns.Add("YearDec")

            ' Row i is day i + 1, labelled "01" to "31"; UcitajGodinu relies on row = day - 1.
            For i = 0 To 30
                YearViewData.Rows.Add(New Object() {Format(i + 1, "00")})
            Next

        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the week grid for the week picked by OffsetTjedan: sets the seven day headers and
    ''' slot dates, then reads appointments and tasks in that Monday-to-Sunday range and places each
    ''' in the cell for its day and hour.
    ''' </summary>
    Private Sub UcitajTjedan()

        Try

            ' The table and both arrays are rebuilt, so entries of the week shown before cannot
            ' remain.
            ObrisiTablicuTjedan()

            ' Ponedjeljak prikazanog tjedna: the Monday of this week, moved by OffsetTjedan weeks.
            Dim DateStart As Date = DateAdd(DateInterval.Day, 1 - Weekday(Today, FirstDayOfWeek.Monday) + 7 * OffsetTjedan, Today)
            ' With Weekday counting Monday as 1, a Thursday gives 1 - 4 = -3, so DateStart is
            ' three days back, and OffsetTjedan = -1 moves it a further 7 days; DateEnd is that
            ' week's Sunday.
            Dim DateEnd As Date = DateAdd(DateInterval.Day, 6, DateStart)

            ' Column d is the day d - 1 after Monday; its header shows the date under the day's
            ' name, and MatricaDatuma holds that day at each hour.
            For d = 1 To 7
                Dim Dan As Date = DateAdd(DateInterval.Day, d - 1, DateStart)
                ' The header is the column name, a line break and the date as dd.MM.yyyy.
                WeekViewGrid.Columns(d).Header = WeekViewData.Columns(d).ColumnName & vbNewLine & Format(Dan, "dd.MM.yyyy")
                For h = 0 To 23
                    ' Hour h of day d, matching WeekViewData row h.
                    MatricaDatuma(d, h) = DateAdd(DateInterval.Hour, h, Dan)
                Next
            Next

            ' Appointments by start_time ("a") and tasks by start_date ("t"), read as vrijeme.
            Dim Upiti(,) As String = {{"SELECT id, subject, start_time AS vrijeme FROM appointments WHERE start_time BETWEEN @DateStart AND @DateEnd ORDER BY start_time", "a"},
                                      {"SELECT id, subject, start_date AS vrijeme FROM tasks WHERE start_date BETWEEN @DateStart AND @DateEnd ORDER BY start_date", "t"}}

            ' Appointments are read first, so when an appointment and a task share a cell the
            ' appointment owns the Matrica tag and the task's subject is only appended to the
            ' text. Each query returns rows in time order, so the earliest entry in an hour is the
            ' one tagged.
            For u = 0 To 1
                Dim sqlDT As New DataTable
                Dim sqlDA As New SqlCeDataAdapter
                Dim sqlCmd As New SqlCeCommand
                sqlCmd.CommandText = Upiti(u, 0)
                ' Bounds are passed as text from midnight Monday to 23:59 Sunday; BETWEEN includes
                ' both ends.
                sqlCmd.Parameters.AddWithValue("@DateStart", Format(DateStart, "yyyy-MM-dd 00:00"))
                sqlCmd.Parameters.AddWithValue("@DateEnd", Format(DateEnd, "yyyy-MM-dd 23:59"))
                ' Uses the connection held by modDatabase.
                sqlCmd.Connection = modDatabase.sqlconn
                sqlDA.SelectCommand = sqlCmd
                sqlDA.Fill(sqlDT)

                For x = 0 To sqlDT.Rows.Count - 1
                    ' Row is the hour and column the day after Monday plus one, e.g. Wednesday
                    ' 14:30 goes to row 14, column 3 (Wed).
                    Dim Vrijeme As Date = sqlDT.Rows(x).Item("vrijeme")
                    Dim IntRedak As Integer = Vrijeme.Hour
                    ' Both dates fall in the queried range, so IntStupac stays within 1 to 7 and
                    ' IntRedak within 0 to 23.
                    Dim IntStupac As Integer = DateDiff(DateInterval.Day, DateStart, Vrijeme.Date) + 1

                    ' The first entry of a cell is the one that a double-click opens; several
                    ' subjects in one cell are joined with ", ".
                    If Matrica(IntStupac, IntRedak) = "" Then
                        ' The tag pairs the row id with the query's letter and is parsed back by
                        ' WeekMouseDoubleClick.
                        Matrica(IntStupac, IntRedak) = sqlDT.Rows(x).Item("id").ToString & "," & Upiti(u, 1)
                        WeekViewData.Rows(IntRedak)(IntStupac) = sqlDT.Rows(x).Item("subject").ToString
                    Else
                        WeekViewData.Rows(IntRedak)(IntStupac) = WeekViewData.Rows(IntRedak)(IntStupac) & ", " & sqlDT.Rows(x).Item("subject").ToString
                    End If
                Next
            Next

        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the month grid for the month picked by OffsetMjesec: labels the 31 rows as
    ''' dd.MM.yyyy, lists each day's appointment subjects and counts them, then selects OznaceniDan
    ''' if set. Only appointments are read here, not tasks.
    ''' </summary>
    Private Sub UcitajMjesec()

        Try

            ' Returns until LoadSettings has finished.
            If FormLoaded = False Then Exit Sub

            ObrisiTablicuMjesec()

            ' Load animation
            Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
            sbAnimationZoomIn.Begin(MonthViewGrid)

            ' Trenutni datum
            Dim intMonth As Integer = Format(DateAdd(DateInterval.Month, OffsetMjesec, DateSerial(Format(Now(), "yyyy"), Format(Now(), "MM"), 1)), "MM")
            Dim intYear As Integer = Format(DateAdd(DateInterval.Month, OffsetMjesec, DateSerial(Format(Now(), "yyyy"), Format(Now(), "MM"), 1)), "yyyy")

            ' Tako ćemo prisiliti da prepozna američki datumski format yyyy-MM-dd
            Dim USCultureInfo As New System.Globalization.CultureInfo("en-US")

            ' The en-US culture gives the English month name, e.g. "February", as the column 1
            ' header.
            MonthViewGrid.Columns(1).Header = StrConv(USCultureInfo.DateTimeFormat.GetMonthName(intMonth), vbProperCase)

            Dim DateStart As Date = DateSerial(intYear, intMonth, 1)
            ' The last day comes from DaysInMonth, so February gets 28 or 29.
            Dim DateEnd As Date = DateSerial(intYear, intMonth, Date.DaysInMonth(intYear, intMonth))

            Dim sqlDT As New DataTable

            Dim sqlSelect As String = "SELECT * FROM Appointments WHERE start_time BETWEEN @DateStart AND @DateEnd"

            Dim sqlDA As New SqlCeDataAdapter
            Dim sqlCmd As New SqlCeCommand
            sqlCmd.CommandText = sqlSelect
            sqlCmd.Parameters.AddWithValue("@DateStart", Format(DateStart, "yyyy-MM-dd 00:00"))
            sqlCmd.Parameters.AddWithValue("@DateEnd", Format(DateEnd, "yyyy-MM-dd 23:59"))
            sqlCmd.Connection = modDatabase.sqlconn
            sqlDA.SelectCommand = sqlCmd
            sqlDA.Fill(sqlDT)

            ' Every row gets a label from its index, month and year, e.g. row 4 of month 2 gets
            ' "05.02." followed by the four-digit year; MonthMouseDoubleClick parses the date back
            ' from this text.
            For i = 0 To MonthViewData.Rows.Count - 1
                MonthViewData.Rows(i).Item("MonthDay") = String.Format("{0}.{1}.{2}", Format(i + 1, "00"), Format(intMonth, "00"), Format(intYear, "0000"))
            Next

            If sqlDT.Rows.Count > 0 Then

                ' Each appointment is matched to its row by comparing the two-digit day of
                ' start_time with the first two characters of the label; the inner loop stops at
                ' the first match since each day has one row.
                For x = 0 To sqlDT.Rows.Count - 1
                    For y = 0 To MonthViewData.Rows.Count - 1

                        ' Je li taj datum?
                        If Format(sqlDT.Rows(x).Item("start_time"), "dd") = Left(MonthViewData.Rows(y).Item("MonthDay"), 2) Then
                            If MonthViewData.Rows(y).Item("MonthName").ToString = "" Then
                                MonthViewData.Rows(y).Item("MonthName") = sqlDT.Rows(x).Item("Subject").ToString
                            Else
                                MonthViewData.Rows(y).Item("MonthName") = MonthViewData.Rows(y).Item("MonthName") & ", " & sqlDT.Rows(x).Item("Subject").ToString
                            End If
                            ' Val of the empty text of a DBNull cell is 0, so the first match
                            ' stores 1.
                            MonthViewData.Rows(y).Item("MonthTotal") = Val(MonthViewData.Rows(y).Item("MonthTotal").ToString) + 1
                            Exit For
                        End If
                    Next
                Next
            End If

            ' OznaceniDan 5 selects index 4; a value equal to or above the row count selects the
            ' last row.
            If OznaceniDan > 0 Then
                If MonthViewData.Rows.Count <= OznaceniDan Then
                    MonthViewGrid.SelectedIndex = MonthViewData.Rows.Count - 1
                Else
                    MonthViewGrid.SelectedIndex = OznaceniDan - 1
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the year grid for the year picked by OffsetGodina: cell (day - 1, month) holds the
    ''' number of appointments starting that day, and days without any stay blank rather than 0.
    ''' </summary>
    Private Sub UcitajGodinu()

        Dim IntStupac As Integer = -1
        Dim IntRedak As Integer = -1

        Try

            ObrisiTablicuGodina()

            ' Load animation
            Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
            sbAnimationZoomIn.Begin(YearViewGrid)

            ' Trenutni datum
            Dim intYear As Integer = Format(Now(), "yyyy") + OffsetGodina

            ' The range covers the whole of intYear, from the first day at 00:00 to the last at
            ' 23:59.
            Dim DateStart As Date = DateSerial(intYear, 1, 1)
            Dim DateEnd As Date = DateSerial(intYear, 12, 31)

            Dim sqlDT As New DataTable

            Dim sqlSelect As String = "SELECT * FROM Appointments WHERE start_time BETWEEN @DateStart AND @DateEnd"

            Dim sqlDA As New SqlCeDataAdapter
            Dim sqlCmd As New SqlCeCommand
            sqlCmd.CommandText = sqlSelect
            sqlCmd.Parameters.AddWithValue("@DateStart", Format(DateStart, "yyyy-MM-dd 00:00"))
            sqlCmd.Parameters.AddWithValue("@DateEnd", Format(DateEnd, "yyyy-MM-dd 23:59"))
            sqlCmd.Connection = modDatabase.sqlconn
            sqlDA.SelectCommand = sqlCmd
            sqlDA.Fill(sqlDT)

            If sqlDT.Rows.Count > 0 Then

                For x = 0 To sqlDT.Rows.Count - 1
                    ' Row is the day minus 1 and column the month number, which lines up because
                    ' column 0 is YearDay: an appointment on the 14th of March goes to row 13,
                    ' column 3 (YearMar).
                    IntRedak = Format(sqlDT.Rows(x).Item("start_time"), "dd") - 1
                    IntStupac = Format(sqlDT.Rows(x).Item("start_time"), "MM")
                    ' Cells hold the count as text; Val turns an empty cell into 0 before adding
                    ' 1.
                    YearViewData.Rows(IntRedak)(IntStupac) = Val(YearViewData.Rows(IntRedak)(IntStupac).ToString) + 1
                Next

            End If

            ' Bound after filling because ObrisiTablicuGodina creates a new table each time.
            YearViewGrid.ItemsSource = YearViewData.DefaultView


        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub CalendarWeekView_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        LoadSettings()

    End Sub

    ''' <summary>
    ''' Each navigation button only shifts or resets its own offset and reloads that view; the other
    ''' offsets keep their values.
    ''' </summary>
    Private Sub btnPreviousWeek_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPreviousWeek.Click

        OffsetTjedan = OffsetTjedan - 1
        UcitajTjedan()

    End Sub

    Private Sub btnCurrentWeek_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnCurrentWeek.Click

        OffsetTjedan = 0
        UcitajTjedan()

    End Sub

    Private Sub btnNextWeek_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnNextWeek.Click

        OffsetTjedan = OffsetTjedan + 1
        UcitajTjedan()

    End Sub

    ''' <summary>
    ''' If OznaceniDan is still set, UcitajMjesec selects the same day number in the new month.
    ''' </summary>
    Private Sub btnPreviousMonth_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPreviousMonth.Click

        OffsetMjesec = OffsetMjesec - 1
        UcitajMjesec()

    End Sub

    Private Sub btnCurrentMonth_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnCurrentMonth.Click

        OffsetMjesec = 0
        UcitajMjesec()

    End Sub

    Private Sub btnNextMonth_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnNextMonth.Click

        OffsetMjesec = OffsetMjesec + 1
        UcitajMjesec()

    End Sub

    ''' <summary>
    ''' UcitajGodinu rebuilds the headers, rebinds the grid and replays its animation on each step.
    ''' </summary>
    Private Sub btnPreviousYear_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPreviousYear.Click

        OffsetGodina = OffsetGodina - 1
        UcitajGodinu()

    End Sub

    Private Sub btnCurrentYear_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnCurrentYear.Click

        OffsetGodina = 0
        UcitajGodinu()

    End Sub

    Private Sub btnNextYear_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnNextYear.Click

        OffsetGodina = OffsetGodina + 1
        UcitajGodinu()

    End Sub

    ''' <summary>
    ''' Toggles the list of view buttons; picking a view collapses it again.
    ''' </summary>
    Private Sub btnChangeView_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnChangeView.Click

        ' Promjena vidljivosti
        If ChangeViewList.Visibility = Windows.Visibility.Collapsed Then
            ChangeViewList.Visibility = Windows.Visibility.Visible
        Else
            ChangeViewList.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub

    ''' <summary>
    ''' Loads the month first, so OznaceniDan is applied to this load and then cleared, leaving
    ''' later loads without a selection.
    ''' </summary>
    Private Sub MjesecClick()
        UcitajMjesec()
        OznaceniDan = 0
    End Sub

    ''' <summary>
    ''' Switches to the week view: shows the week grid and its three buttons, hides the other grids
    ''' and buttons, reloads the week with the current OffsetTjedan and animates the grid.
    ''' </summary>
    Private Sub WeekViewClick()

        Try

            ' Returning here skips the reload, so only a switch from another view reloads the
            ' week.
            If WeekViewGrid.Visibility = Windows.Visibility.Visible Then
                ChangeViewList.Visibility = Windows.Visibility.Collapsed
                Exit Sub
            End If

            ChangeViewList.Visibility = Windows.Visibility.Collapsed
            WeekViewGrid.Visibility = Windows.Visibility.Visible
            MonthViewGrid.Visibility = Windows.Visibility.Collapsed
            YearViewGrid.Visibility = Windows.Visibility.Collapsed

            btnPreviousWeek.Visibility = Windows.Visibility.Visible
            btnCurrentWeek.Visibility = Windows.Visibility.Visible
            btnNextWeek.Visibility = Windows.Visibility.Visible

            btnPreviousMonth.Visibility = Windows.Visibility.Collapsed
            btnCurrentMonth.Visibility = Windows.Visibility.Collapsed
            btnNextMonth.Visibility = Windows.Visibility.Collapsed

            btnPreviousYear.Visibility = Windows.Visibility.Collapsed
            btnCurrentYear.Visibility = Windows.Visibility.Collapsed
            btnNextYear.Visibility = Windows.Visibility.Collapsed

            UcitajTjedan()

            ' Load animation
            Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
            sbAnimationZoomIn.Begin(WeekViewGrid)

        Catch ex As Exception
            ' Only the message is shown here, whereas the load methods show the full exception
            ' text.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as WeekViewClick for the month grid and its buttons; the month is reloaded only
    ''' on a switch from another view.
    ''' </summary>
    Private Sub MonthViewClick()

        Try

            If MonthViewGrid.Visibility = Windows.Visibility.Visible Then
                ChangeViewList.Visibility = Windows.Visibility.Collapsed
                Exit Sub
            End If

            ChangeViewList.Visibility = Windows.Visibility.Collapsed
            WeekViewGrid.Visibility = Windows.Visibility.Collapsed
            MonthViewGrid.Visibility = Windows.Visibility.Visible
            YearViewGrid.Visibility = Windows.Visibility.Collapsed

            btnPreviousWeek.Visibility = Windows.Visibility.Collapsed
            btnCurrentWeek.Visibility = Windows.Visibility.Collapsed
            btnNextWeek.Visibility = Windows.Visibility.Collapsed

            btnPreviousMonth.Visibility = Windows.Visibility.Visible
            btnCurrentMonth.Visibility = Windows.Visibility.Visible
            btnNextMonth.Visibility = Windows.Visibility.Visible

            btnPreviousYear.Visibility = Windows.Visibility.Collapsed
            btnCurrentYear.Visibility = Windows.Visibility.Collapsed
            btnNextYear.Visibility = Windows.Visibility.Collapsed

            UcitajMjesec()

            ' Load animation
            Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
            sbAnimationZoomIn.Begin(MonthViewGrid)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as WeekViewClick for the year grid and its buttons, reloading the year only on
    ''' a switch.
    ''' </summary>
    Private Sub YearViewClick()

        Try

            If YearViewGrid.Visibility = Windows.Visibility.Visible Then
                ChangeViewList.Visibility = Windows.Visibility.Collapsed
                Exit Sub
            End If

            ChangeViewList.Visibility = Windows.Visibility.Collapsed
            WeekViewGrid.Visibility = Windows.Visibility.Collapsed
            MonthViewGrid.Visibility = Windows.Visibility.Collapsed
            YearViewGrid.Visibility = Windows.Visibility.Visible

            btnPreviousWeek.Visibility = Windows.Visibility.Collapsed
            btnCurrentWeek.Visibility = Windows.Visibility.Collapsed
            btnNextWeek.Visibility = Windows.Visibility.Collapsed

            btnPreviousMonth.Visibility = Windows.Visibility.Collapsed
            btnCurrentMonth.Visibility = Windows.Visibility.Collapsed
            btnNextMonth.Visibility = Windows.Visibility.Collapsed

            btnPreviousYear.Visibility = Windows.Visibility.Visible
            btnCurrentYear.Visibility = Windows.Visibility.Visible
            btnNextYear.Visibility = Windows.Visibility.Visible

            UcitajGodinu()

            ' Load animation
            Dim sbAnimationZoomIn As Storyboard = FindResource("ZoomInAnimation")
            sbAnimationZoomIn.Begin(YearViewGrid)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub btnWeekView_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnWeekView.Click

        WeekViewClick()

    End Sub

    Private Sub btnMonthView_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnMonthView.Click

        MonthViewClick()

    End Sub

    Private Sub btnYearView_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnYearView.Click

        YearViewClick()

    End Sub

    ''' <summary>
    ''' Opens what a double-clicked week cell holds: an empty cell starts a new appointment at that
    ''' slot, and a cell tagged "a" or "t" opens the appointment or task with the tagged id.
    ''' </summary>
    Private Sub WeekMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' Ignores the event unless the left button is down.
        If e.LeftButton = MouseButtonState.Released Then Exit Sub

        Dim intRed As Integer = WeekViewGrid.Items.IndexOf(WeekViewGrid.CurrentCell.Item)
        ' The display index is used as the Matrica column, which holds while the columns keep
        ' their defined order; unset entries are Nothing, which VB compares equal to "", so the
        ' Time column and empty cells start a new appointment.
        Dim intCol As Integer = WeekViewGrid.SelectedCells(0).Column.DisplayIndex

        If Matrica(intCol, intRed) = "" Then
            ' Prazno
            NewAppointment()
        ElseIf Right(Matrica(intCol, intRed), 1) = "a" Then

            Dim poz As Integer
            Dim SifraUnosa As Integer
            poz = InStr(Matrica(intCol, intRed), ",")
            ' The id is the text before the comma: for "42,a" InStr gives 3 and Left takes 2
            ' characters, "42".
            SifraUnosa = CInt(Left(Matrica(intCol, intRed), poz - 1))

            ' Postoji unos u calendar_events, idi na njega
            EditAppointment(SifraUnosa)

        ElseIf Right(Matrica(intCol, intRed), 1) = "t" Then
            ' Same parsing as for appointments, for a cell tagged with a task.
            Dim poz As Integer
            Dim SifraUnosa As Integer
            poz = InStr(Matrica(intCol, intRed), ",")
            SifraUnosa = CInt(Left(Matrica(intCol, intRed), poz - 1))

            ' Postoji unos u calendar_events, idi na njega
            EditTask(SifraUnosa)
        End If

    End Sub

    ''' <summary>
    ''' Opens the week containing the double-clicked row's date, whichever column was clicked.
    ''' </summary>
    Private Sub MonthMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        If e.LeftButton = MouseButtonState.Released Then Exit Sub

        Dim intRed As Integer = MonthViewGrid.Items.IndexOf(MonthViewGrid.CurrentCell.Item)
        Dim intCol As Integer = MonthViewGrid.SelectedCells(0).Column.DisplayIndex

        ' Parses the dd.MM.yyyy label written by UcitajMjesec: the last four characters for the
        ' year, characters 4 and 5 for the month, the first two for the day.
        Dim datumGod As Integer = CInt(Right(MonthViewData.Rows(intRed).Item(0).ToString, 4))
        Dim datumMje As Integer = CInt(Mid(MonthViewData.Rows(intRed).Item(0).ToString, 4, 2))
        Dim datumDan As Integer = CInt(Left(MonthViewData.Rows(intRed).Item(0).ToString, 2))
        ' Counts the weeks from this week's Monday to the Monday of the clicked day's week, as
        ' UcitajTjedan counts them: on 15 Dec 2026, 5 Jan 2027 gives offset 3.
        OffsetTjedan = DateDiff(DateInterval.WeekOfYear, Today, DateSerial(datumGod, datumMje, datumDan), FirstDayOfWeek.Monday)
        ' WeekViewClick reloads the week with the new offset only if the week grid is not already
        ' showing.
        WeekViewClick()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Opens the month of the double-clicked year column with the clicked day selected.
    ''' </summary>
    Private Sub YearMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        If e.LeftButton = MouseButtonState.Released Then Exit Sub

        Dim intRed As Integer = YearViewGrid.Items.IndexOf(YearViewGrid.CurrentCell.Item)
        Dim intCol As Integer = YearViewGrid.SelectedCells(0).Column.DisplayIndex

        ' The year comes from the header set by ObrisiTablicuGodina: for "March", a line break and
        ' "2027.", Right 5 gives "2027." and Left 4 gives "2027". The month is the column's
        ' display index, 1 to 12.
        Dim intYear As Integer = CInt(Left(Right(YearViewGrid.Columns(intCol).Header.ToString, 5), 4))
        Dim intMonth As Integer = intCol
        Dim IntDay As Integer = CInt(YearViewData.Rows(intRed).Item(0))
        ' DateDiff in months counts month boundaries from now to the first of the target month,
        ' e.g. from November to March of the next year gives 4, which UcitajMjesec adds back to
        ' the first of the current month.
        OffsetMjesec = DateDiff(DateInterval.Month, Now, DateSerial(intYear, intMonth, 1))
        ' Stays set after this load, so later month loads select the same day number until
        ' MjesecClick clears it.
        OznaceniDan = IntDay

        ' Otherwise MonthViewClick switches views and loads the month, applying OznaceniDan.
        If MonthViewGrid.Visibility = Windows.Visibility.Visible Then
            ChangeViewList.Visibility = Windows.Visibility.Collapsed
        Else
            MonthViewClick()
        End If

    End Sub

    ''' <summary>
    ''' Starts a new appointment at the selected week slot: -1 is stored as the id, unlike the
    ''' database ids EditAppointment stores, and the slot's date and hour from MatricaDatuma as the
    ''' time; then the appointment edit page is navigated to.
    ''' </summary>
    Private Sub NewAppointment()

        Dim intRed As Integer = WeekViewGrid.Items.IndexOf(WeekViewGrid.CurrentCell.Item)
        Dim intCol As Integer = WeekViewGrid.SelectedCells(0).Column.DisplayIndex

        Application.Current.Properties("AppointmentID") = -1
        Application.Current.Properties("AppointmentTime") = MatricaDatuma(intCol, intRed)

        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)

    End Sub

    ''' <summary>
    ''' Same as NewAppointment for tasks, using the TaskID and TaskTime keys and the task edit page.
    ''' </summary>
    Private Sub NewTask()

        Dim intRed As Integer = WeekViewGrid.Items.IndexOf(WeekViewGrid.CurrentCell.Item)
        Dim intCol As Integer = WeekViewGrid.SelectedCells(0).Column.DisplayIndex

        Application.Current.Properties("TaskID") = -1
        Application.Current.Properties("TaskTime") = MatricaDatuma(intCol, intRed)

        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)

    End Sub

    ''' <summary>
    ''' Stores only the id; AppointmentTime keeps whatever was set before.
    ''' </summary>
    Private Sub EditAppointment(ID As String)

        Application.Current.Properties("AppointmentID") = ID

        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditAppointment.xaml", UriKind.RelativeOrAbsolute)

    End Sub

    ''' <summary>
    ''' Same as EditAppointment, using the TaskID key and the task edit page.
    ''' </summary>
    Private Sub EditTask(ID As String)

        Application.Current.Properties("TaskID") = ID

        NavigationService.Source = New Uri("/OrganizeMeWPF;component/Windows/pageEditTask.xaml", UriKind.RelativeOrAbsolute)

    End Sub

End Class
