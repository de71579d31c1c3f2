Imports mivarex.fenlario_db

''' <summary>
''' Each test gets a new instance, so every test starts with its own empty temporary folder, which
''' Dispose deletes with everything in it.
''' </summary>
Public Class DbTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath, "mivarex-db-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly con As String

    Public Sub New()
        Directory.CreateDirectory(dir)
        ' Only Data Source matters here: the OleDbConnection above opens that file through SQLite
        ' and ignores Provider, so fenlario_db and Rows both reach the same test.db.
        con = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dir, "test.db")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Reads the first two columns of each row directly through SQLite, without going through
    ''' fenlario_db, and joins them as "a|b". The tests expect a NULL column to read as an empty
    ''' part.
    ''' </summary>
    Private Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(dir, "test.db"))
            db.Open()
            Using cmd = db.CreateCommand()
                cmd.CommandText = sql
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(reader.GetValue(0) & "|" & reader.GetValue(1))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    <Fact>
    Public Sub TablesAreCreatedListedAndDropped()
        Assert.True(fblnTableCreate(con, "members", "id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT"))
        Assert.True(fblnTableCreate(con, "Orders", "id INTEGER, item TEXT"))
        ' Creating a table that already exists returns False instead of throwing.
        Assert.False(fblnTableCreate(con, "members", "id INTEGER"))
        ' The lookup ignores case, so MEMBERS finds members.
        Assert.True(fblnTableExist(con, "MEMBERS"))
        Assert.False(fblnTableExist(con, "missing"))
        ' The OLE DB list asks for user tables; the Tables collection holds SQLite's own as well.
        Assert.Equal({"Orders", "members"}, fstrGetTableNames(con))
        ' sqlite_sequence is listed because members uses AUTOINCREMENT. Names come back in ORDER
        ' BY TABLE_NAME order, where "Orders" sorts before "members" because 'O' precedes 'm'.
        Assert.Equal({"Orders", "members", "sqlite_sequence"}, fstrGetTableNames2(con))
        Assert.True(fblnTableDelete(con, "Orders"))
        ' Dropping a table that is already gone returns False.
        Assert.False(fblnTableDelete(con, "Orders"))
        Assert.Equal({"members"}, fstrGetTableNames(con))
    End Sub

    <Fact>
    Public Sub RecordsAreInsertedUpdatedAndDeleted()
        Assert.True(fblnTableCreate(con, "members", "id INTEGER, name TEXT"))
        Assert.True(fblnRecordInsert(con, "members", "1, '山田'"))
        Assert.True(fblnRecordInsert(con, "members", "2, 'Sato'"))
        Assert.False(fblnRecordInsert(con, "missing", "3, 'Ito'"))
        ' The quote in O'Brien reaches the table unchanged.
        Assert.True(fblnRecordUpdate(con, "members", "id", 1, "name", "O'Brien"))
        ' Nothing as the new value leaves the column NULL, which Rows reads back as the empty part
        ' in "2|".
        Assert.True(fblnRecordUpdate(con, "members", "id", 2, "name", Nothing))
        Assert.Equal({"1|O'Brien", "2|"}, Rows("SELECT id, name FROM members ORDER BY id"))
        Assert.True(fblnRecordDelete(con, "members", "id", 1))
        Assert.Equal({"2|"}, Rows("SELECT id, name FROM members"))
        Assert.False(fblnRecordUpdate(con, "missing", "id", 1, "name", "x"))
    End Sub

End Class
