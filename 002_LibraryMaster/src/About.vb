Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.VisualBasic.FileSystem
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.ComponentModel

Public Class About

    ''' <summary>
    ''' Built when the form is created, using the current year; it is shown only when AppCopyright
    ''' is blank.
    ''' </summary>
    Private COPYRIGHT As String = ChrW(169) & " " & DateTime.Today.Year & " EvriVan"

    Private Const WEB_SITE As String = "http://www.evrivaninc.example"

    Private strAppName As String
    Public Property AppName() As String
        Get
            AppName = strAppName
        End Get
        Set(ByVal Value As String)
            strAppName = Value
        End Set
    End Property

    Private imgAppLogo As Drawing.Image
    Public Property AppLogo() As System.Drawing.Image
        Get
            AppLogo = imgAppLogo
        End Get
        Set(ByVal Value As System.Drawing.Image)
            imgAppLogo = Value
        End Set
    End Property

    Private strAppVersion As String
    Public Property AppVersion() As String
        Get
            AppVersion = strAppVersion
        End Get
        Set(ByVal Value As String)
            strAppVersion = Value
        End Set
    End Property

    Private strAppExecutable As String
    Public Property AppExecutable() As String
        Get
            AppExecutable = strAppExecutable
        End Get
        Set(ByVal Value As String)
            strAppExecutable = Value
        End Set
    End Property

    Private strAppCopyright As String
    Public Property AppCopyright() As String
        Get
            AppCopyright = strAppCopyright
        End Get
        Set(ByVal Value As String)
            strAppCopyright = Value
        End Set
    End Property

    Private strAppWebSite As String
    Public Property AppWebSite() As String
        Get
            AppWebSite = strAppWebSite
        End Get
        Set(ByVal Value As String)
            strAppWebSite = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub LoadAbout()

        ' Runs on every Load, and callers can also run it again because it is public.
        iplSIP.Enabled = False

    End Sub


    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.MinimizeBox = False
        Me.Text = "About " & strAppName
        LoadAbout()

        picLogo.Image = imgAppLogo

        ' VB Trim turns Nothing into an empty string, so an unset property takes the blank branch
        ' the same way an empty one does.
        If Trim(strAppVersion) = "" Then
            lblVersion.Text = ""
        Else
            lblVersion.Text = "Version " & strAppVersion
        End If

        If Trim(strAppCopyright) = "" Then
            lblCopyright.Text = COPYRIGHT
        Else
            lblCopyright.Text = strAppCopyright
        End If

        If Trim(strAppWebSite) = "" Then
            lblWebSite.Text = WEB_SITE
        Else
            lblWebSite.Text = strAppWebSite
        End If

        ' A Nothing or invalid AppExecutable path throws, so the catch clears the label instead of
        ' failing the Load. The date prints as month/day/four-digit year.
        Try
            Dim dt As DateTime = File.GetLastWriteTime(strAppExecutable)
            lblBuildDate.Text = "Build Date: " & dt.ToString("MM/dd/yyyy")
        Catch ex As Exception
            lblBuildDate.Text = ""
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Hide()
    End Sub

    Private Sub About_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Cancelling the close keeps the form object alive, so later code can show the same
        ' instance again.
        e.Cancel = True
        Me.Hide()

    End Sub

End Class
