Partial Class ChangeUser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then iplSIP.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblCurrentUser As System.Windows.Forms.Label
    Friend WithEvents lblNewPassword As System.Windows.Forms.Label
    Friend WithEvents lblCurrentUserName As System.Windows.Forms.Label
    Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents lblNewUser As System.Windows.Forms.Label
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents txtNewUser As System.Windows.Forms.TextBox
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteDatabases As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblCurrentUser = New System.Windows.Forms.Label
        Me.lblNewUser = New System.Windows.Forms.Label
        Me.lblNewPassword = New System.Windows.Forms.Label
        Me.lblCurrentUserName = New System.Windows.Forms.Label
        Me.txtNewUser = New System.Windows.Forms.TextBox
        Me.txtNewPassword = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuDeleteDatabases = New System.Windows.Forms.MenuItem
        Me.mnuSep = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'lblCurrentUser
        '
        Me.lblCurrentUser.Location = New System.Drawing.Point(4, 21)
        Me.lblCurrentUser.Size = New System.Drawing.Size(84, 16)
        Me.lblCurrentUser.Text = "Current User"
        '
        'lblNewUser
        '
        Me.lblNewUser.Location = New System.Drawing.Point(4, 42)
        Me.lblNewUser.Size = New System.Drawing.Size(84, 16)
        Me.lblNewUser.Text = "New User"
        '
        'lblNewPassword
        '
        Me.lblNewPassword.Location = New System.Drawing.Point(4, 63)
        Me.lblNewPassword.Size = New System.Drawing.Size(84, 16)
        Me.lblNewPassword.Text = "New Password"
        '
        'lblCurrentUserName
        '
        Me.lblCurrentUserName.Location = New System.Drawing.Point(93, 21)
        Me.lblCurrentUserName.Size = New System.Drawing.Size(144, 16)
        '
        'txtNewUser
        '
        Me.txtNewUser.Location = New System.Drawing.Point(93, 40)
        Me.txtNewUser.MaxLength = 15
        Me.txtNewUser.Multiline = True
        Me.txtNewUser.Size = New System.Drawing.Size(144, 20)
        Me.txtNewUser.Text = ""
        Me.txtNewUser.WordWrap = False
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Location = New System.Drawing.Point(93, 61)
        Me.txtNewPassword.MaxLength = 24
        Me.txtNewPassword.Multiline = True
        Me.txtNewPassword.Size = New System.Drawing.Size(144, 20)
        Me.txtNewPassword.Text = ""
        Me.txtNewPassword.WordWrap = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(15, 106)
        Me.lblDescription.Size = New System.Drawing.Size(207, 52)
        '
        'btnAccept
        '
        Me.btnAccept.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.Location = New System.Drawing.Point(2, 244)
        Me.btnAccept.Size = New System.Drawing.Size(56, 20)
        Me.btnAccept.Text = "Accept"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(60, 244)
        Me.btnCancel.Size = New System.Drawing.Size(56, 20)
        Me.btnCancel.Text = "Cancel"
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuEdit)
        Me.mnuMain.MenuItems.Add(Me.mnuOptions)
        '
        'mnuEdit
        '
        Me.mnuEdit.Text = "Edit"
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.Add(Me.mnuDeleteDatabases)
        Me.mnuOptions.MenuItems.Add(Me.mnuSep)
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuDeleteDatabases
        '
        Me.mnuDeleteDatabases.Text = "Delete Databases"
        '
        'mnuSep
        '
        Me.mnuSep.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'ChangeUser
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtNewPassword)
        Me.Controls.Add(Me.txtNewUser)
        Me.Controls.Add(Me.lblCurrentUserName)
        Me.Controls.Add(Me.lblNewPassword)
        Me.Controls.Add(Me.lblNewUser)
        Me.Controls.Add(Me.lblCurrentUser)
        Me.Menu = Me.mnuMain
        Me.Text = "Change User"

    End Sub

End Class
