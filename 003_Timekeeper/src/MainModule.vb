' Starts the application and holds its shared table names, sizes, helper objects and forms. Main
' shows the splash and checks a per-user registry value for activation. It then calls GetUser,
' which opens or creates the local SQL Server CE database and the user table and loads the row
' keyed 'User' into globals. Main reads those globals to decide whether ChangeUser, EntryList or
' no form runs on the message loop.
Option Explicit On 

Imports LibraryMaster
Imports System.Data.SqlServerCe

Module MainModule

    ''' <summary>
    ''' These values are read from the executing assembly when the module is initialized, so they
    ''' need no setup call.
    ''' </summary>
    Public APP_NAME As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    Public APP_VERSION As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
    ''' <summary>
    ''' This path is built from the assembly's folder and name plus ".exe", rather than using
    ''' Location directly.
    ''' </summary>
    Public APP_EXECUTABLE As String = _
        System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) _
        & "\" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ".exe"

    'Timekeeper Table Names
    Public Const TK_CREATOR_CODE As String = "TmKp"
    Public Const LM_CREATOR_CODE As String = "HTLM"
    ''' <summary>
    ''' The company table takes the LM suffix and every other table takes the TK suffix, so
    ''' TBL_COMPANY is "Company_HTLM" and TBL_USER is "User_TmKp".
    ''' </summary>
    Public Const TBL_COMPANY As String = "Company_" & LM_CREATOR_CODE
    Public Const TBL_OPTIONS As String = "Options_" & TK_CREATOR_CODE
    Public Const TBL_EMPLOYEE As String = "Employee_" & TK_CREATOR_CODE
    Public Const TBL_CUSTOMER As String = "Customer_" & TK_CREATOR_CODE
    Public Const TBL_PROJECT As String = "Project_" & TK_CREATOR_CODE
    Public Const TBL_ACTIVITY As String = "Activity_" & TK_CREATOR_CODE
    Public Const TBL_DETAIL As String = "Detail_" & TK_CREATOR_CODE
    Public Const TBL_USER As String = "User_" & TK_CREATOR_CODE
    Public Const TBL_USERPROFILE As String = "UserProfile_" & TK_CREATOR_CODE

    'Timekeeper Misc Constants
    Public Const HOURS_DIGITS As Integer = 4
    Public Const HOURS_DECIMAL As Integer = 2
    Public Const UNITS_DIGITS As Integer = 5
    Public Const UNITS_DECIMAL As Integer = 3

    'Timekeeper Global Objects
    Public objDb As Database = New Database
    ''' <summary>
    ''' These helper objects are created once at module initialization and shared through these
    ''' globals.
    ''' </summary>
    Public objGrid As Grid = New Grid
    Public objGenFuncs As GenericFunctions = New GenericFunctions
    Public objFldMask As FieldMask = New FieldMask
    Public objReg As DeviceRegistry = New DeviceRegistry
    ''' <summary>
    ''' These two are only declared here; Main starts its own new EntryList and does not assign it
    ''' to frmEntryList.
    ''' </summary>
    Public frmEntryList As EntryList
    Public frmEntryDtl As EntryDetail
    'Forms
    Public frmSplash As Splash = New Splash
    Public frmAbout As About = New About
    Public frmSync As Sync = New Sync
    Public frmCstLookup As Lookup = New Lookup
    ''' <summary>
    ''' Each lookup variable gets its own Lookup instance, so the three are distinct objects.
    ''' </summary>
    Public frmPrjLookup As Lookup = New Lookup
    Public frmActLookup As Lookup = New Lookup

    'Timekeeper Global Variables
    Public gblnExitApplication As Boolean
    Public gblnUserExists As Boolean
    Public gblnCurrentUserExists As Boolean
    Public gstrCurrentUser As String
    Public gstrNewUser As String
    Public gstrNewPassword As String
    Public gblnRunChangeUser As Boolean
    Public gstrUsrTblKeyColumn As String

    Public Sub Main()
        frmSplash.Show()
        ' DoEvents lets the splash paint before the blocking registry and database work begins.
        Windows.Forms.Application.DoEvents()

        '************************************************
        ' Verify user has been activated.
        '************************************************
        Dim reg As String = DeviceRegistry.GetRegistryKey( _
            DeviceRegistry.HKEY_CURRENT_USER, _
            "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", _
            "1007368")
        ' An empty registry value means the device was never activated; Main then returns without
        ' Windows.Forms.Application.Run, so the app ends.
        If reg = "" Then
            MsgBox("This device has not been activated to synchronize with MAS 90 or MAS 200. " & _
            "Please activate this device via the Install PDA Application wizard.", MsgBoxStyle.Critical)
            frmSplash.Close()
        Else
            ' The flag is cleared before GetUser, so only a failure inside GetUser sets it to
            ' True.
            gblnExitApplication = False

            '************************************************
            ' Check User table and determine users.
            '************************************************
            GetUser()
            ' GetUser sets this flag when the database or the user table cannot be opened or
            ' created, so no form is run.
            If gblnExitApplication Then
                Windows.Forms.Application.ExitThread()
            ElseIf gblnUserExists = False Then
                MsgBox("No User selected. Please enter User Name and Password.", MsgBoxStyle.Exclamation)
                gblnExitApplication = True
                Windows.Forms.Application.Run(New Timekeeper.ChangeUser)
            ElseIf gblnRunChangeUser Then
                Dim prompt As String = "TK User has been entered on this device. Do you wish to change the TK User?"
                ' DefaultButton2 makes No the default button, so simply confirming the dialog
                ' keeps the existing setup and exits.
                Dim style As MsgBoxStyle = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo
                Dim title As String = "User Entered"
                Dim response As MsgBoxResult = MsgBox(prompt, style, title)
                If response = MsgBoxResult.Yes Then    ' User chose Yes.
                    gblnExitApplication = True
                    Windows.Forms.Application.Run(New Timekeeper.ChangeUser)
                Else    ' User chose No.
                    MsgBox("Please synchronize to get Timekeeper data on your device.", MsgBoxStyle.Information)
                    Windows.Forms.Application.ExitThread()
                End If
            Else
                'Continue
                Windows.Forms.Application.Run(New EntryList)
            End If
        End If
    End Sub

#Region "GetUser" 'AAAAAAAAAA nvarchar(10) PRIMARY KEY, RemoteUser nvarchar(15), Password nvarchar(24)  
    ''' <summary>
    ''' Opens the database and makes sure the user table and its 'User' row exist. It then sets
    ''' gstrCurrentUser, gstrNewUser and the three user flags that Main branches on.
    ''' </summary>
    Private Sub GetUser()
        gblnUserExists = False
        gblnCurrentUserExists = False

        '***********************************************
        'Open database connection, create if necessary.
        '***********************************************
        Try
            ' The connection is closed first, with any error ignored, so the following open works
            ' whether or not a connection was already open.
            Database.CloseDatabase()
        Catch Ex As Exception

        End Try
        Try
            ' A failed open is treated as a missing database file, which is created and opened. If
            ' that also fails, the exit flag is set and the method returns.
            Database.OpenDatabase()
        Catch Ex As Exception
            Try
                'Create database file
                Database.dbEngine.CreateDatabase()
                Database.OpenDatabase()
            Catch Exx As Exception
                MsgBox("Unable to create User table.", MsgBoxStyle.Critical)
                gblnExitApplication = True
                Exit Sub
            End Try
        End Try

        '***********************************************
        'Check for table existence, create if necessary.
        '***********************************************
        Dim strQuery As String
        'Check for table existence.
        Try
            ' A query against the table checks that it exists. Any exception, not only a missing
            ' table, leads to the create-and-seed path below.
            strQuery = "SELECT * FROM " & TBL_USER
            Dim cmdExist As New SqlCeCommand(strQuery, Database.dbConnection)
            Dim rdrExist As SqlCeDataReader = cmdExist.ExecuteReader
            rdrExist.Read()
            rdrExist.Close()
        Catch ex As Exception
            Try
                'CREATE the table.
                Dim cmdCreate As SqlCeCommand
                cmdCreate = Database.dbConnection.CreateCommand
                ' The key column is nvarchar(10), and the two name columns and two password
                ' columns match the parameter sizes used in the insert.
                cmdCreate.CommandText = "CREATE TABLE " & TBL_USER & " (" _
                    & "AAAAAAAAAA nvarchar(10) PRIMARY KEY" _
                    & ", RemoteUser nvarchar(15)" _
                    & ", Password nvarchar(24) " _
                    & ",NewRemoteUser nvarchar(15)" _
                    & ", NewRemoteUserPassword nvarchar(24))"
                cmdCreate.ExecuteNonQuery()
                'Create Cmd object
                Dim cmd As SqlCeCommand
                Dim strSql As String
                cmd = Database.dbConnection.CreateCommand
                ' The ? placeholders are positional, so values bind in the order the parameters
                ' are added. The names are used only to set each value.
                strSql = "INSERT INTO " & TBL_USER & " (" & _
                    "AAAAAAAAAA" & _
                    ",RemoteUser" & _
                    ",Password" & _
                    ",NewRemoteUser" & _
                    ",NewRemoteUserPassword" & _
                    ") VALUES (?,?,?,?,?)"
                With cmd
                    .CommandText = strSql
                    'Define parameters
                    .Parameters.Add(New SqlCeParameter( _
                        "AAAAAAAAAA", SqlDbType.NVarChar, 10))
                    .Parameters.Add(New SqlCeParameter( _
                        "RemoteUser", SqlDbType.NVarChar, 15))
                    .Parameters.Add(New SqlCeParameter( _
                        "Password", SqlDbType.NVarChar, 24))
                    .Parameters.Add(New SqlCeParameter( _
                        "NewRemoteUser", SqlDbType.NVarChar, 15))
                    .Parameters.Add(New SqlCeParameter( _
                        "NewRemoteUserPassword", SqlDbType.NVarChar, 24))
                    'Fill!
                    .Parameters.Item("AAAAAAAAAA").Value = "User"
                    ' The seed row has key "User" and empty strings in every other column. On a
                    ' new database GetUser therefore reads empty names, and Main sends the user to
                    ' ChangeUser.
                    .Parameters.Item("RemoteUser").Value = ""
                    .Parameters.Item("Password").Value = ""
                    .Parameters.Item("NewRemoteUser").Value = ""
                    .Parameters.Item("NewRemoteUserPassword").Value = ""
                    'Execute - Insert record
                    .ExecuteNonQuery()
                End With
            Catch exex As Exception
                MsgBox("Unable to create User table.", MsgBoxStyle.Critical)
                gblnExitApplication = True
                Exit Sub
            End Try
        End Try
        'Get key column name
        gstrUsrTblKeyColumn = Database.GetKeyColumnName(TBL_USER)
        '***********************************************
        'Get user data.
        '***********************************************
        Dim strSelect As String
        Dim rdrSelect As SqlCeDataReader
        Try
            ' The key column name comes from Database.GetKeyColumnName. The literal 'User' matches
            ' the seeded key.
            strSelect = "SELECT * FROM " & TBL_USER _
                & " WHERE " & gstrUsrTblKeyColumn & "='User'"
            Dim cmdSelect As New SqlCeCommand(strSelect, Database.dbConnection)
            rdrSelect = cmdSelect.ExecuteReader
            ' If no row matches, Read returns False and the Item access throws; the Catch then
            ' closes the reader and leaves both user strings unchanged.
            rdrSelect.Read()
            ' CStr throws on a DBNull column value, and the Catch below handles that the same way
            ' as a missing row.
            gstrCurrentUser = CStr(rdrSelect.Item("RemoteUser"))
            gstrNewUser = CStr(rdrSelect.Item("NewRemoteUser"))
            rdrSelect.Close()
        Catch exe As Exception
            If Not rdrSelect Is Nothing Then rdrSelect.Close()
        End Try

        ' Worked cases: if current is "A", both CurrentUserExists and UserExists become True and
        ' Main runs EntryList. If current is "" and new is "B", only UserExists and RunChangeUser
        ' become True and Main asks whether to change user. If both are "", every flag stays
        ' False.
        If gstrCurrentUser <> "" Then
            gblnCurrentUserExists = True
        End If
        If gstrCurrentUser <> "" Or gstrNewUser <> "" Then
            gblnUserExists = True
        End If
        ' gblnRunChangeUser is only ever set here and is never cleared in this module.
        If gstrCurrentUser = "" And gstrNewUser <> "" Then
            gblnRunChangeUser = True
        End If

    End Sub
#End Region
End Module
