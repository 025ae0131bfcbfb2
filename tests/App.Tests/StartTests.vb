''' <summary>The program's start: MainForm's load path to the main screen.</summary>
Public Class StartTests
    <Fact>
    Public Sub LoadReachesTheMainScreenWithItsMenus()
        Dim main = TestGame.Main
        Assert.NotNull(main)
        Assert.Equal(1280, TestGame.Form.ClientSize.Width)
        TestGame.NewGame()
        Dim disp = CType(TestGame.Field(main, "Disp"), PictureBox)
        Assert.True(disp.Visible)
        Assert.Equal(9, CType(TestGame.Field(main, "arEvent"), ICollection).Count)
    End Sub

    <Fact>
    Public Sub NewGameWithTheOpeningPlaysItThenShowsTheMenusAndViews()
        Dim main = TestGame.Main
        Scenes.Start()
        Dim pressed = Scenes.Presses
        TestGame.Answer(DialogResult.OK)
        main.ShowDisplay()
        Assert.True(SceneRenderer.Finance.HasMilestone(1))
        Assert.True(Scenes.Presses - pressed >= SceneRenderer.Calendar.CountLevels(1))
        Dim disp = CType(TestGame.Field(main, "Disp"), PictureBox)
        For Each buttons In {"arEvent", "arSystem"}
            For Each button As PictureBox In CType(TestGame.Field(main, buttons), PictureBox())
                Assert.True(button.Parent Is disp AndAlso button.Enabled)
            Next
        Next
        Assert.Equal(6, CType(TestGame.Field(main, "arSystem"), ICollection).Count)
    End Sub

    ''' <summary>
    ''' はじめから pressed and released through the X server (the mouse_event stand-in, at the cursor),
    ''' as a player clicks it. The opening's dialog sends its own press and release to end the hidden
    ''' title's hold on the mouse; they must not click the title again and start a second game
    ''' inside the first (a duplicate milestone, and a black screen).
    ''' </summary>
    <Fact>
    Public Sub ARealClickOnNewGameStartsOneGame()
        Dim form = TestGame.Form, title = CType(TestGame.Field(form, "fTitle"), Control)
        TestGame.CloseReport()
        TestGame.Run(form, "cMain_Closed")
        Dim newGame = title.Controls(0)
        Pump(Function() newGame.Visible)
        Dim failures As New List(Of Exception)
        Dim record As Threading.ThreadExceptionEventHandler = Sub(s, e) failures.Add(e.Exception)
        Dim later As New Timer With {.Interval = 1000}
        AddHandler later.Tick, Sub(s, e)
                                   later.Stop()
                                   TestGame.Answer(DialogResult.Cancel)
                               End Sub
        AddHandler Application.ThreadException, record
        Try
            Cursor.Position = newGame.PointToScreen(New Point(newGame.Width \ 2, newGame.Height \ 2))
            later.Start()
            Dim pressAndRelease = GetType(MessageDialog).GetMethod("mouse_event", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            pressAndRelease.Invoke(Nothing, {2, 0, 0, 0, 0})
            pressAndRelease.Invoke(Nothing, {4, 0, 0, 0, 0})
            Pump(Function() SceneRenderer.Finance.HasMilestone(1))
            Pump(Function() False, 1000)
        Finally
            RemoveHandler Application.ThreadException, record
        End Try
        Assert.Empty(failures)
        Assert.False(title.Visible)
        Assert.True(SceneRenderer.Finance.HasMilestone(1))
        Assert.True(TestGame.Panel("Disp").Visible AndAlso TestGame.Panel("Disp").Enabled)
    End Sub

    ''' <summary>Handles the window's messages until done holds, or for the time given.</summary>
    Private Shared Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000)
        Dim clock = Diagnostics.Stopwatch.StartNew()
        While Not done() AndAlso clock.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub ContinueOpensTheLoadListAndItsTitleLinkGoesBack()
        TestGame.Run(TestGame.Form, "fTitle_ShowTitle")
        Dim list = TestGame.Field(TestGame.Main, "fSaveLoad")
        Assert.True(CType(TestGame.Field(list, "Disp"), Control).Visible)
        Assert.False(CType(TestGame.Field(list, "cBack"), Control).Enabled)
        Assert.Equal(25, CType(TestGame.Field(list, "clCards"), Collection).Count)
        TestGame.Answer(DialogResult.OK)
        TestGame.Run(list, "BacktoTitle")
        Assert.Equal(0, TestGame.Form.Controls.GetChildIndex(CType(TestGame.Field(TestGame.Form, "fTitle"), Control)))
    End Sub

    ''' <summary>
    ''' MainForm's closing handlers, without ending the shared test process: the fonts they dispose
    ''' and the sound library they end are put back afterwards.
    ''' </summary>
    <Fact>
    Public Sub ExitWritesTheWindowPlaceAndVolumesToSettings()
        Dim form = TestGame.Form
        form.Location = New Point(123, 45)
        TestGame.Run(form, "fTitle_BgmVolumeChanged", 40)
        Dim fontFields = GetType(Fonts).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).Where(Function(f) f.FieldType Is GetType(Font)).ToArray()
        Dim kept = fontFields.Select(Function(f) f.GetValue(Nothing)).ToArray()
        For Each member In fontFields
            member.SetValue(Nothing, CType(member.GetValue(Nothing), Font).Clone())
        Next
        Try
            ' A start that fails closes the form before the main screen exists.
            Using failedStart As New MainForm
                TestGame.Run(failedStart, "cSub_FormClosing", failedStart, New FormClosingEventArgs(CloseReason.UserClosing, False))
            End Using
            TestGame.Run(form, "cSub_FormClosing", form, New FormClosingEventArgs(CloseReason.UserClosing, False))
            TestGame.Run(form, "cSub_FormClosed", form, New FormClosedEventArgs(CloseReason.UserClosing))
        Finally
            For i = 0 To fontFields.Length - 1
                fontFields(i).SetValue(Nothing, kept(i))
            Next
            SoundToolsNative.STInit(0, 0)
            Call New SoundLoader().LoadSounds()
        End Try
        Dim saved As New SettingsStore
        Assert.True(saved.Load(IO.Path.Combine(Application.StartupPath, "setting.xml")))
        Assert.Equal({"123", "45", "40"}, {saved("left"), saved("top"), saved("bgm")})
        Assert.Equal(SceneRenderer.Staff("autosaveswitch"), saved("autosaveswitch"))
        Assert.Equal(SceneRenderer.Staff("savelist"), saved("savelist"))
    End Sub
End Class
