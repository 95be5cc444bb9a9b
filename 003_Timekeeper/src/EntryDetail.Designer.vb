Partial Class EntryDetail

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtCustomer As System.Windows.Forms.TextBox
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents txtActivity As System.Windows.Forms.TextBox
    Friend WithEvents txtHours As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents lblActivity As System.Windows.Forms.Label
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lblHours As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents txtRate As System.Windows.Forms.TextBox
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtUnits As System.Windows.Forms.TextBox
    Friend WithEvents picCstLookup As System.Windows.Forms.PictureBox
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents picPrjLookup As System.Windows.Forms.PictureBox
    Friend WithEvents picActLookup As System.Windows.Forms.PictureBox
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents picLast As System.Windows.Forms.PictureBox
    Friend WithEvents mnuSync As System.Windows.Forms.MenuItem
    Friend WithEvents picFirstRec As System.Windows.Forms.PictureBox
    Friend WithEvents picPriorRec As System.Windows.Forms.PictureBox
    Friend WithEvents picNextRec As System.Windows.Forms.PictureBox
    Friend WithEvents picLastRec As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents scrScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents lblDateTimePickerPlaceHolder As System.Windows.Forms.Label
    Friend WithEvents mnuSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents chkReimbursable As System.Windows.Forms.CheckBox
    Friend WithEvents cboBillOption As System.Windows.Forms.ComboBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EntryDetail))
        Me.lblDate = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.chkReimbursable = New System.Windows.Forms.CheckBox
        Me.lblAmount = New System.Windows.Forms.Label
        Me.lblCustomer = New System.Windows.Forms.Label
        Me.lblProject = New System.Windows.Forms.Label
        Me.lblActivity = New System.Windows.Forms.Label
        Me.lblDateTimePickerPlaceHolder = New System.Windows.Forms.Label
        Me.txtCustomer = New System.Windows.Forms.TextBox
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.txtActivity = New System.Windows.Forms.TextBox
        Me.picFirstRec = New System.Windows.Forms.PictureBox
        Me.picPriorRec = New System.Windows.Forms.PictureBox
        Me.picNextRec = New System.Windows.Forms.PictureBox
        Me.picLastRec = New System.Windows.Forms.PictureBox
        Me.picCstLookup = New System.Windows.Forms.PictureBox
        Me.picPrjLookup = New System.Windows.Forms.PictureBox
        Me.picActLookup = New System.Windows.Forms.PictureBox
        Me.lblUnits = New System.Windows.Forms.Label
        Me.txtUnits = New System.Windows.Forms.TextBox
        Me.txtHours = New System.Windows.Forms.TextBox
        Me.cboBillOption = New System.Windows.Forms.ComboBox
        Me.lblHours = New System.Windows.Forms.Label
        Me.lblRate = New System.Windows.Forms.Label
        Me.txtRate = New System.Windows.Forms.TextBox
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me.lblNotes = New System.Windows.Forms.Label
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuSync = New System.Windows.Forms.MenuItem
        Me.mnuSep = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.scrScrollBar = New System.Windows.Forms.VScrollBar
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(2, 8)
        Me.lblDate.Size = New System.Drawing.Size(62, 16)
        Me.lblDate.Text = "Date"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.chkReimbursable)
        Me.pnlMain.Controls.Add(Me.lblAmount)
        Me.pnlMain.Controls.Add(Me.lblCustomer)
        Me.pnlMain.Controls.Add(Me.lblProject)
        Me.pnlMain.Controls.Add(Me.lblActivity)
        Me.pnlMain.Controls.Add(Me.lblDateTimePickerPlaceHolder)
        Me.pnlMain.Controls.Add(Me.txtCustomer)
        Me.pnlMain.Controls.Add(Me.txtProject)
        Me.pnlMain.Controls.Add(Me.txtActivity)
        Me.pnlMain.Controls.Add(Me.picFirstRec)
        Me.pnlMain.Controls.Add(Me.picPriorRec)
        Me.pnlMain.Controls.Add(Me.picNextRec)
        Me.pnlMain.Controls.Add(Me.picLastRec)
        Me.pnlMain.Controls.Add(Me.picCstLookup)
        Me.pnlMain.Controls.Add(Me.picPrjLookup)
        Me.pnlMain.Controls.Add(Me.picActLookup)
        Me.pnlMain.Controls.Add(Me.lblUnits)
        Me.pnlMain.Controls.Add(Me.txtUnits)
        Me.pnlMain.Controls.Add(Me.txtHours)
        Me.pnlMain.Controls.Add(Me.cboBillOption)
        Me.pnlMain.Controls.Add(Me.lblHours)
        Me.pnlMain.Controls.Add(Me.lblRate)
        Me.pnlMain.Controls.Add(Me.txtRate)
        Me.pnlMain.Controls.Add(Me.txtAmount)
        Me.pnlMain.Controls.Add(Me.lblNotes)
        Me.pnlMain.Controls.Add(Me.txtNotes)
        Me.pnlMain.Controls.Add(Me.btnAccept)
        Me.pnlMain.Controls.Add(Me.btnDelete)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.lblDate)
        Me.pnlMain.Size = New System.Drawing.Size(240, 264)
        '
        'chkReimbursable
        '
        Me.chkReimbursable.Location = New System.Drawing.Point(150, 132)
        Me.chkReimbursable.Size = New System.Drawing.Size(80, 16)
        Me.chkReimbursable.Text = "Reimburse"
        Me.chkReimbursable.Visible = False
        '
        'lblAmount
        '
        Me.lblAmount.Location = New System.Drawing.Point(2, 132)
        Me.lblAmount.Size = New System.Drawing.Size(62, 16)
        Me.lblAmount.Text = "Amount"
        Me.lblAmount.Visible = False
        '
        'lblCustomer
        '
        Me.lblCustomer.Location = New System.Drawing.Point(2, 28)
        Me.lblCustomer.Size = New System.Drawing.Size(62, 16)
        Me.lblCustomer.Text = "Customer"
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(2, 48)
        Me.lblProject.Size = New System.Drawing.Size(62, 16)
        Me.lblProject.Text = "Project"
        '
        'lblActivity
        '
        Me.lblActivity.Location = New System.Drawing.Point(2, 68)
        Me.lblActivity.Size = New System.Drawing.Size(62, 16)
        Me.lblActivity.Text = "Activity"
        '
        'lblDateTimePickerPlaceHolder
        '
        Me.lblDateTimePickerPlaceHolder.Location = New System.Drawing.Point(68, 3)
        Me.lblDateTimePickerPlaceHolder.Size = New System.Drawing.Size(83, 20)
        Me.lblDateTimePickerPlaceHolder.Text = "Place holder"
        '
        'txtCustomer
        '
        Me.txtCustomer.Location = New System.Drawing.Point(68, 24)
        Me.txtCustomer.MaxLength = 30
        Me.txtCustomer.Size = New System.Drawing.Size(137, 22)
        Me.txtCustomer.Text = ""
        Me.txtCustomer.WordWrap = False
        '
        'txtProject
        '
        Me.txtProject.Location = New System.Drawing.Point(68, 45)
        Me.txtProject.MaxLength = 30
        Me.txtProject.Size = New System.Drawing.Size(137, 22)
        Me.txtProject.Text = ""
        Me.txtProject.WordWrap = False
        '
        'txtActivity
        '
        Me.txtActivity.Location = New System.Drawing.Point(68, 66)
        Me.txtActivity.MaxLength = 30
        Me.txtActivity.Size = New System.Drawing.Size(137, 22)
        Me.txtActivity.Text = ""
        Me.txtActivity.WordWrap = False
        '
        'picFirstRec
        '
        Me.picFirstRec.Image = CType(resources.GetObject("picFirstRec.Image"), System.Drawing.Image)
        Me.picFirstRec.Location = New System.Drawing.Point(156, 3)
        Me.picFirstRec.Size = New System.Drawing.Size(17, 17)
        '
        'picPriorRec
        '
        Me.picPriorRec.Image = CType(resources.GetObject("picPriorRec.Image"), System.Drawing.Image)
        Me.picPriorRec.Location = New System.Drawing.Point(177, 3)
        Me.picPriorRec.Size = New System.Drawing.Size(17, 17)
        '
        'picNextRec
        '
        Me.picNextRec.Image = CType(resources.GetObject("picNextRec.Image"), System.Drawing.Image)
        Me.picNextRec.Location = New System.Drawing.Point(198, 3)
        Me.picNextRec.Size = New System.Drawing.Size(17, 17)
        '
        'picLastRec
        '
        Me.picLastRec.Image = CType(resources.GetObject("picLastRec.Image"), System.Drawing.Image)
        Me.picLastRec.Location = New System.Drawing.Point(219, 3)
        Me.picLastRec.Size = New System.Drawing.Size(17, 17)
        '
        'picCstLookup
        '
        Me.picCstLookup.Image = CType(resources.GetObject("picCstLookup.Image"), System.Drawing.Image)
        Me.picCstLookup.Location = New System.Drawing.Point(206, 24)
        Me.picCstLookup.Size = New System.Drawing.Size(18, 18)
        '
        'picPrjLookup
        '
        Me.picPrjLookup.Image = CType(resources.GetObject("picPrjLookup.Image"), System.Drawing.Image)
        Me.picPrjLookup.Location = New System.Drawing.Point(206, 45)
        Me.picPrjLookup.Size = New System.Drawing.Size(18, 18)
        '
        'picActLookup
        '
        Me.picActLookup.Image = CType(resources.GetObject("picActLookup.Image"), System.Drawing.Image)
        Me.picActLookup.Location = New System.Drawing.Point(206, 66)
        Me.picActLookup.Size = New System.Drawing.Size(18, 18)
        '
        'lblUnits
        '
        Me.lblUnits.Location = New System.Drawing.Point(2, 90)
        Me.lblUnits.Size = New System.Drawing.Size(62, 16)
        Me.lblUnits.Text = "Units"
        Me.lblUnits.Visible = False
        '
        'txtUnits
        '
        Me.txtUnits.Location = New System.Drawing.Point(68, 87)
        Me.txtUnits.MaxLength = 15
        Me.txtUnits.Size = New System.Drawing.Size(80, 22)
        Me.txtUnits.Text = ""
        Me.txtUnits.Visible = False
        Me.txtUnits.WordWrap = False
        '
        'txtHours
        '
        Me.txtHours.Location = New System.Drawing.Point(68, 87)
        Me.txtHours.MaxLength = 30
        Me.txtHours.Size = New System.Drawing.Size(80, 22)
        Me.txtHours.Text = ""
        Me.txtHours.WordWrap = False
        '
        'cboBillOption
        '
        Me.cboBillOption.Items.Add("Billable")
        Me.cboBillOption.Items.Add("No Charge")
        Me.cboBillOption.Items.Add("Do Not Bill")
        Me.cboBillOption.Location = New System.Drawing.Point(149, 87)
        Me.cboBillOption.Size = New System.Drawing.Size(77, 22)
        '
        'lblHours
        '
        Me.lblHours.Location = New System.Drawing.Point(2, 90)
        Me.lblHours.Size = New System.Drawing.Size(62, 16)
        Me.lblHours.Text = "Hours"
        '
        'lblRate
        '
        Me.lblRate.Location = New System.Drawing.Point(2, 112)
        Me.lblRate.Size = New System.Drawing.Size(62, 16)
        Me.lblRate.Text = "Rate"
        Me.lblRate.Visible = False
        '
        'txtRate
        '
        Me.txtRate.Location = New System.Drawing.Point(68, 108)
        Me.txtRate.MaxLength = 15
        Me.txtRate.Size = New System.Drawing.Size(80, 22)
        Me.txtRate.Text = ""
        Me.txtRate.Visible = False
        Me.txtRate.WordWrap = False
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(68, 129)
        Me.txtAmount.MaxLength = 15
        Me.txtAmount.Size = New System.Drawing.Size(80, 22)
        Me.txtAmount.Text = ""
        Me.txtAmount.Visible = False
        Me.txtAmount.WordWrap = False
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(2, 157)
        Me.lblNotes.Size = New System.Drawing.Size(70, 16)
        Me.lblNotes.Text = "Description"
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(2, 173)
        Me.txtNotes.Multiline = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(224, 66)
        Me.txtNotes.Text = ""
        '
        'btnAccept
        '
        Me.btnAccept.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAccept.Location = New System.Drawing.Point(2, 244)
        Me.btnAccept.Size = New System.Drawing.Size(56, 20)
        Me.btnAccept.Text = "Accept"
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.Location = New System.Drawing.Point(60, 244)
        Me.btnDelete.Size = New System.Drawing.Size(56, 20)
        Me.btnDelete.Text = "Delete"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(118, 244)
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
        Me.mnuOptions.MenuItems.Add(Me.mnuSync)
        Me.mnuOptions.MenuItems.Add(Me.mnuSep)
        Me.mnuOptions.MenuItems.Add(Me.mnuAbout)
        Me.mnuOptions.Text = "Options"
        '
        'mnuSync
        '
        Me.mnuSync.Text = "Sync..."
        '
        'mnuSep
        '
        Me.mnuSep.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About..."
        '
        'scrScrollBar
        '
        Me.scrScrollBar.Location = New System.Drawing.Point(227, -1)
        Me.scrScrollBar.Maximum = 91
        Me.scrScrollBar.Size = New System.Drawing.Size(13, 190)
        Me.scrScrollBar.Visible = False
        '
        'EntryDetail
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.scrScrollBar)
        Me.Controls.Add(Me.pnlMain)
        Me.Menu = Me.mnuMain
        Me.Text = "Entry Detail"

    End Sub

End Class
