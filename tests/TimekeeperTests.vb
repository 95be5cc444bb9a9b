Imports Timekeeper

''' <summary>
''' Runs Timekeeper inside the test process against a database built by SyncedDevice. Its forms are
''' driven from the timer callbacks of Drive, which answer message boxes as they appear.
''' StartTimekeeper resets the program module first, so every test begins as a fresh start.
''' </summary>
Public Class TimekeeperTests

    ''' <summary>
    ''' Assembly-qualified, so Type.GetType can find the module from the test assembly.
    ''' </summary>
    Private Const PROGRAM As String = "Timekeeper.MainModule, Timekeeper"

    ''' <summary>
    ''' Starts Timekeeper as a fresh process would: its forms not yet shown and no user read yet.
    ''' </summary>
    Private Shared Sub StartTimekeeper()
        ' Every shared field of the module is reset. Names starting with g are cleared first.
        ' Other form fields get new instances, except those starting with frmEntry, which are left
        ' Nothing. Without this, forms closed or disposed by an earlier test, and the user it
        ' read, would carry into the next start.
        For Each objField As Reflection.FieldInfo In Type.GetType(PROGRAM, True).GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If objField.Name.StartsWith("g") Then
                objField.SetValue(Nothing, Nothing)
            ElseIf GetType(Form).IsAssignableFrom(objField.FieldType) Then
                objField.SetValue(Nothing, If(objField.Name.StartsWith("frmEntry"), Nothing, Activator.CreateInstance(objField.FieldType)))
            End If
        Next
        ' Main runs the program's start on this thread, modal forms included, so only Drive's
        ' timer can answer what it shows.
        CallShared(PROGRAM, "Main")
    End Sub

    ''' <summary>The device after Timekeeper's first run, JDOE's entry and the sample sync.</summary>
    Private Shared Sub SyncedDevice()
        ' Sets the device up as a first run leaves it: activated, with User_TmKp holding JDOE and
        ' secret as the new remote user and RemoteUser empty. The device is then synced with the
        ' sample script, which fills the company tables the tests read.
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
        ' blnStarted makes the steps start only once, although the timer offers the Entry List
        ' every 50 ms. BeginInvoke runs them after the tick returns, on the form's thread, so the
        ' timer keeps ticking during any modal box they raise and can answer it.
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
                                              ' A failure is kept rather than thrown inside the
                                              ' posted call, so it can be rethrown on the test's
                                              ' own path after Drive returns.
                                              objFailure = ex
                                          End Try
                                          ' The Entry List is closed to end the run; a step that
                                          ' ended the program has already disposed it.
                                          If Not frm.IsDisposed Then frm.Close()
                                      End Sub)
                  End If
              End Sub)
        ' ExceptionDispatchInfo rethrows with the original stack trace, so the failing step's line
        ' is the one reported.
        If objFailure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(objFailure).Throw()
        ' Fails here when the program never showed its Entry List during the run.
        Assert.True(blnStarted, "The Entry List did not show.")
        Return lstTexts
    End Function

    <Fact>
    Public Sub StartChecksActivationThenAsksForTheUserUntilTheFirstSync()
        ' With the activation value deleted, the start shows only the activation message and goes
        ' no further.
        SetActivation("1007368", Nothing)
        Assert.Equal({"This device has not been activated to synchronize with MAS 90 or MAS 200. Please activate this device via the Install PDA Application wizard."},
                     Answer("OK", AddressOf StartTimekeeper))

        SetActivation("1007368", "DEV01")
        ' With activation back but no database, the program shows one message asking for a user
        ' and then a ChangeUser form titled New User.
        DeleteDatabase()
        Dim lstTexts As New List(Of String)
        Dim strTitle As String = Nothing
        Drive(AddressOf StartTimekeeper,
              Sub(frm)
                  AnswerMessageBox(frm, "OK", lstTexts)
                  ' strTitle doubles as a flag so the form is filled only once. The filling is
                  ' posted so that it runs after the tick, as in OnEntryList.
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
        ' The name typed as jdoe is stored upper-cased as the new remote user.
        Assert.Equal("JDOE", Scalar("SELECT NewRemoteUser FROM User_TmKp WHERE AAAAAAAAAA = 'User'"))

        ' On the next start a user exists, so the program asks whether to change it. No, tried
        ' before OK, skips the form and leads to the sync reminder.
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
                        ' The three rows go into ABC's table after the combos are read, and the
                        ' first sort choice below reloads the grid with them. Grid column 3 holds
                        ' the customer.
                        Execute("INSERT INTO ABC_Detail_TmKp (CustomerCode, ProjectCode, ActivityCode, WIPDate, BillingOption, Reimbursable, Units, BillingRate, Amount, Notes, Type, Modified) VALUES " &
                                "('CHARITY', '', 'CONSULT', '2026-03-01', 'N', 'N', 60, 0, 0, '', 'T', 1), ('ACME', 'WEB', 'CONSULT', '2026-03-03', 'B', 'N', 90, 0, 0, '', 'T', 1), " &
                                "('BETA', '', 'MEALS', '2026-03-02', 'B', 'N', 1, 25, 25, '', 'E', 1)")
                        ' Type puts BETA's expense row ahead of the two time rows; Date orders the
                        ' rows by WIPDate; Customer orders the codes alphabetically.
                        For Each strSort As String In {"Type", "Date", "Customer"}
                            cboSortBy.Text = strSort
                            lstSeen.Add(strSort & ": " & String.Join(",", GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3)))
                        Next
                        ' The name view swaps the codes for the customer names the sample sync
                        ' loaded, keeping the same customer order.
                        Member(Of MenuItem)(frm, "mnuViewName").PerformClick()
                        lstSeen.Add("Names: " & String.Join(",", GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3)))
                        ' XYZ's list is empty because all three rows went into ABC's table.
                        cboCompany.Text = "XYZ"
                        lstSeen.Add("XYZ: " & GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 3).Length)
                    End Sub)
        Assert.Equal({"ABC,XYZ ABC", "Type: BETA,CHARITY,ACME", "Date: CHARITY,BETA,ACME", "Customer: ACME,BETA,CHARITY",
                      "Names: Acme Corporation,Beta Industries,Community Charity", "XYZ: 0"}, lstSeen)

        lstSeen.Clear()
        ' A second start on the same database comes back with XYZ, Customer and the name view, so
        ' all three choices outlive the run.
        OnEntryList(Sub(frm) lstSeen.Add(Member(Of ComboBox)(frm, "cboCompany").Text & " " & Member(Of ComboBox)(frm, "cboSortBy").Text & " " & Member(Of MenuItem)(frm, "mnuViewName").Checked))
        Assert.Equal({"XYZ Customer True"}, lstSeen)
    End Sub

    <Fact>
    Public Sub ACompanyWithoutTheUsersEmployeeEndsTimekeeper()
        SyncedDevice()
        ' With XYZ's employee rows gone, the user has no employee link there; choosing XYZ shows
        ' the message and ends the program.
        Execute("DELETE FROM XYZ_Employee_TmKp")
        Dim blnEnded As Boolean
        Dim lstTexts As List(Of String) = OnEntryList(Sub(frm)
                                                          Member(Of ComboBox)(frm, "cboCompany").Text = "XYZ"
                                                          ' Read straight after the change. The modal message
                                                          ' is answered by the timer while the Text set is
                                                          ' still running, so the form is already disposed
                                                          ' here.
                                                          blnEnded = frm.IsDisposed
                                                      End Sub)
        Assert.Equal({"Invalid remote user-employee link. Please perform a synchronization."}, lstTexts)
        Assert.True(blnEnded)
    End Sub

    ''' <summary>Leaves the text box as a tap elsewhere does.</summary>
    Private Shared Sub Leave(ByVal txt As TextBox)
        ' Setting Text in a test moves no focus, so the lost-focus handler, where the detail form
        ' checks and reformats a field, is raised directly.
        Raise(txt, "OnLostFocus", EventArgs.Empty)
    End Sub

    ''' <summary>Taps the lookup picture beside a field and then the lookup's row.</summary>
    Private Shared Sub PickFromLookup(ByVal frmDetail As EntryDetail, ByVal strPicture As String, ByVal strLookup As String, ByVal intRow As Integer)
        ' The lookup is read from the program's module field after the click that shows it; Tap
        ' then picks the row as a user's tap does.
        Click(Member(Of PictureBox)(frmDetail, strPicture))
        Tap(Member(Of DataGrid)(GetShared(PROGRAM, strLookup), "grdLookup"), intRow)
    End Sub

    Private Shared Function Detail() As EntryDetail
        ' frmEntryDtl starts as Nothing after StartTimekeeper, so it is read only after New or a
        ' row tap has opened the detail form.
        Return DirectCast(GetShared(PROGRAM, "frmEntryDtl"), EntryDetail)
    End Function

    <Fact>
    Public Sub NewTimeAndExpenseEntriesAreCheckedPickedAndSaved()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        Dim lstTexts As List(Of String) = OnEntryList(
            Sub(frm)
                Click(Member(Of Button)(frm, "btnNew"))
                Dim frmDetail As EntryDetail = Detail()
                Dim txtCustomer As TextBox = Member(Of TextBox)(frmDetail, "txtCustomer")
                ' An unknown customer is refused on leaving: one Invalid Customer message, and the
                ' box is emptied.
                txtCustomer.Text = "nope"
                Leave(txtCustomer)
                lstSeen.Add("customer [" & txtCustomer.Text & "]")
                ' Rows chosen from the sample data: customer row 0 is ACME, project row 1 is WEB,
                ' and activity row 0 is CONSULT.
                PickFromLookup(frmDetail, "picCstLookup", "frmCstLookup", 0)
                PickFromLookup(frmDetail, "picPrjLookup", "frmPrjLookup", 1)
                PickFromLookup(frmDetail, "picActLookup", "frmActLookup", 0)
                lstSeen.Add(txtCustomer.Text & " " & Member(Of TextBox)(frmDetail, "txtProject").Text & " " & Member(Of TextBox)(frmDetail, "txtActivity").Text)
                Dim txtHours As TextBox = Member(Of TextBox)(frmDetail, "txtHours")
                ' ABC shows hours as decimals, so 1:30 becomes 1.50; it is stored as 90 units.
                txtHours.Text = "1:30"
                Leave(txtHours)
                lstSeen.Add("hours " & txtHours.Text)
                ' No Charge is stored as billing option N.
                Member(Of ComboBox)(frmDetail, "cboBillOption").SelectedItem = "No Charge"
                Member(Of TextBox)(frmDetail, "txtNotes").Text = "Design review"
                Click(Member(Of Button)(frmDetail, "btnAccept"))

                Click(Member(Of Button)(frm, "btnNew"))
                ' The same txtCustomer serves the second entry, so New reuses the one detail form
                ' and clears it; the saved project is empty, not WEB.
                txtCustomer.Text = "BETA"
                Leave(txtCustomer)
                Dim txtActivity As TextBox = Member(Of TextBox)(frmDetail, "txtActivity")
                ' MILEAGE makes the entry an expense. The units label reads Miles, the rate 0.500
                ' fills in by itself, and 100 × 0.500 gives an amount of 50.00.
                txtActivity.Text = "MILEAGE"
                Leave(txtActivity)
                Dim txtUnits As TextBox = Member(Of TextBox)(frmDetail, "txtUnits")
                txtUnits.Text = "100"
                Leave(txtUnits)
                lstSeen.Add(Member(Of Label)(frmDetail, "lblUnits").Text & " " & txtUnits.Text & " x " & Member(Of TextBox)(frmDetail, "txtRate").Text & " = " & Member(Of TextBox)(frmDetail, "txtAmount").Text)
                Dim chkReimbursable As CheckBox = Member(Of CheckBox)(frmDetail, "chkReimbursable")
                lstSeen.Add("reimbursable shown " & chkReimbursable.Visible)
                ' Clicking the shown Reimbursable box stores Y.
                Click(chkReimbursable)
                Click(Member(Of Button)(frmDetail, "btnAccept"))
                ' Columns 2 and 3 give type and customer, so the two new rows read T|ACME and
                ' E|BETA.
                lstSeen.Add("list " & String.Join(",", GridRows(Member(Of DataGrid)(frm, "grdEntryList"), 2, 3)))
            End Sub)
        Assert.Equal({"Invalid Customer"}, lstTexts)
        Assert.Equal({"customer []", "ACME WEB CONSULT", "hours 1.50", "Miles 100.00 x 0.500 = 50.00", "reimbursable shown True", "list T|ACME,E|BETA"}, lstSeen)
        Database.OpenDatabase()
        ' Read back in key order, with each row joined with |. The hours are stored as 90 minutes,
        ' the expense keeps its rate and amount, Reimbursable is Y, and Modified is true for both
        ' new entries.
        Dim r As SqlCeDataReader = New SqlCeCommand("SELECT CustomerCode, ProjectCode, ActivityCode, BillingOption, Reimbursable, Units, BillingRate, Amount, Notes, Type, Modified FROM ABC_Detail_TmKp ORDER BY AAAAAAAAAAAAAAAAAAAAAAAAAAAAAA", Database.dbConnection).ExecuteReader()
        Dim lstRows As New List(Of String)
        While r.Read()
            lstRows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) CStr(r(i)))))
        End While
        Assert.Equal({"ACME|WEB|CONSULT|N|N|90|0|0|Design review|T|True", "BETA||MILEAGE|B|Y|100|0.5|50||E|True"}, lstRows)
    End Sub

    ''' <summary>Puts entries in ABC's detail table and lists them again, sorted by customer.</summary>
    Private Shared Sub AddEntries(ByVal frm As EntryList, ByVal strRows As String)
        ' Choosing Type and then Customer makes the list reload with the new rows, even when
        ' Customer was already chosen.
        Execute("INSERT INTO ABC_Detail_TmKp (CustomerCode, ProjectCode, ActivityCode, WIPDate, BillingOption, Reimbursable, Units, BillingRate, Amount, Notes, Type, Modified) VALUES " & strRows)
        Member(Of ComboBox)(frm, "cboSortBy").Text = "Type"
        Member(Of ComboBox)(frm, "cboSortBy").Text = "Customer"
    End Sub

    <Fact>
    Public Sub AnEntryFromTheListIsBrowsedChangedDeletedAndLeft()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        Dim lstTexts As List(Of String) = OnEntryList(
            Sub(frm)
                ' Three time rows with Modified 0, listed by customer: ACME, BETA, CHARITY.
                AddEntries(frm, "('ACME', '', 'CONSULT', '2026-03-01', 'B', 'N', 60, 0, 0, '', 'T', 0), ('BETA', '', 'CONSULT', '2026-03-02', 'D', 'N', 60, 0, 0, '', 'T', 0), " &
                                "('CHARITY', '', 'CONSULT', '2026-03-03', 'N', 'N', 30, 0, 0, '', 'T', 0)")
                Dim grd As DataGrid = Member(Of DataGrid)(frm, "grdEntryList")
                Tap(grd, 1)
                Dim frmDetail As EntryDetail = Detail()
                Dim txtCustomer As TextBox = Member(Of TextBox)(frmDetail, "txtCustomer")
                lstSeen.Add(frmDetail.Text & " " & txtCustomer.Text)
                ' Starting from BETA, the second of three: First goes to ACME, Next to BETA, Last
                ' to CHARITY, Next at the end stays on CHARITY, and Prior returns to BETA.
                For Each strPicture As String In {"picFirstRec", "picNextRec", "picLastRec", "picNextRec", "picPriorRec"}
                    Click(Member(Of PictureBox)(frmDetail, strPicture))
                    lstSeen.Add(frmDetail.Text & " " & txtCustomer.Text)
                Next
                Dim txtHours As TextBox = Member(Of TextBox)(frmDetail, "txtHours")
                txtHours.Text = "2.5"
                Leave(txtHours)
                ' Moving on with an unsaved change asks whether to save. Cancel, tried first,
                ' keeps the form on BETA with 2.50 shown.
                Click(Member(Of PictureBox)(frmDetail, "picNextRec"))
                lstSeen.Add(frmDetail.Text & " " & txtCustomer.Text & " " & txtHours.Text)
                ' Accept saves and brings the list back into view.
                Click(Member(Of Button)(frmDetail, "btnAccept"))
                lstSeen.Add("list shown " & frm.Visible)

                Tap(grd, 0)
                ' A change dropped with Cancel raises no question, so only two messages appear in
                ' all.
                txtCustomer.Text = "BETA"
                Click(Member(Of Button)(frmDetail, "btnCancel"))
                Tap(grd, 0)
                ' Delete asks to confirm and is answered Yes, leaving BETA and CHARITY.
                Click(Member(Of Button)(frmDetail, "btnDelete"))
                lstSeen.Add("list " & String.Join(",", GridRows(grd, 3)))
            End Sub, "Cancel,Yes")
        Assert.Equal({"Do you want to save changes?", "Delete this Entry?"}, lstTexts)
        Assert.Equal({"2 of 3 (ABC) BETA", "1 of 3 (ABC) ACME", "2 of 3 (ABC) BETA", "3 of 3 (ABC) CHARITY", "3 of 3 (ABC) CHARITY", "2 of 3 (ABC) BETA",
                      "2 of 3 (ABC) BETA 2.50", "list shown True", "list BETA,CHARITY"}, lstSeen)
        Database.OpenDatabase()
        ' BETA keeps billing option D, and its 2.5 hours are stored as 2.5 × 60 = 150 minutes.
        Assert.Equal("D 150.0", Scalar("SELECT BillingOption || ' ' || Units FROM ABC_Detail_TmKp WHERE CustomerCode = 'BETA'"))
    End Sub

    <Fact>
    Public Sub EntrySummaryTotalsTheCompanysTimeAndExpenses()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        OnEntryList(Sub(frm)
                        ' Time rows: ACME has 90 billable and 30 no charge, and BETA has 60 do not
                        ' bill. Expenses: 50 of reimbursable mileage and 25 of meals.
                        AddEntries(frm, "('ACME', '', 'CONSULT', '2026-03-01', 'B', 'N', 90, 0, 0, '', 'T', 0), ('ACME', '', 'CONSULT', '2026-03-01', 'N', 'N', 30, 0, 0, '', 'T', 0), " &
                                        "('BETA', '', 'TRAVEL', '2026-03-02', 'D', 'N', 60, 0, 0, '', 'T', 0), ('BETA', '', 'MILEAGE', '2026-03-02', 'B', 'Y', 100, 0.5, 50, '', 'E', 0), " &
                                        "('BETA', '', 'MEALS', '2026-03-02', 'B', 'N', 1, 25, 25, '', 'E', 0)")
                        Member(Of MenuItem)(frm, "mnuEntrySummary").PerformClick()
                        Dim frmSummary As Form = Windows.Forms.Application.OpenForms.OfType(Of EntrySummary)().Single()
                        For Each strLabel As String In {"lblTimeEnteredValue", "lblBillableValue", "lblNoChargeValue", "lblDoNotBillValue", "lblExpenseAmtValue", "lblReimbursableValue"}
                            lstSeen.Add(Member(Of Label)(frmSummary, strLabel).Text)
                        Next
                    End Sub)
        ' Time is shown in hours: 90 + 30 + 60 = 180 minutes is 3.00, 90 is 1.50, 30 is 0.50 and
        ' 60 is 1.00. Expenses total 50 + 25 = 75.00, of which only the Y row's 50.00 is
        ' reimbursable.
        Assert.Equal({"3.00", "1.50", "0.50", "1.00", "75.00", "50.00"}, lstSeen)
    End Sub

    <Fact>
    Public Sub ChangeUserNeedsNameAndPasswordAndDeleteDatabasesRemovesTheData()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        Dim lstTexts As List(Of String) = OnEntryList(
            Sub(frm)
                Member(Of MenuItem)(frm, "mnuChangeUser").PerformClick()
                Dim frmUser As ChangeUser = Windows.Forms.Application.OpenForms.OfType(Of ChangeUser)().Single()
                lstSeen.Add(frmUser.Text & " " & Member(Of Label)(frmUser, "lblCurrentUserName").Text)
                ' The attempts are both fields empty, password missing, name missing, then both
                ' given. The first three each show one message and keep the form; the fourth is
                ' accepted.
                For Each strEntry() As String In {New String() {"", ""}, New String() {"msmith", ""}, New String() {"", "pw2"}, New String() {"msmith", "pw2"}}
                    Member(Of TextBox)(frmUser, "txtNewUser").Text = strEntry(0)
                    Member(Of TextBox)(frmUser, "txtNewPassword").Text = strEntry(1)
                    Click(Member(Of Button)(frmUser, "btnAccept"))
                Next
                ' The synced RemoteUser stays JDOE, while msmith is stored upper-cased as the new
                ' user with its password, and the form has hidden itself.
                lstSeen.Add(Scalar("SELECT RemoteUser || ' ' || NewRemoteUser || ' ' || NewRemoteUserPassword FROM User_TmKp").ToString() & " " & frmUser.Visible)
                ' Deleting asks whether to continue, answered Yes, then reports success, answered
                ' OK.
                Member(Of MenuItem)(frmUser, "mnuDeleteDatabases").PerformClick()
            End Sub, "Yes,OK")
        Assert.Equal({"Please enter User Name and Password.", "Please enter Password.", "Please enter User Name.",
                      "All application data will be lost." & vbCrLf & vbCrLf & "Do you wish to continue?", "All application data has been successfully removed."}, lstTexts)
        Assert.Equal({"Change User JDOE", "JDOE MSMITH pw2 False"}, lstSeen)
        ' The database is queried as SQLite here; after the delete only Company_HTLM is left.
        Assert.Equal("Company_HTLM", Scalar("SELECT group_concat(name) FROM sqlite_master WHERE type = 'table'"))
    End Sub

    <Fact>
    Public Sub OptionsOpenSyncOptionsAndAboutAndTheEditMenuCutsCopiesAndPastes()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        OnEntryList(Sub(frm)
                        Member(Of MenuItem)(frm, "mnuSync").PerformClick()
                        ' Read from the module after the menu click that shows it.
                        Dim frmSync As LibraryMaster.Sync = DirectCast(GetShared(PROGRAM, "frmSync"), LibraryMaster.Sync)
                        lstSeen.Add(Member(Of Label)(frmSync, "lblCompany").Text)
                        ' PDA updates is stored as option 1 for ABC.
                        Click(Member(Of RadioButton)(frmSync, "rbtPDAUpdates"))
                        Click(Member(Of Button)(frmSync, "btnAccept"))
                        lstSeen.Add("option " & CStr(Scalar("SELECT SyncOption FROM SyncOptions_HTLM WHERE AAAAAAAAAA = 'ABCTmKp'")))

                        Member(Of MenuItem)(frm, "mnuAbout").PerformClick()
                        Dim frmAbout As About = DirectCast(GetShared(PROGRAM, "frmAbout"), About)
                        ' The version comes from the program, and the build date from the write
                        ' time of the Timekeeper assembly, which the expectation after the run
                        ' computes the same way.
                        lstSeen.Add(frmAbout.Text & ", " & Member(Of Label)(frmAbout, "lblVersion").Text & ", " & Member(Of Label)(frmAbout, "lblBuildDate").Text)

                        Click(Member(Of Button)(frm, "btnNew"))
                        Dim frmDetail As EntryDetail = Detail()
                        Dim mnuEdit As MenuItem = Member(Of MenuItem)(frmDetail, "mnuEdit")
                        Dim txtNotes As TextBox = Member(Of TextBox)(frmDetail, "txtNotes")
                        txtNotes.Text = "Design review"
                        ' By position the edit items are Cut, Copy and Paste. Copying Design and
                        ' pasting it at position 13, the end, gives Design reviewDesign. Cutting
                        ' the first seven characters, Design and its space, then leaves
                        ' reviewDesign.
                        txtNotes.Focus()
                        txtNotes.Select(0, 6)
                        mnuEdit.MenuItems(1).PerformClick()
                        txtNotes.Select(13, 0)
                        mnuEdit.MenuItems(2).PerformClick()
                        txtNotes.Select(0, 7)
                        mnuEdit.MenuItems(0).PerformClick()
                        lstSeen.Add(String.Join(",", mnuEdit.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text)) & ": " & txtNotes.Text)
                        Click(Member(Of Button)(frmDetail, "btnCancel"))
                    End Sub)
        Dim strBuilt As String = IO.File.GetLastWriteTime(GetType(EntryList).Assembly.Location).ToString("MM/dd/yyyy")
        Assert.Equal({"Company: ABC", "option 1", "About Timekeeper, Version 1.0.0.0, Build Date: " & strBuilt, "Cut,Copy,Paste: reviewDesign"}, lstSeen)
    End Sub

    <Fact>
    Public Sub AcceptRefusesAnEntryWithAMissingFieldOrTooLargeAnAmount()
        SyncedDevice()
        Dim lstSeen As New List(Of String)
        Dim lstTexts As List(Of String) = OnEntryList(
            Sub(frm)
                ' XYZ shows hours as clock time, unlike ABC, which is why 1.5 turns into 1:30
                ' below.
                Member(Of ComboBox)(frm, "cboCompany").Text = "XYZ"
                Click(Member(Of Button)(frm, "btnNew"))
                Dim frmDetail As EntryDetail = Detail()
                Dim btnAccept As Button = Member(Of Button)(frmDetail, "btnAccept")
                ' Accept on the empty form gives Invalid Customer; each accepting step below then
                ' reports the next field the entry still lacks.
                Click(btnAccept)
                ' Each step types in a field and leaves it; those marked "accept" then tap Accept.
                For Each strStep() As String In {New String() {"txtCustomer", "DELTA", "accept"}, New String() {"txtProject", "COLD", "accept"},
                                                 New String() {"txtActivity", "CONSULT", "accept"}, New String() {"txtHours", "1.5", ""},
                                                 New String() {"txtActivity", "MILEAGE", ""}, New String() {"txtUnits", "0", "accept"},
                                                 New String() {"txtUnits", "99999", ""}, New String() {"txtRate", "99999.999", "accept"}}
                    Dim txt As TextBox = Member(Of TextBox)(frmDetail, strStep(0))
                    txt.Text = strStep(1)
                    Leave(txt)
                    If strStep(0) = "txtHours" Then lstSeen.Add("hours " & txt.Text)
                    ' DELTA and COLD pass, so the accepts give Invalid Project, Invalid Activity,
                    ' then Invalid Hours while the hours are still empty. MILEAGE with 0 units
                    ' gives Invalid Miles. Finally 99999 × 99999.999, nearly ten billion, gives
                    ' the Extended Amount message.
                    If strStep(2) = "accept" Then Click(btnAccept)
                Next
                Click(Member(Of Button)(frmDetail, "btnCancel"))
            End Sub)
        Assert.Equal({"Invalid Customer", "Invalid Project", "Invalid Activity", "Invalid Hours.", "Invalid Miles.", "The Extended Amount is too large."}, lstTexts)
        Assert.Equal({"hours 1:30"}, lstSeen)
    End Sub

End Class
