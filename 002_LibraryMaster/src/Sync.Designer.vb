Partial Class Sync
    Inherits System.Windows.Forms.Form

    Friend WithEvents rbtPDAUpdates As System.Windows.Forms.RadioButton
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents rbtNoSync As System.Windows.Forms.RadioButton
    Friend WithEvents rbtFullSync As System.Windows.Forms.RadioButton
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents rbtMAS90Updates As System.Windows.Forms.RadioButton

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rbtFullSync = New System.Windows.Forms.RadioButton
        Me.rbtPDAUpdates = New System.Windows.Forms.RadioButton
        Me.rbtMAS90Updates = New System.Windows.Forms.RadioButton
        Me.rbtNoSync = New System.Windows.Forms.RadioButton
        Me.lblCompany = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.btnCancel = New System.Windows.Forms.Button
        '
        'rbtFullSync
        '
        Me.rbtFullSync.Location = New System.Drawing.Point(13, 41)
        Me.rbtFullSync.Size = New System.Drawing.Size(208, 16)
        Me.rbtFullSync.Text = "Full Sync"
        '
        'rbtPDAUpdates
        '
        Me.rbtPDAUpdates.Location = New System.Drawing.Point(13, 61)
        Me.rbtPDAUpdates.Size = New System.Drawing.Size(208, 16)
        Me.rbtPDAUpdates.Text = "Pocket PC updates MAS 90"
        '
        'rbtMAS90Updates
        '
        Me.rbtMAS90Updates.Location = New System.Drawing.Point(13, 81)
        Me.rbtMAS90Updates.Size = New System.Drawing.Size(208, 16)
        Me.rbtMAS90Updates.Text = "MAS 90 updates Pocket PC"
        '
        'rbtNoSync
        '
        Me.rbtNoSync.Location = New System.Drawing.Point(13, 101)
        Me.rbtNoSync.Size = New System.Drawing.Size(208, 16)
        Me.rbtNoSync.Text = "No Sync"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(125, 246)
        Me.lblCompany.Size = New System.Drawing.Size(108, 16)
        Me.lblCompany.Text = "Company:"
        Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAccept
        '
        Me.btnAccept.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.Location = New System.Drawing.Point(2, 244)
        Me.btnAccept.Size = New System.Drawing.Size(56, 20)
        Me.btnAccept.Text = "Accept"
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(15, 146)
        Me.lblDescription.Size = New System.Drawing.Size(207, 83)
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuOptions)
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(60, 244)
        Me.btnCancel.Size = New System.Drawing.Size(56, 20)
        Me.btnCancel.Text = "Cancel"
        '
        'Sync
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.rbtNoSync)
        Me.Controls.Add(Me.rbtMAS90Updates)
        Me.Controls.Add(Me.rbtPDAUpdates)
        Me.Controls.Add(Me.rbtFullSync)
        Me.Menu = Me.mnuMain
        Me.Text = "Sync Options"

    End Sub

End Class
