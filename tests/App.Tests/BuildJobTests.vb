' The 改築 and 改装 jobs: rooms of a floor, a new floor, renovation tiers, backyard expansion and room prices.

Public Class BuildJobTests
    ''' <summary>
    ''' The main screen is back when no report panel is showing and the main display is both visible
    ''' and enabled; tests call this after leaving a job by its back button or after a refusal.
    ''' </summary>
    Private Shared Sub AssertMainScreen()
        Assert.False(Panel("fResult").Visible)
        Assert.True(Panel("Disp").Visible AndAlso Panel("Disp").Enabled)
    End Sub

    ''' <summary>A new game with the 改築 (33) and 裏庭 (16) menus open.</summary>
    Private Shared Sub NewGame()
        ' A report left visible by an earlier test is dismissed with a right click first, or
        ' AssertMainScreen in this test would fail on it.
        If Panel("fResult").Visible Then Click(Panel("fResult"), 600, 300, MouseButtons.Right)
        TestGame.NewGame()
        F.AddMilestone(33)
        F.AddMilestone(16)
    End Sub

    ''' <summary>改築→1F, a click on the room at (x, y), then this design (1000 = 解体) from the designs offered.</summary>
    Private Shared Function Rebuild(ByVal x As Integer, ByVal y As Integer, ByVal design As Integer, ParamArray offered As Integer()) As Control
        Choose(0, 101)
        Dim screen = Panel("fRebuild"), grid = CType(Panel("Menu", screen), SelectableGrid)
        Click(screen, x, y)
        ' An index of 0 means the design is absent, as the planting test reads a hidden item, so
        ' each offered design must index above 0.
        Assert.All(offered, Sub(d) Assert.True(grid.IndexOfItem(d) > 0, "design " & d & " not offered"))
        ' The selection handler is run by name with the design's index, picking it as a click on
        ' the grid would.
        Run(screen, "Menu_SelectionChanged", grid.IndexOfItem(design), True)
        Return screen
    End Function

    <Fact>
    Public Sub RebuildingARoomPaysItsPriceAndManaThenEndsTheDay()
        NewGame()
        ' Costs and totals are read before the job, so the later pair compares against the
        ' starting gold and mana.
        Dim price = SceneRenderer.Cities.dxx(1).Power, mana = F.ComputeActionCost(TextCatalog.ActionType.Rebuild, 1), gold = F.gcs, energy = F.gcu
        Dim screen = Rebuild(840, 200, 1, 1)   ' room 106, empty
        ' The designs offered, 3 across and 4 down, are centred: (1280 - 3 * 300 - 2 * 5) / 2, (720 - 4 * 90 - 3 * 5) / 2.
        Assert.Equal({185, 172}, {Panel("Menu", screen).Left, Panel("Menu", screen).Top})
        Assert.Equal({gold - price, energy - mana}, Settled(Sub() Click(Panel("ExecuteButton", screen), 10, 10)))
        ' Room 106 is cell 6 of floor 1, and it now reads 1, the design chosen.
        Assert.Equal(1, H.FindCellAt(1, 6).Stamina)
        BackToMain()
    End Sub

    <Fact>
    Public Sub ARebuildWithoutTheManaOrTheDiningHallCannotRun()
        NewGame()
        ' Mana one short of the cost means mana alone keeps the button disabled.
        F.Energy = F.ComputeActionCost(TextCatalog.ActionType.Rebuild, 1) - 1
        Dim screen = Rebuild(440, 290, 1000, 1000, 1)   ' room 102: 解体 or a plain room
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        F.Energy = 30
        ' With mana back at 30 the button stays disabled, so the dining hall by itself refuses the
        ' rebuild.
        Rebuild(440, 200, 1000, 1000, 1)   ' room 101, the 1F dining hall
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Click(Panel("BackButton", screen), 10, 10)
        ' Rooms 101 and 102 keep their starting values, and mana is still 30, so nothing was
        ' spent.
        Assert.Equal({37, 1, 30}, {H.FindCellAt(1, 1).Stamina, H.FindCellAt(1, 2).Stamina, F.gcu})
        AssertMainScreen()
    End Sub

    <Fact>
    Public Sub AddingAFloorAsksThenPaysAndEndsTheDayOrSaysWhyNot()
        NewGame()
        Dim mana = F.ComputeActionCost(TextCatalog.ActionType.BuildFloor, 1), gold = F.gcs, energy = F.gcu, why = ""
        TestGame.Answer(DialogResult.OK)
        ' The first new floor costs 5000 gold (1 * 1 * 5000), matching the floor test on the inn.
        Assert.Equal({gold - 1 * 1 * 5000, energy - mana}, Settled(Sub() Choose(0, 1)))
        Assert.Equal({2, 10}, {H.gdm, H.GetCellsOnFloor(2).Count})
        BackToMain()
        ' The next floor's cost is for floor 2, and mana one short of it makes CanBuildFloor
        ' refuse.
        F.Energy = F.ComputeActionCost(TextCatalog.ActionType.BuildFloor, 2) - 1
        gold = F.gcs
        Assert.False(H.CanBuildFloor(why))
        Assert.Contains("マナが足りません", why)
        Assert.Null(Settled(Sub() Choose(0, 1)))
        Assert.Equal({2, gold}, {H.gdm, F.gcs})
        AssertMainScreen()
    End Sub

    <Fact>
    Public Sub RenovatingATierAsksThenPaysAndEndsTheDay()
        NewGame()
        Dim gold = F.gcs, energy = F.gcu, money = 0, mana = 0, durability = 0
        ' The gate's durability tier costs come back through the last three arguments, which start
        ' at 0.
        H.GetUpgradeCost(TextCatalog.InnPart.Gate, TextCatalog.ServiceTier.Durability, money, mana, durability)
        Choose(1, 4)
        Dim tiers = CType(TestGame.Field(Panel("fRenovation"), "_pictureBoxes"), PictureBox())
        TestGame.Answer(DialogResult.OK)
        ' The OK answer is queued before the click so the confirmation the tier raises is
        ' accepted.
        Assert.Equal({gold - money, energy - mana}, Settled(Sub() Click(tiers(3), 10, 10)))
        Assert.Equal(1, H.GetZoneStat(TextCatalog.InnPart.Gate, TextCatalog.ServiceTier.Durability))
        BackToMain()
    End Sub

    <Fact>
    Public Sub ARenovationRefusedOrDeclinedChangesNothing()
        NewGame()
        Choose(1, 8)
        Dim screen = Panel("fRenovation"), tiers = CType(TestGame.Field(screen, "_pictureBoxes"), PictureBox()), why = ""
        Assert.False(H.CanUpgradeZone(TextCatalog.InnPart.Backyard, TextCatalog.ServiceTier.Lower, why))
        Assert.Contains("耐久が足りません", why)
        ' Answers are queued in order for the dialogs the two clicks raise.
        TestGame.Answer(DialogResult.OK, DialogResult.Cancel)
        Assert.Null(Settled(Sub()
                                Click(tiers(2), 10, 10)   ' 下流: needs durability 2
                                Click(tiers(3), 10, 10)   ' 耐久: declined
                            End Sub))
        ' 8000 gold and 30 mana are the new game's totals, so neither click spent anything.
        Assert.Equal({0, 0, 8000, 30}, {H.GetZoneStat(TextCatalog.InnPart.Backyard, TextCatalog.ServiceTier.Lower),
                     H.GetZoneStat(TextCatalog.InnPart.Backyard, TextCatalog.ServiceTier.Durability), F.gcs, F.gcu})
        Assert.True(screen.Visible)
        Click(Panel("BackButton", screen), 10, 10)
        AssertMainScreen()
    End Sub

    <Fact>
    Public Sub ExpandingTheBackyardAsksThenPaysAndEndsTheDayOrSaysWhyNot()
        NewGame()
        Dim plots = H.GetGardenPlotCount(), mana = F.ComputeActionCost(TextCatalog.ActionType.ExpandGarden, plots), gold = F.gcs, energy = F.gcu
        ' With no plots yet and city level 1 this is (0 + 1)^2 * 500 + 1^2 * 1000 = 1500.
        Dim price = CInt((plots + 1) ^ 2 * 500 + SceneRenderer.GetCityLevel() ^ 2 * 1000)
        TestGame.Answer(DialogResult.OK)
        Assert.Equal({gold - price, energy - mana}, Settled(Sub() Choose(2, 2)))
        Assert.Equal(plots + 1, H.GetGardenPlotCount())
        BackToMain()
        ' With no gold the second expansion is refused even though OK is queued, so no day
        ' settles.
        F.Gold = 0
        TestGame.Answer(DialogResult.OK)
        Assert.Null(Settled(Sub() Choose(2, 2)))
        Assert.Equal({plots + 1, 0}, {H.GetGardenPlotCount(), F.gcs})
        AssertMainScreen()
    End Sub

    <Fact>
    Public Sub ChangingThePriceKeepsTheLevelWithoutEndingTheDay()
        NewGame()
        Dim day = F.gct
        Choose(6, 38)
        Dim screen = Panel("fChangePrice"), levels = CType(TestGame.Field(screen, "_priceButtons"), PictureBox())
        Assert.Equal(6, levels.Length)
        ' Clicking button 3 sets the price level to 4, and the day count stays the same.
        Assert.Null(Settled(Sub() Click(levels(3), 10, 10)))   ' 高い
        Assert.Equal({4, day}, {H.gdq, F.gct})
        Assert.False(screen.Visible)
        AssertMainScreen()
    End Sub
End Class
