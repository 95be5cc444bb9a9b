' Records a new remote user name and password in the single 'User' row of User_TmKp, and offers a
' menu command that drops every per-company table and the user tables. It works through globals
' shared with other code: dbConnection, gstrUsrTblKeyColumn, gstrNewUser/gstrNewPassword, and
' flags that decide whether leaving the form ends the application thread or only hides it. Load
' calls LoadChangeUser, which can be called again later to reshow the hidden form with its fields
' refilled. Giving focus to either text box enables the input panel, and its EnabledChanged
' handler moves the buttons so they stay visible above it.
Imports System.Data.SqlServerCe
Imports LibraryMaster

Public Class ChangeUser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private objEditMenu As New EditMenu

    ''' <summary>
    ''' Validates both fields, keeps the existing RemoteUser and Password, and writes the entered
    ''' values to NewRemoteUser and NewRemoteUserPassword, so the current credentials are not
    ''' replaced here.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' The trimmed values go into globals so that LoadChangeUser can put the user name back
        ' into txtNewUser the next time the form is shown.
        gstrNewUser = Trim(txtNewUser.Text)
        gstrNewPassword = Trim(txtNewPassword.Text)
        Dim strErrorMessage As String
        Dim ctlError As Windows.Forms.Control
        ' Both blank gives the combined message with focus on the user box; only a blank password
        ' moves focus to the password box.
        If gstrNewUser = "" And gstrNewPassword = "" Then
            strErrorMessage = "Please enter User Name and Password."
            ctlError = txtNewUser
        ElseIf gstrNewUser = "" Then
            strErrorMessage = "Please enter User Name."
            ctlError = txtNewUser
        ElseIf gstrNewPassword = "" Then
            strErrorMessage = "Please enter Password."
            ctlError = txtNewPassword
        End If
        ' When both fields are filled, strErrorMessage stays Nothing, and VB compares Nothing as
        ' equal to "", so validation passes.
        If strErrorMessage <> "" Then
            MsgBox(strErrorMessage, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            ctlError.Focus()
            Exit Sub
        End If
        Dim blnHasRecords As Boolean = True
        Dim strSql As String
        Dim dbCommand As SqlCeCommand
        Dim dbReader As SqlCeDataReader
        Dim strRemoteUser As String
        Dim strPassword As String
        ' Any exception here, including an empty table where Read returns False and the column
        ' lookup then throws, makes the code INSERT a new row instead of updating.
        Try
            strSql = "SELECT * FROM User_TmKp"
            dbCommand = New SqlCeCommand(strSql, dbConnection)
            dbReader = dbCommand.ExecuteReader
            ' Only the first row is read; the table is expected to hold the one row keyed 'User'.
            dbReader.Read()
            strRemoteUser = dbReader("RemoteUser")
            strPassword = dbReader("Password")
            dbReader.Close()
        Catch ex As Exception
            If Not dbReader Is Nothing Then dbReader.Close()
            blnHasRecords = False
        End Try
        Dim dbExecuteCommand As SqlCeCommand
        dbExecuteCommand = dbConnection.CreateCommand
        If blnHasRecords Then
            ' The key column name comes from a global and is concatenated into the SQL, while the
            ' user values are passed as parameters.
            dbExecuteCommand.CommandText = "UPDATE User_TmKp SET " & gstrUsrTblKeyColumn & " = 'User', " _
                & "RemoteUser = @RemoteUser, " _
                & "Password = @Password, " _
                & "NewRemoteUser = @NewRemoteUser, " _
                & "NewRemoteUserPassword = @NewRemoteUserPassword WHERE " & _
                gstrUsrTblKeyColumn & "='User'"
        Else
            dbExecuteCommand.CommandText = "INSERT INTO User_TmKp (" & gstrUsrTblKeyColumn & ", " _
                & "RemoteUser, " _
                & "Password, " _
                & "NewRemoteUser, " _
                & "NewRemoteUserPassword) VALUES('User', " _
                & "@RemoteUser, " _
                & "@Password, " _
                & "@NewRemoteUser, " _
                & "@NewRemoteUserPassword)"
        End If
        ' If(x, "") turns Nothing into an empty string, so when no row was read the old RemoteUser
        ' and Password are written as "".
        dbExecuteCommand.Parameters.Add(New SqlCeParameter("@RemoteUser", If(strRemoteUser, "")))
        dbExecuteCommand.Parameters.Add(New SqlCeParameter("@Password", If(strPassword, "")))
        dbExecuteCommand.Parameters.Add(New SqlCeParameter("@NewRemoteUser", If(gstrNewUser, "")))
        dbExecuteCommand.Parameters.Add(New SqlCeParameter("@NewRemoteUserPassword", If(gstrNewPassword, "")))
        Try
            ' A failed write shows a message and ends the application thread, not just this form.
            dbExecuteCommand.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Unable to update User table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            Windows.Forms.Application.ExitThread()
            Exit Sub
        End Try
        ' When no user existed before, or the form was started to change the user, the user is
        ' told to synchronize and the thread is ended; execution still continues to the check
        ' below.
        If Not gblnUserExists Or gblnRunChangeUser Then
            'called from sync program
            MsgBox("Please synchronize to get Timekeeper data on your device.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            Windows.Forms.Application.ExitThread()
        End If
        If gblnExitApplication Then
            Windows.Forms.Application.ExitThread()
        Else
            ' The input panel is disabled before hiding so the buttons are back at their lower
            ' position when the form is shown again.
            iplSIP.Enabled = False
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved; the form exits or hides exactly as the Closing handler does.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        iplSIP.Enabled = False
        If gblnExitApplication Then
            Windows.Forms.Application.ExitThread()
        Else
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The confirmation defaults to No. Closing and reopening the connection comes before the
    ''' company list is read from Company_HTLM.
    ''' </summary>
    Private Sub mnuDeleteDatabases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteDatabases.Click
        Dim intReturnCode As MsgBoxResult
        intReturnCode = MsgBox("All application data will be lost." & vbCrLf & vbCrLf _
            & "Do you wish to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, "Delete Databases")
        If intReturnCode = MsgBoxResult.Yes Then
            Dim blnSuccess As Boolean
            Dim blnError As Boolean
            Dim strSql As String
            Dim dbCommand As SqlCeCommand
            Dim dbExecuteCommand As SqlCeCommand
            Dim dbReader As SqlCeDataReader
            Try
                CloseDatabase()
                OpenDatabase()
                ' One command object is reused for every DROP while the reader over Company_HTLM
                ' stays open.
                dbExecuteCommand = dbConnection.CreateCommand
                strSql = "SELECT * FROM Company_HTLM"
                dbCommand = New SqlCeCommand(strSql, dbConnection)
                dbReader = dbCommand.ExecuteReader

                While dbReader.Read
                    Try
                        blnSuccess = True
                        ' If a company's Options table cannot be dropped, the remaining tables for
                        ' that company are skipped silently and the loop moves on.
                        dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Options_TmKp"
                        dbExecuteCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        blnSuccess = False
                    End Try
                    If blnSuccess Then
                        Try
                            dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Employee_TmKp"
                            dbExecuteCommand.ExecuteNonQuery()

                            dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Customer_TmKp"
                            dbExecuteCommand.ExecuteNonQuery()

                            dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Project_TmKp"
                            dbExecuteCommand.ExecuteNonQuery()

                            dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Activity_TmKp"
                            dbExecuteCommand.ExecuteNonQuery()

                            dbExecuteCommand.CommandText = "DROP TABLE " & dbReader("CompanyCode") & "_Detail_TmKp"
                            dbExecuteCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox("Failed to delete all application data.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                            blnError = True
                        End Try
                    End If
                End While
                ' If Company_HTLM cannot be read, control jumps to the outer Catch, so User_TmKp
                ' and UserProfile_TmKp are not dropped.
                dbReader.Close()
                dbExecuteCommand.CommandText = "DROP TABLE User_TmKp"
                dbExecuteCommand.ExecuteNonQuery()

                dbExecuteCommand.CommandText = "DROP TABLE UserProfile_TmKp"
                dbExecuteCommand.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Unable to access Company table. Please perform a synchronization.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                blnError = True
            End Try
            If Not blnError Then
                MsgBox("All application data has been successfully removed.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            End If
            ' After a Yes answer the application thread ends whether or not the deletion
            ' succeeded.
            Windows.Forms.Application.ExitThread()
        End If
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.LoadAbout()
        frmAbout.Show()
    End Sub

    ''' <summary>
    ''' Focus in either text box enables the input panel, which moves the buttons up.
    ''' </summary>
    Private Sub txtNewUser_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNewUser.GotFocus
        iplSIP.Enabled = True
    End Sub

    Private Sub txtNewPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNewPassword.GotFocus
        iplSIP.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the form and fills it. In Change User mode the current user name is displayed and the
    ''' password box is cleared; in New User mode the current-user labels are hidden and the
    ''' password box is left unchanged.
    ''' </summary>
    Public Sub LoadChangeUser()
        Me.Show()
        If gblnCurrentUserExists Then
            Me.Text = "Change User"
            lblCurrentUser.Visible = True
            lblCurrentUserName.Visible = True
            lblCurrentUserName.Text = gstrCurrentUser
            txtNewUser.Text = gstrNewUser
            txtNewPassword.Text = ""
        Else
            Me.Text = "New User"
            lblNewUser.Text = "User"
            lblNewPassword.Text = "Password"
            lblCurrentUser.Visible = False
            lblCurrentUserName.Visible = False
            txtNewUser.Text = gstrNewUser
        End If
        txtNewUser.Focus()
    End Sub

    ''' <summary>
    ''' Builds the edit menu, shows this form and closes the splash form, ignoring any error from
    ''' those two calls, then fills the fields through LoadChangeUser.
    ''' </summary>
    Private Sub ChangeUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EditMenu.CreateMenu(Me, mnuMain, EditMenu.DFLT_EDIT_MENU_POSITION)
        Me.MinimizeBox = False
        Try
            Me.Show()
            frmSplash.Close()
        Catch ex As Exception

        End Try
        lblDescription.Text = "The information entered will be used in the next full sync or ""TK Updates MAS 90/MAS 200 sync""."
        LoadChangeUser()
    End Sub

    ''' <summary>
    ''' Forces the user name to upper case. The caret position is saved and restored so that
    ''' replacing Text does not move it away from where the user is typing.
    ''' </summary>
    Private Sub txtNewUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNewUser.TextChanged
        Dim lngStart As Long
        lngStart = txtNewUser.SelectionStart
        txtNewUser.Text = UCase(txtNewUser.Text)
        txtNewUser.SelectionStart = lngStart
    End Sub

    ''' <summary>
    ''' A top of 164 keeps the buttons above the enabled input panel; 244 is their position when the
    ''' panel is off.
    ''' </summary>
    Private Sub iplSIP_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles iplSIP.EnabledChanged
        If iplSIP.Enabled Then
            btnAccept.Top = 164
            btnCancel.Top = 164
        Else
            btnAccept.Top = 244
            btnCancel.Top = 244
        End If
    End Sub

    ''' <summary>
    ''' Unless the application is exiting, the close is cancelled and the form is hidden, so the
    ''' same instance can be shown again through LoadChangeUser.
    ''' </summary>
    Private Sub ChangeUser_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If gblnExitApplication Then
            Windows.Forms.Application.ExitThread()
        Else
            iplSIP.Enabled = False
            e.Cancel = True
            Me.Hide()
        End If

    End Sub

End Class
