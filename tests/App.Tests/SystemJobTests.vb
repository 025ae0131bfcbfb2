' The day's end and its scenes, システム (セーブ, ロード, 情報, 設定), the six views and the exit.
Imports System.IO

''' <summary>
''' Drives the day's end, the システム jobs, the six views and the status bar through TavernScreen's
''' private handlers, which TestGame reaches by reflection. Ending a day runs musicMenuAct, which
''' shows the report fResult; closing that report with CancelAndHide lets the scenes that fall due
''' play. The Scenes module presses through those scenes on a timer, so tests call Scenes.Start
''' before any day end that can reach a scene. Saving and loading go through fSaveLoad's Loading
''' handler with a slot number, and SlotFile gives the file each slot writes, so tests delete the
''' files first to prove a fresh write. MainShown is the shared check that control has returned to
''' the main screen.
''' </summary>
Public Class SystemJobTests
    Private ReadOnly Main As TavernScreen = TestGame.Main

    ''' <summary>An action that ends the turn, then the report's 戻る (TavernScreen.updateMes).</summary>
    Private Sub EndDay()
        ' musicMenuAct is run as the action that ends the turn; the report must be showing before
        ' its CancelAndHide closes it.
        Call TestGame.Run(Main, "musicMenuAct")
        Assert.True(CType(TestGame.Field(Main, "fResult"), Control).Visible)
        TestGame.Run(TestGame.Field(Main, "fResult"), "CancelAndHide")
    End Sub

    ''' <summary>システム's submenu, then the entry for this action, as the clicks reach them.</summary>
    Private Sub Choose(ByVal action As Integer)
        TestGame.Choose(8, action)
    End Sub

    Private Function SlotFile(ByVal slot As String) As String
        ' Slot "1" maps to Save\psbk_1.sav, and with the autosave counter at 2 the day-end test
        ' looks for psbk_auto3.sav.
        Return Path.Combine(Application.StartupPath, "Save", "psbk_" & slot & ".sav")
    End Function

    Private Sub ClickSlot(ByVal slot As Integer)
        ' The same handler saves or loads, depending on whether セーブ (27) or ロード (28) opened the
        ' list; False is passed as its second argument.
        TestGame.Run(TestGame.Field(Main, "fSaveLoad"), "Loading", slot, False)
    End Sub

    Private ReadOnly Property MainShown As Boolean
        Get
            Dim disp = CType(TestGame.Field(Main, "Disp"), PictureBox)
            ' The main screen counts as back only when Disp is visible and enabled and the first
            ' menu button accepts clicks.
            Return disp.Visible AndAlso disp.Enabled AndAlso CType(TestGame.Field(Main, "arEvent"), PictureBox())(0).Enabled
        End Get
    End Property

    <Fact>
    Public Sub DayEndSettlesAutosavesAndPlaysTheScenesThatFallDue()
        TestGame.NewGame()
        Scenes.Start()
        Dim played = 0
        For d = 1 To 5
            ' The autosave file is named from counter + 1, and the counter wraps afterwards: from
            ' 4 it writes auto5 and the check below expects (4 + 1) Mod 5 = 0.
            Dim counter = CInt(SceneRenderer.Staff("autosaveswitch"))
            Dim auto = SlotFile("auto" & (counter + 1))
            If File.Exists(auto) Then File.Delete(auto)
            Call TestGame.Run(Main, "musicMenuAct")
            Dim report = TestGame.Field(Main, "fResult")
            Assert.True(CType(report, Control).Visible)
            Assert.NotEmpty(CType(TestGame.Field(report, "_items"), Collection))
            Assert.Equal(d, SceneRenderer.Finance.gct)
            ' Read while the report is still open: the ids of the scenes that play once it closes,
            ' each of which needs CountLevels presses.
            Dim due = SceneRenderer.Finance.GetAvailableHires()
            Dim steps = 0
            For Each id As Integer In due
                steps += SceneRenderer.Calendar.CountLevels(id)
            Next
            Dim pressed = Scenes.Presses
            ' Closing the report plays the due scenes, sets their milestones and writes the
            ' autosave.
            TestGame.Run(report, "CancelAndHide")
            For Each id As Integer In due
                Assert.True(SceneRenderer.Finance.HasMilestone(id))
            Next
            ' The check requires at least one press for each level of the scenes played; extra
            ' presses are allowed.
            Assert.True(Scenes.Presses - pressed >= steps)
            played += due.Count
            Assert.True(File.Exists(auto))
            Assert.Equal(CStr((counter + 1) Mod 5), SceneRenderer.Staff("autosaveswitch"))
            Assert.True(MainShown)
        Next
        ' Five days must bring at least one scene, or the loop would have checked nothing about
        ' them.
        Assert.True(played > 0)
    End Sub

    <Fact>
    Public Sub TrialEndsTheGameAtTheDayLimit()
        TestGame.NewGame()
        Dim limit = SceneRenderer.Cities.dvw()
        ' Setting the day one below dvw makes the next day end the last one.
        SceneRenderer.Finance.Day = limit - 1
        Dim counter = SceneRenderer.Staff("autosaveswitch")
        TestGame.Answer(DialogResult.OK)
        EndDay()
        Assert.Equal(limit, SceneRenderer.Finance.gct)
        ' The counter is unchanged because the final day writes no autosave.
        Assert.Equal(counter, SceneRenderer.Staff("autosaveswitch"))
        Dim title = CType(TestGame.Field(TestGame.Form, "fTitle"), TitleScreen)
        Assert.True(title.Visible)
        ' Child index 0 puts the title in front of the form's other controls.
        Assert.Equal(0, TestGame.Form.Controls.GetChildIndex(title))
    End Sub

    <Fact>
    Public Sub ABankruptInnGoesBackToTheTitle()
        TestGame.NewGame()
        ' With gold far below zero, the day's counts exceed the money; the report then hides its
        ' back button and its execute handler returns to the title.
        SceneRenderer.Finance.Gold = -100000
        Call TestGame.Run(Main, "musicMenuAct")
        Assert.True(SceneRenderer.Finance.SumDailyCounts() > SceneRenderer.Finance.gcs)
        Dim report = TestGame.Field(Main, "fResult")
        Assert.False(CType(TestGame.Field(report, "BackButton"), Control).Visible)
        TestGame.Run(report, "OnExecuteButtonClick", Nothing, Nothing)
        Assert.False(CType(report, Control).Visible)
        Assert.Equal(0, TestGame.Form.Controls.GetChildIndex(CType(TestGame.Field(TestGame.Form, "fTitle"), Control)))
    End Sub

    <Fact>
    Public Sub SaveWritesTwoSlotsAndLoadBringsEachGameBack()
        TestGame.NewGame()
        For Each slot In {"1", "2"}
            If File.Exists(SlotFile(slot)) Then File.Delete(SlotFile(slot))
        Next
        Choose(27)
        ClickSlot(1)
        Dim gold = SceneRenderer.Finance.gcs
        ' The gold after saving slot 1 is kept for comparison after reloading it; one day passes
        ' before slot 2 is saved.
        TestGame.Run(TestGame.Field(Main, "fSaveLoad"), "cBack_Click")
        Scenes.Start()
        EndDay()
        Choose(27)
        ClickSlot(2)
        Choose(28)
        Dim list = TestGame.Field(Main, "fSaveLoad")
        Dim pages = CType(TestGame.Field(list, "lblNos"), Label())
        ' Page button 1 sets savelist to "1", and its first card is expected to show "21" in
        ' uo(1).
        TestGame.Run(list, "plPage_Click", pages(1), Nothing)
        Assert.Equal("1", SceneRenderer.Staff("savelist"))
        Assert.Equal("21", CType(CType(TestGame.Field(list, "clCards"), Collection)(1), ListItem).uo(1))
        TestGame.Run(list, "plPage_Click", pages(0), Nothing)
        Dim card = CType(TestGame.Field(list, "clCards"), Collection)(2)
        Assert.Equal("1", CType(card, ListItem).uo(6))
        TestGame.Answer(DialogResult.OK)
        ' Loading slot 1 brings back day 0 and its gold; loading slot 2 brings back day 1 and
        ' closes the list.
        ClickSlot(1)
        Assert.Equal(0, SceneRenderer.Finance.gct)
        Assert.Equal(gold, SceneRenderer.Finance.gcs)
        Assert.True(MainShown)
        Choose(28)
        ClickSlot(2)
        Assert.Equal(1, SceneRenderer.Finance.gct)
        Assert.False(CType(TestGame.Field(TestGame.Field(Main, "fSaveLoad"), "Disp"), Control).Visible)
    End Sub

    <Fact>
    Public Sub LoadingADamagedOrMissingSaveChangesNothing()
        TestGame.NewGame()
        Choose(27)
        ClickSlot(3)
        ' The saved bytes are kept to make two damaged copies: the first 480 bytes, and everything
        ' except the last byte.
        Dim saved = File.ReadAllBytes(SlotFile("3"))
        If File.Exists(SlotFile("4")) Then File.Delete(SlotFile("4"))
        Scenes.Start()
        EndDay()
        ' This state, taken after a day has passed, is what every failed load must leave
        ' unchanged.
        Dim state = SceneRenderer.Finance.SaveState()
        Dim list = CType(TestGame.Field(TestGame.Field(Main, "fSaveLoad"), "Disp"), Control)
        For Each damaged In {saved.Take(480).ToArray(), saved.Take(saved.Length - 1).ToArray()}
            File.WriteAllBytes(SlotFile("3"), damaged)
            Choose(28)
            TestGame.Answer(DialogResult.OK)
            ' Slot 3 holds the damaged file and slot 4 has no file at all; both loads must keep
            ' the state and leave the list open and enabled.
            ClickSlot(3)
            ClickSlot(4)
            Assert.Equal(state, SceneRenderer.Finance.SaveState())
            Assert.True(list.Visible AndAlso list.Enabled)
        Next
        TestGame.Run(TestGame.Field(Main, "fSaveLoad"), "cBack_Click")
        Assert.True(MainShown)
    End Sub

    <Fact>
    Public Sub InformationShowsTheTownAndInnFigures()
        TestGame.NewGame()
        Choose(26)
        Dim panel = TestGame.Field(Main, "fInfomation")
        Assert.True(CType(panel, Control).Visible)
        Dim pages = CType(TestGame.Field(panel, "_pageButtons"), PictureBox())
        ' Page 6 is counted against GetShopEntries and page 1 against GetFacilityList.
        TestGame.Run(panel, "OnPageButtonClick", pages(6), Nothing)
        Assert.Equal(SceneRenderer.Progress.GetShopEntries().Count, CType(TestGame.Field(panel, "_items"), ArrayList).Count)
        TestGame.Run(panel, "OnPageButtonClick", pages(1), Nothing)
        Assert.Equal(SceneRenderer.Facilities.GetFacilityList().Count, CType(TestGame.Field(panel, "_items"), ArrayList).Count)
        TestGame.Run(panel, "CancelAndHide")
        Assert.True(MainShown)
    End Sub

    <Fact>
    Public Sub SettingsSlidersSetTheVolumes()
        TestGame.NewGame()
        Choose(29)
        Dim panel = TestGame.Field(Main, "fSetting")
        Dim bgm = CType(TestGame.Field(panel, "cBGM"), ValueSlider), se = CType(TestGame.Field(panel, "cSE"), ValueSlider)
        Assert.Equal(SceneRenderer.Staff("bgm"), CStr(bgm.Value))
        ' Moving the sliders takes effect at once: bgm and se are written to Staff, fso reads 30
        ' and lblSe shows 70.
        bgm.Value = 30
        se.Value = 70
        Assert.Equal("30", SceneRenderer.Staff("bgm"))
        Assert.Equal("70", SceneRenderer.Staff("se"))
        Assert.Equal(30, SceneRenderer.Rooms.fso)
        Assert.Equal("70", CType(TestGame.Field(panel, "lblSe"), Label).Text)
        TestGame.Run(panel, "PlayTestSound")
        TestGame.Run(panel, "CancelAndHide")
        Assert.True(MainShown)
    End Sub

    <Fact>
    Public Sub ViewButtonsSwitchTheMainScreen()
        TestGame.NewGame()
        Dim buttons = CType(TestGame.Field(Main, "arSystem"), PictureBox())
        Dim disp = CType(TestGame.Field(Main, "Disp"), PictureBox)
        Dim drawn As New List(Of String)
        For i = 0 To 5
            ' Button i switches the view to i + 1; each picture is stored as PNG Base64 text so
            ' that the first and sixth views can be compared.
            TestGame.Run(Main, "MouseClickSystemBtn", buttons(i), New MouseEventArgs(MouseButtons.Left, 1, 25, 25, 0))
            Assert.Equal(i + 1, CInt(TestGame.Field(Main, "view")))
            Using data As New MemoryStream
                disp.Image.Save(data, Imaging.ImageFormat.Png)
                drawn.Add(Convert.ToBase64String(data.ToArray()))
            End Using
        Next
        Assert.NotEqual(drawn(0), drawn(5))
        Assert.True(MainShown)
    End Sub

    <Fact>
    Public Sub TheStatusBarShowsEachGuildInItsOwnColumnAndRow()
        TestGame.NewGame()
        Using bar As New Bitmap(1280, 40), canvas = Graphics.FromImage(bar)
            canvas.Clear(Color.Black)
            SceneRenderer.DrawStatusBar(canvas)
            ' The second and fourth guilds' members (560, 810) and influence (650, 900) go in the lower row.
            For Each column In {560, 650, 810, 900}
                ' Counts pixels brighter than 0.6 in a strip 50 wide from x = column, at y 27 to
                ' 36, of a black bar 40 high.
                Dim lit = Enumerable.Range(column, 50).Sum(Function(x) Enumerable.Range(27, 10).Count(Function(y) bar.GetPixel(x, y).GetBrightness() > 0.6))
                Assert.True(lit > 0, "nothing drawn at " & column)
            Next
        End Using
    End Sub
End Class

''' <summary>
''' Presses Enter through the story scenes the way MainForm hands its keys on
''' (TavernScreen.HandleKeyDown), counting the presses.
''' </summary>
Friend Module Scenes
    ''' <summary>
    ''' A 20 ms timer that keeps running once started; no code in this module stops it.
    ''' </summary>
    Private WithEvents _presser As New Timer With {.Interval = 20}
    Public Presses As Integer

    Public Sub Start()
        _presser.Start()
    End Sub

    ''' <summary>Enter and a click on the scene in turn.</summary>
    Private Sub Press() Handles _presser.Tick
        ' The tick acts only while the main screen's flaginput is set, so idle ticks are not
        ' counted as presses.
        If CBool(TestGame.Field(TestGame.Main, "flaginput")) Then
            Presses += 1
            ' Presses 1, 3, 5 and so on reach the scene as a left click at (640, 300); presses 2,
            ' 4, 6 and so on reach it as Enter.
            If Presses Mod 2 = 0 Then
                TestGame.Main.HandleKeyDown(Nothing, New KeyEventArgs(Keys.Enter))
            Else
                Run(TestGame.Field(TestGame.Main, "fScene"), "KokkaKeyDown", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 640, 300, 0))
            End If
        End If
    End Sub
End Module
