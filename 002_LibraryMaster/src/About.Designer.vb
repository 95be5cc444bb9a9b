Partial Class About
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblBuildDate As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblWebSite As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblWebSite = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblBuildDate = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(2, 244)
        Me.btnOK.Size = New System.Drawing.Size(44, 20)
        Me.btnOK.Text = "OK"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(16, 132)
        Me.lblVersion.Size = New System.Drawing.Size(208, 16)
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblWebSite
        '
        Me.lblWebSite.Location = New System.Drawing.Point(16, 180)
        Me.lblWebSite.Size = New System.Drawing.Size(208, 16)
        Me.lblWebSite.Text = "WebSite"
        Me.lblWebSite.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(16, 156)
        Me.lblCopyright.Size = New System.Drawing.Size(208, 16)
        Me.lblCopyright.Text = "Copyright"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblBuildDate
        '
        Me.lblBuildDate.Location = New System.Drawing.Point(16, 204)
        Me.lblBuildDate.Size = New System.Drawing.Size(208, 16)
        Me.lblBuildDate.Text = "Build Date"
        Me.lblBuildDate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picLogo
        '
        Me.picLogo.Location = New System.Drawing.Point(26, 28)
        Me.picLogo.Size = New System.Drawing.Size(184, 80)
        '
        'About
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.lblBuildDate)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblWebSite)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnOK)
        Me.Menu = Me.mnuMain
        Me.Text = "About"

    End Sub

End Class
