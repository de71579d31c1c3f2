Imports System.Math

''' <summary>
''' Shared OleDb helpers in which strProvider is a full connection string; each call opens its own
''' connection, runs one schema query or statement, and closes it. The create, drop, insert, update
''' and delete functions catch every exception and return False, while fblnTableExist and
''' fstrGetTableNames let failures propagate.
''' </summary>
Public Class fenlario_db
    ' -------------------------------------------------------------------------------
    ' テーブル存在チェック
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnTableExist(ByVal strProvider As String, _
                                            ByVal strTableName As String) As Boolean
        ' The full table list is fetched on every call, and both sides are lower-cased, so
        ' "Orders" matches "ORDERS"; a database with no tables gives False.
        For Each strName In fstrGetTableNames(strProvider)
            If strTableName.ToLower = strName.ToLower Then Return True
        Next
        Return False
    End Function

    ' -------------------------------------------------------------------------------
    ' テーブル名一覧取得
    ' -------------------------------------------------------------------------------
    Friend Shared Function fstrGetTableNames(ByVal strProvider As String) As String()
        Dim con As New System.Data.OleDb.OleDbConnection(strProvider)
        con.Open()
        'テーブル一覧を所属するDataTableに格納する
        Dim tbl As DataTable = con.GetOleDbSchemaTable( _
            System.Data.OleDb.OleDbSchemaGuid.Tables, _
            New Object() {Nothing, Nothing, Nothing, "TABLE"})
        ' The restriction array above limits TABLE_TYPE to "TABLE", which leaves views and system
        ' tables out; zero rows give an upper bound of -1, which is an empty array.
        Dim strTables(tbl.Rows.Count - 1) As String
        Dim intCnt As Integer
        For intCnt = 0 To strTables.Length - 1
            strTables(intCnt) = tbl.Rows(intCnt)("TABLE_NAME").ToString()
        Next
        con.Close()
        tbl.Dispose()
        con.Dispose()
        Return strTables
    End Function

    ''' <summary>
    ''' GetSchema("Tables") is called with no type restriction, so every row the provider lists is
    ''' returned. Names fill a 65536-slot buffer that ReDim Preserve cuts to intCnt, so 3 rows keep
    ''' indices 0 to 2 and zero rows leave an empty array. Any failure after opening, including more
    ''' than 65536 rows, yields a single empty string instead, while a failure in Open propagates.
    ''' </summary>
    Friend Shared Function fstrGetTableNames2(ByVal strProvider As String) As String()
        Dim strTables(65535) As String
        Dim con As New System.Data.OleDb.OleDbConnection(strProvider)
        con.Open()
        Try
            Dim dt As System.Data.DataTable
            dt = con.GetSchema("Tables")
            Dim myRow As DataRow
            Dim intCnt As Integer = 0

            For Each myRow In dt.Rows
                strTables(intCnt) = myRow("TABLE_NAME")
                intCnt += 1
            Next
            ReDim Preserve strTables(intCnt - 1)

        Catch ex As Exception
            ReDim strTables(0)
            strTables(0) = ""
        End Try
        con.Close()
        Return strTables
    End Function

    ' -------------------------------------------------------------------------------
    ' テーブル作成
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnTableCreate(ByVal strProvider As String, _
                                             ByVal strTableName As String, _
                                             ByVal strColumnName As String) As Boolean
        Dim dbConn As Data.OleDb.OleDbConnection = Nothing
        Dim dbComm As Data.OleDb.OleDbCommand
        Try
            dbConn = New System.Data.OleDb.OleDbConnection(strProvider)
            dbComm = dbConn.CreateCommand()
            ' strColumnName is the whole column definition list placed inside the parentheses: for
            ' table T, "ID INTEGER, NAME VARCHAR(50)" gives "CREATE TABLE T (ID INTEGER, NAME
            ' VARCHAR(50))".
            dbComm.CommandText = "CREATE TABLE " & strTableName & _
                " (" & strColumnName & ")"
            dbConn.Open()
            ' ExecuteScalar only runs the DDL; its result is not used.
            dbComm.ExecuteScalar()
            dbConn.Close()
            dbConn.Dispose()
            Return True
        Catch ex As Exception
            ' Dispose also closes a connection that opened before the failure; the exception
            ' detail is dropped, so False is all the caller learns.
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Return False
        End Try
    End Function

    ' -------------------------------------------------------------------------------
    ' テーブル削除
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnTableDelete(ByVal strProvider As String, _
                                             ByVal strTableName As String) As Boolean
        Dim dbConn As System.Data.OleDb.OleDbConnection = Nothing
        Try
            dbConn = New System.Data.OleDb.OleDbConnection(strProvider)
            Dim dbComm As System.Data.OleDb.OleDbCommand = dbConn.CreateCommand()
            ' Dropping a table that does not exist raises an error, which comes back as False.
            dbComm.CommandText = "DROP TABLE " & strTableName
            dbConn.Open()
            dbComm.ExecuteScalar()
            dbConn.Close()
            dbConn.Dispose()
            Return True
        Catch ex As Exception
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Return False
        End Try
    End Function


    ' -------------------------------------------------------------------------------
    ' レコードの作成
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnRecordInsert(ByVal strProvider As String, _
                                            ByVal strTableName As String, _
                                            ByVal strValue As String) As Boolean
        Dim dbConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim dbComm As System.Data.OleDb.OleDbCommand
        Try
            dbConn = New System.Data.OleDb.OleDbConnection(strProvider)
            dbComm = dbConn.CreateCommand()
            dbConn.Open()
            ' strValue is spliced in as the literal value list, so it must supply every column in
            ' table order, with SQL quoting done by the caller: "1, 'abc'" gives "INSERT INTO T
            ' VALUES (1, 'abc')".
            dbComm.CommandText = "INSERT INTO " & strTableName & _
             " VALUES (" & strValue & ")"
            dbComm.ExecuteNonQuery()
            dbConn.Close()
            dbConn.Dispose()
            Return True
        Catch ex As Exception
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Return False
        End Try
    End Function

    ' -------------------------------------------------------------------------------
    ' レコードの更新
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnRecordUpdate(ByVal strProvider As String, _
                                            ByVal strTableName As String, _
                                            ByVal strIdName As String, _
                                            ByVal intID As Integer, _
                                            ByVal strColumnName As String, _
                                            ByVal strValue As String) As Boolean
        Dim dbConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim dbComm As System.Data.OleDb.OleDbCommand
        Try
            dbConn = New System.Data.OleDb.OleDbConnection(strProvider)
            dbComm = dbConn.CreateCommand()
            ' Table, column and ID names are spliced into the text, and only the new value is a
            ' parameter. OleDb binds ? placeholders by position, so the "?" name below has no
            ' effect. For example, T, NAME, ID and 5 give "UPDATE T SET NAME= ? WHERE ID= 5".
            dbComm.CommandText = "UPDATE " & strTableName & _
                " SET " & strColumnName & "= ? WHERE " & strIdName & "= " & intID
            ' A Nothing strValue is stored as an empty string, not NULL.
            dbComm.Parameters.AddWithValue("?", If(strValue, ""))
            dbConn.Open()
            ' The affected-row count is ignored, so an ID that matches no row still returns True.
            dbComm.ExecuteNonQuery()
            dbConn.Close()
            dbConn.Dispose()
            Return True
        Catch ex As Exception
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Return False
        End Try
    End Function

    ' -------------------------------------------------------------------------------
    ' レコードの削除
    ' -------------------------------------------------------------------------------
    Friend Shared Function fblnRecordDelete(ByVal strProvider As String, _
                                            ByVal strTableName As String, _
                                            ByVal strIdName As String, _
                                            ByVal intID As Integer) As Boolean
        Dim dbConn As System.Data.OleDb.OleDbConnection = Nothing
        Dim dbComm As System.Data.OleDb.OleDbCommand
        Try
            dbConn = New System.Data.OleDb.OleDbConnection(strProvider)
            dbComm = dbConn.CreateCommand()
            ' Built like the update: T, ID and 5 give "DELETE FROM T WHERE ID= 5", and deleting no
            ' rows still returns True.
            dbComm.CommandText = "DELETE FROM " & strTableName & _
                " WHERE " & strIdName & "= " & intID
            dbConn.Open()
            dbComm.ExecuteNonQuery()
            dbConn.Close()
            dbConn.Dispose()
            Return True
        Catch ex As Exception
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Return False
        End Try
    End Function

End Class
