Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Windows.Input
Imports Xunit

''' <summary>
''' Tests module-level helpers; the last test points the shared sqlconn at a temporary copy of
''' Database.sdf before calling GetLastID.
''' </summary>
Public Class ModuleTests

    <Fact>
    Public Sub CheckLicenceRejectsWrongKeys()
        ' Four groups only.
        Assert.False(CheckLicence("AAAA-AAAA-AAAA-AAAA"))
        ' Five groups whose character sum, 1301, is divisible by none of the key's primes.
        Assert.False(CheckLicence("AAAA-AAAA-AAAA-AAAA-AAAB"))
    End Sub

    <Fact>
    Public Sub IsNumTakesTopRowAndKeypadDigitsOnly()
        Assert.True(IsNum(Key.D5))
        Assert.True(IsNum(Key.NumPad7))
        ' Both a letter and a punctuation key must be refused.
        Assert.False(IsNum(Key.A))
        Assert.False(IsNum(Key.OemPeriod))
    End Sub

    <Fact>
    Public Sub GetLastIDGivesTheNoteJustInserted()
        ' A new random folder on each run keeps the copied database apart from the shipped file
        ' and from earlier runs, so inserted rows never pile up.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database.sdf"), Path.Combine(folder, "Database.sdf"))
        ' SqlCeConnection.Open turns the backslash into the platform's separator and does not
        ' apply Password.
        sqlconn = New SqlCeConnection With {
            .ConnectionString = String.Format("Data Source={0}\Database.sdf; Password={1}; Persist Security Info=False;", folder, "123")
        }
        sqlconn.Open()

        ' Two inserts, so GetLastID must return the latest id, not just any row's.
        For Each subject In {"first", "second"}
            Dim insert As New SqlCeCommand With {.CommandText = "INSERT INTO notes (subject, note) VALUES (@subject, '')", .Connection = sqlconn}
            insert.Parameters.AddWithValue("@subject", subject)
            insert.ExecuteNonQuery()
        Next

        Dim second As New DataTable
        Dim query As New SqlCeCommand With {.CommandText = "SELECT id FROM notes WHERE subject='second'", .Connection = sqlconn}
        Dim adapter As New SqlCeDataAdapter With {.SelectCommand = query}
        adapter.Fill(second)

        ' The id is read back by subject, so the check holds whatever number the table's ids start
        ' from.
        Assert.Equal(CInt(second.Rows(0)("id")), GetLastID("Notes"))
    End Sub

End Class
