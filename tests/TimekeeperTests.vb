Imports Timekeeper

Public Class TimekeeperTests

    Private Const PROGRAM As String = "Timekeeper.MainModule, Timekeeper"

    ''' <summary>
    ''' Starts Timekeeper as a fresh process would: its forms not yet shown and no user read yet.
    ''' </summary>
    Private Shared Sub StartTimekeeper()
        For Each objField As Reflection.FieldInfo In Type.GetType(PROGRAM, True).GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If objField.Name.StartsWith("g") Then
                objField.SetValue(Nothing, Nothing)
            ElseIf GetType(Form).IsAssignableFrom(objField.FieldType) Then
                objField.SetValue(Nothing, If(objField.Name.StartsWith("frmEntry"), Nothing, Activator.CreateInstance(objField.FieldType)))
            End If
        Next
        CallShared(PROGRAM, "Main")
    End Sub

    ''' <summary>The device after Timekeeper's first run, JDOE's entry and the sample sync.</summary>
    Private Shared Sub SyncedDevice()
        NewDatabase()
        SetActivation("1007368", "DEV01")
        Execute("CREATE TABLE User_TmKp (AAAAAAAAAA nvarchar(10) PRIMARY KEY, RemoteUser nvarchar(15), Password nvarchar(24), NewRemoteUser nvarchar(15), NewRemoteUserPassword nvarchar(24))")
        Execute("INSERT INTO User_TmKp VALUES ('User', '', '', 'JDOE', 'secret')")
        SyncSample()
    End Sub

    ''' <summary>
    ''' Starts Timekeeper and, once its Entry List shows, runs the steps on it and closes it; answers
    ''' message boxes with a button named in strAnswers and gives their texts.
    ''' </summary>
    Private Shared Function OnEntryList(ByVal doSteps As Action(Of EntryList), Optional ByVal strAnswers As String = "OK") As List(Of String)
        Dim lstTexts As New List(Of String)
        Dim objFailure As Exception = Nothing
        Dim blnStarted As Boolean
        Drive(AddressOf StartTimekeeper,
              Sub(frm)
                  AnswerMessageBox(frm, strAnswers, lstTexts)
                  If TypeOf frm Is EntryList AndAlso frm.Visible AndAlso Not blnStarted Then
                      blnStarted = True
                      frm.BeginInvoke(Sub()
                                          Try
                                              doSteps(DirectCast(frm, EntryList))
                                          Catch ex As Exception
                                              objFailure = ex
                                          End Try
                                          If Not frm.IsDisposed Then frm.Close()
                                      End Sub)
                  End If
              End Sub)
        If objFailure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(objFailure).Throw()
        Assert.True(blnStarted, "The Entry List did not show.")
        Return lstTexts
    End Function

    <Fact>
    Public Sub StartChecksActivationThenAsksForTheUserUntilTheFirstSync()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ACTIVATION_KEY.Substring(ACTIVATION_KEY.IndexOf("\"c) + 1)).DeleteValue("1007368", False)
        Assert.Equal({"This device has not been activated to synchronize with MAS 90 or MAS 200. Please activate this device via the Install PDA Application wizard."},
                     Answer("OK", AddressOf StartTimekeeper))

        SetActivation("1007368", "DEV01")
        Database.CloseDatabase()
        IO.File.Delete(Database.dbPath)
        Dim lstTexts As New List(Of String)
        Dim strTitle As String = Nothing
        Drive(AddressOf StartTimekeeper,
              Sub(frm)
                  AnswerMessageBox(frm, "OK", lstTexts)
                  If TypeOf frm Is ChangeUser AndAlso strTitle Is Nothing AndAlso frm.Visible Then
                      strTitle = frm.Text
                      frm.BeginInvoke(Sub()
                                          Member(Of TextBox)(frm, "txtNewUser").Text = "jdoe"
                                          Member(Of TextBox)(frm, "txtNewPassword").Text = "secret"
                                          Click(Member(Of Button)(frm, "btnAccept"))
                                      End Sub)
                  End If
              End Sub)
        Assert.Equal("New User", strTitle)
        Assert.Equal({"No User selected. Please enter User Name and Password.", "Please synchronize to get Timekeeper data on your device."}, lstTexts)
        Assert.Equal("JDOE", Scalar("SELECT NewRemoteUser FROM User_TmKp WHERE AAAAAAAAAA = 'User'"))

        Assert.Equal({"TK User has been entered on this device. Do you wish to change the TK User?", "Please synchronize to get Timekeeper data on your device."},
                     Answer("No,OK", AddressOf StartTimekeeper))
    End Sub

    <Fact>
    Public Sub EntryListShowsTheCompanysEntriesSortedAndKeepsTheChoicesForTheNextStart()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        OnEntryList(Sub(frm)
                        Dim cboCompany As ComboBox = Member(Of ComboBox)(frm, "cboCompany")
                        Dim cboSortBy As ComboBox = Member(Of ComboBox)(frm, "cboSortBy")
                        lstSeen.Add(String.Join(",", cboCompany.Items.Cast(Of String)()) & " " & cboCompany.Text)
                        Execute("INSERT INTO ABC_Detail_TmKp (CustomerCode, ProjectCode, ActivityCode, WIPDate, BillingOption, Reimbursable, Units, BillingRate, Amount, Notes, Type, Modified) VALUES " &
                                "('CHARITY', '', 'CONSULT', '2026-03-01', 'N', 'N', 60, 0, 0, '', 'T', 1), ('ACME', 'WEB', 'CONSULT', '2026-03-03', 'B', 'N', 90, 0, 0, '', 'T', 1), " &
                                "('BETA', '', 'MEALS', '2026-03-02', 'B', 'N', 1, 25, 25, '', 'E', 1)")
                        For Each strSort As String In {"Type", "Date", "Customer"}
                            cboSortBy.Text = strSort
                            lstSeen.Add(strSort & ": " & String.Join(",", GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3)))
                        Next
                        Member(Of MenuItem)(frm, "mnuViewName").PerformClick()
                        lstSeen.Add("Names: " & String.Join(",", GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3)))
                        cboCompany.Text = "XYZ"
                        lstSeen.Add("XYZ: " & GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3).Length)
                    End Sub)
        Assert.Equal({"ABC,XYZ ABC", "Type: BETA,CHARITY,ACME", "Date: CHARITY,BETA,ACME", "Customer: ACME,BETA,CHARITY",
                      "Names: Acme Corporation,Beta Industries,Community Charity", "XYZ: 0"}, lstSeen)

        lstSeen.Clear()
        OnEntryList(Sub(frm) lstSeen.Add(Member(Of ComboBox)(frm, "cboCompany").Text & " " & Member(Of ComboBox)(frm, "cboSortBy").Text & " " & Member(Of MenuItem)(frm, "mnuViewName").Checked))
        Assert.Equal({"XYZ Customer True"}, lstSeen)
    End Sub

End Class
