' Shows a pick-list form that reads up to five columns of one SQL Server CE table into a grid.
' Rows are filtered to those whose sort column starts with the typed search text, then sorted by a
' user-chosen column in a toggled direction. A caller sets the Db*, Grd* and key properties plus
' TextBoxControl, then calls LoadLookup; after that, typing in txtSearch, changing cboSortBy or
' tapping a sort-order picture each rebuild the query through LoadData. Tapping a grid row writes
' that row's key into the caller's text box and hides the form. Closing is cancelled, so the same
' instance and its settings are reused on the next show.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Drawing
Imports System.ComponentModel
Imports Microsoft.WindowsCE.Forms
Public Class Lookup

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Global Constant Declarations"

    Private Const GRD_FONT_NAME As String = "Tahoma"
    Private Const GRD_FONT_SIZE As Double = 9
    Private Const GRD_FONT_STYLE As FontStyle = FontStyle.Regular
    ''' <summary>
    ''' Sizes the arrays below: five column-name slots (0 to 4), six sort-by entries and four
    ''' multi-key slots.
    ''' </summary>
    Private Const NUM_OF_COLUMNS As Integer = 4
    ''' <summary>
    ''' Splits each GrdSortByColumns entry into the label shown in cboSortBy and the database column
    ''' it sorts by.
    ''' </summary>
    Private Const SEPARATOR As String = ":"

#End Region

