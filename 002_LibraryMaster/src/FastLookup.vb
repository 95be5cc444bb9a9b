' Shows a reusable lookup form. It lists up to four columns of one SQL Server Compact table in a
' grid, filters by a prefix of the current sort column, and lets the user switch the sort column
' and direction. When a row is tapped, it writes that row's key into a caller's text box. The
' caller sets the Db*, Grd*, key and TextBoxControl properties, then calls LoadLookup, which
' builds the grid column styles once and runs LoadData, LoadSortBy and SetSortBy in that order.
' LoadData rebuilds the query from the shared fields on each search keystroke, sort change or
' direction toggle. Closing only hides the form, so its settings and search text survive between
' uses.
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports Microsoft.VisualBasic.Strings
Public Class FastLookup

    ''' <summary>
    ''' Applied to the grid in LoadLookup; LoadData measures column widths in the grid's font, so
    ''' sizing follows these settings.
    ''' </summary>
    Private Const GRD_FONT_NAME As String = "Tahoma"
    Private Const GRD_FONT_SIZE As Double = 9
    Private Const GRD_FONT_STYLE As FontStyle = FontStyle.Regular
    Private Const NUM_OF_COLUMNS As Integer = 4
    ''' <summary>
    ''' Divides each GrdSortByColumns entry into its combo label on the left and its database column
    ''' on the right, e.g. "Title:BookTitle".
    ''' </summary>
    Private Const SEPARATOR As String = ":"

    Private objGrid As New Grid
    Private objDb As New Database
    Private objReader As SqlCeDataReader
    ''' <summary>
    ''' Built once by LoadLookup; the Nothing check there keeps later calls from adding a second
    ''' style to the grid.
    ''' </summary>
    Private m_TableStyle As DataGridTableStyle = Nothing
    ''' <summary>
    ''' Created only when the matching column name is set; LoadData sets its Width, so LoadLookup
    ''' must run before LoadData.
    ''' </summary>
    Private m_ColumnStyle1 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle2 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle3 As DataGridTextBoxColumn = Nothing
    Private m_ColumnStyle4 As DataGridTextBoxColumn = Nothing
    ''' <summary>
    ''' Longest trimmed character count seen per column in the last LoadData; the longest sample
    ''' string, not this count, is what gets measured for pixel width.
    ''' </summary>
    Private m_ColumnMaxWidth1 As Integer
    Private m_ColumnMaxWidth2 As Integer
    Private m_ColumnMaxWidth3 As Integer
    Private m_ColumnMaxWidth4 As Integer
    ''' <summary>
    ''' Set by LoadData to the highest index among the set column names.
    ''' </summary>
    Private m_NumOfCols As Integer
    Private m_EOF As Boolean

    Private strDbName As String
    Private strDbTableName As String
    ''' <summary>
    ''' Five slots, indexes 0 to 4, behind DbColumnName1 to DbColumnName5; a Nothing slot is left
    ''' out of the SELECT list and gets no grid column.
    ''' </summary>
    Private strDbColumnNames(NUM_OF_COLUMNS) As String
    ''' <summary>
    ''' Used both in ORDER BY and as the target of the prefix search, so typing always filters on
    ''' the column currently sorted by.
    ''' </summary>
    Private strDbSortByColumnName As String
    ''' <summary>
    ''' Inserted verbatim after the table name, so a non-empty value must carry its own WHERE
    ''' keyword; the search condition is appended with AND.
    ''' </summary>
    Private strDbWhereClause As String
    Private strDbSortOrder As String

    Private strGrdSortByColumns As String
    ''' <summary>
    ''' Combo index selected by SetSortBy; LoadSortBy overwrites it with the entry whose column
    ''' matches DbSortByColumnName.
    ''' </summary>
    Private intGrdSortByIndex As Integer
    Private strGrdHiddenColumn As String
    ''' <summary>
    ''' Zero-based grid column index, held as text, whose cell becomes the selected ID; Nothing or
    ''' empty switches selection to MultiKeyColumns.
    ''' </summary>
    Private strGrdIDColumn As String

    Private strSelectedRecID As String
    Private ctrTextBox As TextBox
    Private strWhereClause As String
    Private strCommand As String
    Private strSearchText As String
    ''' <summary>
    ''' Loop counter shared by LoadSortBy and LoadData; LoadSortBy also uses it to count the entries
    ''' it stores.
    ''' </summary>
    Private intCtr As Integer
    ''' <summary>
    ''' True while LoadData runs, so the reload handlers do nothing; LoadData sets txtSearch.Text
    ''' itself, which would otherwise start a nested load through TextChanged.
    ''' </summary>
    Private blnLoadingLookup As Boolean
    ''' <summary>
    ''' Six slots, 0 to 5, holding the database column behind each combo entry in combo order, so at
    ''' most six sort entries fit.
    ''' </summary>
    Private strSortByColNamesArr(NUM_OF_COLUMNS + 1) As String
    ''' <summary>
    ''' Four one-based grid column numbers forming a composite key; 0 marks an unused slot.
    ''' </summary>
    Private MultiKeyColumns(NUM_OF_COLUMNS - 1) As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Property DbName() As String
        Get
            Return strDbName
        End Get
        Set(ByVal Value As String)
            strDbName = Value
        End Set
    End Property

    Property DbTableName() As String
        Get
            Return strDbTableName
        End Get
        Set(ByVal Value As String)
            strDbTableName = Value
        End Set
    End Property

    Property DbColumnName1() As String
        Get
            Return strDbColumnNames(0)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(0) = Value
        End Set
    End Property

    Property DbColumnName2() As String
        Get
            Return strDbColumnNames(1)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(1) = Value
        End Set
    End Property

    Property DbColumnName3() As String
        Get
            Return strDbColumnNames(2)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(2) = Value
        End Set
    End Property

    Property DbColumnName4() As String
        Get
            Return strDbColumnNames(3)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(3) = Value
        End Set
    End Property

    Property DbColumnName5() As String
        Get
            Return strDbColumnNames(4)
        End Get
        Set(ByVal Value As String)
            strDbColumnNames(4) = Value
        End Set
    End Property

    Property DbSortByColumnName() As String
        Get
            Return strDbSortByColumnName
        End Get
        Set(ByVal Value As String)
            strDbSortByColumnName = Value
        End Set
    End Property

    Property DbWhereClause() As String
        Get
            Return strDbWhereClause
        End Get
        Set(ByVal Value As String)
            strDbWhereClause = Value
        End Set
    End Property

    Property DbSortOrder() As String
        Get
            Return strDbSortOrder
        End Get
        Set(ByVal Value As String)
            ' Only "d" gives descending; any other value becomes ASC. Until this is set the field
            ' is Nothing and ORDER BY gets no direction.
            If Value = "d" Then
                strDbSortOrder = "DESC"
            Else
                strDbSortOrder = "ASC"
            End If
        End Set
    End Property

    Property GrdSortByColumns() As String
        Get
            Return strGrdSortByColumns
        End Get
        Set(ByVal Value As String)
            strGrdSortByColumns = Value
        End Set
    End Property

    Property GrdSortByIndex() As Integer
        Get
            Return intGrdSortByIndex
        End Get
        Set(ByVal Value As Integer)
            intGrdSortByIndex = Value
        End Set
    End Property

    Property GrdHiddenColumn() As String
        Get
            Return strGrdHiddenColumn
        End Get
        Set(ByVal Value As String)
            strGrdHiddenColumn = Value
        End Set
    End Property

    Property GrdIDColumn() As String
        Get
            Return strGrdIDColumn
        End Get
        Set(ByVal Value As String)
            strGrdIDColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes one-based grid column numbers, 0 for unused, and clears GrdIDColumn so
    ''' grdLookup_MouseUp builds the ID from these columns. Example: (1, 3, 0, 0) joins the first
    ''' and third cells of the tapped row.
    ''' </summary>
    Sub MultiFieldKeyColumnId(ByVal column0 As Integer, ByVal column1 As Integer, ByVal column2 As Integer, ByVal column3 As Integer)
        MultiKeyColumns(0) = column0
        MultiKeyColumns(1) = column1
        MultiKeyColumns(2) = column2
        MultiKeyColumns(3) = column3
        strGrdIDColumn = ""
    End Sub

    Property SearchText() As String
        Get
            Return strSearchText
        End Get
        Set(ByVal Value As String)
            strSearchText = Value
        End Set
    End Property

    ''' <summary>
    ''' Key of the last tapped row, or "" after Back; the caller reads it once the form hides.
    ''' </summary>
    Property SelectedRecID() As String
        Get
            Return strSelectedRecID
        End Get
        Set(ByVal Value As String)
            strSelectedRecID = Value
        End Set
    End Property

    ''' <summary>
    ''' Receives the selected ID on a row tap; Back leaves it unchanged.
    ''' </summary>
    Property TextBoxControl() As System.Windows.Forms.TextBox
        Get
            Return ctrTextBox
        End Get
        Set(ByVal Value As System.Windows.Forms.TextBox)
            ctrTextBox = Value
        End Set
    End Property

    Private myTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Filled by LoadLookup from the App* fields, so values set after LoadLookup reach it only on
    ''' the next LoadLookup call.
    ''' </summary>
    Private aboutFrm As New About
    Private strAppName As String
    Private imgAppLogo As System.Drawing.Image
    Private strAppVersion As String
    Private strAppExecutable As String
    Private strAppCopyright As String
    Private strAppWebSite As String

    Property AppName() As String
        Get
            Return strAppName
        End Get
        Set(ByVal Value As String)
            strAppName = Value
        End Set
    End Property

    Property AppLogo() As System.Drawing.Image
        Get
            Return imgAppLogo
        End Get
        Set(ByVal Value As System.Drawing.Image)
            imgAppLogo = Value
        End Set
    End Property

    Property AppVersion() As String
        Get
            Return strAppVersion
        End Get
        Set(ByVal Value As String)
            strAppVersion = Value
        End Set
    End Property

    Property AppExecutable() As String
        Get
            Return strAppExecutable
        End Get
        Set(ByVal Value As String)
            strAppExecutable = Value
        End Set
    End Property

    Property AppCopyright() As String
        Get
            Return strAppCopyright
        End Get
        Set(ByVal Value As String)
            strAppCopyright = Value
        End Set
    End Property

    Property AppWebSite() As String
        Get
            Return strAppWebSite
        End Get
        Set(ByVal Value As String)
            strAppWebSite = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the sort combo from GrdSortByColumns, a ";"-separated list of "label:column" pairs,
    ''' storing each column in strSortByColNamesArr at its combo index. Example:
    ''' "Title:BookTitle;Author:AuthorName;" gives entries Title and Author; if DbSortByColumnName
    ''' is AuthorName, intGrdSortByIndex becomes 1. Each non-blank item needs the separator, since
    ''' the label length is its position minus one.
    ''' </summary>
    Private Sub LoadSortBy()
        Dim arr() As String

        ' Split the column list
        arr = strGrdSortByColumns.Split(";"c)
        ' Clear the Combobox
        cboSortBy.Items.Clear()
        ' Advanced only for stored items, so blank items leave no gap between combo index and
        ' array index.
        intCtr = 0
        ' Parse each item in the array
        For Each ListItem As String In arr
            ' Skip blank items
            If ListItem.Trim = "" Then
            Else
                ' Load the combobox
                cboSortBy.Items.Add(Mid(ListItem, 1, InStr(ListItem, SEPARATOR) - 1))

                ' Load the array containing the Sort By columns
                Dim colStr As String = Mid(ListItem, InStr(ListItem, SEPARATOR) + 1)
                strSortByColNamesArr(intCtr) = colStr
                ' Exact string match; if no entry matches, intGrdSortByIndex keeps its earlier
                ' value.
                If colStr = strDbSortByColumnName Then
                    intGrdSortByIndex = intCtr
                End If
                intCtr = intCtr + 1
            End If
        Next
        Try
            ' Raises SelectedIndexChanged; LoadData has already cleared blnLoadingLookup, so this
            ' reloads ascending by the first entry. An empty combo throws here and the error is
            ' ignored.
            cboSortBy.SelectedIndex = 0
        Catch Ex As Exception
        End Try
    End Sub

    Public Sub SetSortBy()
        Try
            ' Any index other than the current one triggers another reload through
            ' SelectedIndexChanged; an index past the last entry throws and is ignored, leaving
            ' the first entry selected.
            cboSortBy.SelectedIndex = intGrdSortByIndex
        Catch Ex As Exception
        End Try
    End Sub

    Public Sub SetSearch()
        Try
            ' When the lookup is not loading, TextChanged then reloads the data with this text.
            txtSearch.Text = strSearchText
        Catch Ex As Exception
        End Try
    End Sub

    Public Sub LoadData()
        Dim g As Graphics
        Dim dbCmd As SqlCeCommand
        Dim dbDataRow As DataRow
        Dim dbDataRows As ArrayList
        Dim numChars As Integer
        Dim maxChars1 As String = ""
        Dim maxChars2 As String = ""
        Dim maxChars3 As String = ""
        Dim maxChars4 As String = ""
        Dim strColumns As String
        Dim strSql As String
        Dim strWhere As String

        Try
            g = grdLookup.CreateGraphics
            grdLookup.DataSource = Nothing
            grdLookup.Refresh()
            blnLoadingLookup = True
            m_EOF = False
            m_NumOfCols = 0
            strColumns = ""
            ' Check which columns are not null
            For intCtr = 0 To NUM_OF_COLUMNS
                ' Nothing and "" both compare equal to Nothing here, so empty names are skipped.
                ' Only index 0 is added without a leading comma, so DbColumnName1 is expected
                ' whenever any other name is set.
                If Not strDbColumnNames(intCtr) = Nothing Then
                    If intCtr = 0 Then
                        strColumns = strColumns & strDbColumnNames(intCtr)
                    Else
                        strColumns = strColumns & ", " & strDbColumnNames(intCtr)
                    End If
                    m_NumOfCols = intCtr
                End If
            Next
            ' Restores the saved search after reopening; from here the box, not the field, drives
            ' the filter.
            txtSearch.Text = strSearchText

            strWhere = ""
            If Not strDbWhereClause = "" Then
                strWhere = strDbWhereClause
                If Not txtSearch.Text = "" Then
                    strWhere = strWhere & " AND " & strDbSortByColumnName & " LIKE @SearchText"
                End If
            Else
                If Not txtSearch.Text = "" Then
                    strWhere = " WHERE " & strDbSortByColumnName & " LIKE @SearchText"
                End If
            End If
            strSql = "SELECT " & strColumns & " FROM " & strDbTableName & strWhere & " ORDER BY " & strDbSortByColumnName & " " & strDbSortOrder

            ' Fill the datagrid
            dbCmd = New SqlCeCommand(strSql, Database.dbConnection)
            If Not txtSearch.Text = "" Then
                ' Passed as a parameter with "%" appended, so the input matches as a prefix
                ' instead of being built into the SQL text.
                dbCmd.Parameters.Add(New SqlCeParameter("@SearchText", txtSearch.Text & "%"))
            End If
            objReader = dbCmd.ExecuteReader

            ' Reset so each load sizes columns from its own rows only.
            m_ColumnMaxWidth1 = 0
            m_ColumnMaxWidth2 = 0
            m_ColumnMaxWidth3 = 0
            m_ColumnMaxWidth4 = 0

            dbDataRows = New ArrayList
            While objReader.Read()
                dbDataRow = New DataRow
                If Not strDbColumnNames(0) = Nothing Then
                    ' Fields are read by position in SELECT order; ToString turns a database null
                    ' into "", and trimming keeps padding out of both display and width count.
                    dbDataRow.ColumnValue1 = objReader(0).ToString.Trim
                    numChars = dbDataRow.ColumnValue1.Length
                    ' Strictly greater, so the first of equally long values is kept; with no rows
                    ' the sample stays "" and the column fits only the two pad spaces.
                    If numChars > m_ColumnMaxWidth1 Then
                        m_ColumnMaxWidth1 = numChars
                        maxChars1 = dbDataRow.ColumnValue1
                    End If
                End If
                If Not strDbColumnNames(1) = Nothing Then
                    dbDataRow.ColumnValue2 = objReader(1).ToString.Trim
                    numChars = dbDataRow.ColumnValue2.Length
                    If numChars > m_ColumnMaxWidth2 Then
                        m_ColumnMaxWidth2 = numChars
                        maxChars2 = dbDataRow.ColumnValue2
                    End If
                End If
                If Not strDbColumnNames(2) = Nothing Then
                    dbDataRow.ColumnValue3 = objReader(2).ToString.Trim
                    numChars = dbDataRow.ColumnValue3.Length
                    If numChars > m_ColumnMaxWidth3 Then
                        m_ColumnMaxWidth3 = numChars
                        maxChars3 = dbDataRow.ColumnValue3
                    End If
                End If
                If Not strDbColumnNames(3) = Nothing Then
                    dbDataRow.ColumnValue4 = objReader(3).ToString.Trim
                    numChars = dbDataRow.ColumnValue4.Length
                    If numChars > m_ColumnMaxWidth4 Then
                        m_ColumnMaxWidth4 = numChars
                        maxChars4 = dbDataRow.ColumnValue4
                    End If
                End If
                dbDataRows.Add(dbDataRow)
            End While
            objReader.Close()

            ' Set column widths
            Dim stringWidth As SizeF

            ' A hidden column is skipped so it keeps the width 0 from LoadLookup.
            If Not strDbColumnNames(0) = Nothing And Not GrdHiddenColumn = "0" Then
                ' Measures the longest value plus two spaces in the grid font and rounds up, e.g.
                ' 57.3 pixels becomes width 58.
                stringWidth = g.MeasureString(maxChars1 & "  ", grdLookup.Font)
                m_ColumnStyle1.Width = Convert.ToInt32(Math.Ceiling(stringWidth.Width))
            End If

            If Not strDbColumnNames(1) = Nothing And Not GrdHiddenColumn = "1" Then
                stringWidth = g.MeasureString(maxChars2 & "  ", grdLookup.Font)
                m_ColumnStyle2.Width = Convert.ToInt32(Math.Ceiling(stringWidth.Width))
            End If

            If Not strDbColumnNames(2) = Nothing And Not GrdHiddenColumn = "2" Then
                stringWidth = g.MeasureString(maxChars3 & "  ", grdLookup.Font)
                m_ColumnStyle3.Width = Convert.ToInt32(Math.Ceiling(stringWidth.Width))
            End If

            If Not strDbColumnNames(3) = Nothing And Not GrdHiddenColumn = "3" Then
                stringWidth = g.MeasureString(maxChars4 & "  ", grdLookup.Font)
                m_ColumnStyle4.Width = Convert.ToInt32(Math.Ceiling(stringWidth.Width))
            End If
            g.Dispose()

            ' Bound after the widths are set; the style's "ArrayList" mapping and ColumnValue
            ' mappings match this list and its row objects.
            grdLookup.DataSource = dbDataRows
            grdLookup.Refresh()
        Catch Ex As Exception
            MsgBox("Unable to load the data.", MsgBoxStyle.Critical)
        Finally
            ' Cleared even after a failure, so typing and sort changes keep reloading.
            blnLoadingLookup = False
        End Try
    End Sub

    ''' <summary>
    ''' Goes through DbSortOrder, so "d" means descending and anything else ascending; then reloads
    ''' with the current column and search.
    ''' </summary>
    Private Sub SortList(ByVal strOrder As String)
        DbSortOrder = strOrder
        LoadData()
    End Sub

    ''' <summary>
    ''' Hides without touching the caller's text box, so the caller sees an empty SelectedRecID.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Blank out the selected record
        strSelectedRecID = ""
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Call after the Db and Grd properties are set. Column styles reflect the column names present
    ''' at the first call only, because the style is reused afterwards; font, header and scroll-bar
    ''' settings are reapplied every time.
    ''' </summary>
    Public Sub LoadLookup()
        'Clear the minimize box
        Me.MinimizeBox = False

        ' Create the datagrid control for searches
        If m_TableStyle Is Nothing Then
            m_TableStyle = New DataGridTableStyle
            ' Matches the type name of the ArrayList bound in LoadData, which is how the grid
            ' picks this style.
            m_TableStyle.MappingName = "ArrayList"

            If Not strDbColumnNames(0) = Nothing Then
                m_ColumnStyle1 = New DataGridTextBoxColumn
                m_ColumnStyle1.MappingName = "ColumnValue1"
                m_ColumnStyle1.HeaderText = ""
                ' Compared as text, so GrdHiddenColumn must be "0" to "3" to hide a column; width
                ' 0 hides the cell while the row still holds its value.
                If GrdHiddenColumn = "0" Then
                    m_ColumnStyle1.Width = 0
                Else
                    ' Starting width; LoadData replaces it with a measured width for visible
                    ' columns.
                    m_ColumnStyle1.Width = 100
                End If
                m_TableStyle.GridColumnStyles.Add(m_ColumnStyle1)
            End If

            If Not strDbColumnNames(1) = Nothing Then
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

            If Not strDbColumnNames(2) = Nothing Then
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

            If Not strDbColumnNames(3) = Nothing Then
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

            grdLookup.TableStyles.Add(m_TableStyle)
        End If

        grdLookup.RowHeadersVisible = False
        grdLookup.ColumnHeadersVisible = False
        grdLookup.Font = New Font(GRD_FONT_NAME, GRD_FONT_SIZE, GRD_FONT_STYLE)
        Grid.SetBackgroundColor(grdLookup, Color.White)
        Grid.HideVScrollBar(grdLookup)
        grdLookup.Visible = True
        ' Runs before LoadSortBy, so the first query uses the caller's DbSortByColumnName and
        ' DbSortOrder before the combo selection reloads ascending.
        LoadData()
        ' Selecting the sort entries reloads the list, sorted ascending by the entry selected.
        LoadSortBy()
        SetSortBy()

        With aboutFrm
            .AppName = strAppName
            .AppLogo = imgAppLogo
            .AppVersion = strAppVersion
            .AppExecutable = strAppExecutable
        End With
    End Sub

    Private Sub Lookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Add Edit menu
        EditMenu.CreateMenu(Me, mnuMain, EditMenu.DFLT_EDIT_MENU_POSITION)
    End Sub

    ''' <summary>
    ''' The visible picture shows the current direction; tapping the ascending one swaps pictures
    ''' and reloads descending.
    ''' </summary>
    Private Sub picSortOrderAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSortOrderAsc.Click
        picSortOrderAsc.Visible = False
        picSortOrderDesc.Visible = True
        SortList("d")
    End Sub

    ''' <summary>
    ''' Mirror of the ascending handler: swaps back and reloads ascending.
    ''' </summary>
    Private Sub picSortOrderDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSortOrderDesc.Click
        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True
        SortList("a")
    End Sub

    Private Sub cboSortBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSortBy.SelectedIndexChanged
        If Not blnLoadingLookup Then
            SortByIndexChanged()
        End If
    End Sub

    ''' <summary>
    ''' Public so callers can apply a combo change themselves; maps the entry to its database column
    ''' through strSortByColNamesArr.
    ''' </summary>
    Public Sub SortByIndexChanged()
        ' Changing the sort column always restarts in ascending order.
        ' Clearing the list leaves no entry selected, and then there is no column to sort by.
        If cboSortBy.SelectedIndex = -1 Then Exit Sub
        ' This also becomes the column the search filter applies to.
        DbSortByColumnName = strSortByColNamesArr(cboSortBy.SelectedIndex)
        picSortOrderDesc.Visible = False
        picSortOrderAsc.Visible = True
        SortList("a")
    End Sub

    ''' <summary>
    ''' Sets SelectedRecID from the tapped row, copies it into the caller's text box and hides the
    ''' form. With GrdIDColumn set, that zero-based cell is the ID; otherwise MultiKeyColumns cells
    ''' are joined with Chr(138). Example: keys (1, 3, 0, 0) and cells "A12" and "7" in columns 0
    ''' and 2 give "A12" &amp; Chr(138) &amp; "7".
    ''' </summary>
    Private Sub grdLookup_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdLookup.MouseUp
        Grid.HighlightRow(grdLookup, e)
        strSelectedRecID = ""
        Try
            ' Nothing compares equal to "" in VB, so an unset GrdIDColumn takes the multi-key
            ' branch.
            If Not strGrdIDColumn = "" Then
                strSelectedRecID = grdLookup(grdLookup.CurrentCell.RowNumber, CInt(strGrdIDColumn))
            Else
                If MultiKeyColumns(0) <> 0 Then
                    strSelectedRecID = grdLookup(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(0) - 1) 'A zero-based table column value
                End If
                If MultiKeyColumns(1) <> 0 Then
                    ' The separator follows only a non-empty part, so an empty first key value
                    ' adds no leading Chr(138).
                    If strSelectedRecID <> "" Then
                        strSelectedRecID = strSelectedRecID & Chr(138)
                    End If
                    strSelectedRecID = strSelectedRecID & grdLookup(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(1) - 1) 'A zero-based table column value
                End If
                If MultiKeyColumns(2) <> 0 Then
                    If strSelectedRecID <> "" Then
                        strSelectedRecID = strSelectedRecID & Chr(138)
                    End If
                    strSelectedRecID = strSelectedRecID & grdLookup(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(2) - 1) 'A zero-based table column value
                End If
                If MultiKeyColumns(3) <> 0 Then
                    If strSelectedRecID <> "" Then
                        strSelectedRecID = strSelectedRecID & Chr(138)
                    End If
                    strSelectedRecID = strSelectedRecID & grdLookup(grdLookup.CurrentCell.RowNumber, MultiKeyColumns(3) - 1) 'A zero-based table column value
                End If
            End If
            ' Errors such as no current cell, non-numeric GrdIDColumn or no text box are ignored,
            ' and the form still hides.
            ctrTextBox.Text = strSelectedRecID
        Catch Ex As Exception
        End Try
        Me.Hide()
    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        ' Enabling the input panel raises EnabledChanged, which shrinks the grid to make room.
        iplSIP.Enabled = True
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        If Not blnLoadingLookup Then
            ' Saved so the search survives hiding and reopening; each keystroke runs a new query.
            strSearchText = txtSearch.Text
            LoadData()
        End If
    End Sub

    Private Sub iplSIP_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iplSIP.EnabledChanged
        If iplSIP.Enabled Then
            ' With the panel up the grid loses 80 pixels (212 to 132) and the search row moves up
            ' the same 80.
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

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ' Uses the values copied in LoadLookup.
        aboutFrm.LoadAbout()
        aboutFrm.Show()
    End Sub

    Private Sub Lookup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancels the close and hides instead, keeping the instance and its grid style for the
        ' next LoadLookup.
        e.Cancel = True
        Me.Hide()
    End Sub

End Class
