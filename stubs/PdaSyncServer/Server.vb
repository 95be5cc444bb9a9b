' Stand-in for the sync server, which runs inside MAS 90 and commands the device; it is not rebuilt.
' This plain program listens on 127.0.0.1 at the given port and answers each ht_pdasync.pda_sync
' call with the next command of a script file: one command a line, the command and its parameters
' joined by ~,~ as the device's Sync.ExecuteCommand splits them; blank lines and lines starting
' with # are skipped. It prints every call with the values the device sent back, answers ENDSYNC
' when the script is done, and stops once it has answered ENDSYNC.
'
' Usage: PdaSyncServer.exe port script-file
Module Server

    Private Const PRM_DEL As String = "~,~"

    Public Sub Main(ByVal args As String())
        Dim objCommands As New Queue(Of String)(IO.File.ReadAllLines(args(1)).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")))
        Using objListener As New Net.HttpListener
            objListener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
            objListener.Start()
            Console.WriteLine("Listening on 127.0.0.1:" & args(0))
            Dim strCommand As String = ""
            While strCommand <> "ENDSYNC"
                Dim objContext As Net.HttpListenerContext = objListener.GetContext()
                Dim objCall As New XmlDocument
                objCall.Load(objContext.Request.InputStream)
                Dim strValues() As String = objCall.SelectNodes("/methodCall/params/param/value").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
                Console.WriteLine(objCall.SelectSingleNode("/methodCall/methodName").InnerText & ": device sent " &
                                  "command [" & strValues(0) & "] parameters [" & strValues(1) & "] error [" & strValues(3) & "]")
                Dim strLine As String = If(objCommands.Count > 0, objCommands.Dequeue(), "ENDSYNC" & PRM_DEL & "0" & PRM_DEL)
                Dim intSplit As Integer = strLine.IndexOf(PRM_DEL)
                strCommand = If(intSplit < 0, strLine, strLine.Substring(0, intSplit))
                ' The reply carries the next command; the device's ID and the other values go back
                ' as they came, and the error is cleared once it has been read.
                strValues(0) = strCommand
                strValues(1) = If(intSplit < 0, "", strLine.Substring(intSplit + PRM_DEL.Length))
                strValues(3) = ""
                Console.WriteLine("  answered " & strValues(0) & " [" & strValues(1) & "]")
                Dim objReply As New XmlDocument
                Dim objParams As XmlNode = objReply.AppendChild(objReply.CreateElement("methodResponse")).AppendChild(objReply.CreateElement("params"))
                For Each strValue As String In strValues
                    objParams.AppendChild(objReply.CreateElement("param")).AppendChild(objReply.CreateElement("value")).InnerText = strValue
                Next
                Dim bytReply() As Byte = Text.Encoding.UTF8.GetBytes(objReply.OuterXml)
                objContext.Response.ContentType = "text/xml"
                objContext.Response.ContentLength64 = bytReply.Length
                objContext.Response.KeepAlive = False
                objContext.Response.OutputStream.Write(bytReply, 0, bytReply.Length)
                objContext.Response.Close()
            End While
        End Using
    End Sub

End Module
