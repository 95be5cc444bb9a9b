' Keeps one shared SQL Server CE engine and one connection to the .sdf file under ROOT_DIRECTORY.
' OpenDatabase has to run before GetKeyColumnName, because that query uses the shared connection.
' CloseDatabase releases it.
Imports System.Data.SqlServerCe

Public Class Database

    ' Constants
    Public Const ROOT_DIRECTORY As String = "\Program Files\Evrivan\"
    Public Const DATABASE_NAME As String = "mas90"
    Public Const MODIFIED_COL_NAME As String = "Modified"
    Public Const MODIFIED_COL_TYPE As String = "bit"

    ' SQL Server CE Declarations
    Public Shared dbPath As String = ROOT_DIRECTORY & DATABASE_NAME & ".sdf"
    Public Shared dbEngine As New SqlCeEngine("Data Source = " & dbPath)
    Public Shared dbConnection As New SqlCeConnection("Data Source = " & dbPath)


    Public Shared Function GetKeyColumnName(ByVal strTableName As String) As String

        Dim strKeyColumn As String = Nothing

        Try

            ' Get the first column name, which assume this is the key column
            Dim strSQL As String = "SELECT column_name FROM information_schema.key_column_usage " & _
                                   "WHERE table_name = @tableName"
            ' The table name is passed as a parameter rather than joined into the SQL text.
            Dim objSqlCeCommand As New SqlCeCommand(strSQL, dbConnection)
            objSqlCeCommand.Parameters.Add(New SqlCeParameter("@tableName", strTableName))
            Dim r As SqlCeDataReader = objSqlCeCommand.ExecuteReader()
            ' Each row overwrites the previous value, so for a key with several columns the last
            ' row read is returned. It is Nothing if the table has no key columns.
            While r.Read()
                strKeyColumn = CType(r(0), String)
            End While
            r.Close()

            GetKeyColumnName = strKeyColumn

        Catch ex As Exception

            strKeyColumn = Nothing
            GetKeyColumnName = strKeyColumn

        End Try

    End Function


    Public Shared Sub OpenDatabase()

        ' Initialize the Database
        dbConnection.Open()

    End Sub


    Public Shared Sub CloseDatabase()

        ' Close the Database
        dbConnection.Close()

    End Sub

End Class
