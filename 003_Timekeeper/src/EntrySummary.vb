' Shows per-company totals of time and expense entries from the "_Detail_TmKp" table.
' LoadEntrySummary runs six SUM queries in turn on the shared database connection. Each query's
' result goes into a label: time totals in clock or decimal form depending on the entry-format
' option, and amounts with two decimals. Closing the form only hides it, so the same instance is
' reused. The totals are refreshed only when LoadEntrySummary is called, and nothing in this form
' calls it.
Option Strict On
Option Explicit On 

Imports System.Data.SqlServerCe

Partial Public Class EntrySummary

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub LoadEntrySummary()
        iplSIP.Enabled = False

        Dim strSelectCmdText As String
        Dim sSqlCmdTotalAmt As SqlCeCommand
        Dim sSqlCmdTotalReimbursableAmt As SqlCeCommand
        Dim sSqlCmdTotalTime As SqlCeCommand
        Dim sSqlCmdTotalBillableTime As SqlCeCommand
        Dim sSqlCmdTotalNoChargeTime As SqlCeCommand
        Dim sSqlCmdTotalDoNotBillTime As SqlCeCommand
        Dim sSqldrAmount As SqlCeDataReader
        Dim sSqldrReimbursableAmount As SqlCeDataReader
        Dim sSqldrTotalTime As SqlCeDataReader
        Dim sSqldrTotalBillableTime As SqlCeDataReader
        Dim sSqldrTotalNoChargeTime As SqlCeDataReader
        Dim sSqldrTotalDoNotBillTime As SqlCeDataReader
        Dim strAmountEntered As String
        Dim strReimbursableAmt As String
        ' Starts at "0" so that an empty table still shows zero: SUM over no rows returns NULL,
        ' CStr of DBNull throws, and the Catch leaves this default in place.
        Dim strHoursEntered As String = "0"
        Dim strBillableTime As String
        Dim strNoChargeTime As String
        Dim strDoNotBillTime As String

        ' The table name is the company code plus a fixed suffix; for company "ABC" the query
        ' reads ABC_Detail_TmKp. Only rows with Type 'T' (time) are summed here.
        strSelectCmdText = "SELECT SUM(Units) AS ""Total Time"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='T'"
        sSqlCmdTotalTime = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrTotalTime = sSqlCmdTotalTime.ExecuteReader()
        ' An aggregate query always yields exactly one row, so Read is not checked; the value in
        ' that row may still be NULL.
        sSqldrTotalTime.Read()
        ' Both branches close the reader, so the connection is free for the next command even when
        ' the NULL cast fails.
        Try
            strHoursEntered = CStr(sSqldrTotalTime("Total Time"))
            sSqldrTotalTime.Close()
        Catch exp As Exception
            sSqldrTotalTime.Close()
        End Try

        ' Format "C" uses the clock mask (8, 2); every other value uses the decimal mask (8, 3).
        ' In both cases the stored units are first converted to minutes, and then formatted.
        If EntryList.gstrEOptTimeEntryFormat = "C" Then
            MainModule.objFldMask.SetMask(8, 2)
            Me.lblTimeEnteredValue.Text = MainModule.objFldMask.FormatUnitsClock(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strHoursEntered))))
        Else
            MainModule.objFldMask.SetMask(8, 3)
            Me.lblTimeEnteredValue.Text = MainModule.objFldMask.FormatUnitsDecimal(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strHoursEntered))))
        End If

        ' Reset to "0" before each query so a NULL sum shows zero instead of an earlier value.
        strBillableTime = "0"
        ' Restricts the time total to rows with BillingOption 'B'.
        strSelectCmdText = "SELECT SUM(Units) AS ""Total Billable Time"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='T' AND BillingOption='B'"
        sSqlCmdTotalBillableTime = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrTotalBillableTime = sSqlCmdTotalBillableTime.ExecuteReader()
        sSqldrTotalBillableTime.Read()
        Try
            strBillableTime = CStr(sSqldrTotalBillableTime("Total Billable Time"))
            sSqldrTotalBillableTime.Close()
        Catch exp As Exception
            sSqldrTotalBillableTime.Close()
        End Try
        If EntryList.gstrEOptTimeEntryFormat = "C" Then
            MainModule.objFldMask.SetMask(8, 2)
            Me.lblBillableValue.Text = MainModule.objFldMask.FormatUnitsClock(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strBillableTime))))
        Else
            MainModule.objFldMask.SetMask(8, 3)
            Me.lblBillableValue.Text = MainModule.objFldMask.FormatUnitsDecimal(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strBillableTime))))
        End If


        strNoChargeTime = "0"
        ' Same pattern as the billable total, but for BillingOption 'N'.
        strSelectCmdText = "SELECT SUM(Units) AS ""Total No Charge Time"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='T' AND BillingOption='N'"
        sSqlCmdTotalNoChargeTime = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrTotalNoChargeTime = sSqlCmdTotalNoChargeTime.ExecuteReader()
        sSqldrTotalNoChargeTime.Read()
        Try
            strNoChargeTime = CStr(sSqldrTotalNoChargeTime("Total No Charge Time"))
            sSqldrTotalNoChargeTime.Close()
        Catch exp As Exception
            sSqldrTotalNoChargeTime.Close()
        End Try
        If EntryList.gstrEOptTimeEntryFormat = "C" Then
            MainModule.objFldMask.SetMask(8, 2)
            Me.lblNoChargeValue.Text = MainModule.objFldMask.FormatUnitsClock(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strNoChargeTime))))
        Else
            MainModule.objFldMask.SetMask(8, 3)
            Me.lblNoChargeValue.Text = MainModule.objFldMask.FormatUnitsDecimal(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strNoChargeTime))))
        End If

        strDoNotBillTime = "0"
        ' Same pattern again for BillingOption 'D'. Rows with any other BillingOption count only
        ' in the overall time total.
        strSelectCmdText = "SELECT SUM(Units) AS ""Total Do Not Bill Time"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='T' AND BillingOption='D'"
        sSqlCmdTotalDoNotBillTime = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrTotalDoNotBillTime = sSqlCmdTotalDoNotBillTime.ExecuteReader()
        sSqldrTotalDoNotBillTime.Read()
        Try
            strDoNotBillTime = CStr(sSqldrTotalDoNotBillTime("Total Do Not Bill Time"))
            sSqldrTotalDoNotBillTime.Close()
        Catch exp As Exception
            sSqldrTotalDoNotBillTime.Close()
        End Try
        If EntryList.gstrEOptTimeEntryFormat = "C" Then
            MainModule.objFldMask.SetMask(8, 2)
            Me.lblDoNotBillValue.Text = MainModule.objFldMask.FormatUnitsClock(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strDoNotBillTime))))
        Else
            MainModule.objFldMask.SetMask(8, 3)
            Me.lblDoNotBillValue.Text = MainModule.objFldMask.FormatUnitsDecimal(CStr(CDbl(MainModule.objFldMask.ConvertUnitsToMinutes(strDoNotBillTime))))
        End If

        strAmountEntered = "0"
        ' Expense rows have Type 'E'; their Amount column is summed rather than Units.
        strSelectCmdText = "SELECT SUM(Amount) AS ""Total Amount"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='E'"
        sSqlCmdTotalAmt = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrAmount = sSqlCmdTotalAmt.ExecuteReader()
        sSqldrAmount.Read()
        Try
            strAmountEntered = CStr(sSqldrAmount("Total Amount"))
            sSqldrAmount.Close()
        Catch exp As Exception
            sSqldrAmount.Close()
        End Try
        ' Two decimals, a leading zero, a minus sign instead of parentheses, and no digit
        ' grouping. For example, 1234.5 shows as "1234.50" and -0.5 as "-0.50".
        Me.lblExpenseAmtValue.Text = FormatNumber(strAmountEntered, 2, TriState.True, TriState.False, TriState.False)

        strReimbursableAmt = "0"
        ' Counts only the expense rows marked Reimbursable 'Y'; it uses the same NULL-to-zero
        ' handling as the other totals.
        strSelectCmdText = "SELECT SUM(Amount) AS ""Total Reimbursable Amount"" FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE Type='E' AND Reimbursable='Y'"
        sSqlCmdTotalReimbursableAmt = New SqlCeCommand(strSelectCmdText, LibraryMaster.Database.dbConnection)
        sSqldrReimbursableAmount = sSqlCmdTotalReimbursableAmt.ExecuteReader()
        sSqldrReimbursableAmount.Read()
        Try
            strReimbursableAmt = CStr(sSqldrReimbursableAmount("Total Reimbursable Amount"))
            sSqldrReimbursableAmount.Close()
        Catch exp As Exception
            sSqldrReimbursableAmount.Close()
        End Try
        Me.lblReimbursableValue.Text = FormatNumber(strReimbursableAmt, 2, TriState.True, TriState.False, TriState.False)
    End Sub

    Private Sub EntrySummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MinimizeBox = False
        ' Load runs only on the instance's first display, and Closing only hides the form. So this
        ' label keeps the company that was current at that first display.
        lblCompany.Text = "Company: " & EntryList.gstrCompany
    End Sub

    ''' <summary>
    ''' Hides the form rather than closing it, which matches the Closing handler and keeps the
    ''' instance reusable.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Close the entry summary form
        Me.Hide()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' The About form is refreshed before it is shown.
        MainModule.frmAbout.LoadAbout()
        MainModule.frmAbout.Show()
    End Sub

    Private Sub EntrySummary_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close stops the form from being disposed, so later calls can reuse it.
        e.Cancel = True
        Me.Hide()
    End Sub
End Class
