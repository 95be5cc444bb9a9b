''' <summary>
''' Runs one synchronization session between this device and a server through Pvx_Xml_RPCLib,
''' choosing the mode from the command line. Any non-empty first argument selects local sync: Main
''' reads the server address and port from the registry, writes them to an XML settings file beside
''' the executable, points the RPC library at that file, resets the client and calls Synchronize
''' directly. Otherwise a splash screen is shown, an activation ID is required in the registry, and
''' SyncForm is run. Synchronize alternates PdaSync calls with ExecuteCommand until the server
''' answers ENDSYNC. PdaSync turns any call failure into ENDSYNC, so the loop cannot keep going
''' after an error. DisplayProgress updates the status text and image on frmSync.
''' </summary>
Module MainModule

    ''' <summary>
    ''' Resolved to the folder holding the running executable; this file is rewritten by
    ''' CreateLocalSettingsFile and handed to the RPC library in local mode.
    ''' </summary>
    Public LOC_SETTINGS_XML_DOC = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\LocalServerSettings.xml"
    Public REM_SETTINGS_XML_DOC = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ServerSettings.xml"
    Public objReg As New LibraryMaster.DeviceRegistry
    Public objApp As New LibraryMaster.Application
    Public objDb As New LibraryMaster.Database
    Public objFns As New LibraryMaster.GenericFunctions
    Private strDeviceID As String
    Private blnLocalSync As Boolean
    Private strIPAddress As String
    Private strPort As String

    Public frmSplash As New Splash
    Public frmSync As SyncForm
    ''' <summary>
    ''' Starts at 0, so the first DisplayProgress call matches no case and leaves the image
    ''' unchanged; later calls cycle through 1 to 4.
    ''' </summary>
    Private intSyncProgressImage As Integer

    Public Sub CreateLocalSettingsFile()
        'Creates an xml file with the server address and port read from the registry
        'Local sync, file must be readable by client computer
        Dim strXMLSettingsFile As String = LOC_SETTINGS_XML_DOC
        Try
            ' A failed delete is ignored; the writer below creates or overwrites the file anyway.
            System.IO.File.Delete(LOC_SETTINGS_XML_DOC)
        Catch ex As Exception

        End Try
        Dim objXmlDoc As System.Xml.XmlTextWriter
        Try
            ' Passing Nothing for the encoding makes the writer use UTF-8.
            objXmlDoc = New System.Xml.XmlTextWriter(strXMLSettingsFile, Nothing)
        Catch ex As Exception
            MsgBox("Settings file could not be created.", MsgBoxStyle.Critical)
            Exit Sub
        End Try
        With objXmlDoc
            .Formatting = Xml.Formatting.Indented
            .Indentation = 3
            .WriteStartDocument()
            ' Produces <server><address>…</address><port>…</port></server>; strIPAddress and
            ' strPort must already be set by Main, or the elements are written empty.
            .WriteStartElement("server")
            ' Start New Object
            .WriteStartElement("address")
            .WriteString(strIPAddress)
            .WriteEndElement()
            ' Start New Object
            .WriteStartElement("port")
            .WriteString(strPort)
            .WriteEndElement()
            .WriteEndElement()
            ' Flush and Close must finish before the RPC library is given this path, or it could
            ' read an incomplete file.
            .Flush()
            .Close()
        End With
    End Sub

    Public Sub DisplayProgress(ByVal strMessage As String, Optional ByVal blnSyncFinished As Boolean = False)
        ' Updates status
        If Not frmSync Is Nothing Then
            frmSync.lblSyncUpdate.Text = strMessage
            frmSync.lblSyncUpdate.Refresh()
            ' Example: with the counter at 4, picSync4 is shown and the counter wraps back to 1
            ' for the next call.
            Select Case intSyncProgressImage
                Case 1
                    frmSync.picSyncProgress.Image = frmSync.picSync1.Image
                Case 2
                    frmSync.picSyncProgress.Image = frmSync.picSync2.Image
                Case 3
                    frmSync.picSyncProgress.Image = frmSync.picSync3.Image
                Case 4
                    frmSync.picSyncProgress.Image = frmSync.picSync4.Image
            End Select
            frmSync.picSyncProgress.Refresh()
            intSyncProgressImage = intSyncProgressImage + 1
            If intSyncProgressImage > 4 Then intSyncProgressImage = 1
            ' Set after the cycling image so the completion image wins on the final call.
            If blnSyncFinished = True Then
                frmSync.picSyncProgress.Image = frmSync.picSyncComplete.Image
            End If
        End If
    End Sub

    Private Sub PdaSync(ByRef Command As String, ByRef Parameters As String, _
                        ByRef DeviceID As String, ByRef errorDesc As String, _
                        ByRef commandClass As String, ByRef Application As String, _
                        ByRef Entry As String, ByRef Company As String)
        ' Handles communication with Server using Pvx_Xml_RPCLib
        Dim obj(7) As Object
        ' Slot order is positional for ht_pdasync.pda_sync, and the results are read back from the
        ' same slots after the call.
        obj(0) = Command
        obj(1) = Parameters
        obj(2) = DeviceID
        obj(3) = errorDesc
        obj(4) = commandClass
        obj(5) = Application
        obj(6) = Entry
        obj(7) = Company

        Try
            Pvx_Xml_RPCLib.XMLServerReference.MakeCall("ht_pdasync.pda_sync", obj)
        Catch e2 As Pvx_Xml_RPCLib.PvxException
            ' On failure the command becomes ENDSYNC, and the parameters become the abort code,
            ' PRM_DEL and the message, so ExecuteCommand can report it and Synchronize then stops.
            obj(0) = "ENDSYNC"
            obj(1) = CStr(SYNC_ABORTED) & PRM_DEL & e2.Message
        Catch ex As Exception
            obj(0) = "ENDSYNC"
            obj(1) = CStr(SYNC_ABORTED) & PRM_DEL & ex.Message
        End Try
        Command = Trim(obj(0))
        Parameters = Trim(obj(1))
        DeviceID = Trim(obj(2))
        errorDesc = Trim(obj(3))
        commandClass = Trim(obj(4))
        Application = Trim(obj(5))
        Entry = Trim(obj(6))
        Company = Trim(obj(7))
    End Sub


    Public Sub Synchronize()
        ' Main synchronization routine 
        Dim cmd As String = ""
        Dim params As String = ""
        Dim ErrorDesc As String = ""
        Dim DeviceID As String = ""
        Dim commandClass As String = ""
        Dim Application As String = ""
        Dim Entry As String = ""
        Dim Company As String = ""
        DeviceID = LibraryMaster.DeviceRegistry.GetRegistryKey(LibraryMaster.DeviceRegistry.HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "1007368")
        while cmd <> "ENDSYNC"
            ' Error text left by the previous command is sent with the next call and then cleared,
            ' so each error is sent once.
            if strException <> "" then ErrorDesc = strException
            PDASync(cmd, params, DeviceID, ErrorDesc, commandClass, Application, Entry, Company)
            strException = ""
            ' Runs even for ENDSYNC, so the final or abort parameters are handled before the loop
            ' exits.
            ExecuteCommand(cmd, params)
        end while
    End Sub

    Public Sub Main(ByVal args As String())
        ' Initializes Pvx_Xml_RPCLib for local sync, if necessary
        blnLocalSync = False
        Try
            ' With no arguments, args(0) throws; the exception is swallowed and wireless mode
            ' stays selected.
            If args(0) <> "" Then blnLocalSync = True
        Catch ex As Exception

        End Try
        If blnLocalSync = True Then
            ' Local Sync
            strIPAddress = LibraryMaster.DeviceRegistry.GetRegistryKey(LibraryMaster.DeviceRegistry.HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "IPAddress")
            strPort = LibraryMaster.DeviceRegistry.GetRegistryKey(LibraryMaster.DeviceRegistry.HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "Port")
            CreateLocalSettingsFile()
            Try
                ' If the settings file is rejected or missing, the application exits without a
                ' message.
                Pvx_Xml_RPCLib.XMLServerReference.XMLSettingsFile = LOC_SETTINGS_XML_DOC
            Catch Pvx_SrvSettingsEx As Pvx_Xml_RPCLib.ServerSettingsException
                Windows.Forms.Application.Exit()
                Exit Sub
            Catch fnfe As System.IO.FileNotFoundException
                Windows.Forms.Application.Exit()
                Exit Sub
            Catch dnfe As System.IO.DirectoryNotFoundException
                Windows.Forms.Application.Exit()
                Exit Sub
            End Try
            ' Must follow the settings file assignment so the client is reset using the new
            ' address and port.
            Pvx_Xml_RPCLib.XMLServerReference.ResetClient("LOCAL")
            Synchronize()
        Else
            ' Wireless sync
            frmSplash.Show()
            Windows.Forms.Application.DoEvents()
            strDeviceID = LibraryMaster.DeviceRegistry.GetRegistryKey(LibraryMaster.DeviceRegistry.HKEY_CURRENT_USER, "Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677", "1007368")
            ' An empty value means the device was never activated, so the session is refused
            ' before any form opens.
            If strDeviceID = "" Then
                MsgBox("This device has not been activated to synchronize with MAS 90 or MAS 200. Please activate this device via the Install PDA Application wizard.", MsgBoxStyle.Critical)
                Windows.Forms.Application.Exit()
                Exit Sub
            End If
            ' Blocks until SyncForm closes; in this mode the form drives the session.
            Windows.Forms.Application.Run(New SyncForm())
        End If
    End Sub

End Module
