' Sizes the columns of a DataGrid to fit its data and handles clicks and child scroll bars.
' AdjustColsWidth installs a new table style for the named table and sets each column's width with
' GetLongestField, which measures every cell's text in the grid font. It then gives the last
' column any width left over once the visible vertical scroll bar, found by GetVScrollBarWidth, is
' taken off. The scroll-bar helpers find scroll bars among the control's direct children by exact
' type.
Imports System.Reflection


Public Class Grid
    Public Shared Sub SetBackgroundColor(ByVal dg As DataGrid, ByVal clr As Color)
        ' Colours the grid's area that no row covers.
        dg.BackgroundColor = clr
    End Sub
    ''' <summary>
    ''' Only a hit on a data cell moves the current cell and selects its row; clicks on headers or
    ''' empty grid area leave the selection unchanged.
    ''' </summary>
    Public Shared Sub HighlightRow(ByVal dg As DataGrid, ByVal e As MouseEventArgs)
        Dim myHitTest As DataGrid.HitTestInfo
        myHitTest = dg.HitTest(e.X, e.Y)
        If myHitTest.Type = DataGrid.HitTestType.Cell Then
            dg.CurrentCell = New DataGridCell(myHitTest.Row, myHitTest.Column)
            dg.Select(myHitTest.Row)
        End If
    End Sub
    ''' <summary>
    ''' Returns the width of the first child whose type is exactly VScrollBar if it is visible, else
    ''' 0; with no such child the function returns the default Integer value 0.
    ''' </summary>
    Public Shared Function GetVScrollBarWidth(ByVal aControl As Control) As Integer
        Dim aCtrl As Control
        For Each aCtrl In aControl.Controls
            If aCtrl.GetType() Is GetType(VScrollBar) Then
                If aCtrl.Visible Then
                    GetVScrollBarWidth = aCtrl.Width
                    Exit Function
                Else
                    GetVScrollBarWidth = 0
                    Exit Function
                End If
            End If
        Next
    End Function
    Public Shared Sub HideHScrollBar(ByVal aControl As Control)
        Dim aCtrl As Control
        For Each aCtrl In aControl.Controls
            If aCtrl.GetType() Is GetType(HScrollBar) Then
                aCtrl.Visible = False
            End If
        Next
    End Sub
    Public Shared Sub HideVScrollBar(ByVal aControl As Control)
        Dim aCtrl As Control
        For Each aCtrl In aControl.Controls
            If aCtrl.GetType() Is GetType(VScrollBar) Then
                aCtrl.Visible = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Result is the widest cell text, rounded up to whole pixels, plus the width of two spaces: a
    ''' widest text of 57.3 gives 58, a padding of 7.6 gives 8, so 66. Header text is not measured,
    ''' and a table with no rows yields the padding alone.
    ''' </summary>
    Public Shared Function GetLongestField(ByVal dg As DataGrid, ByVal ds As DataSet, ByVal tableName As String, ByVal columnName As String) As Integer
        Dim maxWidth As Integer
        Dim paddingWidth As Integer
        Dim loopNdx, columnWidth, rowCount As Integer
        Dim aString As String
        Dim aGraphics As Drawing.Graphics

        maxWidth = 0
        rowCount = ds.Tables(tableName).Rows.Count
        aString = ""
        columnWidth = 0

        aGraphics = dg.CreateGraphics()
        paddingWidth = Math.Ceiling(aGraphics.MeasureString("  ", dg.Font).Width)

        For loopNdx = 0 To rowCount - 1
            aString = ds.Tables(tableName).Rows(loopNdx).Item(columnName).ToString()
            columnWidth = Math.Ceiling(aGraphics.MeasureString(aString, dg.Font).Width)
            If columnWidth > maxWidth Then
                maxWidth = columnWidth
            End If
        Next

        aGraphics.Dispose()
        GetLongestField = maxWidth + paddingWidth
    End Function
    Public Shared Sub AdjustColsWidth(ByVal dg As DataGrid, ByVal ds As DataSet, ByVal strMappingName As String)
        Dim orinColumnWidth As Integer
        Dim numCols As Integer = ds.Tables(strMappingName).Columns.Count
        Dim numRows As Integer = ds.Tables(strMappingName).Rows.Count
        Dim ndx As Integer
        Dim myDataGridTableStyle As DataGridTableStyle
        Dim orinColumnsWidth As Integer
        Dim orinGridWidth As Integer
        Dim orinVScrollBarWidth As Integer
        Dim gridWidth As Integer
        orinColumnWidth = 0
        myDataGridTableStyle = New DataGridTableStyle()
        orinVScrollBarWidth = 0
        orinColumnsWidth = 0
        orinGridWidth = 0
        ' Set each DataGridTableStyle
        ' mapping name to the correct mapping name so the
        ' corresponding column styles get created successfully.
        myDataGridTableStyle.MappingName = strMappingName

        ' Clearing first makes this the grid's only table style, so the lookup by mapping name
        ' below finds it.
        dg.TableStyles.Clear()
        dg.TableStyles.Add(myDataGridTableStyle)
        For ndx = 0 To numCols - 1
            orinColumnWidth = GetLongestField(dg, ds, strMappingName, ds.Tables(strMappingName).Columns(ndx).ColumnName.ToString())
            dg.TableStyles.Item(strMappingName).GridColumnStyles(ndx).Width = orinColumnWidth
            orinColumnsWidth = orinColumnsWidth + orinColumnWidth
        Next

        orinVScrollBarWidth = GetVScrollBarWidth(dg)
        orinGridWidth = dg.ClientSize.Width
        ' Usable width is the client width less any visible vertical scroll bar and 4 more pixels:
        ' 240 - 13 - 4 = 223, so columns totalling 180 make the last column 43 wider.
        gridWidth = orinGridWidth - orinVScrollBarWidth - 4
        If orinColumnsWidth < gridWidth Then
            With dg.TableStyles.Item(strMappingName).GridColumnStyles(numCols - 1)
                .Width = .Width + (gridWidth - orinColumnsWidth)
            End With
        End If

        ' An empty table gets no horizontal scroll bar.
        If numRows = 0 Then
            HideHScrollBar(dg)
        End If

    End Sub

End Class
