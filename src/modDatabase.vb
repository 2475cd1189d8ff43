' Shared data-access helpers built around one module-wide SQL Server Compact connection. Alongside
' the connection are helpers that escape text for SQL literals, recognise digit keys and read a
' table's highest id. GetLastID runs its query through the shared connection, so that connection
' needs a usable connection string before the call. Each helper catches its own exceptions, shows
' them in a message box and returns a fallback value rather than throwing.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Input

Module modDatabase
    ''' <summary>
    ''' Holds the process working directory at the moment the module initialises, which is not
    ''' necessarily the executable's folder.
    ''' </summary>
    Public AppPath As String = Environment.CurrentDirectory
    Public sqlconn As New SqlCeConnection
    Public Function CorrectSQL(query As String) As String
        Try
            ' Doubling each single quote lets the text sit inside a '...' SQL literal, so it's
            ' becomes it''s. Control character 3 is then turned into the two characters \t.
            query = Replace(query, "'", "''")
            query = Replace(query, Chr(3), "\t")
            Return query

        Catch ex As Exception
            MsgBox(ex.Message)
            Return query
        End Try
    End Function

    ''' <summary>
    ''' The return type is undeclared, so the Boolean comes back boxed as Object. It is True only
    ''' for the top-row keys D0 to D9 and the keypad keys NumPad0 to NumPad9.
    ''' </summary>
    Public Function IsNum(strKey As Input.Key)
        Try
            If strKey = Key.D0 Or strKey = Key.D1 Or strKey = Key.D2 Or strKey = Key.D3 Or _
                     strKey = Key.D4 Or strKey = Key.D5 Or strKey = Key.D6 Or strKey = Key.D7 Or _
                     strKey = Key.D8 Or strKey = Key.D9 Then
                Return True
            Else
                If strKey = Key.NumPad0 Or strKey = Key.NumPad1 Or strKey = Key.NumPad2 Or _
                     strKey = Key.NumPad3 Or strKey = Key.NumPad4 Or strKey = Key.NumPad5 Or _
                     strKey = Key.NumPad6 Or strKey = Key.NumPad7 Or strKey = Key.NumPad8 Or _
                     strKey = Key.NumPad9 Then
                    Return True
                Else
                    Return False
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

        'Returns last inserted ID from database
        Public Function GetLastID(table As String) As Integer
        Try
            Dim dt As New DataTable
            Dim sda As New SqlCeDataAdapter
            Dim cmd As New SqlCeCommand

            ' Closing brackets in the name are doubled so the whole name stays one bracketed
            ' identifier; for example, a]b becomes [a]]b].
            cmd.CommandText = String.Format("SELECT max(id) AS max_id FROM [{0}]", Replace(table, "]", "]]"))
            cmd.Connection = sqlconn

            sda.SelectCommand = cmd
            sda.Fill(dt)

            ' An aggregate query returns one row even for an empty table. In that case max_id is
            ' DBNull, CInt throws, and the catch reports the error and returns 0.
            If dt.Rows.Count > 0 Then
                Return CInt(dt.Rows(0)("max_id"))
            Else
                ' Nothing returned as an Integer is 0.
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return Nothing
        End Try
    End Function


End Module
