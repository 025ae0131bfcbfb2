Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program for the tests as MainForm does. The program looks for its files (game data,
''' image, sound, setting.xml, Save) beside its executable, Application.StartupPath; under dotnet test
''' that is the test host's folder, so the files that the build put beside the tests are copied there
''' first and removed again when the test run ends. Dialogs wait for a click in a loop; Answer sets
''' what the next ones are answered.
''' </summary>
Public Module TestGame
    Private ReadOnly Created As New List(Of String)
    Private _form As MainForm
    Private WithEvents _answerer As New Timer With {.Interval = 50}
    Private _answers As New Queue(Of DialogResult)

    ''' <summary>MainForm, loaded (title screen, data, images, sounds and the main screen built).</summary>
    Public ReadOnly Property Form As MainForm
        Get
            If _form Is Nothing Then
                Install()
                Dim failure As Exception = Nothing
                AddHandler Application.ThreadException, Sub(s, e) failure = e.Exception
                _form = New MainForm()
                _form.Show()
                Application.DoEvents()
                If failure IsNot Nothing Then Throw New InvalidOperationException("MainForm's load failed", failure)
            End If
            Return _form
        End Get
    End Property

    ''' <summary>The main screen that MainForm built.</summary>
    Public ReadOnly Property Main As TavernScreen
        Get
            Return CType(Field(Form, "cMain"), TavernScreen)
        End Get
    End Property

    ''' <summary>A new game, as the title's はじめから starts it (the opening scene declined).</summary>
    Public Sub NewGame()
        ' A day's report that an earlier test left open would hide this test's settlement.
        CType(Field(Main, "fResult"), Control).Visible = False
        Answer(DialogResult.Cancel)
        Main.ShowDisplay()
    End Sub

    ''' <summary>The dialogs that open from now on are answered with these, then with OK.</summary>
    Public Sub Answer(ParamArray results As DialogResult())
        _answers = New Queue(Of DialogResult)(results)
        _answerer.Start()
    End Sub

    Private Sub AnswerOpenDialog() Handles _answerer.Tick
        For Each dialog In OpenDialogs(Form)
            Dim result = If(_answers.Count > 0, _answers.Dequeue(), DialogResult.OK)
            SetField(dialog, "pMsgwinResult", result)
            dialog.Close()
        Next
    End Sub

    Private Iterator Function OpenDialogs(ByVal owner As Object) As IEnumerable(Of MessageDialog)
        For Each value In AllFields(owner)
            Dim dialog = TryCast(value, MessageDialog)
            If dialog IsNot Nothing AndAlso CBool(Field(dialog, "pMsgwinWait")) Then Yield dialog
        Next
    End Function

    Private Iterator Function AllFields(ByVal owner As Object) As IEnumerable(Of Object)
        Dim seen As New HashSet(Of Object)
        Dim pending As New Stack(Of Object)
        pending.Push(owner)
        While pending.Count > 0
            Dim current = pending.Pop()
            If current Is Nothing OrElse Not seen.Add(current) Then Continue While
            Yield current
            Dim type = current.GetType()
            While type IsNot Nothing AndAlso type.Assembly Is GetType(MainForm).Assembly
                For Each member In type.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    If Not member.FieldType.IsValueType Then pending.Push(member.GetValue(current))
                Next
                type = type.BaseType
            End While
        End While
    End Function

    Public Function Field(ByVal owner As Object, ByVal name As String) As Object
        Dim type = owner.GetType()
        While type IsNot Nothing
            ' A WithEvents variable is kept in a field named with a leading underscore.
            Dim f = If(type.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly),
                       type.GetField("_" & name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly))
            If f IsNot Nothing Then Return f.GetValue(owner)
            type = type.BaseType
        End While
        Throw New MissingFieldException(owner.GetType().Name, name)
    End Function

    Public Sub SetField(ByVal owner As Object, ByVal name As String, ByVal value As Object)
        Dim type = owner.GetType()
        While type IsNot Nothing
            Dim f = type.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then f.SetValue(owner, value) : Return
            type = type.BaseType
        End While
        Throw New MissingFieldException(owner.GetType().Name, name)
    End Sub

    ''' <summary>The town's and the inn's state, as the screens reach them.</summary>
    Public ReadOnly Property F As CityState
        Get
            Return SceneRenderer.Finance
        End Get
    End Property

    Public ReadOnly Property H As Hotel
        Get
            Return SceneRenderer.Facilities
        End Get
    End Property

    ''' <summary>The control the main screen (or owner) keeps in this field.</summary>
    Public Function Panel(ByVal name As String, Optional ByVal owner As Object = Nothing) As Control
        Return CType(Field(If(owner, Main), name), Control)
    End Function

    ''' <summary>Runs the program's (private or inherited) method as its event reaches it; a failure throws its own exception.</summary>
    Public Function Run(ByVal owner As Object, ByVal name As String, ParamArray args As Object()) As Object
        Dim type = owner.GetType()
        While type IsNot Nothing
            Dim m = type.GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then
                Try
                    Return m.Invoke(owner, args)
                Catch ex As TargetInvocationException
                    Throw ex.InnerException
                End Try
            End If
            type = type.BaseType
        End While
        Throw New MissingMethodException(owner.GetType().Name, name)
    End Function

    ''' <summary>A mouse click on a control as Windows Forms delivers it (none on a disabled control).</summary>
    Public Sub Click(ByVal target As Control, ByVal x As Integer, ByVal y As Integer, Optional ByVal button As MouseButtons = MouseButtons.Left)
        If Not target.Enabled Then Return
        For Each name In {"OnMouseMove", "OnMouseDown", "OnMouseUp", "OnMouseClick"}
            Run(target, name, New MouseEventArgs(button, 1, x, y, 0))
        Next
    End Sub

    ''' <summary>The main screen's menu, then the submenu entry of this action number.</summary>
    Public Sub Choose(ByVal menu As Integer, ByVal action As Integer)
        Run(Main, "mouseclickSub", menu)
        Dim offered = CType(Field(Main, "contmoon"), Collection).Cast(Of ListItem)().Select(Function(i) CInt(i.uo(0))).ToList()
        Assert.True(offered.Contains(action), "action " & action & " not offered")
        Run(Main, "plSubMenu_MouseClick", offered.IndexOf(action) + 1, True)
    End Sub

    ''' <summary>Runs the action; gold and mana (then what read gives) as the day's settlement opens, Nothing if it does not.</summary>
    Public Function Settled(ByVal act As Action, Optional ByVal read As Func(Of Integer()) = Nothing) As Integer()
        Dim report = Panel("fResult"), seen As Integer() = Nothing
        Dim look As EventHandler = Sub(s, e) If report.Visible AndAlso seen Is Nothing Then seen = {F.gcs, F.gcu}.Concat(If(read Is Nothing, {}, read())).ToArray()
        AddHandler report.VisibleChanged, look
        act()
        RemoveHandler report.VisibleChanged, look
        Return seen
    End Function

    ''' <summary>Clicks the screen's 実行する; see Settled.</summary>
    Public Function Settled(ByVal screen As Control, Optional ByVal read As Func(Of Integer()) = Nothing) As Integer()
        Return Settled(Sub() Click(Panel("ExecuteButton", screen), 10, 10), read)
    End Function

    ''' <summary>Closes the day's report as a right click does (the day's scenes marked seen first), back on the main screen.</summary>
    Public Sub BackToMain()
        CloseReport()
        Assert.False(Panel("fResult").Visible)
        Assert.True(Panel("Disp").Visible AndAlso Panel("Disp").Enabled)
    End Sub

    ''' <summary>Marks the day's scenes seen, so that none waits for a click, then closes the report if it is open.</summary>
    Public Sub CloseReport()
        For Each scene As Integer In F.GetAvailableHires()
            F.AddMilestone(scene)
        Next
        If Panel("fResult").Visible Then Click(Panel("fResult"), 600, 300, MouseButtons.Right)
    End Sub

    ''' <summary>
    ''' Copies the program's files beside the test host, where the program looks for them, over what an
    ''' earlier run may have left there, without setting.xml and saves.
    ''' </summary>
    Private Sub Install()
        Dim source = Path.GetDirectoryName(New Uri(GetType(TestGame).Assembly.CodeBase).LocalPath)
        Dim target = Application.StartupPath
        For Each name In {"psbktrialgamedata.yrt", "image", "sound", "setting.xml", "Save"}
            Dim from = Path.Combine(source, name), dest = Path.Combine(target, name)
            Created.Add(dest)
            If Directory.Exists(dest) Then Directory.Delete(dest, True)
            If File.Exists(dest) Then File.Delete(dest)
            If File.Exists(from) Then File.Copy(from, dest)
            If Directory.Exists(from) Then
                Directory.CreateDirectory(dest)
                For Each item In Directory.GetFiles(from)
                    File.Copy(item, Path.Combine(dest, Path.GetFileName(item)))
                Next
            End If
        Next
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf Uninstall
    End Sub

    Private Sub Uninstall(ByVal sender As Object, ByVal e As EventArgs)
        For Each item In Created
            If Directory.Exists(item) Then Directory.Delete(item, True)
            If File.Exists(item) Then File.Delete(item)
        Next
    End Sub
End Module