#Region "Global Variables Declarations"

    Private objGrid As New Grid
    Private objDb As New Database
    Private objEditMenu As New EditMenu

    Private strDbName As String
    Private strDbTableName As String
    ''' <summary>
    ''' Filled through DbColumnName1 to DbColumnName5; LoadData skips slots left as Nothing and puts
    ''' a comma only before slots after index 0, so DbColumnName1 is expected to be set.
    ''' </summary>
    Private strDbColumnNames(NUM_OF_COLUMNS) As String
    Private strDbSortByColumnName As String
    Private strDbWhereClause As String
    Private strDbSortOrder As String
    Private strGrdSortByColumns As String
    Private intGrdSortByIndex As Integer
    Private strGrdHiddenColumn As String
    Private strGrdIDColumn As String
    Private strSelectedRecID As String
    Private ctrTextBox As TextBox 'Passed control in which lookup data was returned

    Private strWhereClause As String
    Private strCommand As String
    Private strSearchText As String
    ''' <summary>
    ''' Shared loop counter used by both LoadSortBy and LoadData.
    ''' </summary>
    Private intCtr As Integer
    ''' <summary>
    ''' Only txtSearch_TextChanged checks this flag, so text assigned by the code itself does not
    ''' start a second load.
    ''' </summary>
    Private blnLoadingLookup As Boolean
    ''' <summary>
    ''' Parallel to cboSortBy.Items: entry n holds the column name behind the nth combo label, so at
    ''' most six sort entries fit.
    ''' </summary>
    Private strSortByColNamesArr(NUM_OF_COLUMNS + 1) As String
    ''' <summary>
    ''' Holds 1-based grid column numbers; 0 marks an unused slot, because an Integer compared with
    ''' Nothing compares with 0.
    ''' </summary>
    Private MultiKeyColumns(NUM_OF_COLUMNS - 1) As Integer
    Private myTextBox As TextBox

    Private aboutFrm As New About

    Private strAppName As String
    Private imgAppLogo As Drawing.Image
    Private strAppVersion As String
    Private strAppExecutable As String
    Private strAppCopyright As String
    Private strAppWebSite As String

#End Region

#Region "DbName Property Declarations"

    Public Property DbName() As String
        Get
            Return strDbName
        End Get
        Set(ByVal Value As String)
            strDbName = Value
        End Set
    End Property

#End Region

    Public Property DbTableName() As String
        Get
            Return strDbTableName
        End Get
        Set(ByVal Value As String)
            strDbTableName = Value
        End Set
    End Property

    Public Property DbColumnName1() As String
        Get
            Return strDbColumnNames(0)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(0) = Value
        End Set
    End Property

    Public Property DbColumnName2() As String
        Get
            Return strDbColumnNames(1)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(1) = Value
        End Set
    End Property

    Public Property DbColumnName3() As String
        Get
            Return strDbColumnNames(2)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(2) = Value
        End Set
    End Property

    Public Property DbColumnName4() As String
        Get
            Return strDbColumnNames(3)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(3) = Value
        End Set
    End Property

    Public Property DbColumnName5() As String
        Get
            Return strDbColumnNames(4)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(4) = Value
        End Set
    End Property

    Public Property DbSortByColumnName() As String
        Get
            Return strDbSortByColumnName
        End Get
        Set(ByVal Value As String)
            strDbSortByColumnName = Value
        End Set
    End Property

    Public Property DbWhereClause() As String
        Get
            Return strDbWhereClause
        End Get
        Set(ByVal Value As String)
            strDbWhereClause = Value
        End Set
    End Property

    Public Property DbSortOrder() As String
        Get
            Return strDbSortOrder
        End Get
        Set(ByVal Value As String)
            ' Only the exact value "d" gives descending; anything else, including "D", gives
            ' ascending. If this setter is never called the field stays Nothing and ORDER BY
            ' carries no direction, which SQL treats as ascending.
            If Value = "d" Then
                strDbSortOrder = "DESC"
            Else
                strDbSortOrder = "ASC"
            End If
        End Set
    End Property

    Public Property GrdSortByColumns() As String
        Get
            Return strGrdSortByColumns
        End Get
        Set(ByVal Value As String)
            strGrdSortByColumns = Value
        End Set
    End Property

    Public Property GrdSortByIndex() As Integer
        Get
            Return intGrdSortByIndex
        End Get
        Set(ByVal Value As Integer)
            intGrdSortByIndex = Value
        End Set
    End Property

    Public Property GrdHiddenColumn() As String
        Get
            Return strGrdHiddenColumn
        End Get
        Set(ByVal Value As String)
            strGrdHiddenColumn = Value
        End Set
    End Property

    Public Property GrdIDColumn() As String
        Get
            Return strGrdIDColumn
        End Get
        Set(ByVal Value As String)
            strGrdIDColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting these columns and clearing the single ID column makes grdLookup_MouseUp build the
    ''' key from these columns instead. Example: (1, 3, 0, 0) joins grid columns 0 and 2 and ignores
    ''' the zero slots.
    ''' </summary>
    Public Sub MultiFieldKeyColumnId(ByVal column0 As Integer, ByVal column1 As Integer, ByVal column2 As Integer, ByVal column3 As Integer)
        MultiKeyColumns(0) = column0
        MultiKeyColumns(1) = column1
        MultiKeyColumns(2) = column2
        MultiKeyColumns(3) = column3
        strGrdIDColumn = "" ' legacy code may set this property.  Make sure its reset to avoid problems.
    End Sub

    Public Property SearchText() As String
        Get
            Return strSearchText
        End Get
        Set(ByVal Value As String)
            strSearchText = Value
        End Set
    End Property

    Public Property SelectedRecID() As String
        Get
            Return strSelectedRecID
        End Get
        Set(ByVal Value As String)
            strSelectedRecID = Value
        End Set
    End Property

    Public Property TextBoxControl() As TextBox
        Get
            Return ctrTextBox
        End Get
        Set(ByVal Value As TextBox)
            ctrTextBox = Value
        End Set
    End Property

    '- About related variables

    Public Property AppName() As String
        Get
            Return strAppName
        End Get
        Set(ByVal Value As String)
            strAppName = Value
        End Set
    End Property

    Public Property AppLogo() As Drawing.Image
        Get
            Return imgAppLogo
        End Get
        Set(ByVal Value As Drawing.Image)
            imgAppLogo = Value
        End Set
    End Property

    Public Property AppVersion() As String
        Get
            Return strAppVersion
        End Get
        Set(ByVal Value As String)
            strAppVersion = Value
        End Set
    End Property

    Public Property AppExecutable() As String
        Get
            Return strAppExecutable
        End Get
        Set(ByVal Value As String)
            strAppExecutable = Value
        End Set
    End Property

    Public Property AppCopyright() As String
        Get
            Return strAppCopyright
        End Get
        Set(ByVal Value As String)
            strAppCopyright = Value
        End Set
    End Property

    Public Property AppWebSite() As String
        Get
            Return strAppWebSite
        End Get
        Set(ByVal Value As String)
            strAppWebSite = Value
        End Set
    End Property

    Private Sub LoadSortBy()
        ' Expects entries such as "Title:BookTitle;Author:AuthorName", which give the combo labels
        ' Title and Author and the sort columns BookTitle and AuthorName; blank entries are
        ' skipped.
        Dim strArray() As String = strGrdSortByColumns.Split(New Char() {";"c})
        Dim strColXRef As String
        Dim strItem As String

        cboSortBy.Items.Clear()
        intCtr = 0
        For Each strItem In strArray
            If strItem.Trim <> "" Then
                cboSortBy.Items.Add(Mid(strItem, 1, InStr(strItem, SEPARATOR) - 1))
                strColXRef = Mid(strItem, InStr(strItem, SEPARATOR) + 1)
                strSortByColNamesArr(intCtr) = strColXRef
                ' Remembers which entry matches the current sort column, so SetSortBy can reselect
                ' it after item 0 has been selected below.
                If strColXRef = strDbSortByColumnName Then intGrdSortByIndex = intCtr
                intCtr = intCtr + 1
            End If
        Next

        'Select the 1st item in the list
        Try
            ' Selecting item 0 fires SelectedIndexChanged, which resets DbSortByColumnName to the
            ' first entry and reloads ascending; the index found in the loop was taken before that
            ' change.
            cboSortBy.SelectedIndex = 0
        Catch ex As Exception
            'No items in list
        End Try
    End Sub

    ''' <summary>
    ''' When the index differs from the current one, the selection change reloads the grid ascending
    ''' on that entry's column.
    ''' </summary>
    Public Sub SetSortBy()
        Try
            cboSortBy.SelectedIndex = intGrdSortByIndex
        Catch ex As Exception
            'Must catch error raised when list is still empty
        End Try
    End Sub

    ''' <summary>
    ''' Because blnLoadingLookup is normally False here, a changed text fires txtSearch_TextChanged
    ''' and reloads the grid with this filter.
    ''' </summary>
    Public Sub SetSearch()
        Try
            txtSearch.Text = strSearchText
        Catch ex As Exception
            'Must catch error raised when list is still empty
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the SELECT from the current columns, filter, sort column and direction, then
    ''' rebinds grdLookup; any failure shows one message, and the Finally block always clears
    ''' blnLoadingLookup and restores the cursor.
    ''' </summary>
    Public Sub LoadData()
        Try
            Dim dbDataAdapt As SqlCeDataAdapter
            Dim MyDataSet As DataSet
            Dim strCols As String

            Cursor.Current = Cursors.WaitCursor
            blnLoadingLookup = True

            strCols = ""
            For intCtr = 0 To NUM_OF_COLUMNS
                If strDbColumnNames(intCtr) <> Nothing Then
                    If intCtr = 0 Then
                        strCols = strCols & strDbColumnNames(intCtr)
                    Else
                        strCols = strCols & ", " & strDbColumnNames(intCtr)
                    End If
                End If
            Next

            ' Assigning the box here fires TextChanged, which the flag set above turns into a
            ' no-op.
            txtSearch.Text = strSearchText

            strWhereClause = ""
            ' DbWhereClause is pasted straight after the table name, so it must carry its own
            ' leading " WHERE ...". Example: " WHERE Active = 1" with search "Sm" gives "... FROM
            ' Books WHERE Active = 1 AND Title LIKE @SearchText ORDER BY Title ASC".
            If strDbWhereClause <> "" Then
                strWhereClause = strDbWhereClause
                If txtSearch.Text <> "" Then
                    strWhereClause = strWhereClause & " AND " & strDbSortByColumnName & " LIKE @SearchText"
                End If
            Else
                If txtSearch.Text <> "" Then
                    strWhereClause = " WHERE " & strDbSortByColumnName & " LIKE @SearchText"
                End If
            End If

            strCommand = "SELECT " & strCols & " FROM " & strDbTableName & strWhereClause & " ORDER BY " & strDbSortByColumnName & " " & strDbSortOrder
            dbDataAdapt = New SqlCeDataAdapter(strCommand, Database.dbConnection)
            ' The trailing % turns the search into a starts-with match on the sort column, and the
            ' text is passed as a parameter rather than pasted into the SQL.
            If txtSearch.Text <> "" Then dbDataAdapt.SelectCommand.Parameters.Add("@SearchText", txtSearch.Text & "%")
            MyDataSet = New DataSet

            dbDataAdapt.Fill(MyDataSet, "LookupTable")
            ' The table is cleared and filled again, so it ends with a single copy of the query's
            ' rows.
            MyDataSet.Tables("LookupTable").Clear()
            dbDataAdapt.Fill(MyDataSet, "LookupTable")

            'Load Lookup Grid
            'MUST IMPORT System.Drawing for the call to FontStyle to work!
            With grdLookup
                ' The grid stays hidden while it is rebound and restyled, and becomes visible
                ' again only when the load succeeds.
                .Visible = False
                .DataSource = MyDataSet.Tables("LookupTable")
                .RowHeadersVisible = False
                .ColumnHeadersVisible = False
                .Font = New Font(GRD_FONT_NAME, GRD_FONT_SIZE, GRD_FONT_STYLE)
            End With
            Grid.SetBackgroundColor(grdLookup, Color.White)

            '- Adjust columns so the grid fits the footer
            Grid.AdjustColsWidth(grdLookup, MyDataSet, "LookupTable")

            'Hide the grid column containing record ids
            If Me.GrdHiddenColumn <> "" Then grdLookup.TableStyles("LookupTable").GridColumnStyles(Convert.ToInt32(Me.GrdHiddenColumn)).Width = 0


            Try
                ' Selecting row 0 throws when the query returned no rows, and the empty grid is
                ' then shown as it is.
                grdLookup.Select(0)
            Catch ex As Exception
                'No records loaded to select
            End Try

            grdLookup.Visible = True
        Catch ex As Exception
            MsgBox("Unable to load the data.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        Finally
            blnLoadingLookup = False
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the current sort column and search text and only changes direction before reloading.
    ''' </summary>
    Private Sub SortList(ByVal strOrder As String)
        DbSortOrder = strOrder
        LoadData()
    End Sub

    ''' <summary>
    ''' Clears the selection but leaves the caller's text box as it was.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        '- Reset Lookup Fields
        strSelectedRecID = ""

        '- Hide Lookup form
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The main entry point after the properties are set. It loads the grid with the caller's sort
    ''' column, fills the sort list and reselects the matching entry, and passes the application
    ''' details to the About form.
    ''' </summary>
    Public Sub LoadLookup()
        MinimizeBox = False
        Me.LoadData()
        blnLoadingLookup = True
        Me.LoadSortBy()
        Me.SetSortBy()
        blnLoadingLookup = False
        ' Matches the ascending direction that SortByIndexChanged sets when the sort list is
        ' filled.
        picSortOrderAsc.Visible = True
        picSortOrderDesc.Visible = False

        '- Disable the SIP
        Me.iplSIP.Enabled = False

        With Me.aboutFrm
            .AppName = Me.AppName
            .AppLogo = Me.AppLogo
            .AppVersion = Me.AppVersion
            .AppExecutable = Me.AppExecutable
        End With

    End Sub

    ''' <summary>
    ''' Adds the shared edit menu to this form's main menu.
    ''' </summary>
    Private Sub Lookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EditMenu.CreateMenu(Me, mnuMain, EditMenu.DFLT_EDIT_MENU_POSITION)
    End Sub

    ''' <summary>
    ''' Each direction picture is visible only while that direction is in force, so tapping it swaps
    ''' the pictures and reloads in the other direction.
    ''' </summary>
    Private Sub picSortOrderAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSortOrderAsc.Click
        picSortOrderAsc.Visible = False
        picSortOrderDesc.Visible = True
        SortList("d")
    End Sub

    Private Sub picSortOrderDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSortOrderDesc.Click
        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True
        SortList("a")
    End Sub

    Private Sub cboSortBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSortBy.SelectedIndexChanged
        Me.SortByIndexChanged()
    End Sub

    Public Sub SortByIndexChanged()
        ' Changing the column always restarts in ascending order.
        ' Clearing the list leaves no entry selected, and then there is no column to sort by.
        If cboSortBy.SelectedIndex = -1 Then Exit Sub
        DbSortByColumnName = strSortByColNamesArr(cboSortBy.SelectedIndex)
        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True
        SortList("a")
    End Sub

    ''' <summary>
    ''' The row under the tap becomes the selection. Its key is built as a string, written to
    ''' TextBoxControl and the form is hidden; any exception, such as a missing current cell or text
    ''' box, is swallowed and the form is still hidden.
    ''' </summary>
    Private Sub grdLookup_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdLookup.MouseUp
        Dim objEx As Exception

        Grid.HighlightRow(grdLookup, e)
        strSelectedRecID = ""

        Try
            If strGrdIDColumn <> "" Then
                ' A non-empty GrdIDColumn is a zero-based index and takes priority over any
                ' multi-key columns.
                strSelectedRecID = grdLookup.Item(grdLookup.CurrentCell.RowNumber, CInt(strGrdIDColumn))
            Else
                'MULTI FIELD KEYS - builds the unique key.
                If MultiKeyColumns(0) <> Nothing Then
                    ' Multi-key columns are 1-based, hence the - 1. Parts are joined with
                    ' Chr(138), so keys (1, 3) on a row holding "A12" and "7" give "A12" &
                    ' Chr(138) & "7".
                    strSelectedRecID = CStr(grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(0) - 1))
                End If
                If MultiKeyColumns(1) <> Nothing Then
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(1) - 1)
                End If
                If MultiKeyColumns(2) <> Nothing Then
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(2) - 1)
                End If
                If MultiKeyColumns(3) <> Nothing Then
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(3) - 1)
                End If
            End If

            'Pass the selected record id back to the control that called the lookup
            ctrTextBox.Text = strSelectedRecID

        Catch objEx
            'Do Nothing
        End Try

        Me.Hide()
    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        Me.iplSIP.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs a new query on every keystroke and saves the text, so a later LoadData or SetSearch
    ''' keeps the filter.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        If blnLoadingLookup = False Then
            strSearchText = txtSearch.Text
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' The 80-pixel change (212 to 132, 244 to 164) keeps the search box and Back button above the
    ''' soft keyboard.
    ''' </summary>
    Private Sub iplSIP_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iplSIP.EnabledChanged
        '- Adjust the form components so that they will be visible when the SIP is enabled/disabled
        If iplSIP.Enabled = True Then
            grdLookup.Height = 132
            lblLookup.Top = 166
            txtSearch.Top = 164
            btnBack.Top = 164
        Else
            grdLookup.Height = 212
            lblLookup.Top = 246
            txtSearch.Top = 244
            btnBack.Top = 244
        End If
    End Sub

    ''' <summary>
    ''' The About form receives its application details in LoadLookup, so it shows what the caller
    ''' had set by then.
    ''' </summary>
    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Me.aboutFrm.LoadAbout()
        Me.aboutFrm.Show()
    End Sub

    Private Sub Lookup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close keeps this instance and its settings for the next LoadLookup.
        e.Cancel = True 'Stops Form from unloading.
        Me.Hide()
    End Sub
End Class
