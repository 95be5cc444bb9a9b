' A paged lookup form for picking one record from a SQL Server CE table. The caller sets the
' table, up to five columns, an optional where clause, the sort options, the key columns and the
' target TextBox, then calls LoadLookup. LoadData counts the matching rows and opens a sorted
' reader. LoadPage pulls nine rows at a time from that reader into a cached list, binds one page
' to the grid and sizes the columns to fit. Changing the search text, the sort column or the sort
' order reruns LoadData from page 1. Tapping a row writes its key into the caller's TextBox and
' hides the form, which is reused rather than closed.
Imports System.Data.SqlServerCe

Public Class PageLookup
    'This lookup only applies to names (authors, publishers etc) but not for topics

    'Constants
    Private Const GRD_FONT_NAME As String = "Tahoma"
    Private Const GRD_FONT_SIZE As Double = 9
    Private Const GRD_FONT_STYLE As FontStyle = FontStyle.Regular

    ''' <summary>
    ''' Four grid columns are shown, but strDbColumnNames is declared with NUM_OF_COLUMNS as its
    ''' upper bound, so it has five slots (0 to 4), and LoadData loops over all five.
    ''' </summary>
    Private Const NUM_OF_COLUMNS As Integer = 4
    ''' <summary>
    ''' Page size for both the page count in LoadData and the chunk read from the reader in
    ''' LoadPage; 20 matching rows give pages of 9, 9 and 2.
    ''' </summary>
    Private Const ROWS_PER_PAGE As Integer = 9
    ''' <summary>
    ''' Splits each GrdSortByColumns entry into the combo label (before the first colon) and the
    ''' database column name (after it).
    ''' </summary>
    Private Const SEPARATOR As String = ":"

    Private m_DbName As String
    Private m_DbTableName As String

    ''' <summary>
    ''' Stays open between calls: LoadData opens it and closes the previous one, and LoadPage keeps
    ''' reading from it as later pages are requested.
    ''' </summary>
    Private m_DataReader As SqlCeDataReader
    ''' <summary>
    ''' Stays Nothing until the first LoadLookup call builds the grid style, so the columns and the
    ''' grid setup are created only once per form instance.
    ''' </summary>
    Private m_TableStyle As DataGridTableStyle = Nothing
    Private m_ColumnStyle1 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle2 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle3 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle4 As DataGridTextBoxColumn = Nothing
    ''' <summary>
    ''' Longest character count seen in each column on the current page; LoadPage resets them and
    ''' recomputes them every time it runs.
    ''' </summary>
    Private m_ColumnMaxWidth1 As Integer
    Private m_ColumnMaxWidth2 As Integer
    Private m_ColumnMaxWidth3 As Integer
    Private m_ColumnMaxWidth4 As Integer

    ''' <summary>
    ''' One-based page index; LoadData resets it to 1, and the Prev and Next buttons clamp it to the
    ''' range 1 to m_NumOfPages.
    ''' </summary>
    Private m_CurrentPage As Integer = 0
    Private m_NumOfRecords As Integer = 0
    Private m_NumOfPages As Integer = 0
    ''' <summary>
    ''' Holds the highest slot index with a column name, not the number of columns.
    ''' </summary>
    Private m_NumOfCols As Integer
    ''' <summary>
    ''' Cache of every DataRow read so far for the current query, so going back a page reads from
    ''' this list and not from the reader.
    ''' </summary>
    Private m_MainArrayList As ArrayList = Nothing

    'Database search variables
    Private strDbColumnNames(NUM_OF_COLUMNS) As String          'Columns to be selected
    ''' <summary>
    ''' Used both in ORDER BY and as the column that the search text is matched against with LIKE.
    ''' </summary>
    Private strDbSortByColumnName As String                     'Column by which the data will be sorted
    ''' <summary>
    ''' Used as given, and the search filter is appended with " AND ", so a non-empty value must
    ''' already start with " WHERE ".
    ''' </summary>
    Private strDbWhereClause As String                          'Where clause for all sql q-criteria
    Private strDbSortOrder As String                            'If sort order is Ascending or Descending ?
    Private strDbIndexes() As String                            'The index values of the available columns

    'Grid variables
    Private strGrdSortByColumns As String                       'The sort by options 
    Private strGrdSortByIndexes As String                       'The index values of the available columns                      
    ''' <summary>
    ''' Overwritten by LoadSortBy with the position of DbSortByColumnName in the sort list, then
    ''' applied to the combo by SetSortBy.
    ''' </summary>
    Private intGrdSortByIndex As Integer                        'The default index value that the grid should display when loaded
    ''' <summary>
    ''' A single digit "0" to "3" naming the zero-based column whose width is kept at 0; any other
    ''' value hides nothing.
    ''' </summary>
    Private strGrdHiddenColumn As String                        'The hidden column
    Private strGrdIDColumn As String                            'Column holding the Unique ID
    Private strSelectedRecID As String
    Private ctrTextBox As TextBox
    ''' <summary>
    ''' One-based grid column numbers making up a compound key; a 0 entry is skipped when the key is
    ''' built.
    ''' </summary>
    Private MultiKeyColumns(NUM_OF_COLUMNS - 1) As Integer
    Private myTextBox As TextBox

    'SQL variables
    Private strWhereClause As String                            'SQL where clause

    'General variables
    Private strCommand As String                                'Holds the commandstring
    Private strSearchText As String
    Private intCtr As Integer
    ''' <summary>
    ''' True while the form fills txtSearch itself, so that txtSearch_TextChanged does not start
    ''' another LoadData.
    ''' </summary>
    Private blnLoadingLookup As Boolean
    ''' <summary>
    ''' Database column names in combo order, indexed by cboSortBy.SelectedIndex; it has six slots,
    ''' which caps the number of sort entries.
    ''' </summary>
    Private strSortByColNamesArr(NUM_OF_COLUMNS + 1) As String

    'About variables
    Private aboutFrm As New About
    Private strAppName As String
    Private imgAppLogo As Image
    Private strAppVersion As String
    Private strAppExecutable As String
    Private strAppCopyright As String
    Private strAppWebSite As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Database search criteria parameters"
    Public Property DbName() As String
        Get
            Return m_DbName
        End Get
        Set(ByVal Value As String)
            m_DbName = Value
        End Set
    End Property

    Public Property DbTableName() As String
        Get
            Return m_DbTableName
        End Get
        Set(ByVal Value As String)
            m_DbTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Each slot's position is also its reader ordinal and its DataRow property: slot 0 is
    ''' ColumnValue1, and so on.
    ''' </summary>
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

    ''' <summary>
    ''' The fifth column is included in the SELECT, but LoadPage copies only the first four slots
    ''' into a DataRow, so it is never displayed.
    ''' </summary>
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
            ' Only "d" selects descending; any other value, including an empty string, selects
            ' ASC.
            If Value = "d" Then
                strDbSortOrder = "DESC"
            Else
                strDbSortOrder = "ASC"
            End If
        End Set
    End Property
