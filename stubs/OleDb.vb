' Stand-in for the OLE DB provider (System.Data.OleDb), which Mono does not implement. It holds
' only the members that fenlario_db calls and hands the work on to SQLite through
' Mono.Data.Sqlite: the connection string's Data Source is the database file, and its Provider
' is ignored. src/mivarex.vbproj compiles it in when not on Windows, where it wins over the
' framework's types of the same names.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = CStr(builder("Data Source"))}.ToString)
        End Sub

        Public Sub Open()
            sqlite.Open()
        End Sub

        Public Sub Close()
            sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            sqlite.Dispose()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(sqlite.CreateCommand())
        End Function

        ''' <summary>
        ''' The tables, with TABLE_NAME and TABLE_TYPE columns; SQLite's own tables are of type
        ''' "SYSTEM TABLE". The fourth restriction, when given, is the table type.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions() As Object) As DataTable
            Dim tableType As Object = Nothing
            If restrictions IsNot Nothing AndAlso restrictions.Length > 3 Then tableType = restrictions(3)
            Using cmd As SqliteCommand = sqlite.CreateCommand()
                cmd.CommandText = "SELECT TABLE_NAME, TABLE_TYPE FROM (SELECT name AS TABLE_NAME, " &
                    "CASE WHEN name LIKE 'sqlite\_%' ESCAPE '\' THEN 'SYSTEM TABLE' ELSE 'TABLE' END AS TABLE_TYPE " &
                    "FROM sqlite_master WHERE type = 'table') WHERE TABLE_TYPE = COALESCE(?, TABLE_TYPE) ORDER BY TABLE_NAME"
                cmd.Parameters.Add(New SqliteParameter With {.Value = tableType})
                Dim table As New DataTable
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    table.Load(reader)
                End Using
                Return table
            End Using
        End Function

        ''' <summary>
        ''' The "Tables" collection: every table, SQLite's own included.
        ''' </summary>
        Public Function GetSchema(ByVal collectionName As String) As DataTable
            Return GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
        End Function

    End Class

    Public Class OleDbCommand

        Private ReadOnly sqlite As SqliteCommand

        Friend Sub New(ByVal command As SqliteCommand)
            sqlite = command
        End Sub

        Public Property CommandText() As String
            Get
                Return sqlite.CommandText
            End Get
            Set(ByVal value As String)
                sqlite.CommandText = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return New OleDbParameterCollection(sqlite.Parameters)
            End Get
        End Property

        Public Function ExecuteScalar() As Object
            Return sqlite.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return sqlite.ExecuteNonQuery()
        End Function

    End Class

    ''' <summary>
    ''' OLE DB parameters are bound by position, so the names given are not passed on.
    ''' </summary>
    Public Class OleDbParameterCollection

        Private ReadOnly sqlite As SqliteParameterCollection

        Friend Sub New(ByVal parameters As SqliteParameterCollection)
            sqlite = parameters
        End Sub

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            sqlite.Add(New SqliteParameter With {.Value = value})
        End Sub

    End Class

End Namespace
