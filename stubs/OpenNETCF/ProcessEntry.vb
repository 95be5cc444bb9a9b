' Stand-in for OpenNETCF.ToolHelp.ProcessEntry, the Compact Framework's list of running processes.
' It hands on to System.Diagnostics.Process.
Namespace ToolHelp

    Public Class ProcessEntry
        Private ReadOnly strExeFile As String

        Private Sub New(ByVal exeFile As String)
            strExeFile = exeFile
        End Sub

        ''' <summary>The process's executable name, such as Timekeeper.exe.</summary>
        Public ReadOnly Property ExeFile As String
            Get
                Return strExeFile
            End Get
        End Property

        Public Shared Function GetProcesses() As ProcessEntry()
            Return Array.ConvertAll(Process.GetProcesses(), Function(p) New ProcessEntry(p.ProcessName & ".exe"))
        End Function
    End Class

End Namespace
