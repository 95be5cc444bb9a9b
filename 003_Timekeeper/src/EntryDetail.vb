' Edits a single time or expense entry for the company named in EntryList.gstrCompany, keeping its
' values in the Public Shared fields below and storing them in company-prefixed tables through
' Database.dbConnection. A caller sets the shared fields and EntryList.gblnNewRec, then calls
' LoadEntryDetail, which copies the fields onto the controls while blnLoadingDetail is True.
' TextChanged handlers write edits back to the shared fields and set blnRecChanged. LostFocus
' handlers check the customer, project and activity codes, and these checks can reset the billing
' option and the field layout. Accept runs Validate and then an INSERT or UPDATE, while the browse
' pictures move through the rows held in the EntryList dataset.
Option Explicit On

Imports Microsoft.VisualBasic
Imports LibraryMaster

''' <summary>
''' Shown and hidden in turn with frmEntryList, and shares its company, row position and option
''' labels through EntryList's shared members.
''' </summary>
Public Class EntryDetail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built in code rather than by the designer, and declared WithEvents so m_picker_ValueChanged
    ''' can mark the record as changed.
    ''' </summary>
    Private WithEvents m_picker As LibraryMaster.DateTimePickerControl.DateTimePicker

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The picker takes the designer placeholder label's position and size. It is added to the
        ' label's parent before the label is removed, because after the removal the label no
        ' longer leads to that parent.
        m_picker = New LibraryMaster.DateTimePickerControl.DateTimePicker
        m_picker.Location = lblDateTimePickerPlaceHolder.Location
        m_picker.Size = lblDateTimePickerPlaceHolder.Size
        lblDateTimePickerPlaceHolder.Parent.Controls.Add(m_picker)
        lblDateTimePickerPlaceHolder.Parent.Controls.Remove(lblDateTimePickerPlaceHolder)

    End Sub

    Private objEditMenu As New EditMenu
    ''' <summary>
    ''' True only while LoadEntryDetail fills the controls, so the TextChanged and ValueChanged
    ''' events fired by those assignments do not count as user edits.
    ''' </summary>
    Private blnLoadingDetail As Boolean
    ''' <summary>
    ''' Set by any edit and by loading a new record. When True, Browse and the lookup pictures check
    ''' the codes first, and AcceptClick writes to the database.
    ''' </summary>
    Private blnRecChanged As Boolean
    ''' <summary>
    ''' Set by AcceptClick. It becomes False when Validate fails, and then the form stays open
    ''' instead of returning to the list.
    ''' </summary>
    Private blnInputValid As Boolean
    ''' <summary>
    ''' True only while Browse saves through AcceptClick. This stops AcceptClick from returning to
    ''' the list and keeps LoadEntryDetail from disabling iplSIP.
    ''' </summary>
    Private blnBrowseHit As Boolean
    ''' <summary>
    ''' Whether Browse goes on to load another row. It is cleared by the No and Cancel answers and
    ''' by a failed validation or save inside AcceptClick.
    ''' </summary>
    Private blnBrowseRec As Boolean
    ''' <summary>
    ''' Scroll bar value at the last move, so scrScrollBar_ValueChanged can shift pnlMain by the
    ''' difference only.
    ''' </summary>
    Private intOldScrollBarPos As Integer
    ''' <summary>
    ''' The last customer, project and activity text that was loaded or checked. The validators
    ''' compare against these to skip repeated database lookups.
    ''' </summary>
    Private strOldCustomer As String
    Private strOldProject As String
    Private strOldActivity As String
    ''' <summary>
    ''' Company at the previous load, used to re-run Initialize when the company changes between
    ''' loads.
    ''' </summary>
    Private strPrevCompany As String
    ''' <summary>
    ''' Unit of measure of the current activity. It labels the units field and words the units
    ''' message in Validate.
    ''' </summary>
    Private strUnitOfMeasure As String

    'Form fields
    Public Shared gintEntryID As Integer
    ''' <summary>
    ''' Together with gintEntryID above, these shared fields hold the entry being edited. They are
    ''' filled by the caller or by Browse before LoadEntryDetail, kept current by the control
    ''' handlers, and written out by AcceptClick.
    ''' </summary>
    Public Shared gstrCustomer As String
    Public Shared gstrProject As String
    Public Shared gstrActivity As String
    Public Shared gdtmDate As Date
    ''' <summary>
    ''' Billing option code: "B", "N" and "D" map to the Billable, No Charge and Do Not Bill items
    ''' in cboBillOption.
    ''' </summary>
    Public Shared gstrBillingOption As String
    Public Shared gstrBillingOptionT As String
    ''' <summary>
    ''' "Y" or "N". It is forced to "N" whenever the reimbursable box is hidden.
    ''' </summary>
    Public Shared gstrReimbursable As String
    ''' <summary>
    ''' For a "T" entry this holds the value returned by objFldMask.ConvertUnitsToMinutes. For other
    ''' types it holds the quantity, which is fixed at 1 when the activity has no unit of measure.
    ''' </summary>
    Public Shared gdblUnits As Double
    Public Shared gdblBillingRate As Double
    ''' <summary>
    ''' Always recomputed as units times rate for expense layouts, and zeroed when an activity
    ''' switches the entry to hours.
    ''' </summary>
    Public Shared gdblAmount As Double
    Public Shared gstrNotes As String
    ''' <summary>
    ''' "T" gives the hours layout. Other values give the units, rate and amount layout, and
    ''' Validate treats "E" as an expense.
    ''' </summary>
    Public Shared gstrType As String
    Public Shared gstrExpense As String

