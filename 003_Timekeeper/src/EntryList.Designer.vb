Partial Class EntryList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewName As System.Windows.Forms.MenuItem
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents cboCompany As System.Windows.Forms.ComboBox
    Friend WithEvents grdEntryList As System.Windows.Forms.DataGrid
    Friend WithEvents mnuChangeUser As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSync As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRecord As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntrySummary As System.Windows.Forms.MenuItem
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents mnuSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EntryList))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuRecord = New System.Windows.Forms.MenuItem
        Me.mnuEntrySummary = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuViewName = New System.Windows.Forms.MenuItem
        Me.mnuSync = New System.Windows.Forms.MenuItem
        Me.mnuChangeUser = New System.Windows.Forms.MenuItem
        Me.mnuSeparator = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.btnNew = New System.Windows.Forms.Button
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cboCompany = New System.Windows.Forms.ComboBox
        Me.grdEntryList = New System.Windows.Forms.DataGrid
        Me.lblSortBy = New System.Windows.Forms.Label
        Me.cboSortBy = New System.Windows.Forms.ComboBox
        Me.picLogo = New System.Windows.Forms.PictureBox
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuRecord)
        Me.mnuMain.MenuItems.Add(Me.mnuOptions)
        '
        'mnuRecord
        '
        Me.mnuRecord.MenuItems.Add(Me.mnuEntrySummary)
        Me.mnuRecord.Text = "Record"
        '
        'mnuEntrySummary
        '
        Me.mnuEntrySummary.Text = "Entry Summary"
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.Add(Me.mnuViewName)
        Me.mnuOptions.MenuItems.Add(Me.mnuSync)
        Me.mnuOptions.MenuItems.Add(Me.mnuChangeUser)
        Me.mnuOptions.MenuItems.Add(Me.mnuSeparator)
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuViewName
        '
        Me.mnuViewName.Text = "View Name"
        '
        'mnuSync
        '
        Me.mnuSync.Text = "Sync..."
        '
        'mnuChangeUser
        '
        Me.mnuChangeUser.Text = "Change User"
        '
        'mnuSeparator
        '
        Me.mnuSeparator.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'btnNew
        '
        Me.btnNew.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnNew.Location = New System.Drawing.Point(2, 244)
        Me.btnNew.Size = New System.Drawing.Size(42, 20)
        Me.btnNew.Text = "New"
        '
        'cboCompany
        '
        Me.cboCompany.Location = New System.Drawing.Point(181, 4)
        Me.cboCompany.Size = New System.Drawing.Size(57, 22)
        '
        'grdEntryList
        '
        Me.grdEntryList.GridLineColor = System.Drawing.SystemColors.Window
        Me.grdEntryList.Location = New System.Drawing.Point(2, 26)
        Me.grdEntryList.Size = New System.Drawing.Size(236, 212)
        '
        'lblSortBy
        '
        Me.lblSortBy.Location = New System.Drawing.Point(103, 246)
        Me.lblSortBy.Size = New System.Drawing.Size(47, 16)
        Me.lblSortBy.Text = "Sort By"
        '
        'cboSortBy
        '
        Me.cboSortBy.Location = New System.Drawing.Point(151, 243)
        Me.cboSortBy.Size = New System.Drawing.Size(87, 22)
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(8, 8)
        Me.picLogo.Size = New System.Drawing.Size(40, 8)
        '
        'EntryList
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.cboSortBy)
        Me.Controls.Add(Me.lblSortBy)
        Me.Controls.Add(Me.grdEntryList)
        Me.Controls.Add(Me.cboCompany)
        Me.Controls.Add(Me.btnNew)
        Me.Menu = Me.mnuMain
        Me.Text = "Timekeeper"

    End Sub

End Class
