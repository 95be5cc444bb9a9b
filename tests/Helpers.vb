' Helpers for the tests: a fresh device database, and forms driven as a user drives them.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

    Public Const CFSYNC As String = "CF_Sync.MainModule, CFSync"
    Public ReadOnly strSample As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample-script.txt"))
    Public Const ACTIVATION_KEY As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\{0F8739B5-0704-4696-B1E5-D8E412DF9EB6}\72847677"

    ''' <summary>Closes the shared connection and deletes the device database.</summary>
    Public Sub DeleteDatabase()
        Database.CloseDatabase()
        IO.File.Delete(Database.dbPath)
    End Sub

    ''' <summary>Deletes the device database and creates it empty, leaving the shared connection open.</summary>
    Public Sub NewDatabase()
        DeleteDatabase()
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
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, objCell.X + 2, objCell.Y + 2, 0)
        Raise(objGrid, "OnMouseDown", e)
        Raise(objGrid, "OnMouseUp", e)
    End Sub

    ''' <summary>The text of the grid's cells in the given columns, row by row.</summary>
    Public Function GridRows(ByVal objGrid As DataGrid, ByVal ParamArray intColumns() As Integer) As String()
        Dim intRows As Integer = objGrid.BindingContext(objGrid.DataSource, objGrid.DataMember).Count
        Return Enumerable.Range(0, intRows).Select(Function(r) String.Join("|", intColumns.Select(Function(c) CStr(objGrid(r, c))))).ToArray()
    End Function

    ''' <summary>A shared member of a type that the tests cannot see, such as a program's module.</summary>
    Public Function CallShared(ByVal strType As String, ByVal strMethod As String, ByVal ParamArray objArgs() As Object) As Object
        Return Type.GetType(strType, True).GetMethod(strMethod).Invoke(Nothing, objArgs)
    End Function

    Public Sub SetShared(ByVal strType As String, ByVal strField As String, ByVal objValue As Object)
        SharedField(strType, strField).SetValue(Nothing, objValue)
    End Sub

    Public Function GetShared(ByVal strType As String, ByVal strField As String) As Object
        Return SharedField(strType, strField).GetValue(Nothing)
    End Function

    Private Function SharedField(ByVal strType As String, ByVal strField As String) As Reflection.FieldInfo
        Return Type.GetType(strType, True).GetField(strField, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
    End Function

    ''' <summary>Sets a value of the activation key, or deletes it when strValue is Nothing.</summary>
    Public Sub SetActivation(ByVal strName As String, ByVal strValue As String)
        If strValue IsNot Nothing Then
            Microsoft.Win32.Registry.SetValue(ACTIVATION_KEY, strName, strValue)
        Else
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ACTIVATION_KEY.Substring(ACTIVATION_KEY.IndexOf("\"c) + 1)).DeleteValue(strName, False)
        End If
    End Sub

    ''' <summary>
    ''' Starts the stand-in sync server on a free port of 127.0.0.1 with the script, and points the
    ''' local sync's registry values at it; the thread ends once the server has answered ENDSYNC.
    ''' </summary>
    Public Function StartServer(ByVal strScript As String, ByRef intPort As Integer) As Threading.Thread
        Dim objFree As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objFree.Start()
        Dim strPort As String = CStr(CType(objFree.LocalEndpoint, Net.IPEndPoint).Port)
        objFree.Stop()
        intPort = CInt(strPort)
        SetActivation("IPAddress", "127.0.0.1")
        SetActivation("Port", strPort)
        Dim strScriptFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(strScriptFile, strScript)
        Dim objServer As New Threading.Thread(Sub() CallShared("PdaSyncServer.Server, PdaSyncServer", "Main", New Object() {New String() {strPort, strScriptFile}})) With {.IsBackground = True}
        objServer.Start()
        For intTry As Integer = 1 To 50
            Try
                Using objProbe As New Net.Sockets.TcpClient("127.0.0.1", intPort)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return objServer
    End Function

    ''' <summary>Starts CFSync as a fresh process would, with the splash form not yet shown.</summary>
    Public Sub StartCFSync(ByVal ParamArray strArgs() As String)
        SetShared(CFSYNC, "frmSplash", Activator.CreateInstance(Type.GetType("CF_Sync.Splash, CFSync", True)))
        CallShared(CFSYNC, "Main", New Object() {strArgs})
        SetShared(CFSYNC, "frmSync", Nothing)
    End Sub

    ''' <summary>A local sync of CFSync with the stand-in server's sample script; leaves the database open.</summary>
    Public Sub SyncSample()
        Dim objServer As Threading.Thread = StartServer(strSample, 0)
        StartCFSync("local")
        Assert.True(objServer.Join(10000))
        Database.OpenDatabase()
    End Sub

    ''' <summary>
    ''' Runs the action while a timer hands every open form, every 50 ms, to the step. After 30
    ''' seconds it closes them instead, so that a window nobody answers fails the test, not hangs it.
    ''' </summary>
    Public Sub Drive(ByVal action As Action, ByVal stepForm As Action(Of Form))
        Dim dtmGiveUp As Date = Now.AddSeconds(30)
        Using objTimer As New Timer With {.Interval = 50}
            AddHandler objTimer.Tick, Sub()
                                          For Each frm As Form In Windows.Forms.Application.OpenForms.Cast(Of Form)().ToArray()
                                              If Now > dtmGiveUp Then frm.Close() Else stepForm(frm)
                                          Next
                                      End Sub
            objTimer.Start()
            action()
        End Using
    End Sub

    ''' <summary>
    ''' Runs the action and answers each message box it shows with the button named in strAnswers;
    ''' gives the texts of the boxes answered.
    ''' </summary>
    Public Function Answer(ByVal strAnswers As String, ByVal action As Action) As List(Of String)
        Dim lstTexts As New List(Of String)
        Drive(action, Sub(frm) AnswerMessageBox(frm, strAnswers, lstTexts))
        Return lstTexts
    End Function

    ''' <summary>
    ''' When the form is a message box, keeps its text and clicks its button named in strAnswers
    ''' ("Yes,OK": Yes, else OK).
    ''' </summary>
    Public Sub AnswerMessageBox(ByVal frm As Form, ByVal strAnswers As String, ByVal lstTexts As List(Of String))
        If frm.GetType().Name <> "MessageBoxForm" OrElse Not frm.Visible Then Exit Sub
        Dim btnAnswer As Button = strAnswers.Split(","c).SelectMany(Function(a) frm.Controls.OfType(Of Button)().Where(Function(b) b.Text.Replace("&", "") = a)).FirstOrDefault()
        If btnAnswer Is Nothing Then Exit Sub
        lstTexts.Add(Member(Of String)(frm, "msgbox_text"))
        btnAnswer.PerformClick()
    End Sub

End Module
