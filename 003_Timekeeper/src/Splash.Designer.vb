Option Explicit On 

Partial Public Class Splash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblLoading = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        '
        'lblLoading
        '
        Me.lblLoading.Location = New System.Drawing.Point(24, 122)
        Me.lblLoading.Size = New System.Drawing.Size(192, 15)
        Me.lblLoading.Text = "Loading..."
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Controls.Add(Me.lblLoading)
        '
        'mnuMain
        '
        Me.Menu = Me.mnuMain
        '
        'Splash
        '
        Me.Text = "Timekeeper"

    End Sub

End Class
