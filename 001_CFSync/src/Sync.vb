Class Sync
    ' Exception code indicating the sync was aborted
    Public Const SYNC_ABORTED = 1

    ' Exception handling members
    Public Shared strException As String
    Private Shared strFailedKey As String

    ' Delimiters used in the strings exchanged with VFP
    Public Const PRM_DEL = "~,~"
    Public Const REC_DEL = "~;~"
    Public Const FLD_DEL = "~.~"
    Public Const TYPE_DEL = ":"
    Public Const ERR_DEL = "^"

    ' Message that is returned to VFP in case of sqlce engine error
    Private Const DB_DOES_NOT_EXIST = "1000"
    Private Const DB_ALREADY_EXIST = "1002"
    Private Const DB_NOT_CREATED = "1003"
    Private Const SYNC_NOT_INITIALIZED = "1005"
    Private Const KEY_DOES_NOT_EXIST = "1006"
    Private Const INVALID_DATABASE = "1007"
    Private Const DB_NOT_DELETED = "1008"
    Private Const SCHEMA_NOT_CREATED = "1009"
    Private Const UNKNOWN_ERROR = "9999"

    ' Hold schema information
    Private Shared strColName(0) As String
    Private Shared strColDataType(0) As String
    Private Shared strColMaxLength(0) As String
    Private Shared strLastTableAccessed As String
    Private Shared strKeyColumnName As String

    ' Log file name
    Private Shared LOG_FILE = System.IO.Path.GetDirectoryName(System. _
            Reflection.Assembly.GetExecutingAssembly().Location) + _
            "\" + "syncLog.txt"

    '*-------------------------------------------------------------------*
    '* Members used to load field order numbers into an array           **
    '*-------------------------------------------------------------------*
    ' Array to hold field order numbers
    Private Shared intOrderArr(0) As String
    ' Temporary array for use in sub WriteRecords
    Private Shared strRecordArr(0) As String
    ' Array-sizing variables
    Private Shared intByteArrSize As Integer
    Private Shared intBooleanArrSize As Integer
    Private Shared intIntegerArrSize As Integer
    Private Shared intSingleArrSize As Integer
    Private Shared intDoubleArrSize As Integer
    Private Shared intDateArrSize As Integer
    Private Shared intStringArrSize As Integer
    Private Shared intAllTypesArrSize As Integer
    ' Type-specific column name array and all types array - arrays 
    ' are populated by sub GetTableSchema
    Private Shared strByteArr(0) As String
    Private Shared strBooleanArr(0) As String
    Private Shared strIntegerArr(0) As String
    Private Shared strSingleArr(0) As String
    Private Shared strDoubleArr(0) As String
    Private Shared strDateArr(0) As String
    Private Shared strStringArr(0) As String
    Private Shared strAllTypesArr(0) As String

    Private Shared Sub InitSync(ByVal strAppName As String, _
            ByRef strIsAppRunning As String)

        strException = Nothing
        strFailedKey = Nothing

        Try
            ' Check whether this application is currently running
            strIsAppRunning = LibraryMaster.Application. _
                IsApplicationRunning(strAppName)
            If CType(strIsAppRunning, Double) = False Then
                DisplayProgress("Synchronizing " + strAppName, False)
            End If
        Catch ex As Exception
            strException = SYNC_NOT_INITIALIZED & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub EndSync(ByVal intSyncAborted As Integer, _
            ByVal strMessage As String)

        strException = Nothing

        Try
            CloseDatabase()
        Catch ex As Exception
            ' Don't report errors resulting from attempting to close a table
        End Try

        ' If the sync was aborted use code 1 in the return string
        ' and display an error message
        If intSyncAborted = SYNC_ABORTED Then
            DisplayProgress("Synchronization aborted", True)
            If strMessage <> "" And (frmSync Is Nothing = False) Then
                AddLogEntry(strMessage, 0, True, True)
                Dim response As MsgBoxResult
                Dim msg, title As String ' Define variables.
                Dim style As MsgBoxStyle
                msg = "Errors occurred during synchronization. Do you wish " & _
                    "to view the sync log?" ' Define message.
                style = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo
                title = "View Sync Log"
                response = MsgBox(msg, style, title) ' Display message.
                If response = MsgBoxResult.Yes Then   ' User chose Yes.
                    ' Open the errors file in a text editor (Pocket Word)
                    LibraryMaster.GenericFunctions. _
                        OpenFileInTextEditor(LibraryMaster.GenericFunctions.POCKET_WORD, _
                        LOG_FILE)
                End If
            End If
        Else
            DisplayProgress("Synchronization completed", True)
        End If
    End Sub

    Private Shared Sub CreateTable(ByVal strTableName As String, _
            ByVal strDefinition As String, _
            ByVal strAutoIncr As String)

        strException = Nothing
        strFailedKey = Nothing

        Dim cmdCreateTable As System.Data.SqlServerCe.SqlCeCommand
        Dim strCreate As String
        Dim strTypeKeyword, strDataType, strFieldDesc, strPrimaryKey, strFldSize, strCurRecord As String
        Dim iOpenParenPos, iEndParenPos As Integer
        Dim straColumnDefinitions() As String
        Dim blnKeyExists As Boolean

        Try
            '*-------------------------------------------------------------------*
            '* Perform validations on strTableName and strDefinition          **
            '*-------------------------------------------------------------------*
            If Len(strTableName) > 32 Then
                strException = INVALID_DATABASE & ERR_DEL & "Table name " & _
                    strTableName & " is too long." & ERR_DEL & strFailedKey
                Exit Sub
            End If

            If InStr(strTableName, "-") <> 0 Then
                strException = INVALID_DATABASE & ERR_DEL & "Hyphens are not allowed in table names." & _
                    ERR_DEL & strFailedKey
                Exit Sub
            End If

            '*-------------------------------------------------------------------*
            '* Create database if necessary                                   **
            '*-------------------------------------------------------------------*
            Try
                LibraryMaster.Database.dbEngine.CreateDatabase()
            Catch exDBCreated As Exception
                ' Don't report errors resulting from attempting to create an existing DB
            End Try

            Try
                LibraryMaster.Database.OpenDatabase()
            Catch exDBExists As Exception
                ' Don't report errors resulting from attempting to open a DB that is already open
            End Try

            '*-------------------------------------------------------------------*
            '* Create table                                                   **
            '*-------------------------------------------------------------------*
            ' Replace the record delimiter with the character (ASCII 141) in strDefinition
            strDefinition = LibraryMaster.GenericFunctions.Translate(strDefinition, REC_DEL, Chr(141))

            ' Individual records within strDefinition are delimited by the ASCII 141 char
            straColumnDefinitions = strDefinition.Split(Chr(141))
            blnKeyExists = False        ' No key field has been established as yet
            For Each strCurRecord In straColumnDefinitions
                '*-------------------------------------------------------------------*
                '* blnKeyExists will be True if another field has already been 
                '* defined as the primary key - if one hasn't been defined and we're
                '* currently looking at string fields, define
                '* this field as the primary key                                 **
                '*-------------------------------------------------------------------*
                If strCurRecord.Trim = "" Then
                    ' Skip blank records
                Else
                    ' Get string field description
                    strFieldDesc = Mid(strCurRecord, InStr(strCurRecord, TYPE_DEL) + Len(TYPE_DEL))

                    ' Perform validations on column name
                    If InStr(strFieldDesc, "-") <> 0 Then   ' Reserved word
                        strException = INVALID_DATABASE & ERR_DEL & "Hyphens are not " & _
                            "allowed in column names." & ERR_DEL & strFailedKey
                        Exit Sub
                    End If

                    ' Get the data type keyword
                    strTypeKeyword = Mid(strCurRecord, 1, InStr(strCurRecord, TYPE_DEL) - 1)

                    strPrimaryKey = Nothing

                    ' Perform datatype mapping and deal w/ field widths for text
                    ' fields
                    Select Case strTypeKeyword
                        Case "BYTE"
                            strDataType = "tinyint"
                        Case "INTEGER"
                            strDataType = "int"
                        Case "BOOLEAN"
                            strDataType = "bit"
                        Case "SINGLE"
                            strDataType = "real"
                        Case "DOUBLE"
                            strDataType = "float"
                        Case "DATE"
                            strDataType = "datetime"
                        Case "STRING"
                            strFldSize = Nothing
                            '*-------------------------------------------------------------------*
                            '* Data type is string, get its size
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            iOpenParenPos = InStr(strFieldDesc, "(")
                            iEndParenPos = InStr(strFieldDesc, ")")
                            If (iOpenParenPos <> 0 And iEndParenPos <> 0) = True Then
                                strFldSize = Mid(strFieldDesc, iOpenParenPos + 1, _
                                        iEndParenPos - iOpenParenPos - 1)
                            End If

                            If strFldSize = Nothing Then
                                strException = INVALID_DATABASE & ERR_DEL & "No field size specified." & _
                                ERR_DEL & strFailedKey
                                Exit Sub
                            End If

                            If Not blnKeyExists Then
                                '*-------------------------------------------------------------------*
                                '* PRIMARY KEY clauses can only be created when a table is being  **
                                '* created - they cannot be added following table creation.
                                '*                                               **
                                '*-------------------------------------------------------------------*
                                blnKeyExists = True ' Set this to True so the next string field
                                ' isn't also designated as primary key

                                If strAutoIncr = "1" Then
                                    strPrimaryKey = " IDENTITY(0, 1) PRIMARY KEY"
                                Else
                                    strPrimaryKey = " PRIMARY KEY"
                                End If

                                ' Define this field as the primary key 
                                strFieldDesc = Mid(strFieldDesc, 1, iOpenParenPos - 1)

                                If strAutoIncr = "1" Then
                                    strDataType = "int"
                                ElseIf CType(strFldSize, Double) > 255 Then
                                    strDataType = "ntext"
                                Else
                                    strDataType = "nvarchar(" & strFldSize & ")"
                                End If
                            Else
                                ' Define this as a regular string field - trim off the field
                                ' size specification
                                strFieldDesc = Mid(strFieldDesc, 1, iOpenParenPos - 1)

                                ' Create chars/text field depending on field length
                                If CType(strFldSize, Double) > 255 Then
                                    strDataType = "ntext"
                                Else
                                    strDataType = "nvarchar(" & strFldSize & ")"
                                End If
                            End If
                        Case Else
                            strException = INVALID_DATABASE & ERR_DEL & _
                                "Unsupported data type " & _
                                strTypeKeyword & "." & ERR_DEL & strFailedKey
                            Exit Sub
                    End Select

                    ' Build the field definition list
                    If strCreate = "" Then
                        strCreate = strFieldDesc & " " & strDataType & strPrimaryKey
                    Else
                        strCreate = strCreate & ", " & strFieldDesc & " " & strDataType & strPrimaryKey
                    End If
                End If
            Next

            ' Add the Modified field definition
            strCreate = strCreate & ", Modified bit"

            ' Create the table
            cmdCreateTable = LibraryMaster.Database.dbConnection.CreateCommand
            cmdCreateTable.CommandText = "CREATE TABLE " & strTableName & "(" & _
                    strCreate & ")"

            ' Create a table within the database
            Try
                cmdCreateTable.ExecuteNonQuery()
            Catch exError As Exception
                strException = DB_ALREADY_EXIST & ERR_DEL & exError.ToString & ERR_DEL & strFailedKey
            End Try

            '*-------------------------------------------------------------------*
            '* Close the database, keeping the creation error for the server  **
            '*-------------------------------------------------------------------*
            LibraryMaster.Database.CloseDatabase()

        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub DeleteTable(ByVal strTableName As String)

        strException = Nothing
        strFailedKey = Nothing

        Dim cmd As System.Data.SqlServerCe.SqlCeCommand

        Try
            '*-------------------------------------------------------------------*
            '* If the table doesn't exist, report error                       **
            '*-------------------------------------------------------------------*
            Try
                cmd = LibraryMaster.Database.dbConnection.CreateCommand
                cmd.CommandText = "SELECT * FROM " & strTableName
                cmd.ExecuteNonQuery()
            Catch exError As Exception
                strException = DB_DOES_NOT_EXIST & ERR_DEL & exError.ToString & ERR_DEL & strFailedKey
                Exit Sub
            End Try

            cmd = LibraryMaster.Database.dbConnection.CreateCommand
            cmd.CommandText = "DROP TABLE " & strTableName

            ' Drop table
            cmd.ExecuteNonQuery()

        Catch exError As Exception
            strException = DB_NOT_DELETED & ERR_DEL & exError.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub DeleteRecords(ByVal strTableName As String, _
            ByVal strKeys As String)

        '*-------------------------------------------------------------------*
        '*                                                           **
        '* Purpose: Deletes the records identified by strKeys, which is a  **
        '*          string of key field values                             **
        '*          delimited by a record delimiter.                    	 **
        '*                                                           **
        '* Note:    The sender does not know whether a particular record **
        '*          has any records marked as deleted.                   **
        '*                                                           **
        '*-------------------------------------------------------------------*

        strException = Nothing
        strFailedKey = Nothing

        Dim strField As String
        Dim astrKeys() As String
        Dim oCmd As System.Data.SqlServerCe.SqlCeCommand
        Dim oReader As System.Data.SqlServerCe.SqlCeDataReader
        Dim strSQL As String

        Try
            '*-------------------------------------------------------------------*
            '* If the table schema hasn't already been validated, get the     **
            '* schema                                                     **
            '*-------------------------------------------------------------------*
            If strLastTableAccessed <> strTableName Then
                ' Get the key column name for the next part
                strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
                If strKeyColumnName = Nothing Then
                    strLastTableAccessed = ""
                    Exit Sub
                Else
                    ' Only the key column is loaded here: the next write or read loads the schema
                    strLastTableAccessed = ""
                End If
            End If

            '*-------------------------------------------------------------------*
            '* Replace the record delimiter with the character (ASCII 141) in strKeys
            '*                                               **
            '*-------------------------------------------------------------------*
            strKeys = LibraryMaster.GenericFunctions.Translate(strKeys, REC_DEL, Chr(141))

            ' Split the keys into an array
            astrKeys = strKeys.Split(Chr(141))

            ' Individual keys within strKeys are delimited by the REC_DEL char
            For Each strField In astrKeys
                strFailedKey = strField

                strSQL = "DELETE FROM " & strTableName & _
                         " WHERE " & strKeyColumnName & "='" & _
                         LibraryMaster.GenericFunctions.ConvertSingleQuote(strField) & "'"

                oCmd = New System.Data.SqlServerCe.SqlCeCommand(strSQL, LibraryMaster.Database.dbConnection)
                oReader = oCmd.ExecuteReader
                oReader.Read()
                oReader.Close()

                If oReader.RecordsAffected = 0 Then
                    strException = KEY_DOES_NOT_EXIST & ERR_DEL & "" & ERR_DEL & strField
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub WriteRecords(ByVal strTableName As String, _
            ByVal strRecords As String, _
            ByVal strLastKey As String, _
            ByVal intLimit As Integer, _
            ByRef intRecordsWritten As Integer)

        '*-------------------------------------------------------------------*
        '* Purpose: Adds or updates records to the given table              **
        '*          Data is passed to this function in a string.           **
        '*          Values are delimited by the FLD_DEL        	 **
        '*          character.  Records are delimited by REC_DEL **
        '*                                                           **
        '* Note:    There is no need to pass strLastKey to this function  **
        '*          since this call should only be made once all         **
        '*          modified records in the recordset have been          **
        '*          transferred to the PPC.  In other words, this        **
        '*          function is never called for only a partial set      **
        '*          of modified records within a table.                  **
        '*                                                           **
        '*-------------------------------------------------------------------*

        strException = Nothing
        strFailedKey = Nothing

        Dim cmd As System.Data.SqlServerCe.SqlCeCommand
        Dim intColumnNumber As Integer
        '*-------------------------------------------------------------------*
        '* Declarations for string delimiting               
        '*                                               **
        '*-------------------------------------------------------------------*
        Dim strCurRecord, strCurField As String
        Dim strCurFldValue As Object
        Dim strKeyValue As Object
        Dim strDelimiter, strDelimField, strDelimValue As String
        Dim strValueType, strQuote As String
        ' Array to hold the records within the received record string    
        ' record array
        Dim astrField() As String
        Dim astrRecord() As String

        Dim strUPDATESQL As String

        Dim intArrIndex As Integer ' Used as an array subscript

        Try
            ' Init records written to 0
            intRecordsWritten = 0

            '*-------------------------------------------------------------------*
            '* Get table schema information                          **
            '*-------------------------------------------------------------------*
            If Not GetTableSchema(strTableName) Then
                Exit Sub
            End If

            '*-------------------------------------------------------------------*
            '* If the table schema hasn't already been validated, get the     **
            '* schema                                        **
            '*-------------------------------------------------------------------*
            If strLastTableAccessed <> strTableName Then
                ' Get the key column name for the next part
                strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
                If strKeyColumnName = Nothing Then
                    ' Reset the last table accessed because since the key column doesn't
                    '   exist or is empty, this table is corrupt
                    strLastTableAccessed = ""
                    Exit Sub
                Else
                    strLastTableAccessed = strTableName
                End If
            End If

            '*-------------------------------------------------------------------*
            '* Replace the record delimiter with the character (ASCII 141) in strRecords   **
            '*                                               **
            '*-------------------------------------------------------------------*
            strRecords = LibraryMaster.GenericFunctions.Translate(strRecords, REC_DEL, Chr(141))

            '*------------------------------------------------------------------------*
            '* Split the records into an array                                      **
            '*                                               **
            '*------------------------------------------------------------------------*
            astrRecord = strRecords.Split(Chr(141))

            For Each strCurRecord In astrRecord
                '*-------------------------------------------------------------------*
                '* Exit loop if we've reached limit based on records to be returned
                '*                                               **
                '*-------------------------------------------------------------------*
                If (intRecordsWritten >= intLimit And intLimit <> 0) Then Exit For

                ' Don't process the last record - it is empty
                If strCurRecord.Trim <> "" Then
                    '*-------------------------------------------------------------------*
                    '* Replace the field delimiter with the character (ASCII 142) in strRecords **
                    '*                                               **
                    '*-------------------------------------------------------------------*
                    strCurRecord = LibraryMaster.GenericFunctions.Translate(strCurRecord, FLD_DEL, Chr(142))

                    '*------------------------------------------------------------------------*
                    '* Get fields                                       **
                    '*                                               **
                    '*------------------------------------------------------------------------*
                    astrField = strCurRecord.Split(Chr(142))

                    ' Individual fields within strCurRecord are delimited by the FLD_DEL char
                    For Each strCurField In astrField

                        '*-------------------------------------------------------------------*
                        '* If we've run out of fields in strColName (due to the NEW modified *
                        '* field added in the connectivity DLL) reset the array      
                        '*-------------------------------------------------------------------*
                        If strColName(intArrIndex) = Nothing Or strColName(intArrIndex) = LibraryMaster.Database.MODIFIED_COL_NAME Then
                            intArrIndex = 0
                        End If

                        '*------------------------------------------------------------------------*
                        '* intArrIndex will be 0 for the first field in the string, so we   **
                        '* start new field, value and update lists                  **
                        '*                                               **
                        '*------------------------------------------------------------------------*
                        If intArrIndex = 0 Then
                            strKeyValue = ""
                            strDelimField = ""
                            strDelimValue = ""
                            strUPDATESQL = ""
                        End If

                        '*------------------------------------------------------------------------*
                        '* Fields are made available as a sorted array prior to iterations  **
                        '* through the field string so that field data sent from the PPC    **
                        '* can be written to the sqlce table even if the field layouts     **
                        '* don't match.  Get field order # to deal with this situation   **
                        '*                                               **
                        '*------------------------------------------------------------------------*
                        For intColumnNumber = LBound(intOrderArr) To UBound(intOrderArr)
                            If intArrIndex = Convert.ToSingle(intOrderArr(intColumnNumber)) Then
                                Exit For
                            End If
                        Next intColumnNumber

                        '*-------------------------------------------------------------------*
                        '* Convert date to US format for use in SQL statements
                        '*                                               **
                        '*-------------------------------------------------------------------*
                        If strColDataType(intColumnNumber) = "135" Then ' visDate
                            strCurField = Mid(strCurField, 5, 2) & "/" & Mid(strCurField, 7, 2) & "/" & _
                                Mid(strCurField, 1, 4)
                        End If

                        ' Build the record array from the sent fields
                        ReDim Preserve strRecordArr(UBound(strColName) - 1)
                        '   Set element at ord(field) # to the current field
                        strRecordArr(intColumnNumber) = strCurField

                        intArrIndex = intArrIndex + 1
                        ' Get record key value for where clause of update statement
                        If strColName(intColumnNumber) = strKeyColumnName = True And strKeyValue = "" Then
                            strKeyValue = LibraryMaster.GenericFunctions.ConvertSingleQuote(strCurField)
                            strFailedKey = strCurField
                        End If
                    Next

                    ' Write the records to the cursor with the following loop
                    '   Depending upon the variable intColumnNumber
                    For intColumnNumber = LBound(strColName) To (UBound(strColName) - 1)

                        '*-------------------------------------------------------------------*
                        '* Get data type of this field in the table's structure           **
                        '*                                               **
                        '*-------------------------------------------------------------------*
                        If strColName(intColumnNumber) = LibraryMaster.Database.MODIFIED_COL_NAME Then
                            strValueType = "N"
                            strCurFldValue = CType("0", Byte)
                        Else
                            Select Case strColDataType(intColumnNumber)
                                Case "17"     ' Byte
                                    strValueType = "N"
                                    strCurFldValue = CType(strRecordArr(intColumnNumber), Byte)
                                Case "3"      ' Integer
                                    strValueType = "N"
                                    strCurFldValue = CType(strRecordArr(intColumnNumber), Integer)
                                Case "11"     ' Boolean
                                    strValueType = "N"
                                    ' Mark this cell True or False
                                    If strRecordArr(intColumnNumber) = "Y" Or _
                                            strRecordArr(intColumnNumber) = "True" Then
                                        strCurFldValue = CType("1", Byte)
                                    ElseIf strRecordArr(intColumnNumber) = "N" Or _
                                            strRecordArr(intColumnNumber) = "False" Then
                                        strCurFldValue = CType("0", Byte)
                                    Else
                                        strCurFldValue = CType(strRecordArr(intColumnNumber), Byte)
                                    End If
                                Case "4"      ' Single
                                    strValueType = "N"
                                    strCurFldValue = CType(strRecordArr(intColumnNumber), Double)
                                Case "5"      ' Double
                                    strValueType = "N"
                                    strCurFldValue = CType(strRecordArr(intColumnNumber), Double)
                                Case "135"    ' Date
                                    strValueType = "S"
                                    strCurFldValue = CType(strRecordArr(intColumnNumber), Date)
                                Case "130"    ' String
                                    strValueType = "S"
                                    strCurFldValue = strRecordArr(intColumnNumber)
                            End Select
                        End If

                        '*-------------------------------------------------------------------*
                        '* Get column names
                        '*                                               **
                        '*-------------------------------------------------------------------*
                        If strDelimField = "" Then
                            strDelimiter = ""
                        Else
                            strDelimiter = ","
                        End If

                        ' Create field list
                        strDelimField = strDelimField & strDelimiter & strColName(intColumnNumber)

                        '*-------------------------------------------------------------------*
                        '* If string or date, add delimiters for the value list
                        '*                                               **
                        '*-------------------------------------------------------------------*
                        If strValueType = "N" Then
                            strQuote = ""
                        Else
                            strQuote = "'"
                        End If

                        strCurFldValue = LibraryMaster.GenericFunctions.ConvertSingleQuote(strCurFldValue)

                        strDelimValue = strDelimValue & strDelimiter & strQuote & strCurFldValue & strQuote

                        ' Update string for failed inserts
                        strUPDATESQL = strUPDATESQL & strDelimiter & strColName(intColumnNumber) & "=" & strQuote & strCurFldValue & strQuote
                    Next

                    '*-------------------------------------------------------------------*
                    '* Insert the record
                    '*                                               **
                    '*-------------------------------------------------------------------*
                    cmd = LibraryMaster.Database.dbConnection.CreateCommand
                    Try
                        cmd.CommandText = "INSERT INTO " & strTableName & _
                                      "(" & strDelimField & ") VALUES (" & strDelimValue & ")"

                        ' Insert the record into the table
                        cmd.ExecuteNonQuery()
                    Catch exError As Exception
                        ' If insert fails, attempt an update
                        cmd.CommandText = "UPDATE " & strTableName & " SET " & _
                            strUPDATESQL & " WHERE " & strKeyColumnName & " = '" & strKeyValue & "'"
                        cmd.ExecuteNonQuery()
                    End Try

                    ' Increment records written counter
                    intRecordsWritten = intRecordsWritten + 1
                End If
            Next

        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub ReadRecords(ByVal strTableName As String, _
            ByVal strKeys As String, _
            ByRef strRecords As String)

        '*-------------------------------------------------------------------*
        '*                                                           **
        '* Purpose: Returns a string containing those records within the **
        '*          table identified by strTableName whose key values    **
        '*          are specified in strKeys.  Key values are            **
        '*          delimited by REC_DEL, while fields within a record   **
        '*          are delimited by FLD_DEL.                            **
        '*                                                           **
        '*-------------------------------------------------------------------*
        ' Next two variables used to return detail about error in case
        ' there is a failure

        strException = Nothing
        strFailedKey = Nothing

        strRecords = ""

        Dim strField, strSQL, strCurField As String
        Dim strRec As String ' Contains a string of fields for each single record
        Dim strKeySet() As String ' Array to hold record keys in strKeys
        Dim oCmd As System.Data.SqlServerCe.SqlCeCommand
        Dim oReader As System.Data.SqlServerCe.SqlCeDataReader
        Dim intArrIndex As Integer ' Used as an array subscript

        Try
            '*-------------------------------------------------------------------*
            '* Get table schema information                          **
            '*-------------------------------------------------------------------*
            If Not GetTableSchema(strTableName) Then
                Exit Sub
            End If

            '*-------------------------------------------------------------------*
            '* If the table schema hasn't already been validated, get the     **
            '* schema                                        **
            '*-------------------------------------------------------------------*
            If strLastTableAccessed <> strTableName Then
                ' Get the key column name for the next part
                strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
                If strKeyColumnName = Nothing Then
                    ' Reset the last table accessed because since the key column doesn't
                    '   exist or is empty, this table is corrupt
                    strLastTableAccessed = ""
                    Exit Sub
                Else
                    strLastTableAccessed = strTableName
                End If
            End If

            '*-------------------------------------------------------------------*
            '* Pull records out of the record values string into an array     **
            '*                                               **
            '*-------------------------------------------------------------------*
            strKeys = LibraryMaster.GenericFunctions.Translate(strKeys, REC_DEL, Chr(141))
            strKeySet = strKeys.Split(Chr(141))

            '*-------------------------------------------------------------------*
            '* Find the passed keys in the table and return a string of data  **
            '*                                               **
            '*-------------------------------------------------------------------*
            For Each strField In strKeySet
                strFailedKey = strField

                strSQL = "SELECT * FROM " & strTableName & _
                         " WHERE " & strKeyColumnName & "='" & _
                         LibraryMaster.GenericFunctions.ConvertSingleQuote(strField) & "'"

                oCmd = New System.Data.SqlServerCe.SqlCeCommand(strSQL, LibraryMaster.Database.dbConnection)
                oReader = oCmd.ExecuteReader
                oReader.Read()
                Try
                    If oReader(strKeyColumnName) <> Nothing Then
                        ' Get records
                        For intArrIndex = 0 To (oReader.FieldCount - 1)
                            ' Skip the modified field
                            If strColName(intArrIndex) <> LibraryMaster.Database.MODIFIED_COL_NAME Then
                                strCurField = oReader(intArrIndex)

                                ' Convert date to US format for use in SQL statements
                                If strColDataType(intArrIndex) = "135" Then ' visDate
                                    strCurField = ConvertDate(strCurField)
                                End If

                                ' Fields are made available as a sorted array prior to iterations
                                '   through the field string so that field data sent from the PPC
                                '   can be written to the sqlce table even if the field layouts
                                '   don't match.  Get field order # to deal with this situation
                                ReDim Preserve strRecordArr(UBound(intOrderArr))

                                ' Array that will be sent to VFP
                                '   Set element at ord(field) # to the current field
                                strRecordArr(CType(intOrderArr(intArrIndex), Integer)) = strCurField
                            End If
                        Next

                        ' Add this record to the record string to be transferred
                        ' to the PC.  Delimit the contents of the record array
                        ' on pass 1 do not use a comma delim
                        '*-------------------------------------------------------------------*
                        '* Put the contents of strDelimField string delimited by commas in**
                        '* strDelimValue - create a delimited string of values to pass to VFP
                        '*                                               **
                        '*-------------------------------------------------------------------*
                        For intArrIndex = LBound(strRecordArr) To UBound(strRecordArr)
                            If intArrIndex = 0 Then
                                strRec = strRecordArr(intArrIndex)
                            Else
                                strRec = strRec & FLD_DEL & strRecordArr(intArrIndex)
                            End If
                        Next

                        ' Assemble the return string
                        If strRecords = "" Then
                            strRecords = strRecords & strRec
                        Else
                            strRecords = strRecords & REC_DEL & strRec
                        End If
                    End If
                Catch exKeyNotFound As Exception
                    strRecords = Nothing
                    ' Problem reading record with the given key
                    strException = KEY_DOES_NOT_EXIST & ERR_DEL & exKeyNotFound.ToString & ERR_DEL & strField
                    Exit For
                Finally
                    oReader.Close()
                End Try
            Next

        Catch ex As Exception
            strRecords = Nothing
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub GetModifiedRecords(ByVal strTableName As String, _
            ByRef intLimit As Integer, _
            ByRef strRecords As String)

        '*-------------------------------------------------------------------*
        '*                                                           **
        '* Purpose: Returns a string containing those records within the **
        '*          table identified by strTableName whose Modified      **
        '*          field is set.  The maximum number of                 **
        '*          records returned will be intLimit.  Records are      **
        '*          delimited by REC_DEL, while fields within a record   **
        '*          are delimited by FLD_DEL.                            **
        '*                                                           **
        '*-------------------------------------------------------------------*

        strException = Nothing
        strFailedKey = Nothing

        Dim cmd As System.Data.SqlServerCe.SqlCeCommand
        Dim strSQL As String
        Dim intLimitCopy As Integer ' Used as a copy of intLimit
        Dim intRecordCounter As Integer
        Dim rdrSourceCursor As System.Data.SqlServerCe.SqlCeDataReader
        Dim intArrIndex As Integer ' Used as an array subscript
        Dim strField, strRec, strKeyValue As String

        Try
            '*-------------------------------------------------------------------*
            '* Get table schema information                          **
            '*-------------------------------------------------------------------*
            If Not GetTableSchema(strTableName) Then
                Exit Sub
            End If

            '*-------------------------------------------------------------------*
            '* If the table schema hasn't already been validated, get the     **
            '* schema                                        **
            '*-------------------------------------------------------------------*
            If strLastTableAccessed <> strTableName Then
                ' Get the key column name for the next part
                strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
                If strKeyColumnName = Nothing Then
                    ' Reset the last table accessed because since the key column doesn't
                    '   exist or is empty, this table is corrupt
                    strLastTableAccessed = ""
                    Exit Sub
                Else
                    strLastTableAccessed = strTableName
                End If
            End If

            '*-------------------------------------------------------------------*
            '* Get modified records in the table                   **
            '*                                               **
            '*-------------------------------------------------------------------*
            strRecords = ""

            strSQL = "SELECT * FROM " & strTableName & _
                     " WHERE " & LibraryMaster.Database.MODIFIED_COL_NAME & "=1 ORDER BY " & strKeyColumnName & _
                     " ASC"

            cmd = New System.Data.SqlServerCe.SqlCeCommand(strSQL, LibraryMaster.Database.dbConnection)
            rdrSourceCursor = cmd.ExecuteReader

            intLimitCopy = intLimit
            intLimit = 0

            While rdrSourceCursor.Read()
                '*-------------------------------------------------------------------*
                '* Exit loop if we've reached limit based on records to be returned
                '*                                               **
                '*-------------------------------------------------------------------*
                If (intRecordCounter >= intLimitCopy And intLimitCopy <> 0) Then Exit While
                For intArrIndex = 0 To (rdrSourceCursor.FieldCount - 1)
                    '*-------------------------------------------------------------------*
                    '* Only return this field if it's not the modified field
                    '*                                               **
                    '*-------------------------------------------------------------------*
                    If strColName(intArrIndex) <> LibraryMaster.Database.MODIFIED_COL_NAME Then
                        strField = rdrSourceCursor(intArrIndex)

                        ' Convert date to US format for use in SQL statements
                        If strColDataType(intArrIndex) = "135" Then ' visDate
                            strField = ConvertDate(strField)
                        End If

                        '*-------------------------------------------------------------------
                        ' Fields are made available as a sorted array prior to iterations
                        '   through the field string so that field data sent from the PPC
                        '   can be written to the sqlce table even if the field layouts
                        '   don't match.  Get field order # to deal with this situation
                        '*-------------------------------------------------------------------*
                        ReDim Preserve strRecordArr(UBound(intOrderArr))
                        ' Array that will be sent to VFP
                        '   Set element at ord(field) # to the current field
                        strRecordArr(CType(intOrderArr(intArrIndex), Integer)) = strField

                        '*-------------------------------------------------------------------*
                        '* If this is the key field, put the contents of the key column 
                        '* into the result parameter
                        '* Set the strFailedKey variable, which names the key that causes
                        '* an error - used in the outer calling function
                        '*-------------------------------------------------------------------*
                        If strColName(intArrIndex) = strKeyColumnName = True And strKeyValue = "" Then
                            strKeyValue = strField
                            strFailedKey = strField
                        End If
                    End If
                Next

                ' Add this record to the record string to be transferred
                ' to the PC.  Delimit the contents of the record array
                ' on pass 1 do not use a comma delim
                '*-------------------------------------------------------------------*
                '* Put the contents of strDelimField string delimited by commas in**
                '* strDelimValue - create a delimited string of values to pass to VFP
                '*                                               **
                '*-------------------------------------------------------------------*
                For intArrIndex = LBound(strRecordArr) To UBound(strRecordArr)
                    If intArrIndex = 0 Then
                        strRec = strRecordArr(intArrIndex)
                    Else
                        strRec = strRec & FLD_DEL & strRecordArr(intArrIndex)
                    End If
                Next

                ' Assemble the return string
                If intRecordCounter = 0 Then
                    strRecords = strRec
                Else
                    strRecords = strRecords & REC_DEL & strRec
                End If

                intRecordCounter = intRecordCounter + 1
            End While
            rdrSourceCursor.Close()

            ' Set the output parameter
            intLimit = intRecordCounter
        Catch ex As Exception
            strRecords = Nothing
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub ClearModifiedBits(ByVal strTableName As String, _
            ByVal intLimit As Integer, _
            ByRef intRecordsCleared As Integer)

        ' Called after sync is complete and after copying records from the database
        ' to the PDA's main database.  This is done to avoid a potential duplicate
        ' key error.  In other words, when the second copy is attempted after the
        ' first copy fails, the record to be created on the server may actually
        ' have already been created during the initial connection attempt.  But
        ' because the modified field is reset when the table update is attempted
        ' (in order to prevent the data from being re-copied), the server will
        ' actually *update* the existing record with the incoming record instead
        ' of creating it.  If sending the full record is enough to ensure that
        ' data is identical across the system, then we might as well not even
        ' use the modified field
        ' This is the parameter that holds the number of records to be processed

        strException = Nothing
        strFailedKey = Nothing

        Dim cmd As System.Data.SqlServerCe.SqlCeCommand
        Dim strSQL As String
        Dim rdrModifiedRecords As System.Data.SqlServerCe.SqlCeDataReader
        Dim cmdUpdateCommand As System.Data.SqlServerCe.SqlCeCommand
        Dim intRecordCounter As Integer

        Try
            intRecordsCleared = 0

            '*-------------------------------------------------------------------*
            '* Get key column name                          **
            '*-------------------------------------------------------------------*
            If strLastTableAccessed <> strTableName Then
                ' Get the key column name for the next part
                strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
                If strKeyColumnName = Nothing Then
                    ' Reset the last table accessed because since the key column doesn't
                    '   exist or is empty, this table is corrupt
                    strLastTableAccessed = ""
                    Exit Sub
                Else
                    ' Only the key column is loaded here: the next write or read loads the schema
                    strLastTableAccessed = ""
                End If
            End If

            strSQL = "SELECT * FROM " & strTableName & _
                     " WHERE " & LibraryMaster.Database.MODIFIED_COL_NAME & "=1 ORDER BY " & strKeyColumnName & _
                     " ASC"

            cmd = New System.Data.SqlServerCe.SqlCeCommand(strSQL, LibraryMaster.Database.dbConnection)
            rdrModifiedRecords = cmd.ExecuteReader

            While rdrModifiedRecords.Read()
                If intRecordCounter >= intLimit And intLimit <> 0 Then Exit While

                strFailedKey = CType(rdrModifiedRecords.Item(strKeyColumnName), String)
                ' Reset the modified bit to 0 (for false)
                cmdUpdateCommand = LibraryMaster.Database.dbConnection.CreateCommand
                cmdUpdateCommand.CommandText = "UPDATE " & strTableName & " SET " & _
                        LibraryMaster.Database.MODIFIED_COL_NAME & "=0" & " WHERE " & strKeyColumnName & _
                        "=@KeyValue"
                cmdUpdateCommand.Parameters.AddWithValue("@KeyValue", rdrModifiedRecords.Item(strKeyColumnName))
                cmdUpdateCommand.ExecuteNonQuery()

                intRecordCounter = intRecordCounter + 1
            End While
            rdrModifiedRecords.Close()

            intRecordsCleared = intRecordCounter
        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub AddLogEntry(ByVal strMsg As String, _
            ByVal intCode As Integer, _
            ByVal blnTimestamp As Boolean, _
            ByVal blnAddToPDA As Boolean)

        strException = Nothing
        strFailedKey = Nothing

        Dim strText As String
        Dim fsSyncLogInput As IO.StreamReader
        ' Stream used to write the sync log
        Dim fsSyncLogOutput As IO.StreamWriter

        If Not blnAddToPDA Then
            ' Do nothing - won't log the entry
            Exit Sub
        End If

        Try
            fsSyncLogOutput = System.IO.File.CreateText(LOG_FILE)

            If blnTimestamp Then
                fsSyncLogOutput.WriteLine("{0} {1}", DateTime.Now.ToShortDateString, _
                    DateTime.Now.ToLongTimeString)
            End If

            fsSyncLogOutput.WriteLine(" {0}", strMsg)
            fsSyncLogOutput.Flush()
            fsSyncLogOutput.Close()

            fsSyncLogInput = System.IO.File.OpenText(LOG_FILE)
            strText = fsSyncLogInput.ReadLine
            While (Not strText Is Nothing)
                System.Console.WriteLine(strText)
                strText = fsSyncLogInput.ReadLine
            End While
            fsSyncLogInput.Close()
        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub AddToArray(ByVal strArray() As String)

        '*-------------------------------------------------------------------*
        '* Add entries to the strAllTypesArr **
        '*-------------------------------------------------------------------*

        Dim intCurCol As Integer

        For intCurCol = LBound(strArray) To UBound(strArray)
            If strArray(intCurCol) <> Nothing Then
                ReDim Preserve strAllTypesArr(intAllTypesArrSize)
                strAllTypesArr(UBound(strAllTypesArr)) = strArray(intCurCol)
                intAllTypesArrSize = intAllTypesArrSize + 1
            End If
        Next
    End Sub

    Private Shared Function ConvertDate(ByVal strDate As String) As String
        Dim intFirstSlashPos, intSecondSlashPos As Integer
        Dim strMonth, strDay, strYear As String

        ' Convert SQL Server date (MM/DD/YY) to VFP PPC date (YYYYMMDD)
        intFirstSlashPos = InStr(strDate, "/")
        If intFirstSlashPos = 2 Then
            strMonth = "0" & Mid(strDate, 1, 1)
        Else
            strMonth = Mid(strDate, 1, intFirstSlashPos - 1)
        End If

        intSecondSlashPos = InStr(Mid(strDate, intFirstSlashPos + 1), "/")
        If intSecondSlashPos = 2 Then
            strDay = "0" & Mid(strDate, intFirstSlashPos + 1, 1)
        Else
            strDay = Mid(strDate, intFirstSlashPos + 1, intSecondSlashPos - 1)
        End If

        strYear = Mid(strDate, intFirstSlashPos + 1)
        intSecondSlashPos = InStr(strYear, "/")
        strYear = Mid(strYear, intSecondSlashPos + 1)

        strDate = strYear & strMonth & strDay

        ConvertDate = strDate
    End Function

    Private Shared Function GetTableSchema(ByVal strTableName As String) As Boolean
        '*-------------------------------------------------------------------*
        '*                                                           **
        '* Purpose: Gets the table schema information for the table pass- **
        '*          ed as an argument.  (Names of fields in the table    **
        '*          and their data types)                                **
        '*                                                           **
        '*-------------------------------------------------------------------*

        strException = Nothing
        strFailedKey = Nothing

        ' Field counter variable
        Dim intColumnCounter, intCount As Integer
        Dim cdrTableSchema As System.Data.SqlServerCe.SqlCeDataReader
        Dim cmdTableCommand As System.Data.SqlServerCe.SqlCeCommand
        Dim strSQL As String
        Dim blnTableIsCorrupt As Boolean

        If strLastTableAccessed = strTableName Then
            '*-------------------------------------------------------------------*
            '* Do not open schema cursor if the schema has already been 
            '* populated  **
            '*-------------------------------------------------------------------*
            GetTableSchema = True
            Exit Function
        Else
            strLastTableAccessed = ""
        End If

        blnTableIsCorrupt = False
        ReDim strByteArr(0)
        ReDim strBooleanArr(0)
        ReDim strIntegerArr(0)
        ReDim strSingleArr(0)
        ReDim strDoubleArr(0)
        ReDim strDateArr(0)
        ReDim strStringArr(0)
        ReDim strAllTypesArr(0)
        ReDim intOrderArr(0)
        ReDim strRecordArr(0)
        ' Will be used to size these arrays:
        intByteArrSize = 0
        intBooleanArrSize = 0
        intIntegerArrSize = 0
        intSingleArrSize = 0
        intDoubleArrSize = 0
        intDateArrSize = 0
        intStringArrSize = 0
        intAllTypesArrSize = 0

        Try
            strSQL = "SELECT column_name, data_type, character_maximum_length FROM information_schema.columns WHERE TABLE_NAME = @TableName"
            cmdTableCommand = New System.Data.SqlServerCe.SqlCeCommand(strSQL, LibraryMaster.Database.dbConnection)
            cmdTableCommand.Parameters.AddWithValue("@TableName", strTableName)
            cdrTableSchema = cmdTableCommand.ExecuteReader

            ' Get key column name for all types array - must always be the first
            ' field in the string array
            strKeyColumnName = LibraryMaster.Database.GetKeyColumnName(strTableName)
            ' If there is no defined key field, throw an error
            If strKeyColumnName = Nothing Then
                cdrTableSchema.Close()
                strException = DB_DOES_NOT_EXIST & ERR_DEL & "" & ERR_DEL & strFailedKey
                GetTableSchema = False
                Exit Function
            End If

            '*-------------------------------------------------------------------*
            '* Table exists                                       **
            '*-------------------------------------------------------------------*
            blnTableIsCorrupt = True

            '*-------------------------------------------------------------------*
            '* Get column name and data types for the given table            **
            '*                                               **
            '*-------------------------------------------------------------------*
            While (cdrTableSchema.Read())
                strColName(intColumnCounter) = cdrTableSchema(0)
                strColDataType(intColumnCounter) = cdrTableSchema(1)
                Try
                    strColMaxLength(intColumnCounter) = cdrTableSchema(2)
                Catch ex As Exception
                    ' Data types binary, timestamp, text, image, decimal and numeric 
                    ' do not have a max character length, so when they are encountered
                    ' a value 0 is assigned to strColMaxLength()
                    strColMaxLength(intColumnCounter) = "0"
                End Try

                '*-------------------------------------------------------------------*
                '* Init new array elements                               **
                '*                                               **
                '*-------------------------------------------------------------------*
                If strColName(intColumnCounter) = LibraryMaster.Database.MODIFIED_COL_NAME Then
                    'We will skip the updating of the arrays
                Else
                    Select Case strColDataType(intColumnCounter)
                        Case "17"     ' Byte
                            '*-------------------------------------------------------------------*
                            '* Add column name to the byte array                     **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strByteArr(intByteArrSize)
                            strByteArr(UBound(strByteArr)) = strColName(intColumnCounter)
                            intByteArrSize = intByteArrSize + 1
                        Case "3"      ' Integer
                            If strKeyColumnName = strColName(intColumnCounter) = True Then
                                '*-------------------------------------------------------------------*
                                '* Add the column name to the string array
                                '*                                               **
                                '*-------------------------------------------------------------------*
                                ReDim Preserve strStringArr(intStringArrSize)
                                strStringArr(UBound(strStringArr)) = strColName(intColumnCounter)
                                intStringArrSize = intStringArrSize + 1
                            Else
                                '*-------------------------------------------------------------------*
                                '* Add column name to the integer array                  **
                                '*                                               **
                                '*-------------------------------------------------------------------*
                                ReDim Preserve strIntegerArr(intIntegerArrSize)
                                strIntegerArr(UBound(strIntegerArr)) = strColName(intColumnCounter)
                                intIntegerArrSize = intIntegerArrSize + 1
                            End If
                        Case "11"     ' Boolean
                            '*-------------------------------------------------------------------*
                            '* Add column name to the boolean array                  **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strBooleanArr(intBooleanArrSize)
                            strBooleanArr(UBound(strBooleanArr)) = strColName(intColumnCounter)
                            intBooleanArrSize = intBooleanArrSize + 1
                        Case "4"      ' Single
                            '*-------------------------------------------------------------------*
                            '* Add column name to the single array                   **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strSingleArr(intSingleArrSize)
                            strSingleArr(UBound(strSingleArr)) = strColName(intColumnCounter)
                            intSingleArrSize = intSingleArrSize + 1
                        Case "5"      ' Double
                            '*-------------------------------------------------------------------*
                            '* Add column name to the double array                   **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strDoubleArr(intDoubleArrSize)
                            strDoubleArr(UBound(strDoubleArr)) = strColName(intColumnCounter)
                            intDoubleArrSize = intDoubleArrSize + 1
                        Case "135"    ' Date
                            '*-------------------------------------------------------------------*
                            '* Add column name to the date array                     **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strDateArr(intDateArrSize)
                            strDateArr(UBound(strDateArr)) = strColName(intColumnCounter)
                            intDateArrSize = intDateArrSize + 1
                        Case "130"    ' String
                            '*-------------------------------------------------------------------*
                            '* Add column name to the string array                   **
                            '*                                               **
                            '*-------------------------------------------------------------------*
                            ReDim Preserve strStringArr(intStringArrSize)
                            strStringArr(UBound(strStringArr)) = strColName(intColumnCounter)
                            intStringArrSize = intStringArrSize + 1
                    End Select
                End If

                intColumnCounter = intColumnCounter + 1

                ReDim Preserve strColName(intColumnCounter)
                ReDim Preserve strColDataType(intColumnCounter)
                ReDim Preserve strColMaxLength(intColumnCounter)
            End While
            cdrTableSchema.Close()

            '*-------------------------------------------------------------------*
            '* Sort all type-specific arrays                          **
            '*-------------------------------------------------------------------*
            LibraryMaster.GenericFunctions.BubbleSort(strByteArr)
            LibraryMaster.GenericFunctions.BubbleSort(strBooleanArr)
            LibraryMaster.GenericFunctions.BubbleSort(strIntegerArr)
            LibraryMaster.GenericFunctions.BubbleSort(strSingleArr)
            LibraryMaster.GenericFunctions.BubbleSort(strDoubleArr)
            LibraryMaster.GenericFunctions.BubbleSort(strDateArr)
            LibraryMaster.GenericFunctions.BubbleSort(strStringArr)

            '*-------------------------------------------------------------------*
            '* Add sorted arrays to front of all types array
            '*                                               **
            '*-------------------------------------------------------------------*
            AddToArray(strByteArr)
            AddToArray(strBooleanArr)
            AddToArray(strIntegerArr)
            AddToArray(strSingleArr)
            AddToArray(strDoubleArr)
            AddToArray(strDateArr)
            AddToArray(strStringArr)

            '*-------------------------------------------------------------------*
            '* Load up an array with field numbers
            '*                                               **
            '*-------------------------------------------------------------------*
            For intColumnCounter = LBound(strColName) To (UBound(strColName) - 1)
                If strColName(intColumnCounter) <> LibraryMaster.Database.MODIFIED_COL_NAME Then
                    For intCount = LBound(strAllTypesArr) To UBound(strAllTypesArr)
                        If strAllTypesArr(intCount) = strColName(intColumnCounter) Then
                            ReDim Preserve intOrderArr(intColumnCounter)
                            intOrderArr(intColumnCounter) = intCount
                            Exit For
                        End If
                    Next
                End If
            Next

            '*-------------------------------------------------------------------*
            '* Set last table accessed to strTableName
            '*                                               **
            '*-------------------------------------------------------------------*
            strLastTableAccessed = strTableName

            GetTableSchema = True
            Exit Function
        Catch ex As Exception
            ' Table is corrupt or doesn't exist
            If blnTableIsCorrupt = True Then
                strException = SCHEMA_NOT_CREATED & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
            Else
                strException = DB_DOES_NOT_EXIST & ERR_DEL & ex.ToString & ERR_DEL & strFailedKey
            End If
            GetTableSchema = False
            Exit Function
        End Try
    End Function


    Private Shared Sub OpenDatabase()
        '*----------------------------------------------------------------------------*
        '*                                                                         
        '* Purpose: Open a database connection
        '*                                                                         
        '*----------------------------------------------------------------------------*

        ' Error information
        strException = Nothing
        strFailedKey = Nothing

        Try
            LibraryMaster.Database.OpenDatabase()
        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & "Unable to open the database." & _
                ERR_DEL & strFailedKey
        End Try
    End Sub

    Private Shared Sub CloseDatabase()
        '*----------------------------------------------------------------------------*
        '*                                                                         
        '* Purpose: Close a database connection
        '*                                                                         
        '*----------------------------------------------------------------------------*

        ' Error information
        strException = Nothing
        strFailedKey = Nothing

        Try
            LibraryMaster.Database.CloseDatabase()
        Catch ex As Exception
            strException = UNKNOWN_ERROR & ERR_DEL & "Unable to close the database." & _
                ERR_DEL & strFailedKey
        End Try
    End Sub

    '*---------------------------------------------------------------------------------------
    '* PUBLIC FUNCTIONS
    '*---------------------------------------------------------------------------------------

    Public Shared Sub ExecuteCommand(ByRef theFunction As String, _
            ByRef Parameters As String)

        Parameters = LibraryMaster.GenericFunctions.Translate(Parameters, PRM_DEL, Chr(140))

        Dim aParam() As String = Split(Parameters, Chr(140))

        Try
            CloseDatabase()
            OpenDatabase()
        Catch ex As Exception
            ' Error while closing or opening the database, but ignore in case
        End Try

        If (frmSync Is Nothing = False) Then
            DisplayProgress(frmSync.lblSyncUpdate.Text, False)
        End If

        Try
            Select Case UCase(theFunction)
                Case "SYNCINIT"
                    InitSync(aParam(0), _
                            aParam(1))
                Case "ENDSYNC"
                    EndSync(CType(aParam(0), Integer), _
                            aParam(1))
                Case "CREATETABLE"
                    CreateTable(aParam(0), _
                            aParam(1), _
                            aParam(2))
                Case "DELETETABLE"
                    DeleteTable(aParam(0))
                Case "CLEARMODIFIEDBITS"
                    ClearModifiedBits(aParam(0), _
                            CType(aParam(1), Integer), _
                            aParam(2))
                Case "DELETERECORDS"
                    DeleteRecords(aParam(0), _
                            aParam(1))
                Case "GETMODIFIEDRECORDS"
                    GetModifiedRecords(aParam(0), _
                            aParam(1), aParam(2))
                Case "READRECORDS"
                    ReadRecords(aParam(0), _
                            aParam(1), _
                            aParam(2))
                Case "WRITERECORDS"
                    WriteRecords(aParam(0), _
                            aParam(1), _
                            aParam(2), _
                            CType(aParam(3), Integer), _
                            aParam(4))
            End Select

            Parameters = LibraryMaster.GenericFunctions.Pack(aParam, PRM_DEL)
        Catch ex As Exception
            EndSync(SYNC_ABORTED, ex.Message)
            theFunction = "ENDSYNC"
        End Try
    End Sub
End Class
