''' <summary>The program's start: MainForm's load path to the main screen (issue: the program's start).</summary>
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
        Assert.True(SceneRenderer.Finance.dgk(1))
        Assert.True(Scenes.Presses - pressed >= SceneRenderer.Calendar.fqj(1))
        Dim disp = CType(TestGame.Field(main, "Disp"), PictureBox)
        For Each buttons In {"arEvent", "arSystem"}
            For Each button As PictureBox In CType(TestGame.Field(main, buttons), PictureBox())
                Assert.True(button.Parent Is disp AndAlso button.Enabled)
            Next
        Next
        Assert.Equal(6, CType(TestGame.Field(main, "arSystem"), ICollection).Count)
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
            TestGame.Run(form, "cSub_FormClosing", form, New FormClosingEventArgs(CloseReason.UserClosing, False))
            TestGame.Run(form, "cSub_FormClosed", form, New FormClosedEventArgs(CloseReason.UserClosing))
        Finally
            For i = 0 To fontFields.Length - 1
                fontFields(i).SetValue(Nothing, kept(i))
            Next
            SoundToolsNative.STInit(0, 0)
            Call New hn().fex()
        End Try
        Dim saved As New SettingsStore
        Assert.True(saved.Load(IO.Path.Combine(Application.StartupPath, "setting.xml")))
        Assert.Equal({"123", "45", "40"}, {saved("left"), saved("top"), saved("bgm")})
        Assert.Equal(SceneRenderer.Staff("autosaveswitch"), saved("autosaveswitch"))
        Assert.Equal(SceneRenderer.Staff("savelist"), saved("savelist"))
    End Sub
End Class
