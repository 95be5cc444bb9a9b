' Stand-in for OpenNETCF.ToolHelp.ProcessEntry, the Compact Framework's list of running processes.
' It hands on to System.Diagnostics.Process, and reads each process's command line from /proc.
Namespace ToolHelp

    Public Class ProcessEntry
        Private ReadOnly strExeFile As String

        Private Sub New(ByVal exeFile As String)
            strExeFile = exeFile
        End Sub

        ''' <summary>The file name of the executable that the process runs, such as Timekeeper.exe.</summary>
        Public ReadOnly Property ExeFile As String
            Get
                Return strExeFile
            End Get
        End Property

        Public Shared Function GetProcesses() As ProcessEntry()
            Return Array.ConvertAll(Process.GetProcesses(), Function(p) New ProcessEntry(ExeFileOf(p)))
        End Function

        ''' <summary>
        ''' The file that starts the process's command line; Mono runs every program as mono-sgen,
        ''' with the program's .exe named later on that line.
        ''' </summary>
        Private Shared Function ExeFileOf(ByVal p As Process) As String
            Dim strArgs() As String = {""}
            Try
                strArgs = IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0))
            Catch ex As IO.IOException ' the process has ended
            End Try
            Return IO.Path.GetFileName(If(strArgs.FirstOrDefault(Function(a) a.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)), strArgs(0)))
        End Function
    End Class

End Namespace
