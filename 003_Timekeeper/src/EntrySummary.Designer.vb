Option Strict On
Option Explicit On 

Partial Public Class EntrySummary
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents iplSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents lblExpenseAmtLabel As System.Windows.Forms.Label
    Friend WithEvents lblTimeEnteredLabel As System.Windows.Forms.Label
    Friend WithEvents lblTimeEnteredValue As System.Windows.Forms.Label
    Friend WithEvents lblExpenseAmtValue As System.Windows.Forms.Label
    Friend WithEvents lblBillableLabel As System.Windows.Forms.Label
    Friend WithEvents lblDoNotBillLabel As System.Windows.Forms.Label
    Friend WithEvents lblNoChargeLabel As System.Windows.Forms.Label
    Friend WithEvents lblReimbursableLabel As System.Windows.Forms.Label
    Friend WithEvents lblReimbursableValue As System.Windows.Forms.Label
    Friend WithEvents lblBillableValue As System.Windows.Forms.Label
    Friend WithEvents lblNoChargeValue As System.Windows.Forms.Label
    Friend WithEvents lblDoNotBillValue As System.Windows.Forms.Label

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblExpenseAmtLabel = New System.Windows.Forms.Label()
        Me.lblTimeEnteredLabel = New System.Windows.Forms.Label()
        Me.lblTimeEnteredValue = New System.Windows.Forms.Label()
        Me.lblExpenseAmtValue = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mnuOptions = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.iplSIP = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lblBillableLabel = New System.Windows.Forms.Label()
        Me.lblDoNotBillLabel = New System.Windows.Forms.Label()
        Me.lblNoChargeLabel = New System.Windows.Forms.Label()
        Me.lblReimbursableLabel = New System.Windows.Forms.Label()
        Me.lblReimbursableValue = New System.Windows.Forms.Label()
        Me.lblBillableValue = New System.Windows.Forms.Label()
        Me.lblNoChargeValue = New System.Windows.Forms.Label()
        Me.lblDoNotBillValue = New System.Windows.Forms.Label()
        '
        'lblExpenseAmtLabel
        '
        Me.lblExpenseAmtLabel.Location = New System.Drawing.Point(5, 130)
        Me.lblExpenseAmtLabel.Size = New System.Drawing.Size(107, 16)
        Me.lblExpenseAmtLabel.Text = "Expense $ Entered"
        '
        'lblTimeEnteredLabel
        '
        Me.lblTimeEnteredLabel.Location = New System.Drawing.Point(5, 26)
        Me.lblTimeEnteredLabel.Size = New System.Drawing.Size(107, 16)
        Me.lblTimeEnteredLabel.Text = "Time Entered"
        '
        'lblTimeEnteredValue
        '
        Me.lblTimeEnteredValue.Location = New System.Drawing.Point(120, 26)
        Me.lblTimeEnteredValue.Size = New System.Drawing.Size(112, 16)
        Me.lblTimeEnteredValue.Text = "0.00"
        Me.lblTimeEnteredValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblExpenseAmtValue
        '
        Me.lblExpenseAmtValue.Location = New System.Drawing.Point(120, 130)
        Me.lblExpenseAmtValue.Size = New System.Drawing.Size(112, 16)
        Me.lblExpenseAmtValue.Text = "0.00"
        Me.lblExpenseAmtValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(2, 244)
        Me.btnOK.Size = New System.Drawing.Size(44, 20)
        Me.btnOK.Text = "OK"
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
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(105, 246)
        Me.lblCompany.Size = New System.Drawing.Size(128, 16)
        Me.lblCompany.Text = "Company:"
        Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBillableLabel
        '
        Me.lblBillableLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblBillableLabel.Location = New System.Drawing.Point(20, 46)
        Me.lblBillableLabel.Size = New System.Drawing.Size(75, 16)
        Me.lblBillableLabel.Text = "Billable"
        '
        'lblDoNotBillLabel
        '
        Me.lblDoNotBillLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblDoNotBillLabel.Location = New System.Drawing.Point(20, 86)
        Me.lblDoNotBillLabel.Size = New System.Drawing.Size(75, 16)
        Me.lblDoNotBillLabel.Text = "Do Not Bill"
        '
        'lblNoChargeLabel
        '
        Me.lblNoChargeLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblNoChargeLabel.Location = New System.Drawing.Point(20, 66)
        Me.lblNoChargeLabel.Size = New System.Drawing.Size(75, 16)
        Me.lblNoChargeLabel.Text = "No Charge"
        '
        'lblReimbursableLabel
        '
        Me.lblReimbursableLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblReimbursableLabel.Location = New System.Drawing.Point(20, 150)
        Me.lblReimbursableLabel.Size = New System.Drawing.Size(92, 16)
        Me.lblReimbursableLabel.Text = "Reimbursable"
        '
        'lblReimbursableValue
        '
        Me.lblReimbursableValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblReimbursableValue.Location = New System.Drawing.Point(120, 150)
        Me.lblReimbursableValue.Size = New System.Drawing.Size(112, 16)
        Me.lblReimbursableValue.Text = "0.00"
        Me.lblReimbursableValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBillableValue
        '
        Me.lblBillableValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblBillableValue.Location = New System.Drawing.Point(120, 46)
        Me.lblBillableValue.Size = New System.Drawing.Size(112, 16)
        Me.lblBillableValue.Text = "0.00"
        Me.lblBillableValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNoChargeValue
        '
        Me.lblNoChargeValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblNoChargeValue.Location = New System.Drawing.Point(120, 66)
        Me.lblNoChargeValue.Size = New System.Drawing.Size(112, 16)
        Me.lblNoChargeValue.Text = "0.00"
        Me.lblNoChargeValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDoNotBillValue
        '
        Me.lblDoNotBillValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblDoNotBillValue.Location = New System.Drawing.Point(120, 86)
        Me.lblDoNotBillValue.Size = New System.Drawing.Size(112, 16)
        Me.lblDoNotBillValue.Text = "0.00"
        Me.lblDoNotBillValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'EntrySummary
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.lblDoNotBillValue)
        Me.Controls.Add(Me.lblNoChargeValue)
        Me.Controls.Add(Me.lblBillableValue)
        Me.Controls.Add(Me.lblReimbursableValue)
        Me.Controls.Add(Me.lblReimbursableLabel)
        Me.Controls.Add(Me.lblNoChargeLabel)
        Me.Controls.Add(Me.lblDoNotBillLabel)
        Me.Controls.Add(Me.lblBillableLabel)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblExpenseAmtValue)
        Me.Controls.Add(Me.lblTimeEnteredValue)
        Me.Controls.Add(Me.lblTimeEnteredLabel)
        Me.Controls.Add(Me.lblExpenseAmtLabel)
        Me.Menu = Me.mnuMain
        Me.Text = "Entry Summary"

    End Sub

End Class