#Region " Private Subs and Functions "
    ''' <summary>
    ''' Sets the captions from the company options and configures the three lookup forms against the
    ''' current company's tables, giving each lookup the text box it belongs to. It runs from the
    ''' Load handler and again from LoadEntryDetail when the company changes.
    ''' </summary>
    Private Sub Initialize()
        lblCustomer.Text = EntryList.gstrOptCstLbl
        lblProject.Text = EntryList.gstrOptPrjLbl
        lblActivity.Text = EntryList.gstrOptActLbl

        'Initialize the Customer Lookup
        With frmCstLookup
            .DbName = DATABASE_NAME
            ' The table name is the company prefix plus a fixed suffix. For example, company "ABC"
            ' gives "ABC_Customer_TmKp".
            .DbTableName = EntryList.gstrCompany & "_Customer_TmKp"
            .DbColumnName1 = "CustomerCode"
            .DbColumnName2 = "Name"
            .DbSortByColumnName = "CustomerCode"
            .GrdIDColumn = "0"
            ' Built as caption:column pairs separated by ";". For example, a label of "Client"
            ' gives "Client:CustomerCode;Client Name:Name".
            .GrdSortByColumns = EntryList.gstrOptCstLbl & ":CustomerCode;" & EntryList.gstrOptCstLbl & " Name:Name"
            .TextBoxControl = txtCustomer
            .AppName = APP_NAME
            .AppLogo = frmEntryList.picLogo.Image
            .AppVersion = APP_VERSION
            .AppExecutable = APP_EXECUTABLE
        End With

        'Initialize the Project Lookup
        With frmPrjLookup
            .DbName = DATABASE_NAME
            .DbTableName = EntryList.gstrCompany & "_Project_TmKp"
            .DbColumnName1 = "ProjectCode"
            .DbColumnName2 = "Description"
            .DbSortByColumnName = "ProjectCode"
            .GrdIDColumn = "0"
            .GrdSortByColumns = EntryList.gstrOptPrjLbl & ":ProjectCode;" & EntryList.gstrOptPrjLbl & " Name:Description"
            .TextBoxControl = txtProject
            .AppName = APP_NAME
            .AppLogo = frmEntryList.picLogo.Image
            .AppVersion = APP_VERSION
            .AppExecutable = APP_EXECUTABLE
        End With

        'Initialize the Activity Lookup
        With frmActLookup
            .DbName = DATABASE_NAME
            .DbTableName = EntryList.gstrCompany & "_Activity_TmKp"
            .DbColumnName1 = "ActivityCode"
            .DbColumnName2 = "Description"
            .DbSortByColumnName = "ActivityCode"
            .GrdIDColumn = "0"
            .GrdSortByColumns = EntryList.gstrOptActLbl & ":ActivityCode;" & EntryList.gstrOptActLbl & " Description:Description"
            .TextBoxControl = txtActivity
            .AppName = APP_NAME
            .AppLogo = frmEntryList.picLogo.Image
            .AppVersion = APP_VERSION
            .AppExecutable = APP_EXECUTABLE
        End With
    End Sub
    ''' <summary>
    ''' Defaults for a new entry: empty codes, zero amounts, Billable, not reimbursable, hours type
    ''' and today's date.
    ''' </summary>
    Private Sub Reinitialize()

        'Reinitialize shared fields
        gdtmDate = Date.Parse(Date.Now.ToShortDateString)
        gstrCustomer = ""
        gstrProject = ""
        gstrActivity = ""
        gdblUnits = 0
        gdblBillingRate = 0
        gdblAmount = 0
        gstrBillingOption = "B"
        gstrReimbursable = "N"
        gstrNotes = ""
        gstrType = "T"
    End Sub
#End Region

#Region " Public Subs and Functions "
    ''' <summary>
    ''' Copies the shared fields onto the controls, sets the caption and the hours or expense
    ''' layout, and applies the customer and activity billing rules. Callers must set the shared
    ''' fields and EntryList.gblnNewRec first. Browse calls it after reading a row.
    ''' </summary>
    Public Sub LoadEntryDetail()
        blnLoadingDetail = True
        ' Disabling iplSIP fires iplSIP_EnabledChanged, which resets pnlMain and hides the scroll
        ' bar. This is skipped after a browse save so the current layout stays.
        If blnBrowseHit = False Then
            iplSIP.Enabled = False
        End If

        If EntryList.gblnNewRec = True Then
            ' A new record is counted one past the end. With 5 rows the caption reads "6 of 6
            ' (ABC)", while existing row index 2 reads "3 of 5 (ABC)".
            Text = CStr(EntryList.gintTotRows + 1) & " of " & CStr(EntryList.gintTotRows + 1) & " (" & EntryList.gstrCompany & ")"
            Reinitialize()
        Else
            Text = CStr(EntryList.gintRowNumber + 1) & " of " & CStr(EntryList.gintTotRows) & " (" & EntryList.gstrCompany & ")"
        End If

        m_picker.Text = Date.Parse(gdtmDate)

        'Load form fields
        txtCustomer.Text = gstrCustomer
        txtProject.Text = gstrProject
        txtActivity.Text = gstrActivity
        ' Storing the loaded codes as the last checked values means the LostFocus validators
        ' accept them without querying until the user changes them.
        strOldCustomer = gstrCustomer
        strOldProject = gstrProject
        strOldActivity = gstrActivity

        'Type (must be done before retrieving UnitOfMeasure)
        If gstrType = "T" Then
            lblHours.Visible = True
            txtHours.Visible = True
            lblUnits.Visible = False
            txtUnits.Visible = False
            lblRate.Visible = False
            txtRate.Visible = False
            lblAmount.Visible = False
            txtAmount.Visible = False

            ' "C" shows the time as clock-style text, and any other setting shows it as a decimal.
            If EntryList.gstrEOptTimeEntryFormat = "C" Then
                txtHours.Text = objFldMask.FormatUnitsClock(gdblUnits)
            Else
                txtHours.Text = objFldMask.FormatUnitsDecimal(gdblUnits)
            End If
        Else
            ' For non-hours entries, the activity's unit of measure is read again. Any error is
            ' swallowed, and strUnitOfMeasure keeps whatever value it already had.
            Try
                Dim strSQLString As String
                Dim objCommand As SqlServerCe.SqlCeCommand
                Dim objReader As SqlServerCe.SqlCeDataReader

                ' The key column name comes from EntryList, while the activity code is passed as a
                ' parameter.
                strSQLString = "SELECT UnitOfMeasure FROM " & EntryList.gstrCompany & "_Activity_TmKp WHERE " & EntryList.gstrActTblKeyColumn & "=@Activity"
                objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Activity", gstrActivity))
                objReader = objCommand.ExecuteReader
                objReader.Read()
                strUnitOfMeasure = Trim(objReader.Item("UnitOfMeasure"))
                objReader.Close()

            Catch ex As Exception

            End Try

            ' With no unit of measure, the quantity is fixed at 1 and locked, so the amount equals
            ' the rate. For example, a rate of 12.5 gives an amount of 12.50.
            If strUnitOfMeasure = "" Or strUnitOfMeasure = "None" Then
                gdblUnits = 1
                lblUnits.Text = "Units"
                txtUnits.Enabled = False
            Else
                lblUnits.Text = strUnitOfMeasure
                txtUnits.Enabled = True
            End If
            lblUnits.Visible = True
            txtUnits.Visible = True
            lblHours.Visible = False
            txtHours.Visible = False
            lblRate.Visible = True
            txtRate.Visible = True
            lblAmount.Visible = True
            txtAmount.Visible = True
            ' Two decimals with a leading zero, no parentheses and no digit grouping. The rate
            ' uses three decimals.
            txtUnits.Text = FormatNumber(gdblUnits, 2, TriState.True, TriState.False, TriState.False)
            txtRate.Text = FormatNumber(gdblBillingRate, 3, TriState.True, TriState.False, TriState.False)
            ' The amount is recomputed from units and rate rather than taken from the stored
            ' value. For example, 2 units at 12.345 gives 24.69.
            gdblAmount = gdblUnits * gdblBillingRate
            txtAmount.Text = FormatNumber(gdblAmount, 2, TriState.True, TriState.False, TriState.False)
        End If

        'Billing Option
        If gstrBillingOption = "B" Then
            cboBillOption.Text = "Billable"
        ElseIf gstrBillingOption = "N" Then
            cboBillOption.Text = "No Charge"
        ElseIf gstrBillingOption = "D" Then
            cboBillOption.Text = "Do Not Bill"
        Else
            cboBillOption.Text = "Billable"
        End If

        ' A customer flagged NoCharge or an activity with a locked billing option can override the
        ' combo just set, and this call also sets the reimbursable box.
        SetBillingOptionAndReimbursable()
        txtNotes.Text = gstrNotes

        m_picker.Focus()

        ' A new entry starts as changed, so Accept inserts it even if nothing was typed.
        If EntryList.gblnNewRec Then
            blnRecChanged = True
        Else
            blnRecChanged = False
        End If

        'See if Initialize() should be run
        If Not (EntryList.gstrCompany = strPrevCompany) And Not (strPrevCompany = "") Then
            Initialize()
        End If
        strPrevCompany = EntryList.gstrCompany

        blnLoadingDetail = False

    End Sub
    ''' <summary>
    ''' Moves to the "first", "prior", "next" or "last" row of the EntryList dataset, first offering
    ''' to save pending edits. A Yes answer saves through AcceptClick with blnBrowseHit set, so the
    ''' form stays open and the new row is loaded here.
    ''' </summary>
    Private Sub Browse(ByVal button As Object)
        If blnRecChanged = True Then
            ' An invalid code stops the move. The validator has already shown its message and
            ' cleared the field.
            If Not IsInputValid() Then Exit Sub
        End If

        blnBrowseRec = True

        If blnRecChanged = True Then
            ' Yes saves and continues unless AcceptClick clears blnBrowseRec. No also cancels the
            ' move, leaving the edits on screen.
            Select Case MsgBox("Do you want to save changes?", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    blnBrowseHit = True
                    AcceptClick()
                Case MsgBoxResult.No
                    blnBrowseRec = False
                Case MsgBoxResult.Cancel
                    ' With no rows in the list there is nothing to browse to, so the user returns
                    ' to the list. Otherwise the user stays on this record with the edits.
                    If EntryList.gintTotRows = 0 Then
                        CancelClick()
                        Exit Sub
                    End If
                    blnBrowseRec = False
            End Select
        End If

        ' The row index is clamped to the list. With 5 rows, "next" at index 4 stays at 4, and
        ' "prior" at 0 stays at 0.
        If blnBrowseRec Then
            Dim strResult As String
            Dim strSQLString As String
            Dim objCommand As SqlServerCe.SqlCeCommand
            Dim objReader As SqlServerCe.SqlCeDataReader

            EntryList.gblnSelRec = True
            Select Case button
                Case "first"
                    EntryList.gintRowNumber = 0
                Case "prior"
                    If EntryList.gintRowNumber > 0 Then
                        EntryList.gintRowNumber = EntryList.gintRowNumber - 1
                    Else
                        EntryList.gintRowNumber = 0
                    End If
                Case "next"
                    If EntryList.gintRowNumber <> EntryList.gintTotRows - 1 Then
                        EntryList.gintRowNumber = EntryList.gintRowNumber + 1
                    Else
                        EntryList.gintRowNumber = EntryList.gintTotRows - 1
                    End If
                Case "last"
                    EntryList.gintRowNumber = EntryList.gintTotRows - 1
            End Select

            ' The entry key is read from the first column of the chosen dataset row.
            strResult = CType(EntryList.gds.Tables(EntryList.strDatasetName).Rows(EntryList.gintRowNumber)(0), String)
            Try
                ' Reads every column of the detail row into the shared fields. A read error is
                ' swallowed, and fields assigned before the error keep their new values.
                strSQLString = "SELECT * FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE " & EntryList.gstrDtlTblKeyColumn & "=" & strResult
                objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
                objReader = objCommand.ExecuteReader
                objReader.Read()
                With frmEntryDtl
                    gintEntryID = objReader.Item(EntryList.gstrDtlTblKeyColumn)
                    gstrCustomer = objReader.Item("CustomerCode")
                    gstrProject = objReader.Item("ProjectCode")
                    gstrActivity = objReader.Item("ActivityCode")
                    gdtmDate = objReader.Item("WIPDate")
                    gstrBillingOption = objReader.Item("BillingOption")
                    gstrReimbursable = objReader.Item("Reimbursable")
                    gdblUnits = objReader.Item("Units")
                    gdblBillingRate = objReader.Item("BillingRate")
                    gdblAmount = objReader.Item("Amount")
                    gstrNotes = objReader.Item("Notes")
                    gstrType = objReader.Item("Type")
                End With
                objReader.Close()
            Catch ex As Exception

            End Try

            ' Marked as an existing, unchanged record before loading, so the caption uses the row
            ' number and the change flag stays False.
            EntryList.gblnNewRec = False
            blnRecChanged = False
            LoadEntryDetail()
        End If

        ' Cleared so that a later Accept button press returns to the list as usual.
        blnBrowseHit = False

    End Sub
    ''' <summary>
    ''' Checks only the first of customer, project and activity, in that order, whose text differs
    ''' from its last checked value. For example, if both customer and activity were edited, only
    ''' the customer is checked here, and the activity waits for its own LostFocus.
    ''' </summary>
    Private Function IsInputValid() As Boolean
        'Stops invalid inputs from being leaving a control

        If txtCustomer.Text <> strOldCustomer Then
            If Not IsCustomerValid() Then
                Return False
            Else
                Return True
            End If
        ElseIf txtProject.Text <> strOldProject Then
            If Not IsProjectValid() Then
                Return False
            Else
                Return True
            End If
        ElseIf txtActivity.Text <> strOldActivity Then
            If Not IsActivityValid() Then
                Return False
            Else
                Return True
            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Accepts unchanged text at once. Otherwise it records the text as checked, clears the project
    ''' (the project lookup is filtered by customer), and looks the code up. A blank customer passes
    ''' here and is rejected later by Validate.
    ''' </summary>
    Private Function IsCustomerValid() As Boolean
        If txtCustomer.Text = strOldCustomer Then
            Return True
        Else
            strOldCustomer = txtCustomer.Text
            txtProject.Text = ""
            If txtCustomer.Text.Trim = vbNullString Then
                SetBillingOptionAndReimbursable()
                Return True
            Else
                Dim strSQLString As String
                Dim objCommand As SqlServerCe.SqlCeCommand
                Dim objReader As SqlServerCe.SqlCeDataReader

                ' A failed query or read falls into the Catch, which reports the error, clears the
                ' field, returns focus to it and re-applies the billing rules.
                strSQLString = "SELECT CustomerCode FROM " & EntryList.gstrCompany & "_Customer_TmKp WHERE " & EntryList.gstrCstTblKeyColumn & "=@Customer"
                objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Customer", txtCustomer.Text))
                Try
                    objReader = objCommand.ExecuteReader
                    objReader.Read()
                    If Not objReader.Item("CustomerCode") = Nothing Then
                        SetBillingOptionAndReimbursable()
                        Return True
                    End If
                Catch ex As Exception
                    MsgBox("Invalid " & EntryList.gstrOptCstLbl, MsgBoxStyle.Critical)
                    txtCustomer.Text = ""
                    txtCustomer.Focus()
                    SetBillingOptionAndReimbursable()

                    Return False
                Finally
                    ' The reader is closed on every path, including the early Return inside the
                    ' Try.
                    If Not objReader Is Nothing Then objReader.Close()
                End Try
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts unchanged or blank project text. Otherwise it records the text as checked and looks
    ''' up the project under the current customer, with failures handled like the customer check.
    ''' </summary>
    Private Function IsProjectValid() As Boolean
        If txtProject.Text = strOldProject Then
            Return True
        Else
            strOldProject = txtProject.Text
            If txtProject.Text.Trim = vbNullString Then
                Return True
            Else
                Dim strSQLString As String
                Dim objCommand As SqlServerCe.SqlCeCommand
                Dim objReader As SqlServerCe.SqlCeDataReader

                strSQLString = "SELECT ProjectCode FROM " & EntryList.gstrCompany & "_Project_TmKp WHERE " & EntryList.gstrPrjTblKeyColumn & "=@Project"
                objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
                ' The key is the customer and the project, each padded to 30 characters. For
                ' example, "ACME" and "P1" give "ACME" plus 26 spaces followed by "P1" plus 28
                ' spaces, a 60-character value.
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Project", txtCustomer.Text.PadRight(30, " ") & txtProject.Text.PadRight(30, " ")))
                Try
                    objReader = objCommand.ExecuteReader
                    objReader.Read()
                    If objReader.Item("ProjectCode") = Nothing Then

                    End If
                    Return True
                Catch ex As Exception
                    MsgBox("Invalid " & EntryList.gstrOptPrjLbl, MsgBoxStyle.Critical)
                    txtProject.Text = ""
                    txtProject.Focus()
                    Return False
                Finally
                    If Not objReader Is Nothing Then objReader.Close()
                End Try
            End If
        End If
    End Function
    ''' <summary>
    ''' Also re-runs when a lookup selection is pending, so choosing the same activity from the
    ''' lookup still refreshes the layout. A blank activity resets the entry to a zero hours entry.
    ''' </summary>
    Private Function IsActivityValid() As Boolean

        If txtActivity.Text = strOldActivity And frmActLookup.SelectedRecID = "" Then
            Return True
        Else
            Dim strSQLString As String
            Dim objCommand As SqlServerCe.SqlCeCommand
            Dim objReader As SqlServerCe.SqlCeDataReader

            strOldActivity = txtActivity.Text
            If txtActivity.Text.Trim = vbNullString Then
                lblHours.Visible = True
                txtHours.Visible = True
                lblUnits.Visible = False
                txtUnits.Visible = False
                lblRate.Visible = False
                txtRate.Visible = False
                lblAmount.Visible = False
                txtAmount.Visible = False
                gdblUnits = 0
                gdblBillingRate = 0
                gdblAmount = 0
                If EntryList.gstrEOptTimeEntryFormat = "C" Then
                    txtHours.Text = objFldMask.FormatUnitsClock(gdblUnits)
                Else
                    txtHours.Text = objFldMask.FormatUnitsDecimal(gdblUnits)
                End If

                SetBillingOptionAndReimbursable()
                Return True
            Else
                ' The whole activity row is read because it supplies the type, billing option,
                ' unit of measure and rate.
                strSQLString = "SELECT * FROM " & EntryList.gstrCompany & "_Activity_TmKp WHERE " & EntryList.gstrActTblKeyColumn & "=@Activity"
                objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Activity", txtActivity.Text))
                Try
                    objReader = objCommand.ExecuteReader
                    objReader.Read()
                    If Not objReader.Item("ActivityCode") = Nothing Then
                        ' The activity's type and billing option replace the entry's own.
                        gstrType = objReader.Item("Type")
                        gstrBillingOption = objReader.Item("BillingOption")
                        If gstrBillingOption = "B" Then
                            cboBillOption.Text = "Billable"
                        ElseIf gstrBillingOption = "N" Then
                            cboBillOption.Text = "No Charge"
                        ElseIf gstrBillingOption = "D" Then
                            cboBillOption.Text = "Do Not Bill"
                        Else
                            cboBillOption.Text = "Billable"
                        End If

                        ' An expense takes its rate from the activity and recomputes the amount.
                        ' Any other type zeroes rate and amount but keeps gdblUnits, so hours
                        ' already entered remain.
                        If gstrType = "E" Then
                            strUnitOfMeasure = Trim(objReader.Item("UnitOfMeasure"))
                            If strUnitOfMeasure = "" Or strUnitOfMeasure = "None" Then
                                gdblUnits = 1
                                lblUnits.Text = "Units"
                                txtUnits.Enabled = False
                            Else
                                lblUnits.Text = strUnitOfMeasure
                                txtUnits.Enabled = True
                            End If
                            gdblBillingRate = objReader.Item("BillingRate")

                            lblUnits.Visible = True
                            txtUnits.Visible = True
                            lblHours.Visible = False
                            txtHours.Visible = False
                            lblRate.Visible = True
                            txtRate.Visible = True
                            lblAmount.Visible = True
                            txtAmount.Visible = True

                            txtUnits.Text = FormatNumber(gdblUnits, 2, TriState.True, TriState.False, TriState.False)
                            txtRate.Text = FormatNumber(gdblBillingRate, 3, TriState.True, TriState.False, TriState.False)
                            gdblAmount = gdblUnits * gdblBillingRate
                            txtAmount.Text = FormatNumber(gdblAmount, 2, TriState.True, TriState.False, TriState.False)       'FormatNumber is to round
                        Else
                            gdblBillingRate = 0
                            gdblAmount = 0

                            lblHours.Visible = True
                            txtHours.Visible = True
                            lblUnits.Visible = False
                            txtUnits.Visible = False
                            lblRate.Visible = False
                            txtRate.Visible = False
                            lblAmount.Visible = False
                            txtAmount.Visible = False

                            If EntryList.gstrEOptTimeEntryFormat = "C" Then
                                txtHours.Text = objFldMask.FormatUnitsClock(gdblUnits)
                            Else
                                txtHours.Text = objFldMask.FormatUnitsDecimal(gdblUnits)
                            End If
                        End If
                    End If

                    ' Applied after the activity's own option so the customer's NoCharge flag and
                    ' the activity lock take precedence.
                    SetBillingOptionAndReimbursable()
                    Return True
                Catch ex As Exception
                    MsgBox("Invalid " & EntryList.gstrOptActLbl, MsgBoxStyle.Critical)
                    txtActivity.Text = ""
                    txtActivity.Focus()
                    SetBillingOptionAndReimbursable()

                    Return False
                Finally
                    If Not objReader Is Nothing Then objReader.Close()
                End Try

            End If
        End If
    End Function
    ''' <summary>
    ''' Applies the billing rules from the current customer and activity rows. It reads the shared
    ''' gstrCustomer and gstrActivity, which the TextChanged handlers keep equal to the text boxes.
    ''' A customer NoCharge of "Y" forces No Charge and disables the combo. Otherwise a locked
    ''' activity shows its own option and disables the combo, and an unlocked one leaves it enabled.
    ''' </summary>
    Private Sub SetBillingOptionAndReimbursable()

        Dim objCommand As SqlServerCe.SqlCeCommand
        Dim objReaderAct As SqlServerCe.SqlCeDataReader
        Dim objReaderCst As SqlServerCe.SqlCeDataReader
        Dim strSQLString As String
        Dim strLockBillingOption As String
        Dim strNoChargeForCustomer As String
        Dim strReimbursable As String

        ' Lookup errors are swallowed. A flag that was never read stays Nothing, which never
        ' equals "Y", so a missing customer or activity applies no restriction.
        Try
            strSQLString = "SELECT * FROM " & EntryList.gstrCompany & "_Customer_TmKp WHERE " & EntryList.gstrCstTblKeyColumn & "=@Customer"
            objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
            objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Customer", gstrCustomer))
            objReaderCst = objCommand.ExecuteReader

            objReaderCst.Read()
            strNoChargeForCustomer = objReaderCst.Item("NoCharge")
        Catch ex As Exception

        End Try

        Try
            strSQLString = "SELECT * FROM " & EntryList.gstrCompany & "_Activity_TmKp WHERE " & EntryList.gstrActTblKeyColumn & "=@Activity"
            objCommand = New SqlServerCe.SqlCeCommand(strSQLString, Database.dbConnection)
            objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Activity", gstrActivity))
            objReaderAct = objCommand.ExecuteReader

            objReaderAct.Read()
            ' Only a locked activity replaces the entry's billing option with its own.
            If objReaderAct.Item("LockBillingOption") = "Y" Then gstrBillingOption = objReaderAct.Item("BillingOption")
            ' The lock flag and the reimbursable flag are read from the activity row only after
            ' the billing option is taken.
            strLockBillingOption = objReaderAct.Item("LockBillingOption")
            strReimbursable = objReaderAct.Item("Reimbursable")
        Catch ex As Exception

        End Try

        If strNoChargeForCustomer = "Y" Then
            cboBillOption.Text = "No Charge"
            cboBillOption.Enabled = False
        Else
            If strLockBillingOption = "Y" Then
                If gstrBillingOption = "B" Then
                    cboBillOption.Text = "Billable"
                ElseIf gstrBillingOption = "N" Then
                    cboBillOption.Text = "No Charge"
                ElseIf gstrBillingOption = "D" Then
                    cboBillOption.Text = "Do Not Bill"
                Else
                    cboBillOption.Text = "Billable"
                End If
            End If
            If strLockBillingOption = "Y" Then
                cboBillOption.Enabled = False
            Else
                cboBillOption.Enabled = True
            End If
        End If

        'Get reimbursable flag from activity table
        If gstrType = "E" And Not (EntryList.gstrEOptReimbursementLink = "N") And strReimbursable = "Y" Then
            chkReimbursable.Visible = True
        Else
            chkReimbursable.Visible = False
            gstrReimbursable = "N"
        End If
        ' Setting Checked fires chkReimbursable_CheckStateChanged, which writes the same value
        ' back to gstrReimbursable.
        If gstrReimbursable = "Y" Then
            chkReimbursable.Checked = True
        Else
            chkReimbursable.Checked = False
        End If

        ' Closes both readers together. The error from a reader that was never opened is ignored.
        Try
            objReaderCst.Close()
            objReaderAct.Close()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies the picker date into gdtmDate, then reports only the first rule that fails: customer
    ''' required, project required when that option is "Y", activity required, and then nonzero
    ''' units, rate and amount for expenses or nonzero hours otherwise. For example, an expense with
    ''' 3 units and rate 0 shows "Invalid Rate." and focuses txtRate.
    ''' </summary>
    Public Function Validate() As Boolean
        Dim strMessage As String
        Dim objControl As Control
        Validate = True

        gdtmDate = CType(m_picker.Text, DateTime)

        If gstrCustomer = "" Then
            strMessage = "Invalid " & EntryList.gstrOptCstLbl
            objControl = txtCustomer
        ElseIf gstrProject = "" And EntryList.gstrOptRequireProject = "Y" Then
            strMessage = "Invalid " & EntryList.gstrOptPrjLbl
            objControl = txtProject
        ElseIf gstrActivity = "" Then
            strMessage = "Invalid " & EntryList.gstrOptActLbl
            objControl = txtActivity
        ElseIf gstrType = "E" Then
            If gdblUnits = 0 Then
                If strUnitOfMeasure = "" Or strUnitOfMeasure = "None" Then
                    strMessage = "Invalid Units."
                Else
                    strMessage = "Invalid " & strUnitOfMeasure & "."
                End If
                objControl = txtUnits
            ElseIf gdblBillingRate = 0 Then
                strMessage = "Invalid Rate."
                objControl = txtRate
            ElseIf gdblAmount = 0 Then
                strMessage = "Invalid Amount."
                objControl = txtUnits
            End If
        Else
            If gdblUnits = 0 Then
                strMessage = "Invalid Hours."
                objControl = txtHours
            End If
        End If

        ' The amount cap is checked only when every earlier rule passed. For example, with a
        ' maximum of 1000, 10 units at 150 gives 1500 and is rejected.
        If strMessage = "" And gstrType = "E" Then
            If gdblAmount > EntryList.gdblMaxAmount Then
                strMessage = "The Extended Amount is too large."
                objControl = txtUnits
            End If
        End If

        ' strMessage stays Nothing when all rules pass, and Nothing compares equal to "" in Visual
        ' Basic.
        If Not strMessage = "" Then
            MsgBox(strMessage, MsgBoxStyle.Critical)
            objControl.Focus()
            Validate = False
        End If
    End Function

    ''' <summary>
    ''' Saves only when the record has changed and Validate passes. It then returns to the list
    ''' unless Browse started the save, in which case Browse loads the next row itself. An unchanged
    ''' record simply returns to the list.
    ''' </summary>
    Private Sub AcceptClick()
        blnInputValid = True
        If blnRecChanged = True Then
            If Validate() = True Then

                Dim objCommand As SqlServerCe.SqlCeCommand
                objCommand = Database.dbConnection.CreateCommand

                If EntryList.gblnNewRec Then
                    ' The key column is not supplied, and Modified is set to 1 in both the INSERT
                    ' and the UPDATE.
                    objCommand.CommandText = "INSERT INTO " & EntryList.gstrCompany & "_Detail_TmKp (CustomerCode, ProjectCode, ActivityCode, WIPDate, BillingOption, Reimbursable, Units, BillingRate, Amount, Notes, Type, Modified) VALUES(@CustomerCode, @ProjectCode, @ActivityCode" & _
                        ", @WIPDate, @BillingOption, @Reimbursable, @Units, @BillingRate, @Amount, @Notes, @Type, 1)"
                Else
                    ' Updates the row whose key matches gintEntryID, which LoadEntryDetail's
                    ' caller or Browse set.
                    objCommand.CommandText = "UPDATE " & EntryList.gstrCompany & "_Detail_TmKp SET CustomerCode = @CustomerCode, ProjectCode = @ProjectCode, ActivityCode = @ActivityCode" & _
                        ", WIPDate = @WIPDate, BillingOption = @BillingOption, Reimbursable = @Reimbursable, Units = @Units, BillingRate = @BillingRate" & _
                        ", Amount = @Amount, Notes = @Notes, Type = @Type, Modified =1" & _
                        " WHERE " & EntryList.gstrDtlTblKeyColumn & " = " & gintEntryID
                End If
                ' The same named parameters serve both statements.
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@CustomerCode", gstrCustomer))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@ProjectCode", gstrProject))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@ActivityCode", gstrActivity))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@WIPDate", gdtmDate))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@BillingOption", gstrBillingOption))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Reimbursable", gstrReimbursable))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Units", gdblUnits))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@BillingRate", gdblBillingRate))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Amount", gdblAmount))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Notes", gstrNotes))
                objCommand.Parameters.Add(New SqlServerCe.SqlCeParameter("@Type", gstrType))

                Try
                    objCommand.ExecuteNonQuery()
                Catch ex As Exception
                    ' The form stays on the record with the user's input, and a browse stops.
                    MsgBox("Unable to save the record.", MsgBoxStyle.Critical)
                    blnBrowseRec = False
                    Exit Sub
                End Try

                ' Cleared so that Browse does not offer to save again for the same edits.
                blnRecChanged = False

            Else
                ' On failed validation the form stays open on the record and any browse in
                ' progress stops.
                blnInputValid = False
                blnBrowseRec = False

            End If
        End If

        If blnInputValid = True And blnBrowseHit = False Then
            frmEntryList.LoadEntryList()
            frmEntryList.Show()
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Discards edits without saving. The list is reloaded before it is shown.
    ''' </summary>
    Private Sub CancelClick()
        frmEntryList.LoadEntryList()
        frmEntryList.Show()
        Me.Hide()
    End Sub
#End Region

#Region " Event Subs and Functions "

    ''' <summary>
    ''' Sets fixed text box heights, makes the amount read-only since it is always computed, adds
    ''' the edit menu and configures the lookups.
    ''' </summary>
    Private Sub EntryDetail_Load(ByVal send As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MinimizeBox = False
        txtCustomer.Height = 20
        txtProject.Height = 20
        txtActivity.Height = 20
        txtHours.Height = 20
        txtUnits.Height = 20
        txtRate.Height = 20
        txtAmount.Height = 20
        txtAmount.Enabled = False

        EditMenu.CreateMenu(Me, mnuMain, EditMenu.DFLT_EDIT_MENU_POSITION)
        Initialize()
    End Sub
    ''' <summary>
    ''' Each browse picture passes the direction word that Browse matches.
    ''' </summary>
    Private Sub picFirstRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFirstRec.Click
        Browse("first")
    End Sub
    Private Sub picPriorRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPriorRec.Click
        Browse("prior")
    End Sub
    Private Sub picNextRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picNextRec.Click
        Browse("next")
    End Sub
    Private Sub picLastRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLastRec.Click
        Browse("last")
    End Sub
    Private Sub btnDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub
    ''' <summary>
    ''' A pending code edit is checked before the lookup opens. The sort order and search text are
    ''' reset on each opening.
    ''' </summary>
    Private Sub picCstLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCstLookup.Click
        If blnRecChanged = True Then
            If Not IsInputValid() Then Exit Sub
        End If

        With frmCstLookup
            .DbSortByColumnName = "CustomerCode"
            .DbSortOrder = "a"
            .SearchText = ""
            .LoadLookup()
            .Show()
        End With
    End Sub
    Private Sub picPrjLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPrjLookup.Click
        If blnRecChanged = True Then
            If Not IsInputValid() Then Exit Sub
        End If

        ' Projects are listed per customer, so a customer must be entered first.
        If txtCustomer.Text = "" Then
            MsgBox(EntryList.gstrOptCstLbl & " required")
            txtCustomer.Focus()
            Exit Sub
        Else
            With frmPrjLookup
                ' Single quotes in the customer code are converted by
                ' GenericFunctions.ConvertSingleQuote before the code is placed inside the quoted
                ' filter.
                .DbWhereClause = " WHERE CustomerCode='" & GenericFunctions.ConvertSingleQuote(txtCustomer.Text) & "'"
                .DbSortByColumnName = "ProjectCode"
                .DbSortOrder = "a"
                .SearchText = ""
                .LoadLookup()
                .Show()
            End With
        End If
    End Sub
    Private Sub picActLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picActLookup.Click
        If blnRecChanged = True Then
            If Not IsInputValid() Then Exit Sub
        End If

        With frmActLookup
            .DbSortByColumnName = "ActivityCode"
            .DbSortOrder = "a"
            .SearchText = ""
            .LoadLookup()
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' Enabling iplSIP fires iplSIP_EnabledChanged, which shows the scroll bar and resets pnlMain.
    ''' </summary>
    Private Sub txtCustomer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomer.GotFocus
        iplSIP.Enabled = True
    End Sub
    ''' <summary>
    ''' Uppercases and mirrors the text into gstrCustomer. When the lookup has left a selected
    ''' record, the code is checked at once and the selection cleared, so typing afterwards does not
    ''' trigger a check on each keystroke.
    ''' </summary>
    Private Sub txtCustomer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomer.TextChanged
        GenericFunctions.ConvertToUppercase(txtCustomer)
        gstrCustomer = txtCustomer.Text
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If

        If frmCstLookup.SelectedRecID <> "" Then
            IsCustomerValid()
            frmCstLookup.SelectedRecID = ""
        End If

    End Sub
    ''' <summary>
    ''' The usual point where a typed customer code is checked.
    ''' </summary>
    Private Sub txtCustomer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomer.LostFocus
        IsCustomerValid()
    End Sub
    Private Sub txtProject_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.GotFocus
        iplSIP.Enabled = True
    End Sub
    Private Sub txtProject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.TextChanged
        GenericFunctions.ConvertToUppercase(txtProject)
        gstrProject = txtProject.Text
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If

        If frmPrjLookup.SelectedRecID <> "" Then
            IsProjectValid()
            frmPrjLookup.SelectedRecID = ""
        End If
    End Sub
    Private Sub txtProject_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.LostFocus
        IsProjectValid()
    End Sub
    Private Sub txtActivity_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtActivity.GotFocus
        iplSIP.Enabled = True
    End Sub
    Private Sub txtActivity_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtActivity.TextChanged
        GenericFunctions.ConvertToUppercase(txtActivity)
        gstrActivity = txtActivity.Text
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If

        If frmActLookup.SelectedRecID <> "" Then
            IsActivityValid()
            frmActLookup.SelectedRecID = ""
        End If
    End Sub
    Private Sub txtActivity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtActivity.LostFocus
        IsActivityValid()
    End Sub
    ''' <summary>
    ''' Scrolling to 80 moves pnlMain up by 80 through scrScrollBar_ValueChanged, keeping the lower
    ''' fields in view.
    ''' </summary>
    Private Sub txtHours_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHours.GotFocus
        iplSIP.Enabled = True
        scrScrollBar.Value = 80
    End Sub
    Private Sub txtHours_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHours.TextChanged
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the hours mask, converts the typed text into gdblUnits and rewrites it in the
    ''' configured clock or decimal format.
    ''' </summary>
    Private Sub txtHours_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHours.LostFocus
        objFldMask.SetMask(HOURS_DIGITS, HOURS_DECIMAL)
        gdblUnits = objFldMask.ConvertUnitsToMinutes(txtHours.Text)
        If EntryList.gstrEOptTimeEntryFormat = "C" Then
            txtHours.Text = objFldMask.FormatUnitsClock(gdblUnits)
        Else
            txtHours.Text = objFldMask.FormatUnitsDecimal(gdblUnits)
        End If
    End Sub
    Private Sub txtUnits_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnits.GotFocus
        iplSIP.Enabled = True
        scrScrollBar.Value = 80
    End Sub
    ''' <summary>
    ''' The mask is checked on every change, including changes made while loading.
    ''' </summary>
    Private Sub txtUnits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnits.TextChanged
        objFldMask.SetMask(UNITS_DIGITS, UNITS_DECIMAL)
        objFldMask.VerifyMask(txtUnits)
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Val reads the leading number, so text that is not a number becomes 0. The amount is
    ''' recomputed only when the rate text is numeric. For example, units "2.5" and rate "10.000"
    ''' give 25.00.
    ''' </summary>
    Private Sub txtUnits_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnits.LostFocus
        Dim strRate As String

        gdblUnits = Val(txtUnits.Text)
        txtUnits.Text = FormatNumber(gdblUnits, 2, TriState.True, TriState.False, TriState.False)
        strRate = txtRate.Text
        If IsNumeric(strRate) Then
            gdblAmount = Val(strRate) * gdblUnits
            txtAmount.Text = FormatNumber(gdblAmount, 2, TriState.True, TriState.False, TriState.False)
        End If
    End Sub
    Private Sub txtRate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRate.GotFocus
        iplSIP.Enabled = True
        scrScrollBar.Value = 80
    End Sub
    Private Sub txtRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRate.TextChanged
        objFldMask.SetMask(UNITS_DIGITS, UNITS_DECIMAL)
        objFldMask.VerifyMask(txtRate)

        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Same as the units handler but rounds the rate to three decimals before recomputing the
    ''' amount from gdblUnits.
    ''' </summary>
    Private Sub txtRate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRate.LostFocus
        Dim strUnits As String

        gdblBillingRate = Val(txtRate.Text)
        txtRate.Text = FormatNumber(gdblBillingRate, 3, TriState.True, TriState.False, TriState.False)
        strUnits = txtUnits.Text
        If IsNumeric(strUnits) Then
            gdblAmount = gdblUnits * Val(txtRate.Text)
            txtAmount.Text = FormatNumber(gdblAmount, 2, TriState.True, TriState.False, TriState.False)
        End If
    End Sub
    ''' <summary>
    ''' Maps the selected item back to its code. An item outside the three known texts leaves
    ''' gstrBillingOption unchanged.
    ''' </summary>
    Private Sub cboBillOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBillOption.SelectedIndexChanged
        If cboBillOption.Items(cboBillOption.SelectedIndex) = "Billable" Then
            gstrBillingOption = "B"
        ElseIf cboBillOption.Items(cboBillOption.SelectedIndex) = "No Charge" Then
            gstrBillingOption = "N"
        ElseIf cboBillOption.Items(cboBillOption.SelectedIndex) = "Do Not Bill" Then
            gstrBillingOption = "D"
        End If
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub
    ''' <summary>
    ''' Keeps gstrReimbursable in step with the box, including when SetBillingOptionAndReimbursable
    ''' sets it.
    ''' </summary>
    Private Sub chkReimbursable_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReimbursable.CheckStateChanged
        If chkReimbursable.Checked Then
            gstrReimbursable = "Y"
        Else
            gstrReimbursable = "N"
        End If
    End Sub
    Private Sub txtNotes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNotes.GotFocus
        iplSIP.Enabled = True
        scrScrollBar.Value = 80
    End Sub
    Private Sub txtNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNotes.TextChanged
        gstrNotes = txtNotes.Text

        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub

    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        AcceptClick()
    End Sub
    ''' <summary>
    ''' A new record has nothing stored, so it just returns to the list. An existing one is deleted
    ''' by gintEntryID after a confirmation that defaults to No.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If EntryList.gblnNewRec = True Then
            frmEntryList.LoadEntryList()
            frmEntryList.Show()
            Me.Hide()
        Else
            Dim objCommand As SqlServerCe.SqlCeCommand
            Dim intAnswer As MsgBoxResult
            Dim strMessage As String = "Delete this Entry?"
            Dim Style As MsgBoxStyle = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo
            Dim strTitle As String = "Delete Entry"

            intAnswer = MsgBox(strMessage, Style, strTitle)
            If intAnswer = MsgBoxResult.Yes Then
                'Delete record
                objCommand = Database.dbConnection.CreateCommand
                objCommand.CommandText = "DELETE FROM " & EntryList.gstrCompany & "_Detail_TmKp WHERE " & EntryList.gstrDtlTblKeyColumn & "=" & gintEntryID
                objCommand.ExecuteNonQuery()
                frmEntryList.LoadEntryList()
                frmEntryList.Show()
                Me.Hide()
            End If
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CancelClick()
    End Sub
    Private Sub mnuSync_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSync.Click
        frmSync.LoadSync()
        frmSync.Show()
    End Sub
    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.LoadAbout()
        frmAbout.Show()
    End Sub
    ''' <summary>
    ''' For example, moving from 0 to 80 lowers pnlMain.Top by 80, and returning to 0 raises it by
    ''' 80 again.
    ''' </summary>
    Private Sub scrScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrScrollBar.ValueChanged
        'This moves the contect of pnlMain so buttons, text boxes, etc. are visible.  This
        'keeps the SIP from from covering up some fields on the screen.

        'Note that the value of the scroll bar change depends on the size of the screen.
        'The method for scrolling using a scroll bar to see items that are not visible has
        'to be used because the .Top property cannot be used with components in the Device-
        'specific section of the Windows Form Designer.

        pnlMain.Top = pnlMain.Top + intOldScrollBarPos - scrScrollBar.Value
        intOldScrollBarPos = scrScrollBar.Value
    End Sub
    ''' <summary>
    ''' Any change of iplSIP's state first puts pnlMain back at the top. The stored position is
    ''' zeroed before the value is set, so the scroll handler computes a shift of 0.
    ''' </summary>
    Private Sub iplSIP_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iplSIP.EnabledChanged

        pnlMain.Top = 0

        If iplSIP.Enabled Then
            scrScrollBar.Visible = True
            intOldScrollBarPos = 0
            scrScrollBar.Value = 0
        Else
            scrScrollBar.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' A date change counts as an edit except during loading.
    ''' </summary>
    Private Sub m_picker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_picker.ValueChanged
        If blnLoadingDetail = False Then
            blnRecChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Closing this form closes the whole application through frmEntryList.ExitApplication.
    ''' </summary>
    Private Sub EntryDetail_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        frmEntryList.ExitApplication()
    End Sub

#End Region

End Class
