' Stand-in for the client library that carries each call of the device to the sync server as XML
' over HTTP. A call posts the method name and its values to http://address:port/ and takes the
' values of the reply; the address and port come from a settings file,
' <server><address/><port/></server>.

Public Class PvxException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class ServerSettingsException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class XMLServerReference
    Private Shared strSettingsFile As String
    Private Shared strAddress As String
    Private Shared strPort As String

    ''' <summary>
    ''' Setting it reads the file: a missing file or folder throws FileNotFoundException or
    ''' DirectoryNotFoundException, and a missing or empty address or port throws
    ''' ServerSettingsException.
    ''' </summary>
    Public Shared Property XMLSettingsFile As String
        Get
            Return strSettingsFile
        End Get
        Set(ByVal value As String)
            strSettingsFile = value
            Dim objDoc As New XmlDocument
            Using objFile As IO.Stream = IO.File.OpenRead(value)
                objDoc.Load(objFile)
            End Using
            strAddress = objDoc.SelectSingleNode("/server/address")?.InnerText
            strPort = objDoc.SelectSingleNode("/server/port")?.InnerText
            If String.IsNullOrEmpty(strAddress) Or String.IsNullOrEmpty(strPort) Then
                Throw New ServerSettingsException("The server address or port is missing from " & value & ".")
            End If
        End Set
    End Property

    ''' <summary>Every call opens its own connection, so there is no client state to reset.</summary>
    Public Shared Sub ResetClient(ByVal mode As String)
    End Sub

    ''' <summary>Sends the method and the values, and replaces the values with the reply's.</summary>
    Public Shared Sub MakeCall(ByVal method As String, ByVal params() As Object)
        Dim objRequest As New XmlDocument
        Dim objCall As XmlElement = objRequest.AppendChild(objRequest.CreateElement("methodCall"))
        objCall.AppendChild(objRequest.CreateElement("methodName")).InnerText = method
        Dim objParams As XmlElement = objCall.AppendChild(objRequest.CreateElement("params"))
        For Each objValue As Object In params
            objParams.AppendChild(objRequest.CreateElement("param")).AppendChild(objRequest.CreateElement("value")).InnerText = CStr(objValue)
        Next
        Try
            Dim objReply As New XmlDocument
            Using objClient As New Net.WebClient
                objClient.Encoding = Text.Encoding.UTF8
                objReply.LoadXml(objClient.UploadString("http://" & strAddress & ":" & strPort & "/", objRequest.OuterXml))
            End Using
            Dim objValues As XmlNodeList = objReply.SelectNodes("/methodResponse/params/param/value")
            If objValues.Count <> params.Length Then Throw New FormatException("The reply holds " & objValues.Count & " values, not " & params.Length & ".")
            For i As Integer = 0 To params.Length - 1
                params(i) = objValues(i).InnerText
            Next
        Catch ex As Exception When TypeOf ex Is Net.WebException OrElse TypeOf ex Is XmlException OrElse TypeOf ex Is FormatException
            Throw New PvxException(method & " failed: " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>A dialog to enter the server's address and port and save them in the settings file.</summary>
    Public Shared Sub DisplaySettings()
        Dim frm As New Form With {.Text = "Server Settings", .ClientSize = New Size(240, 110), .MinimizeBox = False}
        Dim txtAddress As New TextBox With {.Location = New Point(70, 10), .Width = 160, .Text = strAddress}
        Dim txtPort As New TextBox With {.Location = New Point(70, 40), .Width = 60, .Text = strPort}
        Dim btnSave As New Button With {.Text = "Save", .Location = New Point(70, 75), .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .Location = New Point(155, 75), .DialogResult = DialogResult.Cancel}
        frm.Controls.AddRange(New Control() {New Label With {.Text = "Address", .Location = New Point(5, 13), .Width = 60}, txtAddress,
                                             New Label With {.Text = "Port", .Location = New Point(5, 43), .Width = 60}, txtPort, btnSave, btnCancel})
        frm.AcceptButton = btnSave
        frm.CancelButton = btnCancel
        If frm.ShowDialog() <> DialogResult.OK Then Exit Sub
        Using objWriter As New XmlTextWriter(strSettingsFile, Nothing)
            objWriter.Formatting = Formatting.Indented
            objWriter.WriteStartDocument()
            objWriter.WriteStartElement("server")
            objWriter.WriteElementString("address", txtAddress.Text.Trim())
            objWriter.WriteElementString("port", txtPort.Text.Trim())
            objWriter.WriteEndElement()
        End Using
        strAddress = txtAddress.Text.Trim()
        strPort = txtPort.Text.Trim()
    End Sub
End Class
