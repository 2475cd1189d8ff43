' Stand-in for SQL Server Compact 4.0 (System.Data.SqlServerCe), which no registry serves here
' and whose engine runs only on Windows. It holds only the members that OrganizeMeWPF calls and
' hands the work on to SQLite through Microsoft.Data.Sqlite: Database.sdf is a SQLite file.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports Microsoft.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Public Property ConnectionString As String
        Friend Sqlite As SqliteConnection

        ''' <summary>
        ''' Opens the existing file named by Data Source. SQLite has no password, so Password and
        ''' the other keys are not applied.
        ''' </summary>
        Public Sub Open()
            Dim given As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim file As String = CStr(given("Data Source")).Replace("\"c, Path.DirectorySeparatorChar)
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = file, .Mode = SqliteOpenMode.ReadWrite}.ToString)
            Sqlite.Open()
        End Sub
    End Class

    Public Class SqlCeParameter
        Friend ReadOnly Name As String
        Public Property Value As Object

        ''' <summary>SQLite types each value by itself, so the given type is not kept.</summary>
        Public Sub New(name As String, type As SqlDbType)
            Me.Name = name
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Friend ReadOnly Items As New List(Of SqlCeParameter)

        Public Function Add(parameter As SqlCeParameter) As SqlCeParameter
            Items.Add(parameter)
            Return parameter
        End Function

        Public Function AddWithValue(name As String, value As Object) As SqlCeParameter
            Return Add(New SqlCeParameter(name, SqlDbType.Variant) With {.Value = value})
        End Function
    End Class

    Public Class SqlCeCommand
        Public Property CommandText As String
        Public Property Connection As SqlCeConnection
        Public ReadOnly Property Parameters As New SqlCeParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Using command = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Friend Function ToSqlite() As SqliteCommand
            Dim command = Connection.Sqlite.CreateCommand()
            command.CommandText = CommandText
            For Each parameter In Parameters.Items
                command.Parameters.AddWithValue(parameter.Name, ToStored(parameter.Value))
            Next
            Return command
        End Function

        ''' <summary>
        ''' Dates are stored as text that sorts in time order and compares with the pages'
        ''' 'yyyy-MM-dd HH:mm' strings: whole minutes as exactly that, other times with seconds
        ''' and fractions after it.
        ''' </summary>
        Private Shared Function ToStored(value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If Not TypeOf value Is Date Then Return value
            Dim time As Date = CDate(value)
            Dim format As String = If(time.Ticks Mod TimeSpan.TicksPerMinute = 0, "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss.FFFFFFF")
            Return time.ToString(format, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class SqlCeDataAdapter
        Public Property SelectCommand As SqlCeCommand

        ''' <summary>
        ''' Adds the query's columns and rows to the table. Columns declared as dates come back as
        ''' Date values and NULL as DBNull.
        ''' </summary>
        Public Function Fill(table As DataTable) As Integer
            Using command = SelectCommand.ToSqlite(), reader = command.ExecuteReader()
                Dim isDate(reader.FieldCount - 1) As Boolean
                For i = 0 To reader.FieldCount - 1
                    isDate(i) = reader.GetDataTypeName(i).ToUpperInvariant().Contains("DATE")
                    If Not table.Columns.Contains(reader.GetName(i)) Then
                        table.Columns.Add(reader.GetName(i), If(isDate(i), GetType(Date), GetType(Object)))
                    End If
                Next
                Dim count As Integer = 0
                While reader.Read()
                    Dim row = table.NewRow()
                    For i = 0 To reader.FieldCount - 1
                        If reader.IsDBNull(i) Then
                            row(reader.GetName(i)) = DBNull.Value
                        ElseIf isDate(i) Then
                            row(reader.GetName(i)) = reader.GetDateTime(i)
                        Else
                            row(reader.GetName(i)) = reader.GetValue(i)
                        End If
                    Next
                    table.Rows.Add(row)
                    count += 1
                End While
                Return count
            End Using
        End Function
    End Class

End Namespace
