' Shows a dialog for choosing one of four sync modes for the current company and module, and
' stores the choice in a local SQL Server CE table. The caller sets CompanyCode, ModCreatorCode
' and the App properties, then calls LoadSync. LoadSync makes sure the table and a row for this
' company and module exist, reads the stored mode into intOptDfltSyncOption, builds the
' description texts and checks the matching radio button. Radio button clicks change only that
' in-memory field. btnAccept writes it back, while Cancel and closing only hide the form, so the
' same instance can be loaded again.
Imports System.Data.Common
Imports System.Data.SqlServerCe
Imports System.ComponentModel
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.Windows.Forms
Imports System.EventArgs
Imports System.Xml.XPath

''' <summary>The Sync Options Form.</summary>
Public Class Sync

    ''' <summary>The string that holds the module creator code</summary>
    Private strModCreatorCode As String
    ''' <summary>The string that holds the company code</summary>
    Private strCompanyCode As String
    ''' <summary>The string that holds the MAS caption</summary>
    Private strMasCaption As String

    ''' <summary>The Module creator code</summary>
    Public Property ModCreatorCode() As String
        Get
            Return strModCreatorCode
        End Get
        Set(ByVal value As String)
            ' Together with CompanyCode this forms the row key, so it must be set before LoadSync;
            ' the table gives it 4 characters and the company 3.
            strModCreatorCode = value
        End Set
    End Property
    ''' <summary>The Company code</summary>
    Public Property CompanyCode() As String
        Get
            Return strCompanyCode
        End Get
        Set(ByVal value As String)
            ' Also shown in lblCompany by LoadSync.
            strCompanyCode = value
        End Set
    End Property
    ''' <summary>The Application Name</summary>
    Private strAppName As String
    Public Property AppName() As String  'Name
        Get
            Return strAppName
        End Get
        Set(ByVal Value As String)
            ' Must be set before LoadSync, because the description texts that embed it are built
            ' once there.
            strAppName = Value
        End Set
    End Property
    ''' <summary>The Application Logo</summary>
    Private imgAppLogo As Image
    Public Property AppLogo() As Image 'Logo
        Get
            Return imgAppLogo
        End Get
        Set(ByVal Value As Image)
            ' Passed on to the about form at the end of LoadSync.
            imgAppLogo = Value
        End Set
    End Property
    ''' <summary>The Application's Version</summary>
    Private strAppVersion As String
    Public Property AppVersion() As String 'version
        Get
            Return strAppVersion
        End Get
        Set(ByVal Value As String)
            strAppVersion = Value
        End Set
    End Property
    ''' <summary>The Application's Executable Name</summary>
    Private strAppExecutable As String
    Public Property AppExecutable() As String 'Executable
        Get
            Return strAppExecutable
        End Get
        Set(ByVal Value As String)
            strAppExecutable = Value
        End Set
    End Property
    ''' <summary>The Application's Copyright</summary>
    Private strAppCopyright As String
    Public Property AppCopyright() As String 'Copyright
        Get
            Return strAppCopyright
        End Get
        Set(ByVal Value As String)
            strAppCopyright = Value
        End Set
    End Property
    ''' <summary>The Application's Web Home Page</summary>
    Private strAppWebSite As String
    Public Property AppWebSite() As String 'Website
        Get
            Return strAppWebSite
        End Get
        Set(ByVal Value As String)
            strAppWebSite = Value
        End Set
    End Property

    ''' <summary>
    ''' Designer setup only; the form shows no stored data until LoadSync runs.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Main Sync Options procedure"
    Public Sub LoadSync()
        Dim cmdGetOptions As SqlCeCommand
        Dim appCmd As SqlCeCommand


        'disable minimize box
        Me.MinimizeBox = False

        ' Disable The SIP (software input panel)
        Me.iplSIP.Enabled = False

        ' A failure to open is ignored here; if no connection results, the probe and create below
        ' fail, and the form is hidden with a message.
        Try
            Database.OpenDatabase()
        Catch exc As Exception
        End Try

        Dim dbCmd As SqlCeCommand

        Try
            dbCmd = Database.dbConnection.CreateCommand()
            ' The query runs only as an existence test: a missing table makes it throw, and the
            ' Catch creates the table.
            dbCmd.CommandText = "SELECT * FROM " & TBL_SYNCOPTIONS
            dbCmd.ExecuteNonQuery()

        Catch ex As Exception

            Try
                dbCmd = Database.dbConnection.CreateCommand()
                ' The primary key is the company code followed by the module creator code, so
                ' 'ABC' and 'XYZW' give 'ABCXYZW', filling all 7 characters.
                dbCmd.CommandText = "CREATE TABLE SyncOptions_HTLM (AAAAAAAAAA nvarchar(7) PRIMARY KEY, Company nvarchar(3), ModCreator nvarchar(4), SyncOption nvarchar(1))"
                dbCmd.ExecuteNonQuery()

            Catch expCmd As Exception
                MsgBox("Unable to create Sync Options table.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
                Me.Hide()
                Exit Sub
            End Try

        End Try

        Try
            ' Seeds a row with option 0 (full sync) for this key. When the row already exists, the
            ' primary key rejects the insert and the empty Catch ignores it, so a stored choice is
            ' not overwritten here.
            appCmd = Database.dbConnection.CreateCommand()
            With appCmd
                .CommandText = "INSERT INTO SyncOptions_HTLM (AAAAAAAAAA,Company,ModCreator,SyncOption) VALUES (?,?,?,?)"

                .Parameters.Add(New SqlCeParameter("AAAAAAAAAA", SqlDbType.NVarChar, 7))
                .Parameters.Add(New SqlCeParameter("Company", SqlDbType.NVarChar, 3))
                .Parameters.Add(New SqlCeParameter("ModCreator", SqlDbType.NVarChar, 4))
                .Parameters.Add(New SqlCeParameter("SyncOption", SqlDbType.NVarChar, 1))

                .Parameters("AAAAAAAAAA").Value = strCompanyCode & strModCreatorCode
                .Parameters("Company").Value = strCompanyCode
                .Parameters("ModCreator").Value = strModCreatorCode
                .Parameters("SyncOption").Value = "0"

                .ExecuteNonQuery()
            End With

        Catch exc As Exception
        End Try

        ' Retrieve the default sync option from the Table
        Dim rd As SqlCeDataReader
        Try
            Dim strGetOptions As String
            strGetOptions = "SELECT * FROM SyncOptions_HTLM WHERE AAAAAAAAAA=?"

            cmdGetOptions = New SqlCeCommand(strGetOptions, Database.dbConnection)
            cmdGetOptions.Parameters.Add(New SqlCeParameter("AAAAAAAAAA", strCompanyCode & strModCreatorCode))

            rd = cmdGetOptions.ExecuteReader()

            ' If no row exists, Read returns False and the next line throws. The Catch then shows
            ' the message and hides the form, and Finally closes the reader.
            rd.Read()

            ' The stored one-character text is converted to an integer; a non-numeric value throws
            ' and takes the same Catch path.
            intOptDfltSyncOption = CInt(rd("SyncOption"))

        Catch exc As Exception
            MsgBox("Unable to access Sync Options table.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
            Me.Hide()
            Exit Sub

        Finally
            If Not rd Is Nothing Then rd.Close()
        End Try

        'find out mas caption
        strMasCaption = DeviceRegistry.GetRegistryKey(DeviceRegistry.HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "776797112")
        ' An empty registry value falls back to a fixed default caption.
        If strMasCaption = "" Then
            strMasCaption = "MAS 90"
        End If

        'setup string information
        strFullSync = "This sync option will upload " & strAppName & " entries made on the Pocket PC and download new information from " & strMasCaption & "."
        strPalmSync = "This sync option will upload " & strAppName & " entries made on the Pocket PC to " & strMasCaption & "."
        rbtPDAUpdates.Text = "Pocket PC updates " & strMasCaption
        strMAS90Sync = "This sync option will download information from " & strMasCaption & " and erase all " & strAppName & " entries made on the Pocket PC."
        rbtMAS90Updates.Text = strMasCaption & " updates Pocket PC"
        strNoSync = "This sync option will not synchronize " & strAppName & " data."

        'set default
        Select Case intOptDfltSyncOption
            ' Values 0 to 3 match the four radio buttons and the values the click handlers assign;
            ' any other stored value leaves every button as it was and the description label
            ' unchanged.
            Case 0 'fullsync
                rbtFullSync.Checked = True
                rbtFullSync.Focus()
                lblDescription.Text = strFullSync
            Case 1 'palm updates
                rbtPDAUpdates.Checked = True
                rbtPDAUpdates.Focus()
                lblDescription.Text = strPalmSync
            Case 2 'mas90 updates
                rbtMAS90Updates.Checked = True
                rbtMAS90Updates.Focus()
                lblDescription.Text = strMAS90Sync
            Case 3 'no sync
                rbtNoSync.Checked = True
                rbtNoSync.Focus()
                lblDescription.Text = strNoSync
        End Select

        'display company
        lblCompany.Text = "Company: " & strCompanyCode

        'setup about form
        With aboutFrm
            ' The about form receives its values here, so mnuAbout shows them once LoadSync has
            ' run.
            .AppName = strAppName
            .AppLogo = imgAppLogo
            .AppVersion = strAppVersion
            .AppExecutable = strAppExecutable
        End With
    End Sub
#End Region

#Region "Control on_Click events"

    Private Sub rbtFullSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtFullSync.Click
        lblDescription.Text = strFullSync
        ' Clicks change only the in-memory choice; nothing reaches the table until btnAccept.
        intOptDfltSyncOption = 0
    End Sub

    Private Sub rbtPDAUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtPDAUpdates.Click
        lblDescription.Text = strPalmSync
        intOptDfltSyncOption = 1
    End Sub

    Private Sub rbtMAS90Updates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtMAS90Updates.Click
        ' Because option 2 discards the device entries, the user is warned on every click before
        ' the choice is recorded.
        MsgBox("This sync option will erase all " & strAppName & " entries made on the Pocket PC.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
        lblDescription.Text = strMAS90Sync
        intOptDfltSyncOption = 2
    End Sub

    Private Sub rbtNoSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtNoSync.Click
        lblDescription.Text = strNoSync
        intOptDfltSyncOption = 3
    End Sub

    ''' <summary>
    ''' Writes the current choice back to this key's row as its digit text, for example '2'. If the
    ''' update fails the message appears but the form still hides, and the table keeps its previous
    ''' value.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim appCmd As SqlCeCommand

        Try
            appCmd = Database.dbConnection.CreateCommand()
            appCmd.CommandText = "UPDATE SyncOptions_HTLM SET SyncOption = ?  WHERE AAAAAAAAAA=?"
            appCmd.Parameters.Add(New SqlCeParameter("SyncOption", CStr(intOptDfltSyncOption)))
            appCmd.Parameters.Add(New SqlCeParameter("AAAAAAAAAA", strCompanyCode & strModCreatorCode))
            appCmd.ExecuteNonQuery()
        Catch exc As Exception
            MsgBox("Unable to save the Sync Option.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical)
        End Try
        Me.Hide()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' LoadAbout is called before Show, so the about form is refreshed each time it is opened.
        aboutFrm.LoadAbout()
        aboutFrm.Show()
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps this instance, and its aboutFrm, alive, so the caller can call
    ''' LoadSync and show it again.
    ''' </summary>
    Private Sub Sync_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hides without saving; the in-memory choice may now differ from the table, but the next
        ' LoadSync reads the stored value again.
        Me.Hide()
    End Sub

#End Region

    'Table name constants
    Private Const TBL_SYNCOPTIONS As String = "SyncOptions_HTLM"

    ' Form level variables
    ' reference objects to modular variables - changed 12/27/01
    Private objDb As New Database
    ''' <summary>The device registry object</summary>
    Private objReg As New DeviceRegistry()

    ' Set to Vars
    Private intOptDfltSyncOption As Integer 'Current (default) Sync option
    ' Sync Before Option Vars - Dim Removed & Set to Form Level Vars 12/29/01
    Private strFullSync As String 'Full Sync
    ''' <summary>
    ''' Built in LoadSync from AppName and the caption, and shown in lblDescription when option 2 is
    ''' loaded or clicked.
    ''' </summary>
    Private strMAS90Sync As String 'MAS90 to Pocket PC, erases all Pocket PC entries
    Private strPalmSync As String 'Pocket PC to MAS90
    Private strNoSync As String 'No Sync

    ''' <summary>
    ''' A single About instance lives as long as this form and is filled in by LoadSync.
    ''' </summary>
    Private aboutFrm As New About

End Class
