Imports LibraryMaster
Imports System.Data.SqlServerCe
Imports System.ComponentModel
Imports Microsoft.WindowsCE.Forms

''' <summary>
''' Lists the current company's time entry rows in a grid and opens the detail, summary, sync,
''' change-user and about forms from there. On load it opens the database and collects the company
''' codes whose Options table can be read, creating any missing Detail table along the way. It then
''' reads or creates the single user profile row to restore the last company, sort code and
''' view-name flag, and calls LoadEntryList. LoadData reloads employee, option and key-column
''' settings into shared fields only when the company changes, then CreateDataSet refills the shared
''' DataSet table the grid is bound to. Load failures set gblnExitApplication, which callers check
''' afterwards to end the thread, and the profile is written back on load and again on close.
''' </summary>
Public Class EntryList

    ''' <summary>
    ''' Shared so other forms can reach the bound table; the code-view and name-view tables live
    ''' side by side in it under different names.
    ''' </summary>
    Public Shared gds As DataSet = New DataSet
    Dim frmEntrSumm As New EntrySummary
    Dim frmChangeUser As New ChangeUser
    ''' <summary>
    ''' True while LoadData runs, so the company combo handler does not start a second load in the
    ''' middle of one.
    ''' </summary>
    Dim blnLoadingList As Boolean
    ''' <summary>
    ''' Company codes in Company_HTLM order, limited to those whose Options table could be read;
    ''' element 0 is the fallback company when the profile holds none.
    ''' </summary>
    Dim strCompaniesArr() As String
    ''' <summary>
    ''' Company whose employee, options and key-column settings are already loaded; it starts as
    ''' Nothing, so the first LoadData always loads them.
    ''' </summary>
    Dim strPrevCompany As String
    ''' <summary>
    ''' When True the list joins the Customer table and shows the customer name instead of the code;
    ''' saved as the profile's ViewName bit.
    ''' </summary>
    Dim blnOptViewName As Boolean
    Dim intCtr As Integer
    ''' <summary>
    ''' gintTotRows is the row count after each refill; gintRowNumber is the grid row of the chosen
    ''' entry, or 0 for a new one.
    ''' </summary>
    Public Shared gintTotRows, gintRowNumber As Integer
    ''' <summary>
    ''' One-letter sort code, D, T or C, saved in the profile's SortBy column and read by
    ''' CreateDataSet.
    ''' </summary>
    Public Shared gstrSortByCode As String
    Dim strSortBy, strCommand As String
    Public Shared gblnSelRec, gblnNewRec As Boolean
    Public Shared gstrCompany, gstrOptPostToTB, gstrOptPostToT2 As String
    Public Shared gstrOptRequireProject As String          'TK1.0.4
    Public Shared gstrOptEmpLbl, gstrOptCstLbl, gstrOptPrjLbl, gstrOptActLbl As String
    Public Shared gstrEOptReimbursementLink, gstrEOptTimeEntryFormat As String
    Public Shared gstrEmpTblKeyColumn, gstrCstTblKeyColumn, gstrPrjTblKeyColumn As String
    Public Shared gstrActTblKeyColumn, gstrDtlTblKeyColumn As String
    ''' <summary>
    ''' Set in Load from the two posting options.
    ''' </summary>
    Public Shared gdblMaxAmount As Double
    ''' <summary>
    ''' Name of the DataTable in gds that the grid is currently bound to.
    ''' </summary>
    Public Shared strDatasetName As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Flags a new record at row 0 so the detail form loads empty, creating that form on first use,
    ''' then swaps it in for this one.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        gblnNewRec = True
        gintRowNumber = 0
        If frmEntryDtl Is Nothing Then
            frmEntryDtl = New EntryDetail()
        End If
        frmEntryDtl.LoadEntryDetail()
        frmEntryDtl.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Reads the Employee row linked to the current remote user, with Nothing passed as an empty
    ''' string, and keeps two of its options in shared fields.
    ''' </summary>
    Private Sub GetEmployee()
        'TK1.1.45: changed resource from Company to Employee + User
        Dim objSqlCeDataReader As SqlCeDataReader
        Try
            Dim objSqlCeCmd As SqlCeCommand
            Dim sqlString As String
            sqlString = "SELECT * FROM " & gstrCompany & "_Employee_TmKp WHERE RemoteUser = ?"
            objSqlCeCmd = New SqlCeCommand(sqlString, dbConnection)
            objSqlCeCmd.Parameters.Add(New SqlCeParameter("RemoteUser", If(gstrCurrentUser, "")))
            objSqlCeDataReader = objSqlCeCmd.ExecuteReader()
            ' The result of Read is not checked, so when no row matches, reading a column throws
            ' and the inner Try reports a broken user-employee link.
            objSqlCeDataReader.Read()
            'Timekeeper.1.1.45: check if user-employee link is set up properly:
            Try
                ' The comparison is there only to touch the column, so that a missing row raises
                ' an error here.
                If objSqlCeDataReader("EmployeeCode") <> Nothing Then
                End If
            Catch ex As Exception
                MsgBox("Invalid remote user-employee link. Please perform a synchronization.", MsgBoxStyle.Critical)
                gblnExitApplication = True
                objSqlCeDataReader.Close()
                Exit Sub
            End Try
            gstrEOptReimbursementLink = objSqlCeDataReader("ReimbursementLink")
            gstrEOptTimeEntryFormat = objSqlCeDataReader("TimeEntryFormat")
            objSqlCeDataReader.Close()

        Catch ex As Exception
            ' The reader is declared outside the Try so that it can be closed here if it was
            ' opened before the failure.
            If Not objSqlCeDataReader Is Nothing Then objSqlCeDataReader.Close()
            MsgBox("Unable to access Employee table. Please perform a synchronization.", MsgBoxStyle.Critical)
            gblnExitApplication = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first row of the company's Options table into shared fields; any failure sets the
    ''' exit flag for LoadData to see.
    ''' </summary>
    Private Sub GetOptions()
        Try
            Dim sqlString As String
            sqlString = "SELECT * FROM " & gstrCompany & "_Options_TmKp"
            Dim objSqlCeCmd As New SqlCeCommand(sqlString, dbConnection)
            Dim objSqlCeDataReader As SqlCeDataReader = objSqlCeCmd.ExecuteReader()
            objSqlCeDataReader.Read()
            gstrOptPostToTB = objSqlCeDataReader("PostToTB")
            gstrOptPostToT2 = objSqlCeDataReader("PostToT2")
            gstrOptRequireProject = objSqlCeDataReader("RequireProject")      'TK1.0.4
            ' The four labels are fixed text whatever the table holds; the sort combo and its
            ' handler both match against gstrOptCstLbl.
            gstrOptEmpLbl = "Employee"      'TK1.1.41.2: temporary
            gstrOptCstLbl = "Customer"      'TK1.0.5: temporary
            gstrOptPrjLbl = "Project"
            gstrOptActLbl = "Activity"      'TK1.0.5: temporary
            objSqlCeDataReader.Close()

        Catch ex As Exception
            MsgBox("Unable to access Options table. Please perform a synchronization.", MsgBoxStyle.Critical)
            gblnExitApplication = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds the list query from the view flag and sort code, then refills the matching table in
    ''' gds. For example, view-name on with code C gives ORDER BY c.Name and table
    ''' DetailTableViewName. If the code is none of D, T or C, strOrderBy stays Nothing, which
    ''' concatenates as empty, so no ORDER BY is added.
    ''' </summary>
    Public Sub CreateDataSet()
        Dim strOrderBy As String
        If blnOptViewName Then
            Select Case gstrSortByCode
                Case "D"
                    strOrderBy = " ORDER BY e.WIPDate"
                Case "T"
                    strOrderBy = " ORDER BY e.Type"
                Case "C"
                    strOrderBy = " ORDER BY c.Name"
            End Select
            ' The id column comes first so that grid column 0 always holds the entry key that
            ' MouseUp reads.
            strCommand = "SELECT e.AAAAAAAAAAAAAAAAAAAAAAAAAAAAAA, e.WIPDate, e.Type, c.Name FROM " & gstrCompany & "_Detail_TmKp e," & gstrCompany & "_Customer_TmKp c WHERE e.CustomerCode = c.CustomerCode" & strOrderBy
            strDatasetName = "DetailTableViewName"
        Else
            Select Case gstrSortByCode
                Case "D"
                    strOrderBy = " ORDER BY WIPDate"
                Case "T"
                    strOrderBy = " ORDER BY Type"
                Case "C"
                    strOrderBy = " ORDER BY CustomerCode"
            End Select
            strCommand = "SELECT AAAAAAAAAAAAAAAAAAAAAAAAAAAAAA, WIPDate, Type, CustomerCode FROM " & gstrCompany & "_Detail_TmKp" & strOrderBy
            strDatasetName = "DetailTable"
        End If

        Dim adpCommand As New SqlCeDataAdapter(strCommand, dbConnection)
        ' The first Fill creates the table if it is absent; Clear and the second Fill then leave
        ' exactly the rows of this query, not earlier rows plus new ones.
        adpCommand.Fill(gds, strDatasetName)
        gds.Tables(strDatasetName).Clear()
        adpCommand.Fill(gds, strDatasetName)

        Try
            ' Selecting row 0 throws when the list is empty; that error is ignored.
            grdEntryList.Select(0)
        Catch ex As Exception
        End Try
        gintTotRows = gds.Tables(strDatasetName).Rows.Count

    End Sub

    ''' <summary>
    ''' Loads company-specific settings when the company has changed, then rebuilds the data table
    ''' and restyles the grid.
    ''' </summary>
    Private Sub LoadData()
        blnLoadingList = True
        If gstrCompany <> strPrevCompany Then

            ' On failure it leaves before strPrevCompany is updated, so the next call tries this
            ' company's settings again.
            GetEmployee()
            If gblnExitApplication Then
                Exit Sub
            End If

            GetOptions()
            If gblnExitApplication Then
                Exit Sub
            End If

            strPrevCompany = gstrCompany
            ' The sync form is told which company it now works on.
            With frmSync
                .ModCreatorCode = TK_CREATOR_CODE
                .CompanyCode = gstrCompany
            End With

            ' Key column names are looked up per table; the Detail one is used by the row lookup
            ' in MouseUp.
            gstrEmpTblKeyColumn = GetKeyColumnName(gstrCompany & "_Employee_TmKp")
            gstrCstTblKeyColumn = GetKeyColumnName(gstrCompany & "_Customer_TmKp")
            gstrPrjTblKeyColumn = GetKeyColumnName(gstrCompany & "_Project_TmKp")
            gstrActTblKeyColumn = GetKeyColumnName(gstrCompany & "_Activity_TmKp")
            gstrDtlTblKeyColumn = GetKeyColumnName(gstrCompany & "_Detail_TmKp")
        End If
        CreateDataSet()

        'Setup datagrid information
        With grdEntryList
            ' The grid stays hidden while it is rebound and restyled, and is shown again once the
            ' widths are set.
            .Visible = False
            .DataSource = gds.Tables(strDatasetName)
            .RowHeadersVisible = False
            .ColumnHeadersVisible = False
            .Font = New Font("Tahoma", 9, FontStyle.Regular)
        End With

        'Open dataset in datagrid
        Grid.SetBackgroundColor(grdEntryList, Color.White)
        ' The mapping name must equal the bound DataTable's name or the style and widths below do
        ' not apply.
        Dim grdEntryListTableStyle As New DataGridTableStyle With {.MappingName = strDatasetName}

        'Setup datagrid style and column widths
        With grdEntryList
            .TableStyles.Clear()
            .TableStyles.Add(grdEntryListTableStyle)
            ' Column 0, the entry id, gets width 0, so it is hidden but still readable through
            ' Item(row, 0); the visible columns total 73 + 30 + 126 = 229 pixels.
            .TableStyles(strDatasetName).GridColumnStyles(0).Width = 0
            .TableStyles(strDatasetName).GridColumnStyles(1).Width = 73
            .TableStyles(strDatasetName).GridColumnStyles(2).Width = 30
            .TableStyles(strDatasetName).GridColumnStyles(3).Width = 126
            .Visible = True
        End With

        'PTK 1.01 Prevent additional error handling when updating the datagrid on the Entry Detail form
        Try
            ' Selected again after the styles are replaced; an empty list throws here and the
            ' error is ignored.
            grdEntryList.Select(0)
        Catch ex As Exception
        End Try

        btnNew.Focus()

        blnLoadingList = False

    End Sub

    ''' <summary>
    ''' Registers this instance as frmEntryList, reloads, and clears the new-record flag left by the
    ''' New button.
    ''' </summary>
    Public Sub LoadEntryList()
        frmEntryList = Me
        LoadData()
        gblnNewRec = False
        iplSIP.Enabled = False
    End Sub

    ''' <summary>
    ''' Opens the tapped entry by reading the hidden id of the current row, fetching its Detail row
    ''' and copying every field into the detail form before showing it.
    ''' </summary>
    Private Sub grdEntryList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdEntryList.MouseUp
        Dim sqlcmd As SqlCeCommand
        Dim sqldtr As SqlCeDataReader
        Dim sqlString As String
        Dim strEntryID As String
        Try
            ' With no current cell, for example on an empty grid, this throws and the tap is
            ' ignored.
            strEntryID = grdEntryList.Item(grdEntryList.CurrentCell.RowNumber, 0)
        Catch ex As Exception
            Exit Sub
        End Try
        Grid.HighlightRow(grdEntryList, e)
        If frmEntryDtl Is Nothing Then
            frmEntryDtl = New EntryDetail()
        End If
        gintRowNumber = grdEntryList.CurrentCell.RowNumber
        ' Uses the Detail key column found in LoadData; the id goes through CInt, so it must be
        ' numeric.
        sqlString = "SELECT * FROM " & gstrCompany & "_Detail_TmKp WHERE " & gstrDtlTblKeyColumn & "=?"
        sqlcmd = New SqlCeCommand(sqlString, dbConnection)
        sqlcmd.Parameters.Add(New SqlCeParameter("EntryID", CInt(strEntryID)))
        sqldtr = sqlcmd.ExecuteReader()
        ' The result of Read is not checked, so an id with no matching row fails on the first
        ' column read below.
        sqldtr.Read()
        With frmEntryDtl
            .gintEntryID = sqldtr("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAA")
            .gstrCustomer = sqldtr("CustomerCode")
            .gstrProject = sqldtr("ProjectCode")
            .gstrActivity = sqldtr("ActivityCode")
            .gdtmDate = sqldtr("WIPDate")
            .gstrBillingOption = sqldtr("BillingOption")
            .gstrReimbursable = sqldtr("Reimbursable")
            .gdblUnits = sqldtr("Units")
            .gdblBillingRate = sqldtr("BillingRate")
            .gdblAmount = sqldtr("Amount")
            .gstrNotes = sqldtr("Notes")
            .gstrType = sqldtr("Type")
        End With
        sqldtr.Close()
        ' The fields must be set before LoadEntryDetail so that it loads this entry rather than a
        ' blank one.
        frmEntryDtl.LoadEntryDetail()
        frmEntryDtl.Show()
        Me.Hide()
    End Sub

    Private Sub mnuEntrySummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntrySummary.Click
        frmEntrSumm.LoadEntrySummary()
        frmEntrSumm.Show()
    End Sub

    Private Sub mnuViewName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewName.Click
        ' The menu check mark and the flag flip together so they stay in step.
        mnuViewName.Checked = Not mnuViewName.Checked
        blnOptViewName = Not blnOptViewName
        ' The company is unchanged, so LoadData skips the settings and only rebinds to the other
        ' table.
        LoadEntryList()
    End Sub

    Private Sub mnuSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSync.Click
        'PTK 1.01 Added this code here to call Sync's loadsync routine and show Sync
        frmSync.LoadSync()
        frmSync.Show()
    End Sub

    Private Sub mnuChangeUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeUser.Click
        frmChangeUser.LoadChangeUser()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.LoadAbout()
        frmAbout.Show()
    End Sub

    ''' <summary>
    ''' LoadData sees the new company through strPrevCompany and reloads that company's settings.
    ''' </summary>
    Private Sub cboCompany_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCompany.SelectedIndexChanged
        'Change the company code.
        gstrCompany = cboCompany.Text
        'Exit the following if the dataset is currently being loaded.
        If blnLoadingList = False Then
            LoadEntryList()
            ' A company that cannot be loaded ends the application, as it does at start.
            If gblnExitApplication Then Windows.Forms.Application.ExitThread()
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the profile table exists, reads the last company, sort code and view flag from
    ''' it, then saves them back; False tells Load to end the app.
    ''' </summary>
    Private Function GetUserProfile() As Boolean
        'Show user's company, sort by option, and view name settings.
        Try
            Dim sqlcmd As SqlCeCommand
            sqlcmd = dbConnection.CreateCommand()
            sqlcmd.CommandText = "SELECT * FROM UserProfile_TmKp"
            ' Run only to test whether the table exists; any error is taken to mean it is missing.
            sqlcmd.ExecuteNonQuery()
        Catch ex As Exception
            'If table doesn't exist create it.
            Try
                Dim sqlcmdCreateUserProfile As SqlCeCommand = dbConnection.CreateCommand()
                ' Created with one default row keyed "User": no company, sort code D, view-name
                ' off.
                sqlcmdCreateUserProfile.CommandText = "CREATE TABLE UserProfile_TmKp(AAAAAAAAAA nvarchar(10) PRIMARY KEY, LastCompany nvarchar(3), SortBy nvarchar(1), ViewName bit)"
                sqlcmdCreateUserProfile.ExecuteNonQuery()

                Dim sqlcmdAddToUserProfile As SqlCeCommand = dbConnection.CreateCommand()
                With sqlcmdAddToUserProfile
                    .CommandText = "INSERT INTO UserProfile_TmKp (AAAAAAAAAA,LastCompany,SortBy,ViewName) VALUES (?,?,?,?)"
                    .Parameters.Add(New SqlCeParameter("AAAAAAAAAA", SqlDbType.NVarChar, 10))
                    .Parameters.Add(New SqlCeParameter("LastCompany", SqlDbType.NVarChar, 3))
                    .Parameters.Add(New SqlCeParameter("SortBy", SqlDbType.NVarChar, 1))
                    .Parameters.Add(New SqlCeParameter("ViewName", SqlDbType.Bit, 0))
                    .Parameters("AAAAAAAAAA").Value = "User"
                    .Parameters("LastCompany").Value = ""
                    .Parameters("SortBy").Value = "D"   'TK1.2.10
                    .Parameters("ViewName").Value = 0
                    .ExecuteNonQuery()
                End With
            Catch ex2 As Exception
                MsgBox("Unable to create User Profile table.", MsgBoxStyle.Critical)
                Return False
            End Try
        End Try
        'Get user profile information.
        Try
            Dim sqlString As String
            sqlString = "SELECT * FROM UserProfile_TmKp"
            Dim objSqlCeCmd As New SqlCeCommand(sqlString, dbConnection)
            Dim objSqlCeDataReader As SqlCeDataReader = objSqlCeCmd.ExecuteReader()
            ' Only the first row is read; the update always targets the "User" key.
            objSqlCeDataReader.Read()
            gstrCompany = objSqlCeDataReader("LastCompany")
            gstrSortByCode = objSqlCeDataReader("SortBy")
            blnOptViewName = objSqlCeDataReader("ViewName")
            mnuViewName.Checked = blnOptViewName
            objSqlCeDataReader.Close()
            'If the user does not have a company then set it to the 1st element of the array.
            If Trim(gstrCompany) = "" Then
                Try
                    gstrCompany = strCompaniesArr(0)
                Catch ex As Exception
                    MsgBox("Please perform a synchronization operation before using Timekeeper.", MsgBoxStyle.Critical)
                    Return False
                End Try
            End If
            UpdateUserProfile()
            Return True
        Catch ex As Exception
            MsgBox("Unable to access User Profile table.", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the current company, sort code and view flag to the "User" row, with Nothing strings
    ''' sent as empty and the Boolean sent as 0 or 1. A failure only shows a message.
    ''' </summary>
    Private Sub UpdateUserProfile()
        Dim sqlcmdUpdateUserProfile As SqlCeCommand = dbConnection.CreateCommand()
        Dim ViewName As Integer = 0
        If blnOptViewName Then
            ViewName = 1
        End If
        With sqlcmdUpdateUserProfile
            'TK1.0.6: Key Code for User record is 'User'
            .CommandText = "UPDATE UserProfile_TmKp SET AAAAAAAAAA = 'User', LastCompany = ?, SortBy = ?, ViewName = ? WHERE AAAAAAAAAA = 'User'"
            .Parameters.Add(New SqlCeParameter("LastCompany", SqlDbType.NVarChar))
            .Parameters.Add(New SqlCeParameter("SortBy", SqlDbType.NVarChar))
            .Parameters.Add(New SqlCeParameter("ViewName", SqlDbType.Bit))
            .Parameters("LastCompany").Value = If(gstrCompany, "")
            .Parameters("SortBy").Value = If(gstrSortByCode, "")
            .Parameters("ViewName").Value = ViewName
            Try
                .ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Unable to update User Profile.", MsgBoxStyle.Critical)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Opens the database, builds the usable company list, restores the profile, loads the list,
    ''' then fills the company and sort combos and sets up the About and Sync forms.
    ''' </summary>
    Private Sub EntryList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'TK1.1.8
        MinimizeBox = False

        'Close the database connection.
        Try
            ' Any error from closing is ignored, so opening starts from a closed connection.
            CloseDatabase()
        Catch ex As Exception
        End Try
        'Open the database connection.
        Try
            OpenDatabase()
        Catch ex As Exception
            MsgBox("Please perform a synchronization operation before using Timekeeper.", MsgBoxStyle.Critical)
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End Try
        'Determine if any company tables exist
        Dim strSql As String = "SELECT * FROM Company_HTLM ORDER BY CompanyCode"
        Dim sqlcmd As SqlCeCommand = New SqlCeCommand(strSql, dbConnection)
        Dim sqldr As SqlCeDataReader = sqlcmd.ExecuteReader()
        Dim sqldrOptions As SqlCeDataReader = Nothing
        Dim intTotalCompanies As Integer = 0
        ' A company whose Options query fails falls to the outer Catch and is left out of the
        ' array and the combo.
        Do While sqldr.Read
            Try
                'Make sure that it is a company table
                Dim strSqlOptions As String = "SELECT * FROM " & sqldr("CompanyCode") & "_Options_TmKp"
                Dim sqlcmdOptions As SqlCeCommand = New SqlCeCommand(strSqlOptions, dbConnection)
                sqldrOptions = sqlcmdOptions.ExecuteReader()
                sqldrOptions.Read()
                sqldrOptions.Close()
                ' The array grows by one for each usable company; after two of them, UBound is 1.
                ReDim Preserve strCompaniesArr(intTotalCompanies)
                strCompaniesArr(intTotalCompanies) = sqldr("CompanyCode")
                intTotalCompanies += 1
                'Make sure that the Detail table required for Entry List
                Try
                    Dim sqlcmdDetail As SqlCeCommand = dbConnection.CreateCommand()
                    sqlcmdDetail.CommandText = "SELECT * FROM " & sqldr("CompanyCode") & "_Detail_TmKp"
                    sqlcmdDetail.ExecuteNonQuery()
                Catch ex As Exception
                    Try
                        Dim sqlcmdDetailCreate As SqlCeCommand = dbConnection.CreateCommand()
                        'TK1.0.6: include Modified column in Detail table
                        sqlcmdDetailCreate.CommandText = "CREATE TABLE " & sqldr("CompanyCode") & "_Detail_TmKp(AAAAAAAAAAAAAAAAAAAAAAAAAAAAAA int IDENTITY(0,1) PRIMARY KEY, CustomerCode nvarchar(30), ProjectCode nvarchar(30), ActivityCode nvarchar(30), WIPDate datetime, BillingOption nvarchar(1), Reimbursable nvarchar(1), Units float, BillingRate float, Amount float, Notes ntext, Type nvarchar(1), " & MODIFIED_COL_NAME & " " & MODIFIED_COL_TYPE & ")"
                        sqlcmdDetailCreate.ExecuteNonQuery()
                    Catch ex2 As Exception
                        MsgBox("Unable to create Detail table.", MsgBoxStyle.Critical)
                        Windows.Forms.Application.ExitThread()
                        Exit Sub
                    End Try
                End Try
            Catch ex As Exception
            End Try
        Loop
        sqldr.Close()
        ' Closes the last Options reader in case an error left it open.
        If sqldrOptions IsNot Nothing Then
            sqldrOptions.Close()
        End If

        If intTotalCompanies = 0 Then
            MsgBox("Please perform a synchronization operation before using Timekeeper.", MsgBoxStyle.Critical)
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End If

        'Set up User Profile Table and update.
        If GetUserProfile() = False Then
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End If
        ' The form is shown and the splash closed before the list is loaded.
        Me.Show()
        frmSplash.Close()
        LoadEntryList()
        'PTK 1.01 Now find out if LoadEntryList failed, and if so exit.
        If gblnExitApplication Then
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End If
        'Populate company code combo box.
        Try
            cboCompany.Items.Clear()
            ' Items are added after LoadEntryList, so setting SelectedIndex fires the combo
            ' handler; blnLoadingList is False by then, so the list is loaded once more for the
            ' same company.
            For intCtr = LBound(strCompaniesArr) To UBound(strCompaniesArr)
                cboCompany.Items.Add(strCompaniesArr(intCtr))
            Next

            'Select the last Company that the user was working with.
            For intCtr = 0 To cboCompany.Items.Count - 1
                If cboCompany.Items(intCtr) = gstrCompany Then
                    cboCompany.SelectedIndex = intCtr
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Unable to load Timekeeper Companies.", MsgBoxStyle.Critical)
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End Try

        ' The third item uses the customer label from GetOptions, and the sort handler matches the
        ' same value.
        cboSortBy.Items.Add("Date")
        cboSortBy.Items.Add("Type")
        cboSortBy.Items.Add(gstrOptCstLbl)

        Try
            For intCtr = 0 To cboSortBy.Items.Count
                ' Maps the saved code to item text; selecting the item fires the sort handler,
                ' which refills the table with the same code.
                Select Case gstrSortByCode
                    Case "D"
                        strSortBy = "Date"
                    Case "T"
                        strSortBy = "Type"
                    Case "C"
                        strSortBy = gstrOptCstLbl
                End Select
                If cboSortBy.Items(intCtr) = strSortBy Then
                    cboSortBy.SelectedIndex = intCtr
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Unable to set the default Sort By option.", MsgBoxStyle.Critical)
        End Try

        ' With either posting option set to "Y" the limit is 9999999.99; otherwise it is
        ' 99999999.99.
        If gstrOptPostToTB = "Y" Or gstrOptPostToT2 = "Y" Then
            gdblMaxAmount = 9999999.99
        Else
            gdblMaxAmount = 99999999.99
        End If

        'Initialize the information to be displayed on the About form.
        With frmAbout
            .AppName = APP_NAME
            ' The logo image is handed over before picLogo is hidden at the end of Load.
            .AppLogo = frmEntryList.picLogo.Image
            .AppVersion = APP_VERSION
            .AppExecutable = APP_EXECUTABLE
        End With

        'Initialize the information to be displayed on the Sync form.
        With frmSync
            .AppName = APP_NAME
            .AppLogo = frmEntryList.picLogo.Image
            .AppVersion = APP_VERSION
            .AppExecutable = APP_EXECUTABLE
        End With
        picLogo.Visible = False
    End Sub

    Private Sub EntryList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing the form saves the profile and shuts down through ExitApplication.
        ExitApplication()
    End Sub

    Public Sub ExitApplication()
        ' The profile is saved while the connection is still open, before CloseDatabase.
        UpdateUserProfile()
        CloseDatabase()
        Windows.Forms.Application.ExitThread()
    End Sub

    Private Sub cboSortBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSortBy.SelectedIndexChanged
        ' Maps the item text back to a sort code, then refills the bound table only; the company
        ' settings and grid styles stay as they are.
        Select Case cboSortBy.Text
            Case "Date"
                gstrSortByCode = "D"
            Case "Type"
                gstrSortByCode = "T"
            Case gstrOptCstLbl
                gstrSortByCode = "C"
        End Select
        CreateDataSet()
    End Sub
End Class
