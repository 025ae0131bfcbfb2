' The 仕事 jobs (任命, 指導, 従業員雇用, 会合, 提案) and 休息, with their refusals.
Imports App.TextCatalog

''' <summary>
''' Drives the 仕事 jobs and 休息 through the main menu's own handlers and checks what each one costs
''' and changes. Choose opens a submenu entry and returns the panel it shows (fGuild for meetings
''' and proposals, fStaff otherwise), and Pick selects a grid row by its id. Execute clicks the
''' panel's execute button inside Settled, which reports gold, mana and one probe value once the
''' day's settlement opens, or Nothing if it does not. NewGame first leaves any report that is still
''' open, and most tests end with BackToMain, so each test starts on the main screen.
''' </summary>
Public Class StaffJobTests
    ''' <summary>仕事 (6) or 休息 (7) in the main menu, then the submenu entry of this action; the panel it opened.</summary>
    Private Shared Function Choose(ByVal menu As Integer, ByVal action As ActionType) As Control
        TestGame.Choose(menu, action)
        Return Panel(If(action = ActionType.Meeting OrElse action = ActionType.Proposal, "fGuild", "fStaff"))
    End Function

    Private Shared Sub Pick(ByVal screen As Control, ByVal id As Integer)
        Dim grid = CType(Panel("Menu", screen), SelectableGrid)
        ' Fails with the id that is missing rather than selecting a wrong row; the handler is then
        ' run with that row's index.
        Assert.True(grid.IndexOfItem(id) > 0, id & " not offered")
        Run(screen, "Menu_SelectionChanged", grid.IndexOfItem(id), True)
    End Sub

    ''' <summary>Runs the action; gold, mana (and the probe) as the day's settlement opens, Nothing if it does not.</summary>
    Private Shared Function Settled(ByVal act As Action, Optional ByVal probe As Func(Of Integer) = Nothing) As Integer()
        ' The probe is wrapped into a one-element array, so TestGame.Settled returns {gold, mana,
        ' probe}; without a probe the third value is 0.
        Return TestGame.Settled(act, Function() {If(probe Is Nothing, 0, probe())})
    End Function

    Private Shared Function Execute(ByVal screen As Control, Optional ByVal probe As Func(Of Integer) = Nothing) As Integer()
        Return Settled(Sub() Click(Panel("ExecuteButton", screen), 10, 10), probe)
    End Function

    Private Shared Sub NewGame()
        If Panel("fResult").Visible Then BackToMain()
        TestGame.NewGame()
    End Sub

    <Fact>
    Public Sub AppointingALeaderPaysManaAndEndsTheDay()
        NewGame()
        ' The appointment's cost depends on the staff count at that moment, so it is computed
        ' before the appointment is made.
        Dim screen = Choose(6, ActionType.Appoint), mana = F.ComputeActionCost(ActionType.Appoint, H.CountAssignedStaff())
        Click(CType(TestGame.Field(screen, "_leaderButtons"), PictureBox())(1), 10, 10)   ' 接客リーダー
        Assert.True(CType(Panel("Menu", screen), SelectableGrid).IndexOfItem(1) > 0)
        Pick(screen, 2)
        ' The expectations take a new game's 8000 gold and 30 mana as the starting values; H(1)
        ' reads the chosen member 2 afterwards, while H(0) stays 0.
        Assert.Equal({8000, 30 - mana, 2}, Execute(screen, Function() H(1)))
        Assert.Equal(0, H(0))
        BackToMain()
    End Sub

    <Fact>
    Public Sub TrainingAMemberPaysManaGainsExperienceAndEndsTheDay()
        NewGame()
        Dim screen = Choose(6, ActionType.Training), member = H.FindStaff(2)
        Click(Panel("cTeaching", screen), 10, 10)
        Pick(screen, 1)   ' 接客
        Click(screen, 400, 180)   ' ティア
        ' The cost is computed after the member and the skill are chosen, using member(1) of that
        ' member.
        Dim mana = F.ComputeActionCost(ActionType.Training, 1, member(1))
        ' OK answers the confirmation that comes before execution.
        TestGame.Answer(DialogResult.OK)
        ' Slot 1 is expected to go from 60 to 72, which is 4 for each of the three aptitude
        ' points.
        Assert.Equal({8000, 30 - mana, 60 + 3 * 4}, Execute(screen, Function() member.ReadSlot(1)))   ' aptitude 3
        BackToMain()
    End Sub

    ''' <summary>
    ''' A new game by its own actions only: rest until the backyard (scene 16) and the staff
    ''' dorm (scene 147, once someone is hireable) open, expand the backyard, install the dorm, then hire
    ''' the first applicant: the staff and their wages grow, the mana is paid and the day ends.
    ''' </summary>
    <Fact>
    Public Sub HiringAnApplicantOnceTheDormIsBuiltInPlayPaysManaAndEndsTheDay()
        NewGame()
        ' Rests one day at a time until milestones 16 and 147 are both held, and fails once the
        ' day reaches dvw.
        While Not (F.HasMilestone(16) AndAlso F.HasMilestone(147))
            Assert.True(F.gct < SceneRenderer.Cities.dvw(), "the dorm is not offered within the trial")
            TestGame.Answer(DialogResult.OK)
            Assert.NotNull(Settled(Sub() TestGame.Choose(7, ActionType.Rest)))
            BackToMain()
        End While
        TestGame.Answer(DialogResult.OK)
        ' The expansion gives the new plot that the dorm is installed on, and it ends a day of its
        ' own.
        Assert.NotNull(Settled(Sub() TestGame.Choose(2, ActionType.ExpandGarden)))
        BackToMain()
        TestGame.Choose(2, ActionType.Install)
        Dim backyard = Panel("fBackyard"), grid = CType(Panel("Menu", backyard), SelectableGrid)
        Click(backyard, 280, 180)   ' the new plot
        Assert.True(grid.IndexOfItem(BuildingWing.StaffDorm) > 0, "the dorm is not offered")
        ' The dorm is selected through the grid's handler, then built with the execute button,
        ' which also settles a day.
        Run(backyard, "HandleSelectionChanged", grid.IndexOfItem(BuildingWing.StaffDorm), True)
        Assert.NotNull(Settled(Sub() Click(Panel("ExecuteButton", backyard), 10, 10)))
        BackToMain()
        Assert.True(H.HasRoomKind(BuildingWing.StaffDorm))
        ' ComputeActionCost is given 2, the staff count before hiring, which the probe then
        ' expects to read 3; the wages and the day are also read before the hire.
        Dim screen = Choose(6, ActionType.StaffHire), mana = F.ComputeActionCost(ActionType.StaffHire, 2), wages = H.CalculateRevenue(), day = F.gct
        Click(screen, 180, 180)   ' the first applicant, メル
        Assert.Equal({F.gcs, F.gcu - mana, 3}, Execute(screen, Function() H.CountAssignedStaff()))
        Assert.True(H.IsAssigned(3))
        ' Hiring raises CalculateRevenue and moves the day on by exactly one.
        Assert.True(H.CalculateRevenue() > wages)
        Assert.Equal(day + 1, F.gct)
        BackToMain()
    End Sub

    <Fact>
    Public Sub StaffJobsRefusedForManaRoomOrSilenceChangeNothing()
        NewGame()
        ' With mana at 10, each refusal below must leave the execute button disabled.
        F.Energy = 10
        Dim screen = Choose(6, ActionType.Training)
        Click(Panel("cAllChecked", screen), 10, 10)   ' 2 members: 16 mana
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Click(Panel("BackButton", screen), 10, 10)
        ' HireStaff(3) takes the dorm's last room, so the applicant click that follows finds none
        ' free.
        H.HireStaff(3)
        screen = Choose(6, ActionType.StaffHire)
        Click(screen, 180, 180)   ' no free room in the staff dorm
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Click(Panel("BackButton", screen), 10, 10)
        ' Setting index 6 to 1 makes GetBlockReason refuse 任命 with the silence text.
        F(6) = 1
        Assert.Equal("沈黙のため、この行動はできません", F.GetBlockReason(ActionType.Appoint))
        TestGame.Answer(DialogResult.OK)
        ' The menu is reached through its click handlers instead of Choose, since no panel opens
        ' to be returned; OK answers the refusal message.
        Run(TestGame.Main, "mouseclickSub", 6)
        Run(TestGame.Main, "plSubMenu_MouseClick", 3, True)   ' 任命
        Assert.False(screen.Visible)
        ' Nothing has changed: there are still 2 staff, mana is 10 and the day is 0.
        Assert.Equal({2, 10, 0}, {H.CountAssignedStaff(), F.gcu, F.gct})
        BackToMain()
    End Sub

    <Fact>
    Public Sub AMeetingPaysGoldAndManaRaisesInfluenceAndEndsTheDay()
        NewGame()
        F.AddMilestone(35)
        Dim screen = Choose(6, ActionType.Meeting)
        ' With 11 mana the 12-mana 商人 choice keeps the execute button disabled; raising mana to 30
        ' then lets 冒険者 go through.
        F.Energy = 11
        Click(screen, 530, 240)   ' 商人: 12 mana
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        F.Energy = 30
        Click(screen, 750, 240)   ' 冒険者
        Dim fee = SceneRenderer.Progress.CalculateMeetingGold(), mana = F.ComputeActionCost(ActionType.Meeting, 100, 0, 100, 0)
        TestGame.Answer(DialogResult.OK)
        ' Packs the influence of the four factions into one number, with faction k in units of
        ' 10^k; 商人 and 冒険者 each at 20 give 20 + 20 × 100 = 2020, which places them at k = 0 and 2.
        Dim influence As Func(Of Integer) = Function() {0, 1, 2, 3}.Sum(Function(k) SceneRenderer.Progress.GetFactionInfluence(k) * 10 ^ k)
        Assert.Equal({8000 - fee, 30 - mana, 20 + 20 * 100}, Execute(screen, influence))   ' 商人 and 冒険者 0 -> 20
        BackToMain()
    End Sub

    <Fact>
    Public Sub AProposalSpendsManaAndInfluenceStartsThePlanAndEndsTheDay()
        NewGame()
        ' Quest 1 needs influence that a new game lacks (商人 10, 冒険者 5), so only quest 21 can go
        ' ahead.
        F.AddQuest(21)
        F.AddQuest(1)
        Dim screen = Choose(6, ActionType.Proposal), mana = F.ComputeTravelReward(21)
        Pick(screen, 1)   ' 商人 10, 冒険者 5 influence: none yet
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Pick(screen, 21)
        ' gky of quest 21 becomes its mission duration, while quest 1's gky stays 0.
        Assert.Equal({8000, 30 - mana, F.GetMissionDuration(21)}, Execute(screen, Function() F.FindQuest(21).gky))
        Assert.Equal(0, F.FindQuest(1).gky)
        BackToMain()
    End Sub

    <Fact>
    Public Sub RestRestoresManaOrNoneWhilePoisonedAndEndsTheDay()
        NewGame()
        ' arEvent button 7 is the main screen's 休息 button, the same menu index that Choose(7, ...)
        ' uses below.
        Dim button = CType(TestGame.Field(TestGame.Main, "arEvent"), PictureBox())(7)
        F.Energy = 10
        ' Cancel answers the rest confirmation, so no settlement opens and mana and the day stay
        ' as they were.
        TestGame.Answer(DialogResult.Cancel)
        Assert.Null(Settled(Sub() Click(button, 10, 10)))
        Assert.Equal({10, 0}, {F.gcu, F.gct})
        TestGame.Answer(DialogResult.OK)
        ' Resting from mana 10 reports 19; the third value comes from the empty probe.
        Assert.Equal({8000, 19, 0}, Settled(Sub() Click(button, 10, 10)))
        BackToMain()
        F.Energy = 10
        ' Index 2 set to 1 is the condition the test name calls poisoned: after resting, mana is
        ' still 10.
        F(2) = 1
        TestGame.Answer(DialogResult.OK)
        Assert.Equal(10, Settled(Sub() Choose(7, ActionType.Rest))(1))
        BackToMain()
    End Sub
End Class
