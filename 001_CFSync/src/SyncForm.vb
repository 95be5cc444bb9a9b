' This form runs a manual sync. On load it shows an idle image and prompt, reads a display caption
' from the registry and checks the server settings. Clicking the button checks the settings again,
' shows a connecting state and calls Synchronize.
Imports System.IO
Imports LibraryMaster.DeviceRegistry
Imports Pvx_Xml_RPCLib

Public Class SyncForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Dim strMasCaption As String
    ''' <summary>
    ''' Returns True only when assigning the settings file raises none of the three caught
    ''' exceptions. After a caught one, it warns and opens the settings dialog; any other exception
    ''' reaches the caller.
    ''' </summary>
    Private Function ServerSettingsPresent() As Boolean
        Try
            XMLServerReference.XMLSettingsFile = REM_SETTINGS_XML_DOC
            ServerSettingsPresent = True
            Exit Function
        Catch ex As ServerSettingsException
            MsgBox("Server settings are not specified!", MsgBoxStyle.Exclamation)
            XMLServerReference.DisplaySettings()
        Catch ex As FileNotFoundException
            MsgBox("Server settings are not specified!", MsgBoxStyle.OKOnly)
            XMLServerReference.DisplaySettings()
        Catch ex As DirectoryNotFoundException
            MsgBox("Server settings are not specified!", MsgBoxStyle.OKOnly)
            XMLServerReference.DisplaySettings()
        Finally
        End Try
        ' This line is reached only after a caught exception, because success exits earlier.
        ServerSettingsPresent = False
    End Function

    Private Sub SyncForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MinimizeBox = False
        frmSync = Me
        frmSplash.Close()
        lblCopyright.Text = "© " & Date.Today.Year & " EvriVan, Inc."

        picSyncProgress.Image = picSyncComplete.Image
        picSyncProgress.Refresh()
        lblSyncUpdate.Text = "Press the button to start"
        lblSyncUpdate.Refresh()

        ' An empty registry value falls back to a default caption, which later appears in the
        ' connecting message.
        strMasCaption = GetRegistryKey(HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "776797112")
        If strMasCaption = "" Then
            strMasCaption = "MAS 90"
        End If
        ' The result is ignored here, since each sync click repeats the check.
        Call ServerSettingsPresent()
    End Sub

    Private Sub btnSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSync.Click
        If Not ServerSettingsPresent() Then Exit Sub
        picSyncProgress.Image = picSyncConnecting.Image
        ' Refresh repaints right away, because Synchronize runs synchronously on this thread.
        picSyncProgress.Refresh()

        lblSyncUpdate.Text = "Connecting to " & strMasCaption
        lblSyncUpdate.Refresh()

        Call Synchronize()
    End Sub

    Private Sub mnuServerSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerSettings.Click
        XMLServerReference.DisplaySettings()
    End Sub

    Private Sub SyncForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing this form ends the message loop on the current thread.
        Application.ExitThread()
    End Sub

End Class
