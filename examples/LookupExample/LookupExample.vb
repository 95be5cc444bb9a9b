' LibraryMaster's example: opens the device database, shows the FastLookup or the PageLookup dialog
' over a table and the columns named on the command line, and prints the ID (the first column) of
' the row picked, or nothing when Back is tapped.
'
' Usage: LookupExample.exe fast|page table column1 [column2 [column3 [column4]]]
Module LookupExample

    Public Sub Main(ByVal args As String())
        Database.OpenDatabase()
        Dim frm As Object
        If args(0) = "page" Then frm = New PageLookup Else frm = New FastLookup
        Dim strColumns() As String = args.Skip(2).Take(4).ToArray()
        frm.DbTableName = args(1)
        frm.DbColumnName1 = strColumns(0)
        If strColumns.Length > 1 Then frm.DbColumnName2 = strColumns(1)
        If strColumns.Length > 2 Then frm.DbColumnName3 = strColumns(2)
        If strColumns.Length > 3 Then frm.DbColumnName4 = strColumns(3)
        frm.DbSortByColumnName = strColumns(0)
        frm.DbSortOrder = "a"
        frm.GrdIDColumn = "0"
        frm.GrdSortByColumns = String.Join(";", strColumns.Select(Function(c) c & ":" & c))
        frm.TextBoxControl = New TextBox
        frm.SearchText = ""
        frm.LoadLookup()
        ' The dialog hides itself once a row is picked or Back is tapped.
        Dim frmLookup As Form = frm
        AddHandler frmLookup.VisibleChanged, Sub() If Not frmLookup.Visible Then Windows.Forms.Application.ExitThread()
        Windows.Forms.Application.Run(frmLookup)
        Console.WriteLine(frm.SelectedRecID)
        Database.CloseDatabase()
    End Sub

End Module
