''' <summary>
''' CFSync's Sync class is driven through reflection: its type is loaded by name from the CFSync
''' assembly, Run invokes the shared ExecuteCommand exactly as a server command would arrive, and
''' SyncError reads the shared field that holds the last failure. The table tests call Run directly
''' and check the database with SQL. The wireless tests run the sync server on a thread, answer each
''' dialog CFSync opens, and click the sync button through BeginInvoke so its handler runs on the
''' form's thread. Every test expects CFSync's settings file and log path at the places read from
''' its shared fields.
''' </summary>
Public Class CFSyncTests

    ''' <summary>
    ''' Passing True makes Type.GetType throw when CFSync or its Sync type cannot be loaded, so the
    ''' class fails to initialize rather than running any test against a null type.
    ''' </summary>
    Private Shared ReadOnly objSync As Type = Type.GetType("CF_Sync.Sync, CFSync", True)
    ''' <summary>
    ''' This is read once, and the wireless tests delete it, write it and read it back.
    ''' </summary>
    Private Shared ReadOnly strSettingsFile As String = CStr(GetShared(CFSYNC, "REM_SETTINGS_XML_DOC"))

    ''' <summary>Runs a server command on the device as Synchronize does; gives the parameters sent back.</summary>
    Private Shared Function Run(ByVal strCommand As String, ByVal strParameters As String) As String
        Dim objArgs() As Object = {strCommand, strParameters}
        ' Reflection writes a ByRef parameter's new value back into objArgs, so objArgs(1) holds
        ' what ExecuteCommand left in its second parameter.
        objSync.GetMethod("ExecuteCommand").Invoke(Nothing, objArgs)
        Return CStr(objArgs(1))
    End Function

    ''' <summary>The code^message^key that the next call takes back to the server.</summary>
    Private Shared Function SyncError() As String
        ' The field is found by its name, so renaming it in CFSync breaks every test that checks
        ' an error.
        Return CStr(objSync.GetField("strException").GetValue(Nothing))
    End Function

    <Fact>
    Public Sub LocalSyncRunsTheServersCommandsIntoTheDatabase()
        NewDatabase()
        SyncSample()
        ' count(*) comes back as a 64-bit integer and is compared as an object, so the expected
        ' value must be 2L rather than 2.
        Assert.Equal(2L, Scalar("SELECT count(*) FROM Company_HTLM WHERE CompanyCode IN ('ABC', 'XYZ')"))
        Assert.Equal("Community Charity", Scalar("SELECT Name FROM ABC_Customer_TmKp WHERE NoCharge = 'Y'"))
        Assert.Equal(0.5, Scalar("SELECT BillingRate FROM XYZ_Activity_TmKp WHERE ActivityCode = 'MILEAGE'"))
        Assert.Equal("C", Scalar("SELECT TimeEntryFormat FROM XYZ_Employee_TmKp WHERE RemoteUser = 'JDOE'"))
    End Sub

    <Fact>
    Public Sub WirelessStartWithoutActivationSaysSoAndEnds()
        SetActivation("1007368", Nothing)
        Dim lstTexts As List(Of String) = Answer("OK", Sub() StartCFSync())
        Assert.Equal({"This device has not been activated to synchronize with MAS 90 or MAS 200. Please activate this device via the Install PDA Application wizard."}, lstTexts)
    End Sub

    <Fact>
    Public Sub WirelessSyncAsksForMissingServerSettingsThenSyncsToTheEnd()
        NewDatabase()
        SetActivation("1007368", "DEV01")
        SetActivation("776797112", "MAS 200")
        ' With no settings file, CFSync must first say the settings are missing and open the
        ' settings dialog.
        IO.File.Delete(strSettingsFile)
        Dim intPort As Integer
        Dim objServer As Threading.Thread = StartServer(strSample, intPort)
        Dim lstTexts As New List(Of String)
        Dim lstStatus As New List(Of String)
        Drive(Sub() StartCFSync(),
              Sub(frm)
                  AnswerMessageBox(frm, "OK", lstTexts)
                  ' Saving the dialog writes the settings file, which the next branch waits for
                  ' before it starts the sync.
                  If frm.Text = "Server Settings" AndAlso frm.Visible Then
                      Dim txtBoxes() As TextBox = frm.Controls.OfType(Of TextBox)().ToArray()
                      txtBoxes(0).Text = "127.0.0.1"
                      txtBoxes(1).Text = CStr(intPort)
                      frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                  ElseIf frm.GetType().Name = "SyncForm" AndAlso lstStatus.Count = 0 AndAlso IO.File.Exists(strSettingsFile) Then
                      Dim lblStatus As Label = Member(Of Label)(frm, "lblSyncUpdate")
                      lstStatus.Add(lblStatus.Text)
                      ' The click runs on the form's thread after this callback returns, and the
                      ' label is read before and after it to get the starting and final status.
                      frm.BeginInvoke(Sub()
                                          Click(Member(Of Button)(frm, "btnSync"))
                                          lstStatus.Add(lblStatus.Text)
                                          frm.Close()
                                      End Sub)
                  End If
              End Sub)
        Assert.Equal({"Server settings are not specified!"}, lstTexts)
        Assert.Equal({"Press the button to start", "Synchronization completed"}, lstStatus)
        ' The server thread ends once it has answered ENDSYNC, so a join within ten seconds shows
        ' that the whole script was sent.
        Assert.True(objServer.Join(10000))
        Assert.Contains("<port>" & intPort & "</port>", IO.File.ReadAllText(strSettingsFile))
    End Sub

    <Fact>
    Public Sub AnAbortedSyncWritesTheLogAndOpensItInPocketWord()
        NewDatabase()
        SetActivation("1007368", "DEV01")
        Dim intPort As Integer
        ' The script's only command is ENDSYNC, and its parameters carry 1 and the message that
        ' the log must then hold.
        Dim objServer As Threading.Thread = StartServer("ENDSYNC~,~1~,~The MAS 90 data is locked", intPort)
        IO.File.WriteAllText(strSettingsFile, "<server><address>127.0.0.1</address><port>" & intPort & "</port></server>")
        Dim lstTexts As New List(Of String)
        Dim strStatus As String = Nothing
        Drive(Sub() StartCFSync(),
              Sub(frm)
                  ' Answering Yes accepts the offer to view the log, which is why a pword.exe
                  ' process is found and killed at the end.
                  AnswerMessageBox(frm, "Yes", lstTexts)
                  If frm.GetType().Name = "SyncForm" AndAlso strStatus Is Nothing Then
                      strStatus = ""
                      frm.BeginInvoke(Sub()
                                          Click(Member(Of Button)(frm, "btnSync"))
                                          strStatus = Member(Of Label)(frm, "lblSyncUpdate").Text
                                          frm.Close()
                                      End Sub)
                  End If
              End Sub)
        Assert.Equal({"Errors occurred during synchronization. Do you wish to view the sync log?"}, lstTexts)
        Assert.Equal("Synchronization aborted", strStatus)
        Assert.Contains("The MAS 90 data is locked", IO.File.ReadAllText(CStr(GetShared("CF_Sync.Sync, CFSync", "LOG_FILE"))))
        ' Pocket Word ends at once when the log's path does not reach it whole.
        Threading.Thread.Sleep(3000)
        ' The name is matched in the command line because under Mono the process name is the
        ' runtime's. Single fails when no process, or more than one, has pword.exe on its line.
        Process.GetProcesses().Single(Function(p) CommandLine(p).Contains("pword.exe")).Kill()
    End Sub

    ''' <summary>
    ''' This gives the NUL-separated command line from /proc, or "" for a process that ended between
    ''' listing and reading.
    ''' </summary>
    Private Shared Function CommandLine(ByVal objProcess As Process) As String
        Try
            Return IO.File.ReadAllText("/proc/" & objProcess.Id & "/cmdline")
        Catch ex As IO.IOException ' the process has ended
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The first name is 33 characters long, and each of the other cases breaks exactly one rule.
    ''' </summary>
    <Theory>
    <InlineData("A2345678901234567890123456789012X~,~STRING:Code(5)~,~0", "1007^Table name A2345678901234567890123456789012X is too long.^")>
    <InlineData("Bad-Name~,~STRING:Code(5)~,~0", "1007^Hyphens are not allowed in table names.^")>
    <InlineData("Codes~,~STRING:Bad-Code(5)~,~0", "1007^Hyphens are not allowed in column names.^")>
    <InlineData("Codes~,~STRING:Code~,~0", "1007^No field size specified.^")>
    <InlineData("Codes~,~MONEY:Price~,~0", "1007^Unsupported data type MONEY.^")>
    Public Sub CreateTableRefusesLongNamesHyphensUnsizedStringsAndUnknownTypes(ByVal strParameters As String, ByVal strError As String)
        NewDatabase()
        Run("CREATETABLE", strParameters)
        Assert.Equal(strError, SyncError())
        ' sqlite_master lists every table, so zero shows that the refused command created nothing.
        Assert.Equal(0L, Scalar("SELECT count(*) FROM sqlite_master"))
    End Sub

    <Fact>
    Public Sub RecordsAreWrittenUpdatedReadModifiedClearedAndDeleted()
        NewDatabase()
        ' Fields travel by type (boolean, integer, double, date, string), then by name.
        Run("CREATETABLE", "Visits~,~STRING:Code(5)~;~DATE:Day~;~INTEGER:Miles~;~BOOLEAN:Paid~;~DOUBLE:Rate~,~0")
        ' ~;~ separates records and ~.~ separates fields. The reply's last value comes back as 2,
        ' the number of records in the call.
        Assert.Equal("Visits~,~Y~.~300~.~1.5~.~20240305~.~A~;~N~.~7~.~2~.~20241231~.~B~,~~,~0~,~2",
                     Run("WRITERECORDS", "Visits~,~Y~.~300~.~1.5~.~20240305~.~A~;~N~.~7~.~2~.~20241231~.~B~,~~,~0~,~0"))
        ' Key A is written again with new values, and the read below shows 301 and 20240306 for
        ' it. The later count of 1 after deleting A shows that the record was replaced, not added.
        Run("WRITERECORDS", "Visits~,~N~.~301~.~1.5~.~20240306~.~A~,~~,~0~,~0")
        Assert.Null(SyncError())
        Assert.Equal("Visits~,~A~;~B~,~False~.~301~.~1.5~.~20240306~.~A~;~False~.~7~.~2~.~20241231~.~B",
                     Run("READRECORDS", "Visits~,~A~;~B~,~"))
        ' Reading a key that is absent leaves error 1006.
        Run("READRECORDS", "Visits~,~Z~,~")
        Assert.StartsWith("1006^", SyncError())

        ' Modified is set with plain SQL outside the sync commands, so only B counts as modified.
        Execute("UPDATE Visits SET Modified = 1 WHERE Code = 'B'")
        Assert.Equal("Visits~,~1~,~False~.~7~.~2~.~20241231~.~B", Run("GETMODIFIEDRECORDS", "Visits~,~0~,~"))
        Run("CLEARMODIFIEDBITS", "Visits~,~0~,~0")
        Assert.Equal("Visits~,~0~,~", Run("GETMODIFIEDRECORDS", "Visits~,~0~,~"))

        Run("DELETERECORDS", "Visits~,~A~,~")
        Assert.Equal(1L, Scalar("SELECT count(*) FROM Visits"))
        Run("DELETERECORDS", "Visits~,~A~,~")
        ' The second delete of A finds nothing, giving code 1006 with an empty message and the key
        ' A as the last part.
        Assert.Equal("1006^^A", SyncError())
    End Sub

    <Fact>
    Public Sub EachTableIsWrittenAndClearedWithItsOwnColumnsAndKey()
        NewDatabase()
        Run("CREATETABLE", "Visits~,~STRING:Code(5)~;~DATE:Day~,~0")
        Run("CREATETABLE", "Trips~,~INTEGER:Miles~;~STRING:Code(5)~,~0")
        Run("WRITERECORDS", "Visits~,~20240305~.~A~,~~,~0~,~0")
        ' Trips orders its columns differently from Visits, so the writes and the clear below pass
        ' only when each uses its own table's columns.
        Run("DELETERECORDS", "Trips~,~T0~,~")
        Run("WRITERECORDS", "Trips~,~7~.~T1~;~8~.~T2~,~~,~0~,~0")
        Assert.Null(SyncError())
        Execute("UPDATE Trips SET Modified = 1")
        Run("CLEARMODIFIEDBITS", "Trips~,~0~,~0")
        Assert.Equal("Trips~,~0~,~", Run("GETMODIFIEDRECORDS", "Trips~,~0~,~"))
    End Sub

    <Fact>
    Public Sub CreateTableReportsAnExistingTableAndDeleteTableAMissingOne()
        NewDatabase()
        Run("CREATETABLE", "Trips~,~STRING:Code(5)~,~0")
        Assert.Null(SyncError())
        Run("CREATETABLE", "Trips~,~STRING:Code(5)~,~0")
        ' Creating an existing table gives 1002.
        Assert.StartsWith("1002^", SyncError())
        Run("DELETETABLE", "Trips")
        Assert.Equal(0L, Scalar("SELECT count(*) FROM sqlite_master"))
        Run("DELETETABLE", "Trips")
        ' Dropping a missing table gives 1000.
        Assert.StartsWith("1000^", SyncError())
    End Sub

    <Fact>
    Public Sub SyncInitReportsWhetherTheApplicationIsInstalledAndRunning()
        NewDatabase()
        Assert.Equal("NotInstalled~,~-1", Run("SYNCINIT", "NotInstalled~,~"))
    End Sub

End Class
