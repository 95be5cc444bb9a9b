Partial Class PageLookup
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents lblLookup As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents picSortOrderDesc As System.Windows.Forms.PictureBox
    Friend WithEvents picSortOrderAsc As System.Windows.Forms.PictureBox
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents grdLookup As System.Windows.Forms.DataGrid
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PageLookup))
        Me.lblLookup = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.btnBack = New System.Windows.Forms.Button
        Me.cboSortBy = New System.Windows.Forms.ComboBox
        Me.picSortOrderDesc = New System.Windows.Forms.PictureBox
        Me.picSortOrderAsc = New System.Windows.Forms.PictureBox
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.grdLookup = New System.Windows.Forms.DataGrid
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.lblSortBy = New System.Windows.Forms.Label
        Me.btnPrev = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblPage = New System.Windows.Forms.Label
        '
        'lblLookup
        '
        Me.lblLookup.Location = New System.Drawing.Point(8, 248)
        Me.lblLookup.Size = New System.Drawing.Size(48, 16)
        Me.lblLookup.Text = "Lookup"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(56, 244)
        Me.txtSearch.MaxLength = 30
        Me.txtSearch.Multiline = True
        Me.txtSearch.Size = New System.Drawing.Size(128, 20)
        Me.txtSearch.WordWrap = False
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(194, 244)
        Me.btnBack.Size = New System.Drawing.Size(44, 20)
        Me.btnBack.Text = "Back"
        '
        'cboSortBy
        '
        Me.cboSortBy.Location = New System.Drawing.Point(56, 3)
        Me.cboSortBy.Size = New System.Drawing.Size(152, 22)
        '
        'picSortOrderDesc
        '
        Me.picSortOrderDesc.Image = CType(resources.GetObject("picSortOrderDesc.Image"), System.Drawing.Image)
        Me.picSortOrderDesc.Location = New System.Drawing.Point(218, 6)
        Me.picSortOrderDesc.Size = New System.Drawing.Size(17, 17)
        Me.picSortOrderDesc.Visible = False
        '
        'picSortOrderAsc
        '
        Me.picSortOrderAsc.Image = CType(resources.GetObject("picSortOrderAsc.Image"), System.Drawing.Image)
        Me.picSortOrderAsc.Location = New System.Drawing.Point(218, 6)
        Me.picSortOrderAsc.Size = New System.Drawing.Size(17, 17)
        '
        'grdLookup
        '
        Me.grdLookup.GridLineColor = System.Drawing.SystemColors.Window
        Me.grdLookup.Location = New System.Drawing.Point(2, 26)
        Me.grdLookup.Size = New System.Drawing.Size(236, 196)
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
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'lblSortBy
        '
        Me.lblSortBy.Location = New System.Drawing.Point(3, 7)
        Me.lblSortBy.Size = New System.Drawing.Size(47, 16)
        Me.lblSortBy.Text = "Sort By"
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(3, 224)
        Me.btnPrev.Size = New System.Drawing.Size(36, 19)
        Me.btnPrev.Text = "Prev"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(45, 224)
        Me.btnNext.Size = New System.Drawing.Size(36, 19)
        Me.btnNext.Text = "Next"
        '
        'lblPage
        '
        Me.lblPage.Location = New System.Drawing.Point(124, 226)
        Me.lblPage.Size = New System.Drawing.Size(110, 16)
        '
        'PageLookup
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.lblSortBy)
        Me.Controls.Add(Me.grdLookup)
        Me.Controls.Add(Me.picSortOrderAsc)
        Me.Controls.Add(Me.picSortOrderDesc)
        Me.Controls.Add(Me.cboSortBy)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lblLookup)
        Me.Menu = Me.mnuMain
        Me.Text = "Lookup"

    End Sub

End Class
