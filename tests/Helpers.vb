' Helpers for the tests: a fresh device database, and forms driven as a user drives them.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

    Public Const ACTIVATION_KEY As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677"

    ''' <summary>Deletes the device database and creates it empty, leaving the shared connection open.</summary>
    Public Sub NewDatabase()
        Database.CloseDatabase()
        IO.File.Delete(Database.dbPath)
        Database.dbEngine.CreateDatabase()
        Database.OpenDatabase()
    End Sub

    Public Sub Execute(ByVal strSql As String)
        Call New SqlCeCommand(strSql, Database.dbConnection).ExecuteNonQuery()
    End Sub

    Public Function Scalar(ByVal strSql As String) As Object
        Return New SqlCeCommand(strSql, Database.dbConnection).ExecuteScalar()
    End Function

    ''' <summary>A form's control or field, by the name its designer gives it.</summary>
    Public Function Member(Of T)(ByVal obj As Object, ByVal strName As String) As T
        Const FLAGS As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim objProperty As Reflection.PropertyInfo = obj.GetType().GetProperty(strName, FLAGS)
        If objProperty IsNot Nothing Then Return CType(objProperty.GetValue(obj), T)
        Return CType(obj.GetType().GetField(strName, FLAGS).GetValue(obj), T)
    End Function

    ''' <summary>Raises a control's event through its On... method, as a tap does.</summary>
    Public Sub Raise(ByVal objControl As Control, ByVal strMethod As String, ByVal e As EventArgs)
        objControl.GetType().GetMethod(strMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, New Type() {e.GetType()}, Nothing).Invoke(objControl, New Object() {e})
    End Sub

    Public Sub Click(ByVal objControl As Control)
        Raise(objControl, "OnClick", EventArgs.Empty)
    End Sub

    Public Sub Tap(ByVal objGrid As DataGrid, ByVal intRow As Integer)
        Dim objCell As Drawing.Rectangle = objGrid.GetCellBounds(intRow, 0)
        Raise(objGrid, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, objCell.X + 2, objCell.Y + 2, 0))
    End Sub

    ''' <summary>The text of every cell in the grid's first columns, row by row.</summary>
    Public Function GridRows(ByVal objGrid As DataGrid, ByVal intColumns As Integer) As String()
        Dim intRows As Integer = objGrid.BindingContext(objGrid.DataSource, objGrid.DataMember).Count
        Return Enumerable.Range(0, intRows).Select(Function(r) String.Join("|", Enumerable.Range(0, intColumns).Select(Function(c) CStr(objGrid(r, c))))).ToArray()
    End Function

    ''' <summary>
    ''' Runs the action and answers each message box it shows with the button named strAnswer;
    ''' gives the texts of the boxes answered.
    ''' </summary>
    Public Function Answer(ByVal strAnswer As String, ByVal action As Action) As List(Of String)
        Dim lstTexts As New List(Of String)
        Using objTimer As New Timer With {.Interval = 50}
            AddHandler objTimer.Tick, Sub()
                                          For Each frm As Form In Windows.Forms.Application.OpenForms.Cast(Of Form)().ToArray()
                                              If frm.GetType().Name <> "MessageBoxForm" Then Continue For
                                              lstTexts.Add(Member(Of String)(frm, "msgbox_text"))
                                              frm.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = strAnswer).PerformClick()
                                          Next
                                      End Sub
            objTimer.Start()
            action()
        End Using
        Return lstTexts
    End Function

End Module
