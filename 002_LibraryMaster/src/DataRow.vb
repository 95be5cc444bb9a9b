''' <summary>
''' One row of the FastLookup and PageLookup grids: the ArrayList bound to the grid holds these, and
''' the grid's column styles map ColumnValue1 to ColumnValue4.
''' </summary>
Public Class DataRow
    Public Property ColumnValue1 As String
    Public Property ColumnValue2 As String
    Public Property ColumnValue3 As String
    Public Property ColumnValue4 As String
End Class
