' Checks whether an application is running, using string codes. It returns "-1" if its executable
' is missing under Database.ROOT_DIRECTORY, "1" if a process name matches, and "0" otherwise.
Imports Microsoft.VisualBasic
Imports OpenNETCF.ToolHelp
Imports OpenNETCF

Public Class [Application]

    Public Shared Function IsApplicationRunning(ByVal strAppName As String) As String

        Dim strAppExecutable As String = Database.ROOT_DIRECTORY & strAppName & "\" & strAppName & ".exe"
        Dim intDot As Integer
        Dim strPartialProcessString As String

        ' Validate that executable exists
        If Not System.IO.File.Exists(strAppExecutable) Then
            IsApplicationRunning = "-1"
            Exit Function
        End If

        For Each proc As ProcessEntry In ProcessEntry.GetProcesses()

            ' The search ignores case, but the name comparison below does not. For "Library.exe",
            ' intDot is 8 and the name checked is "Library".
            intDot = InStr(1, UCase(proc.ExeFile), ".EXE")
            If intDot > 0 Then
                strPartialProcessString = Mid(proc.ExeFile, 1, intDot - 1)
                If strPartialProcessString = strAppName Then
                    IsApplicationRunning = "1"
                    Exit Function
                End If
            End If

        Next proc

        IsApplicationRunning = "0"

    End Function
End Class