#End Region

#Region "Grid properties"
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

    ''' <summary>
    ''' Compared as a string against "0" to "3" in LoadLookup and LoadPage.
    ''' </summary>
    Public Property GrdHiddenColumn() As String
        Get
            Return strGrdHiddenColumn
        End Get
        Set(ByVal Value As String)
            strGrdHiddenColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' A zero-based grid column number held as text; grdLookup_MouseUp converts it with CType, and
    ''' an empty value switches it to the compound key in MultiKeyColumns.
    ''' </summary>
    Public Property GrdIDColumn() As String
        Get
            Return strGrdIDColumn
        End Get
        Set(ByVal Value As String)
            strGrdIDColumn = Value
        End Set
    End Property

    'This function is used to input the column IDs (field sequence number) that serve as the primary key
    Public Sub MultiFieldKeyColumnId(ByVal column0 As Integer, ByVal column1 As Integer, ByVal column2 As Integer, ByVal column3 As Integer)
        ' Values are one-based (grdLookup_MouseUp subtracts 1), so calling
        ' MultiFieldKeyColumnId(1, 3, 0, 0) builds the key from grid columns 0 and 2.
        MultiKeyColumns(0) = column0
        MultiKeyColumns(1) = column1
        MultiKeyColumns(2) = column2
        MultiKeyColumns(3) = column3
        ' Clearing the single ID column is what makes grdLookup_MouseUp use the compound key.
        strGrdIDColumn = ""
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

    ''' <summary>
    ''' Must be set before LoadLookup, which reads its text as the initial search and later writes
    ''' the selected key back into it.
    ''' </summary>
    Public Property TextBoxControl() As TextBox
        Get
            Return ctrTextBox
        End Get
        Set(ByVal Value As TextBox)
            ctrTextBox = Value
        End Set
    End Property
#End Region

#Region "About variables"
    Public Property AppName() As String
        Get
            Return strAppName
        End Get
        Set(ByVal Value As String)
            strAppName = Value
        End Set
    End Property

    Public Property AppLogo() As Image
        Get
            Return imgAppLogo
        End Get
        Set(ByVal Value As Image)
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
#End Region

    Private Sub LoadSortBy()
        ' The expected format is "Label:Column;Label:Column"; "Name:AuthorName;Town:City" gives
        ' the combo items Name and Town and the array entries AuthorName and City.
        Dim arrColName As String() = strGrdSortByColumns.Split(";"c)
        Dim strValue As String

        cboSortBy.Items.Clear()
        intCtr = 0  'Set the index value of the first item 

        ' Blank entries, such as the one left after a trailing semicolon, are skipped and do not
        ' use up an index.
        For Each strValue In arrColName
            If strValue.Trim <> "" Then
                'Add the sort by column value from the cbo
                cboSortBy.Items.Add(Mid(strValue, 1, InStr(strValue, SEPARATOR) - 1))

                'Set the corresponding sort by columns name into a string array
                strValue = Mid(strValue, InStr(strValue, SEPARATOR) + 1)
                ' The array position matches the combo item's index, which is how
                ' SortByIndexChanged maps a selection back to a column name.
                strSortByColNamesArr(intCtr) = strValue

                'Set the default sort by column (set the corresponding index value)
                If strValue = strDbSortByColumnName Then intGrdSortByIndex = intCtr
                ' When an entry's column equals DbSortByColumnName, that entry's index becomes the
                ' default applied later by SetSortBy.
                intCtr += 1
            End If
        Next
        Try
            ' Clearing the items resets the selection, and setting it again raises
            ' SelectedIndexChanged, which reloads the data sorted by the first entry; the Try
            ' covers an empty list.
            cboSortBy.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetSortBy()
        Try
            ' If the index differs from the current one, this raises SelectedIndexChanged and
            ' reloads the data sorted by that column in ascending order.
            cboSortBy.SelectedIndex = intGrdSortByIndex
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetSearch()
        Try
            txtSearch.Text = strSearchText
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the column list and filter, counts the matches to get the page count, opens the
    ''' sorted reader, and shows page 1 from a new empty cache. It is rerun from scratch for every
    ''' search, sort or order change, so any earlier pages are discarded.
    ''' </summary>
    Public Sub LoadData()
        Try
            Cursor.Current = Cursors.WaitCursor

            blnLoadingLookup = True
            ' Only named slots go into the SELECT, in slot order; a name missing from slot 0 still
            ' leaves a leading ", " before the next name.
            m_NumOfCols = 0
            'Assign columns to be viewed
            Dim strColumnsToView As String = ""
            For intCtr = 0 To NUM_OF_COLUMNS
                If strDbColumnNames(intCtr) <> Nothing Then
                    'Columns to view
                    If intCtr = 0 Then
                        strColumnsToView = strColumnsToView & strDbColumnNames(intCtr)
                    Else
                        strColumnsToView = strColumnsToView & ", " & strDbColumnNames(intCtr)
                    End If

                    'Maximum number of columns
                    m_NumOfCols = intCtr
                End If
            Next intCtr

            ' The filter is a prefix match on the sort-by column: searching "Sm" while sorting by
            ' Name gives " WHERE Name LIKE 'Sm%'".
            strWhereClause = ""
            If strDbWhereClause <> "" Then
                strWhereClause = strDbWhereClause
                If txtSearch.Text <> "" Then
                    strWhereClause = strWhereClause & " AND " & strDbSortByColumnName & " LIKE '" & GenericFunctions.ConvertSingleQuote(txtSearch.Text) & "%'"
                End If
            Else
                ' With no base clause, this branch adds the WHERE keyword itself.
                If txtSearch.Text <> "" Then
                    strWhereClause = " WHERE " & strDbSortByColumnName & " LIKE '" & GenericFunctions.ConvertSingleQuote(txtSearch.Text) & "%'"
                End If
            End If

            'load the main flexy grid
            Dim commandCount As SqlCeCommand
            'Read the total number of records
            strCommand = "SELECT count(*) FROM " & m_DbTableName & strWhereClause
            ' The count runs on the same filter as the data query, so m_NumOfPages agrees with the
            ' rows the reader will return.
            commandCount = New SqlCeCommand(strCommand, Database.dbConnection)
            m_NumOfRecords = commandCount.ExecuteScalar
            commandCount.Dispose()
            ' This is a ceiling division: 20 records give Floor(2.22) = 2, and 20 Mod 9 = 2 adds a
            ' page, making 3; 18 records give exactly 2, and 0 records give 0 pages.
            m_NumOfPages = Math.Floor(m_NumOfRecords / ROWS_PER_PAGE)           'Calculate the number of pages
            If m_NumOfRecords Mod ROWS_PER_PAGE <> 0 Then m_NumOfPages += 1

            'Read and load the data
            strCommand = "SELECT " & strColumnsToView & " FROM " & m_DbTableName & strWhereClause & " ORDER BY " & strDbSortByColumnName & " " & strDbSortOrder
            ' The same command variable is reused for the data query after the count command has
            ' been disposed.
            commandCount = New SqlCeCommand(strCommand, Database.dbConnection)
            ' The previous load's reader is closed. The new one stays open after this method
            ' returns; LoadPage pulls further rows from it as pages are requested.
            If Not m_DataReader Is Nothing Then m_DataReader.Close()
            m_DataReader = commandCount.ExecuteReader
            blnLoadingLookup = False

            ' A fresh cache together with page 1 means LoadPage will read the first nine rows from
            ' the new reader.
            m_MainArrayList = New ArrayList
            m_CurrentPage = 1
            LoadPage(m_CurrentPage)
            grdLookup.Visible = True

            ' Puts the stored search text back into the box; blnLoadingLookup has already been
            ' cleared at this point.
            txtSearch.Text = strSearchText
        Catch ex As Exception
            MsgBox(ex.Message)
            MsgBox("Unable to load the data.", MsgBoxStyle.Critical)
        Finally
            ' Runs on success and on failure, so a failed query never leaves TextChanged blocked
            ' or the wait cursor showing.
            blnLoadingLookup = False
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    'Efficient paging of records
    Private Sub LoadPage(ByVal intPage As Integer)
        ' Pages come from m_MainArrayList. Rows are read from the open reader only when the
        ' requested page starts at or beyond what the cache holds, and then at most one page's
        ' worth. This assumes pages are requested in order, as btnNext does. The method then works
        ' out each visible column's width from its longest value and binds the page.
        Dim rowData As DataRow
        Dim intRowStart As Integer = 0
        Dim intRowEnd As Integer = 0
        Dim intCtr As Integer
        Dim intWidth As Integer
        ' Used only for MeasureString and disposed before the grid is bound.
        Dim objGraphics As Graphics = grdLookup.CreateGraphics
        Dim sizeF As SizeF

        'Clear the maximum column sizes
        m_ColumnMaxWidth1 = 0
        m_ColumnMaxWidth2 = 0
        m_ColumnMaxWidth3 = 0
        m_ColumnMaxWidth4 = 0

        'Clear the maximum values
        Dim strMaxValue1 As String = ""
        Dim strMaxValue2 As String = ""
        Dim strMaxValue3 As String = ""
        Dim strMaxValue4 As String = ""

        'If list already populated then read from list
        intRowStart = (intPage - 1) * ROWS_PER_PAGE
        ' For page 2, the start is 9; if only 9 rows are cached, up to 9 more are read, and if the
        ' cache already has 18, the reader is not touched.
        If intRowStart >= m_MainArrayList.Count Then
            intCtr = 0
            ' When the reader runs out, the cache simply stays shorter, and the page shows fewer
            ' rows.
            While m_DataReader.Read
                rowData = New DataRow()
                If strDbColumnNames(0) <> Nothing Then rowData.ColumnValue1 = m_DataReader(0).ToString.Trim
                If strDbColumnNames(1) <> Nothing Then rowData.ColumnValue2 = m_DataReader(1).ToString.Trim
                If strDbColumnNames(2) <> Nothing Then rowData.ColumnValue3 = m_DataReader(2).ToString.Trim
                If strDbColumnNames(3) <> Nothing Then rowData.ColumnValue4 = m_DataReader(3).ToString.Trim
                m_MainArrayList.Add(rowData)
                intCtr += 1
                ' Stops after one page so the rest of the result set stays unread in the reader.
                If intCtr >= ROWS_PER_PAGE Then Exit While
            End While
        End If

        'Populate the page
        Dim subArray As New ArrayList
        ' The end is exclusive and capped at the cache size: 20 rows on page 3 give rows 18 to 19.
        intRowEnd = Math.Min(m_MainArrayList.Count, intRowStart + ROWS_PER_PAGE)
        If intRowStart < intRowEnd Then
            For intCtr = intRowStart To intRowEnd - 1   'Ref intRowEnd by subtracting 1
                rowData = m_MainArrayList(intCtr)
                subArray.Add(rowData)
                If strDbColumnNames(0) <> Nothing Then
                    ' Width here is a character count, not pixels; the longest string is kept for
                    ' measuring below.
                    intWidth = rowData.ColumnValue1.Length
                    If intWidth > m_ColumnMaxWidth1 Then
                        m_ColumnMaxWidth1 = intWidth
                        strMaxValue1 = rowData.ColumnValue1
                    End If
                End If

                If strDbColumnNames(1) <> Nothing Then
                    intWidth = rowData.ColumnValue2.Length
                    If intWidth > m_ColumnMaxWidth2 Then
                        m_ColumnMaxWidth2 = intWidth
                        strMaxValue2 = rowData.ColumnValue2
                    End If
                End If

                If strDbColumnNames(2) <> Nothing Then
                    intWidth = rowData.ColumnValue3.Length
                    If intWidth > m_ColumnMaxWidth3 Then
                        m_ColumnMaxWidth3 = intWidth
                        strMaxValue3 = rowData.ColumnValue3
                    End If
                End If

                If strDbColumnNames(3) <> Nothing Then
                    intWidth = rowData.ColumnValue4.Length
                    If intWidth > m_ColumnMaxWidth4 Then
                        m_ColumnMaxWidth4 = intWidth
                        strMaxValue4 = rowData.ColumnValue4
                    End If
                End If
            Next intCtr
        End If

        'Set the column widths
        If strDbColumnNames(0) <> Nothing Then
            If GrdHiddenColumn <> "0" Then
                ' "##" adds a margin of two characters' width to the longest value; hidden columns
                ' are skipped so their width stays 0.
                sizeF = objGraphics.MeasureString(strMaxValue1 & "##", grdLookup.Font)

                m_ColumnStyle1.Width = Convert.ToInt32(Math.Ceiling(sizeF.Width))
            End If
        End If

        If strDbColumnNames(1) <> Nothing Then
            If GrdHiddenColumn <> "1" Then
                sizeF = objGraphics.MeasureString(strMaxValue2 & "##", grdLookup.Font)

                m_ColumnStyle2.Width = Convert.ToInt32(Math.Ceiling(sizeF.Width))
            End If
        End If

        If strDbColumnNames(2) <> Nothing Then
            If GrdHiddenColumn <> "2" Then
                sizeF = objGraphics.MeasureString(strMaxValue3 & "##", grdLookup.Font)

                m_ColumnStyle3.Width = Convert.ToInt32(Math.Ceiling(sizeF.Width))
            End If
        End If

        If strDbColumnNames(3) <> Nothing Then
            If GrdHiddenColumn <> "3" Then
                sizeF = objGraphics.MeasureString(strMaxValue4 & "##", grdLookup.Font)

                m_ColumnStyle4.Width = Convert.ToInt32(Math.Ceiling(sizeF.Width))
            End If
        End If
        ' The graphics object comes from CreateGraphics, so it is disposed here once the measuring
        ' is done.
        objGraphics.Dispose()

        '************************************************************************
        'Finally: Populate the data
        grdLookup.DataSource = subArray
        grdLookup.Refresh()
        ' Shows the requested page against the total from LoadData, for example "Page 2 of 3".
        lblPage.Text = "Page " & intPage & " of " & m_NumOfPages
    End Sub

    ''' <summary>
    ''' Sorting goes back to the database: LoadData rebuilds the cache and returns to page 1.
    ''' </summary>
    Private Sub SortList(ByVal strOrder As String)
        'Switch the sort order
        DbSortOrder = strOrder

        'Load the data (which will then be maintained in the array list)
        LoadData()
    End Sub

    ''' <summary>
    ''' Clears the selection but leaves the caller's TextBox unchanged.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        strSelectedRecID = ""
        Me.Hide()
    End Sub

    ''' <summary>
    ''' First-time grid setup, then a data load using the caller's TextBox text as the search, then
    ''' the sort combo is filled. LoadData runs before LoadSortBy, and the combo events that follow
    ''' can reload the data again.
    ''' </summary>
    Public Sub LoadLookup()
        Me.MinimizeBox = False

        If m_TableStyle Is Nothing Then
            'Set the style of the grid
            m_TableStyle = New DataGridTableStyle
            ' "ArrayList" is the mapping name a DataGrid uses for an ArrayList data source, so
            ' this style applies to the subArray bound in LoadPage.
            m_TableStyle.MappingName = "ArrayList"

            'Define the columns to be populated as follows:

            If strDbColumnNames(0) <> Nothing Then
                m_ColumnStyle1 = New DataGridTextBoxColumn
                ' Mapping names must match the DataRow property names, or the column stays empty.
                m_ColumnStyle1.MappingName = "ColumnValue1"
                m_ColumnStyle1.HeaderText = ""

                ' Starts hidden columns at width 0 and the others at 100; LoadPage then resizes
                ' only the visible ones.
                If GrdHiddenColumn = "0" Then
                    m_ColumnStyle1.Width = 0
                Else
                    m_ColumnStyle1.Width = 100
                End If

                m_TableStyle.GridColumnStyles.Add(m_ColumnStyle1)
            End If

            If strDbColumnNames(1) <> Nothing Then
                m_ColumnStyle2 = New DataGridTextBoxColumn
                m_ColumnStyle2.MappingName = "ColumnValue2"
                m_ColumnStyle2.HeaderText = ""

                If GrdHiddenColumn = "1" Then
                    m_ColumnStyle2.Width = 0
                Else
                    m_ColumnStyle2.Width = 100
                End If

                m_TableStyle.GridColumnStyles.Add(m_ColumnStyle2)
            End If

            If strDbColumnNames(2) <> Nothing Then
                m_ColumnStyle3 = New DataGridTextBoxColumn
                m_ColumnStyle3.MappingName = "ColumnValue3"
                m_ColumnStyle3.HeaderText = ""

                If GrdHiddenColumn = "2" Then
                    m_ColumnStyle3.Width = 0
                Else
                    m_ColumnStyle3.Width = 100
                End If

                m_TableStyle.GridColumnStyles.Add(m_ColumnStyle3)
            End If

            If strDbColumnNames(3) <> Nothing Then
                m_ColumnStyle4 = New DataGridTextBoxColumn
                m_ColumnStyle4.MappingName = "ColumnValue4"
                m_ColumnStyle4.HeaderText = ""

                If GrdHiddenColumn = "3" Then
                    m_ColumnStyle4.Width = 0
                Else
                    m_ColumnStyle4.Width = 100
                End If

                m_TableStyle.GridColumnStyles.Add(m_ColumnStyle4)
            End If

            'Add to the grid
            grdLookup.TableStyles.Add(m_TableStyle)
            ' The grid is hidden while it is restyled and shown again once the font is set.
            grdLookup.Visible = False

            'Remove the cursor and column heading
            grdLookup.RowHeadersVisible = False
            grdLookup.ColumnHeadersVisible = False

            'Set the font
            grdLookup.Font = New Font(GRD_FONT_NAME, GRD_FONT_SIZE, GRD_FONT_STYLE)
            grdLookup.Visible = True

            Grid.SetBackgroundColor(grdLookup, Color.White)
            ' Paging uses the Prev and Next buttons, so the vertical scroll bar is hidden.
            Grid.HideVScrollBar(grdLookup)

            'Set the sort order images
            picSortOrderAsc.Visible = True
            picSortOrderDesc.Visible = False

            'Close the input panel
            iplSIP.Enabled = False

            'Set the 'About' properties
            With aboutFrm
                ' Only these four About values are passed on; AppCopyright and AppWebSite are kept
                ' but not copied here.
                .AppName = strAppName
                .AppLogo = imgAppLogo
                .AppVersion = strAppVersion
                .AppExecutable = strAppExecutable
            End With
        End If

        'Load the data
        txtSearch.Text = Trim(ctrTextBox.Text)
        ' The search text comes from the caller's field, so the lookup opens filtered by what was
        ' typed there.
        strSearchText = txtSearch.Text
        LoadData()

        'Populate the sort by dropdown (store the vaues into an array) and get the index value of the default sort by column
        blnLoadingLookup = True
        ' The flag is set around the combo setup so that search-box changes during it do not
        ' reload the data.
        LoadSortBy()

        'Set the sort by (set the default sort according to the index value)
        SetSortBy()
        blnLoadingLookup = False
    End Sub

    Private Sub Lookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds the shared edit menu to this form's main menu at the default position.
        EditMenu.CreateMenu(Me, mnuMain, EditMenu.DFLT_EDIT_MENU_POSITION)
    End Sub

    Private Sub picSortOrderAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSortOrderAsc.Click
        ' The visible picture shows the current order, so tapping the ascending one switches to
        ' descending.
        picSortOrderAsc.Visible = False
        picSortOrderDesc.Visible = True

        'Sort the records and re-load the data grid
        SortList("d")                                           'Sort descending
    End Sub

    Private Sub picSortOrderDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSortOrderDesc.Click
        ' Tapping the descending picture switches back to ascending.
        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True

        'Sort the records and re-load the data grid
        SortList("a")                                           'Sort ascending
    End Sub

    Private Sub cboSortBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSortBy.SelectedIndexChanged
        SortByIndexChanged()
    End Sub

    Public Sub SortByIndexChanged()
        ' Clearing the list leaves no entry selected, and then there is no column to sort by.
        If cboSortBy.SelectedIndex = -1 Then Exit Sub
        ' Picking a new column always resets to ascending order, both in the pictures and in
        ' SortList.
        DbSortByColumnName = strSortByColNamesArr(cboSortBy.SelectedIndex)

        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True

        'Sort the records and re-load the data grid
        SortList("a")
    End Sub

    'Return the selected record ID 
    Private Sub grdLookup_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdLookup.MouseUp
        ' The row is highlighted before the key is read and the form is hidden.
        Grid.HighlightRow(grdLookup, e)

        ' Cleared first, so an exception before any value is read leaves the selection empty.
        strSelectedRecID = ""
        Try
            ' A single ID column takes priority; the compound key is used only when GrdIDColumn is
            ' empty.
            If strGrdIDColumn <> "" Then
                'Read and return the primary key value in the textbox
                strSelectedRecID = grdLookup.Item(grdLookup.CurrentCell.RowNumber, CType(strGrdIDColumn, Integer))
            Else
                'Read the column array and return the primary key value in the textbox

                'First column of the primary key

                If MultiKeyColumns(0) Then
                    ' A non-zero entry counts as True, so unused key slots are skipped; the
                    ' 1-based number becomes a 0-based grid column.
                    strSelectedRecID = grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(0) - 1)
                End If

                'Successive column values of the primary key
                If MultiKeyColumns(1) Then
                    ' Key parts are joined with Chr(138), placed only between non-empty parts, so
                    ' keys 12 and 7 give "12", Chr(138), "7".
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(1) - 1)
                End If

                'Successive column values of the primary key
                If MultiKeyColumns(2) Then
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(2) - 1)
                End If

                'Successive column values of the primary key
                If MultiKeyColumns(3) Then
                    If strSelectedRecID <> "" Then strSelectedRecID = strSelectedRecID & Chr(138)
                    strSelectedRecID = strSelectedRecID & grdLookup.Item(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(3) - 1)
                End If

            End If
            'Return the value selected to the main data input form 
            ctrTextBox.Text = strSelectedRecID
        Catch ex As Exception
            'No data has been selected 
        End Try

        'Terminate the lookup 
        Me.Hide()
    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        ' Showing the input panel triggers iplSIP_EnabledChanged, which moves the controls for it.
        iplSIP.Enabled = True
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        ' Only changes made by the user reload the data; each keystroke starts a new count and
        ' query.
        If Not blnLoadingLookup Then
            strSearchText = txtSearch.Text
            LoadData()
        End If
    End Sub

    Private Sub iplSIP_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iplSIP.EnabledChanged
        If iplSIP.Enabled Then
            ' When the panel is on, the grid shrinks from 196 to 116 and the controls below it
            ' move up by about 80 pixels to match.
            grdLookup.Height = 116
            btnPrev.Top = 144
            btnNext.Top = 144
            lblPage.Top = 146
            lblLookup.Top = 166
            txtSearch.Top = 164
            btnBack.Top = 164
        Else
            ' These are the full-height positions, also used after LoadLookup disables the panel.
            grdLookup.Height = 196
            btnPrev.Top = 224
            btnNext.Top = 224
            lblPage.Top = 226
            lblLookup.Top = 248
            txtSearch.Top = 244
            btnBack.Top = 244
        End If
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' The About form is created once with this form and refreshed before each display.
        aboutFrm.LoadAbout()
        aboutFrm.Show()
    End Sub

    Private Sub Lookup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is cancelled and the form is hidden, so the instance, its grid styles and its
        ' open reader survive for the next LoadLookup.
        e.Cancel = True
        Me.Hide()

    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        ' Clamped at page 1; earlier pages always come from the cache.
        m_CurrentPage = Math.Max(m_CurrentPage - 1, 1)
        LoadPage(m_CurrentPage)
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Clamped at m_NumOfPages; each step forward reads at most one new page from the reader.
        m_CurrentPage = Math.Min(m_CurrentPage + 1, m_NumOfPages)
        LoadPage(m_CurrentPage)
    End Sub

End Class
