''' <summary>
''' Tests the shared form library on its own: database helpers, the three lookup dialogs, the sync
''' options and about forms, the time mask, string helpers and the running-program check. Lookup
''' tests go through ShowLookup, which rebuilds the device database with a Books table and sets a
''' dialog up through late-bound property sets before LoadLookup and Show. Each test then works the
''' controls through the reflection helpers and compares their text.
''' </summary>
Public Class LibraryMasterTests

    ''' <summary>
    ''' Shows a lookup dialog of the type over a table of books with the given codes, sorted by code,
    ''' as its callers set it up.
    ''' </summary>
    Private Shared Function ShowLookup(ByVal objType As Type, ByVal txtCaller As TextBox, ByVal ParamArray strBooks() As String) As Form
        NewDatabase()
        Execute("CREATE TABLE Books (Code nvarchar(10) PRIMARY KEY, Title nvarchar(30))")
        ' Each book string separates code and title with |, so "AB1|Zebra" becomes ('AB1',
        ' 'Zebra'), and all rows go into one multi-row INSERT. Values must therefore hold no
        ' single quote and only one |.
        Execute("INSERT INTO Books VALUES " & String.Join(", ", strBooks.Select(Function(b) "('" & b.Replace("|", "', '") & "')")))
        ' Declared Object so the property sets below bind by name at run time, whichever lookup
        ' type the test passes.
        Dim frm As Object = Activator.CreateInstance(objType)
        frm.DbTableName = "Books"
        frm.DbColumnName1 = "Code"
        frm.DbColumnName2 = "Title"
        frm.DbSortByColumnName = "Code"
        frm.DbSortOrder = "a"
        frm.GrdIDColumn = "0"
        frm.GrdSortByColumns = "Code:Code;Title:Title"
        frm.TextBoxControl = txtCaller
        frm.SearchText = ""
        frm.LoadLookup()
        frm.Show()
        Return DirectCast(frm, Form)
    End Function

    <Fact>
    Public Sub DatabaseOpensOnlyAnExistingFileAndNamesATablesKeyColumn()
        DeleteDatabase()
        ' With the file gone, opening fails instead of creating it; CreateDatabase then succeeds
        ' once and throws the second time.
        Assert.ThrowsAny(Of Exception)(Sub() Database.OpenDatabase())
        Database.dbEngine.CreateDatabase()
        Assert.ThrowsAny(Of Exception)(Sub() Database.dbEngine.CreateDatabase())
        Database.OpenDatabase()
        ' Code comes second, so the key must be found by its PRIMARY KEY constraint, not by
        ' position; an unknown table gives Nothing.
        Execute("CREATE TABLE Books (Title nvarchar(30), Code nvarchar(10) PRIMARY KEY)")
        Assert.Equal("Code", Database.GetKeyColumnName("Books"))
        Assert.Null(Database.GetKeyColumnName("Missing"))
    End Sub

    <Theory>
    <InlineData(GetType(Lookup))>
    <InlineData(GetType(FastLookup))>
    <InlineData(GetType(PageLookup))>
    Public Sub LookupShowsNarrowsSortsAndReturnsTheTappedRow(ByVal objType As Type)
        Dim txtCaller As New TextBox
        Dim frm As Form = ShowLookup(objType, txtCaller, "AB1|Zebra", "AB2|Apple", "CD1|Mango")
        Dim grd As DataGrid = Member(Of DataGrid)(frm, "grdLookup")
        Assert.Equal({"AB1|Zebra", "AB2|Apple", "CD1|Mango"}, GridRows(grd, 0, 1))

        ' Setting the search text alone narrows the grid, with no key or button; CD1|Mango drops
        ' out.
        Member(Of TextBox)(frm, "txtSearch").Text = "AB"
        Assert.Equal({"AB1|Zebra", "AB2|Apple"}, GridRows(grd, 0, 1))

        ' After these clicks the rows follow Title: Apple comes first ascending and Zebra first
        ' descending. The search stays applied.
        Click(Member(Of PictureBox)(frm, "picSortOrderAsc"))
        Assert.Equal({"AB2|Apple", "AB1|Zebra"}, GridRows(grd, 0, 1))
        Click(Member(Of PictureBox)(frm, "picSortOrderDesc"))
        Assert.Equal({"AB1|Zebra", "AB2|Apple"}, GridRows(grd, 0, 1))

        ' Row 1 of the narrowed, descending grid is AB2|Apple. The tap copies its Code, column 0
        ' per GrdIDColumn, to the caller's box and to SelectedRecID, then hides the dialog.
        Tap(grd, 1)
        Assert.Equal("AB2", txtCaller.Text)
        Assert.Equal("AB2", CStr(CObj(frm).SelectedRecID))
        Assert.False(frm.Visible)
    End Sub

    <Fact>
    Public Sub PageLookupPagesNineRowsForwardAndBack()
        Dim frm As Form = ShowLookup(GetType(PageLookup), New TextBox, Enumerable.Range(1, 12).Select(Function(i) "B" & i.ToString("00") & "|Title " & i).ToArray())
        Dim grd As DataGrid = Member(Of DataGrid)(frm, "grdLookup")
        Dim lblPage As Label = Member(Of Label)(frm, "lblPage")
        Dim lstPages As New List(Of String) From {lblPage.Text & ": " & String.Join(",", GridRows(grd, 0))}
        For Each strButton As String In {"btnNext", "btnNext", "btnPrev"}
            Click(Member(Of Button)(frm, strButton))
            lstPages.Add(lblPage.Text & ": " & String.Join(",", GridRows(grd, 0)))
        Next
        ' At nine rows a page, twelve books make pages of nine and three. Next on the last page
        ' changes nothing, and Prev returns to the first.
        Dim strFirst As String = "Page 1 of 2: B01,B02,B03,B04,B05,B06,B07,B08,B09"
        Assert.Equal({strFirst, "Page 2 of 2: B10,B11,B12", "Page 2 of 2: B10,B11,B12", strFirst}, lstPages)
    End Sub

    <Fact>
    Public Sub SyncOptionsCreatesItsTableAndKeepsTheAcceptedOption()
        ' On a fresh database LoadSync must create SyncOptions_HTLM itself and start with full
        ' sync checked.
        NewDatabase()
        Dim frm As New Sync With {.CompanyCode = "ABC", .ModCreatorCode = "TmKp", .AppName = "Timekeeper"}
        frm.LoadSync()
        Assert.True(Member(Of RadioButton)(frm, "rbtFullSync").Checked)
        Click(Member(Of RadioButton)(frm, "rbtNoSync"))
        Click(Member(Of Button)(frm, "btnAccept"))
        ' No sync is stored as 3, in the row keyed ABCTmKp, which joins the form's company and
        ' module creator codes; a second form reads it back.
        Assert.Equal("3", Scalar("SELECT SyncOption FROM SyncOptions_HTLM WHERE AAAAAAAAAA = 'ABCTmKp'"))

        Dim frmNext As New Sync With {.CompanyCode = "ABC", .ModCreatorCode = "TmKp", .AppName = "Timekeeper"}
        frmNext.LoadSync()
        Assert.True(Member(Of RadioButton)(frmNext, "rbtNoSync").Checked)
        Assert.Equal("This sync option will not synchronize Timekeeper data.", Member(Of Label)(frmNext, "lblDescription").Text)
    End Sub

    <Fact>
    Public Sub AboutShowsNameVersionCopyrightWebSiteAndBuildDate()
        ' The build date comes from the last write time of AppExecutable, so it points at the
        ' library's own assembly.
        Dim strExecutable As String = GetType(About).Assembly.Location
        Dim frm As New About With {.AppName = "Timekeeper", .AppVersion = "1.2.3", .AppExecutable = strExecutable}
        frm.LoadAbout()
        frm.Show()
        Assert.Equal("About Timekeeper", frm.Text)
        Assert.Equal("Version 1.2.3", Member(Of Label)(frm, "lblVersion").Text)
        Assert.Equal(ChrW(169) & " " & Today.Year & " EvriVan", Member(Of Label)(frm, "lblCopyright").Text)
        Assert.Equal("http://www.evrivaninc.example", Member(Of Label)(frm, "lblWebSite").Text)
        Assert.Equal("Build Date: " & IO.File.GetLastWriteTime(strExecutable).ToString("MM/dd/yyyy"), Member(Of Label)(frm, "lblBuildDate").Text)
    End Sub

    <Theory>
    <InlineData("95", "95")>
    <InlineData("1.5", "90")>
    <InlineData("1:30", "90")>
    <InlineData("-1.5", "-90")>
    <InlineData("-1:30", "-90")>
    <InlineData("2:", "120")>
    <InlineData(".", "0")>
    <InlineData("12345", "0")>
    <InlineData("1-2", "0")>
    <InlineData("1.x", "0")>
    Public Sub ConvertUnitsToMinutesReadsMinutesDecimalHoursAndClockTime(ByVal strTime As String, ByVal strMinutes As String)
        Dim objMask As New FieldMask
        objMask.SetMask(4, 2)
        ' Traced cases: a plain number is minutes; a decimal is hours, 1.5 × 60 = 90; h:mm is
        ' clock time, 1 × 60 + 30 = 90; a minus carries through; 2: reads its empty minutes as
        ' zero, giving 120; text the mask refuses gives 0.
        Assert.Equal(strMinutes, objMask.ConvertUnitsToMinutes(strTime))
    End Sub

    <Theory>
    <InlineData("90", "1.50", "1:30")>
    <InlineData("65", "1.08", "1:05")>
    <InlineData("120", "2.00", "2:00")>
    <InlineData("-90", "-1.50", "-1:30")>
    <InlineData("65.4", "1.09", "1:05")>
    <InlineData("abc", "0.00", "0:00")>
    Public Sub MinutesAreShownAsDecimalHoursAndAsClockTime(ByVal strMinutes As String, ByVal strDecimal As String, ByVal strClock As String)
        Dim objMask As New FieldMask
        objMask.SetMask(4, 2)
        ' Decimal hours round to two places: 65 / 60 = 1.083 gives 1.08, and 65.4 / 60 = 1.09.
        ' Clock time drops part minutes, so 65.4 still shows 1:05.
        Assert.Equal(strDecimal, objMask.FormatUnitsDecimal(strMinutes))
        Assert.Equal(strClock, objMask.FormatUnitsClock(strMinutes))
    End Sub

    <Fact>
    Public Sub VerifyMaskTakesBackTextPastTheMaskOrNotANumber()
        Dim objMask As New FieldMask
        Dim txt As New TextBox
        objMask.SetMask(5, 3)
        For Each strTyped As String In {"123456", "1.2345", "1.2.3", "1-2"}
            ' Verifying 12.3 first makes it the last accepted text, and each bad entry below is
            ' then put back to it.
            txt.Text = "12.3"
            objMask.VerifyMask(txt)
            txt.Text = strTyped
            objMask.VerifyMask(txt)
            Assert.Equal("12.3", txt.Text)
        Next
    End Sub

    <Fact>
    Public Sub GenericFunctionsSplitJoinSortAndQuote()
        ' Pack puts the separator only between items, so one item comes back alone;
        ' ConvertSingleQuote doubles quotes as SQL literals need.
        Assert.Equal("a/b/c", GenericFunctions.Translate("a~;~b~;~c", "~;~", "/"))
        Assert.Equal("a~,~b~,~c", GenericFunctions.Pack({"a", "b", "c"}, "~,~"))
        Assert.Equal("a", GenericFunctions.Pack({"a"}, "~,~"))
        Dim strNames() As String = {"Name", "Code", "Amount"}
        GenericFunctions.BubbleSort(strNames)
        Assert.Equal({"Amount", "Code", "Name"}, strNames)
        Assert.Equal("it''s", GenericFunctions.ConvertSingleQuote("it's"))
    End Sub

    <Fact>
    Public Sub IsApplicationRunningTellsMissingRunningAndStopped()
        For Each strName As String In {"pword", "Stopped"}
            ' Empty files give pword and Stopped an installed program under the device root;
            ' Missing has none and gives -1.
            IO.Directory.CreateDirectory(Database.ROOT_DIRECTORY & strName)
            IO.File.WriteAllText(Database.ROOT_DIRECTORY & strName & "\" & strName & ".exe", "")
        Next
        Assert.Equal("-1", LibraryMaster.Application.IsApplicationRunning("Missing"))
        ' Pocket Word's stand-in, a Mono program in a process of its own, showing a file.
        Dim objWord As Process = Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pword.exe"), """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample-script.txt") & """")
        ' Killed in Finally so a failing assertion does not leave the process running into later
        ' tests.
        Try
            Assert.Equal("1", LibraryMaster.Application.IsApplicationRunning("pword"))
        Finally
            objWord.Kill()
        End Try
        Assert.Equal("0", LibraryMaster.Application.IsApplicationRunning("Stopped"))
    End Sub

End Class
