' Stand-in for SQL Server CE (System.Data.SqlServerCe), the device's database engine, which cannot
' be had here. It hands the work to SQLite through Mono.Data.Sqlite and holds only the members that
' the three parts call. The SQL CE dialect they write is turned into SQLite's before each command:
' ? markers bind by position, IDENTITY keys become SQLite row ids, and information_schema is
' answered from the SQLite tables.

Public Class SqlCeEngine
    Private ReadOnly strPath As String

    Public Sub New(ByVal connectionString As String)
        strPath = SqlCeConnection.FilePath(connectionString)
    End Sub

    ''' <summary>Creates the database file; fails when it already exists.</summary>
    Public Sub CreateDatabase()
        ' An existing file throws InvalidOperationException here, where SQL CE's CreateDatabase
        ' throws SqlCeException.
        If IO.File.Exists(strPath) Then Throw New InvalidOperationException("The database file already exists: " & strPath)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strPath))
        SqliteConnection.CreateFile(strPath)
    End Sub
End Class

Public Class SqlCeConnection
    Friend ReadOnly Inner As SqliteConnection
    Private ReadOnly strPath As String

    Public Sub New(ByVal connectionString As String)
        strPath = FilePath(connectionString)
        Inner = New SqliteConnection("Data Source=" & strPath)
    End Sub

    ''' <summary>"Data Source = \dir\file.sdf" gives /dir/file.sdf: the device path on this machine.</summary>
    Friend Shared Function FilePath(ByVal connectionString As String) As String
        Return connectionString.Substring(connectionString.IndexOf("="c) + 1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>Opens the database; fails when its file is missing, as SQL CE does.</summary>
    Public Sub Open()
        ' A missing file throws FileNotFoundException here, where SQL CE's Open throws
        ' SqlCeException.
        If Not IO.File.Exists(strPath) Then Throw New IO.FileNotFoundException("The database file cannot be found.", strPath)
        Inner.Open()
    End Sub

    Public Sub Close()
        Inner.Close()
    End Sub

    Public Function CreateCommand() As SqlCeCommand
        Return New SqlCeCommand("", Me)
    End Function
End Class

Public Class SqlCeCommand
    Implements IDisposable

    Private Const KEY_COLUMN_USAGE As String = "(SELECT m.name AS table_name, p.name AS column_name FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table' AND p.pk > 0)"
    ' data_type holds the OLE DB type numbers that SQL CE reports.
    Private Const COLUMNS As String = "(SELECT table_name, column_name, " &
        "CASE WHEN t LIKE 'tinyint%' THEN 17 WHEN t LIKE 'int%' THEN 3 WHEN t LIKE 'bit%' THEN 11 WHEN t LIKE 'real%' THEN 4 " &
        "WHEN t LIKE 'float%' THEN 5 WHEN t LIKE 'datetime%' THEN 135 ELSE 130 END AS data_type, " &
        "CASE WHEN t LIKE 'nvarchar(%' THEN CAST(substr(t, 10) AS INTEGER) WHEN t = 'ntext' THEN 536870911 END AS character_maximum_length " &
        "FROM (SELECT m.name AS table_name, p.name AS column_name, lower(p.type) AS t FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table'))"

    Private ReadOnly objParameters As New SqlCeParameterCollection
    Public Property CommandText As String
    Public Property Connection As SqlCeConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public ReadOnly Property Parameters As SqlCeParameterCollection
        Get
            Return objParameters
        End Get
    End Property

    Public Function ExecuteNonQuery() As Integer
        Using cmd As SqliteCommand = Prepare()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function ExecuteScalar() As Object
        Dim r As SqlCeDataReader = ExecuteReader()
        If r.Read() Then Return r(0)
        Return Nothing
    End Function

    Public Function ExecuteReader() As SqlCeDataReader
        Using cmd As SqliteCommand = Prepare()
            Return New SqlCeDataReader(cmd.ExecuteReader())
        End Using
    End Function

    ''' <summary>
    ''' Disposing does nothing in this stub, while SQL CE's command frees its resources here. Each
    ''' SQLite command lives only within the one Execute call that made it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Private Function Prepare() As SqliteCommand
        Dim strSql As String = Regex.Replace(CommandText, "information_schema\.key_column_usage", KEY_COLUMN_USAGE, RegexOptions.IgnoreCase)
        strSql = Regex.Replace(strSql, "information_schema\.columns", COLUMNS, RegexOptions.IgnoreCase)
        ' A key that the table numbers itself is SQLite's row id.
        strSql = Regex.Replace(strSql, "\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY", RegexOptions.IgnoreCase)
        Dim cmd As SqliteCommand = Connection.Inner.CreateCommand()
        Dim intMarker As Integer = 0
        ' ? markers outside string literals take the parameters in the order they were added.
        strSql = Regex.Replace(strSql, "'(?:[^']|'')*'|\?", Function(m As Match)
                                                               If m.Value <> "?" Then Return m.Value
                                                               cmd.Parameters.AddWithValue("@p" & intMarker, objParameters(intMarker).Value)
                                                               intMarker += 1
                                                               Return "@p" & (intMarker - 1)
                                                           End Function)
        If intMarker = 0 Then
            For Each p As SqlCeParameter In objParameters
                cmd.Parameters.AddWithValue(If(p.ParameterName.StartsWith("@"), "", "@") & p.ParameterName, p.Value)
            Next
        End If
        cmd.CommandText = strSql
        Return cmd
    End Function
End Class

Public Class SqlCeParameter
    Public Property ParameterName As String
    Public Property Value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        ParameterName = name
        Me.Value = value
    End Sub

    ''' <summary>
    ''' The type is ignored and Value stays Nothing, unlike SQL CE, whose parameter keeps the type
    ''' as its SqlDbType.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal type As SqlDbType)
        ParameterName = name
    End Sub

    ''' <summary>
    ''' Both the type and the size are ignored here, unlike SQL CE, whose parameter keeps them as
    ''' SqlDbType and Size.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal type As SqlDbType, ByVal size As Integer)
        ParameterName = name
    End Sub
End Class

Public Class SqlCeParameterCollection
    Inherits List(Of SqlCeParameter)

    Public Overloads Function Add(ByVal parameter As SqlCeParameter) As SqlCeParameter
        MyBase.Add(parameter)
        Return parameter
    End Function

    Public Overloads Function Add(ByVal name As String, ByVal value As Object) As SqlCeParameter
        Return Add(New SqlCeParameter(name, value))
    End Function

    Public Function AddWithValue(ByVal name As String, ByVal value As Object) As SqlCeParameter
        Return Add(New SqlCeParameter(name, value))
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As SqlCeParameter
        Get
            Return Find(Function(p) String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property
End Class

''' <summary>
''' Reads every row when the command runs, so no SQLite statement stays open while the callers go
''' on using the shared connection.
''' </summary>
Public Class SqlCeDataReader
    Private ReadOnly strNames() As String
    Private ReadOnly objTypes() As Type
    Private ReadOnly objRows As New List(Of Object())
    Private intRow As Integer = -1
    Public ReadOnly Property FieldCount As Integer
    Public ReadOnly Property RecordsAffected As Integer

    Friend Sub New(ByVal r As SqliteDataReader)
        FieldCount = r.FieldCount
        ReDim strNames(FieldCount - 1)
        ReDim objTypes(FieldCount - 1)
        For i As Integer = 0 To FieldCount - 1
            strNames(i) = r.GetName(i)
            objTypes(i) = r.GetFieldType(i)
        Next
        While r.Read()
            Dim objValues(FieldCount - 1) As Object
            For i As Integer = 0 To FieldCount - 1
                Try
                    objValues(i) = r.GetValue(i)
                Catch ex As FormatException
                    ' A date written as text in another form than SQLite's, such as 3/5/2024.
                    objValues(i) = DateTime.Parse(r.GetString(i), Globalization.CultureInfo.InvariantCulture)
                End Try
            Next
            objRows.Add(objValues)
        End While
        r.Close()
        RecordsAffected = r.RecordsAffected
    End Sub

    Public Function Read() As Boolean
        intRow += 1
        Return intRow < objRows.Count
    End Function

    Default Public ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return objRows(intRow)(ordinal)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Dim intOrdinal As Integer = Array.FindIndex(strNames, Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If intOrdinal < 0 Then Throw New IndexOutOfRangeException(name)
            Return Item(intOrdinal)
        End Get
    End Property

    Friend Function GetName(ByVal ordinal As Integer) As String
        Return strNames(ordinal)
    End Function

    Friend Function GetFieldType(ByVal ordinal As Integer) As Type
        Return objTypes(ordinal)
    End Function

    ''' <summary>
    ''' Closing does nothing, since the SQLite reader was already closed once every row was read;
    ''' SQL CE's reader closes here.
    ''' </summary>
    Public Sub Close()
    End Sub
End Class

Public Class SqlCeDataAdapter
    Public ReadOnly Property SelectCommand As SqlCeCommand

    Public Sub New(ByVal selectCommandText As String, ByVal connection As SqlCeConnection)
        SelectCommand = New SqlCeCommand(selectCommandText, connection)
    End Sub

    ''' <summary>Appends the rows to the named table, creating it and its columns when missing.</summary>
    Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
        Dim r As SqlCeDataReader = SelectCommand.ExecuteReader()
        Dim t As DataTable = If(dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
        For i As Integer = 0 To r.FieldCount - 1
            If Not t.Columns.Contains(r.GetName(i)) Then t.Columns.Add(r.GetName(i), r.GetFieldType(i))
        Next
        Dim intCount As Integer = 0
        While r.Read()
            Dim objRow As DataRow = t.NewRow()
            For i As Integer = 0 To r.FieldCount - 1
                objRow(r.GetName(i)) = r(i)
            Next
            t.Rows.Add(objRow)
            intCount += 1
        End While
        Return intCount
    End Function
End Class
