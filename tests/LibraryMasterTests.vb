Public Class LibraryMasterTests

    Private Shared Function NewLookup(ByVal txtCaller As TextBox) As Lookup
        NewDatabase()
        Execute("CREATE TABLE Books (Code nvarchar(10) PRIMARY KEY, Title nvarchar(30))")
        Execute("INSERT INTO Books VALUES ('AB1', 'Zebra'), ('AB2', 'Apple'), ('CD1', 'Mango')")
        Dim frm As New Lookup With {.DbTableName = "Books", .DbColumnName1 = "Code", .DbColumnName2 = "Title",
                                    .DbSortByColumnName = "Code", .GrdIDColumn = "0", .GrdSortByColumns = "Code:Code;Title:Title",
                                    .TextBoxControl = txtCaller, .DbSortOrder = "a", .SearchText = ""}
        frm.LoadLookup()
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub LookupShowsNarrowsSortsAndReturnsTheTappedRow()
        Dim txtCaller As New TextBox
        Dim frm As Lookup = NewLookup(txtCaller)
        Dim grd As DataGrid = Member(Of DataGrid)(frm, "grdLookup")
        Assert.Equal({"AB1|Zebra", "AB2|Apple", "CD1|Mango"}, GridRows(grd, 2))

        Member(Of TextBox)(frm, "txtSearch").Text = "AB"
        Assert.Equal({"AB1|Zebra", "AB2|Apple"}, GridRows(grd, 2))

        Click(Member(Of PictureBox)(frm, "picSortOrderAsc"))
        Assert.Equal({"AB2|Apple", "AB1|Zebra"}, GridRows(grd, 2))
        Click(Member(Of PictureBox)(frm, "picSortOrderDesc"))
        Assert.Equal({"AB1|Zebra", "AB2|Apple"}, GridRows(grd, 2))

        Tap(grd, 1)
        Assert.Equal("AB2", txtCaller.Text)
        Assert.Equal("AB2", frm.SelectedRecID)
        Assert.False(frm.Visible)
    End Sub

End Class
