' The 裏庭 and 料理 jobs: install, upgrade and plant in the backyard, develop a dish, buy cookware, set the season's menu, and their refusals.

Public Class KitchenJobTests
    ''' <summary>The main screen's menu, then the submenu entry of this action number; the screen it opens.</summary>
    Private Shared Function Choose(ByVal menu As Integer, ByVal action As Integer, ByVal screen As String) As Control
        TestGame.Choose(menu, action)
        Assert.True(Panel(screen).Visible)
        Return Panel(screen)
    End Function

    ''' <summary>The item of this id in the screen's choice grid, as a click on it picks it; the ids offered must be there.</summary>
    Private Shared Sub Pick(ByVal screen As Control, ByVal handler As String, ByVal id As Integer, ParamArray offered As Integer())
        Dim grid = CType(TestGame.Field(screen, "Menu"), SelectableGrid)
        Assert.True(grid.Visible)
        Assert.All(offered, Sub(d) Assert.True(grid.IndexOfItem(d) > 0, "choice " & d & " not offered"))
        Run(screen, handler, grid.IndexOfItem(id), True)
    End Sub

    ''' <summary>A new game with the backyard (scene 16), research hall (142) and field (144) open and this many plots.</summary>
    Private Shared Sub NewGame(Optional ByVal plots As Integer = 0)
        ' A day's report another test left open would hide this test's settlement.
        If Panel("fResult").Visible Then Click(Panel("fResult"), 600, 300, MouseButtons.Right)
        TestGame.NewGame()
        For Each scene In {16, 142, 144}
            F.AddMilestone(scene)
        Next
        For i = 1 To plots
            F.Gold += 100000
            F.Energy = 1000
            H.dmh()
        Next
    End Sub

    Private Shared Function Plot(ByVal id As Integer) As ItemStatSet
        Return H.GetGardenPlots()("ID" & id)
    End Function

    <Fact>
    Public Sub InstallingAFieldPaysItsPriceAndManaThenEndsTheDay()
        NewGame(2)
        F.Gold = 8000
        F.Energy = 30
        Dim screen = Choose(2, 33, "fBackyard")
        Click(screen, 280, 180)
        Pick(screen, "HandleSelectionChanged", 3, 1, 3)
        Assert.Equal({8000 - 1500, 30 - F.ComputeActionCost(TextCatalog.ActionType.Install, 3)}, Settled(screen))
        Assert.Equal({3, 0, 1}, {Plot(1).SecondValue, Plot(2).SecondValue, Plot(1).FifthValue})
        BackToMain()
    End Sub

    <Fact>
    Public Sub UpgradingABuildingRaisesItsLevelForItsPriceThenEndsTheDay()
        NewGame(2)
        H.BuildRoom(1, 1)
        H.BuildRoom(2, 3)
        F.Gold = 50000
        F.Energy = 100
        Dim price = H.GetRoomUpgradeCost(TextCatalog.BuildingWing.Farm, 1), mana = F.ComputeActionCost(TextCatalog.ActionType.Upgrade, 3, 1)
        Dim screen = Choose(2, 34, "fBackyard")
        Click(screen, 460, 180)
        Assert.Equal({50000 - price, 100 - mana}, Settled(screen))
        Assert.Equal({1, 2}, {Plot(1).FifthValue, Plot(2).FifthValue})
        BackToMain()
    End Sub

    <Fact>
    Public Sub PlantingAKnownCropUsesFertilizerAndManaThenEndsTheDay()
        NewGame(1)
        H.BuildRoom(1, 3)
        For Each item In {1, 2, 4}
            H.AddItemStock(item)
            H.dju(item).IsHidden = True
        Next
        H.AddFertilizer(5)
        F.Energy = 30
        Dim screen = Choose(2, 35, "fBackyard")
        Click(screen, 280, 180)
        Pick(screen, "HandleSelectionChanged", 2, 1, 2)
        Assert.Equal(0, CType(TestGame.Field(screen, "Menu"), SelectableGrid).IndexOfItem(4))
        Assert.Equal(30 - F.ComputeActionCost(TextCatalog.ActionType.Cultivate, 2), Settled(screen)(1))
        ' 3 + 3 * level days to grow, one of them gone with this day's end.
        Assert.Equal({2, 3 + 2 * 3 - 1, 5 - 2}, {Plot(1).ThirdValue, Plot(1).FourthValue, H.gdn})
        BackToMain()
    End Sub

    <Fact>
    Public Sub DevelopingADishFromTheChosenIngredientsFindsANewOneThenEndsTheDay()
        NewGame()
        H.IncrementDecoration(TextCatalog.Ingredient.米)
        F.Energy = 30
        Dim gold = F.gcs, mana = F.ComputeActionCost(TextCatalog.ActionType.Development, 1, 1)
        Dim screen = Choose(4, 12, "fCook")
        Assert.Equal(2, CType(TestGame.Field(screen, "_items"), ArrayList).Count)
        Click(screen, 320, 130)
        TestGame.Answer(DialogResult.OK)
        Assert.Equal({gold - 60, 30 - mana}, Settled(screen))
        ' Wheat alone at level 1 meets the needs of dishes 1 to 4 only.
        Assert.Equal(2, H.CountUnlockedRecipes())
        Assert.Single({1, 2, 3, 4}.Where(Function(d) H.IsRecipeUnlocked(d)))
        BackToMain()
    End Sub

    <Fact>
    Public Sub BuyingCookwarePaysItsPriceAndManaThenEndsTheDay()
        NewGame()
        SceneRenderer.Progress.AddResearch(2)
        SceneRenderer.Progress.AddResearch(4)
        F.Energy = 30
        Dim gold = F.gcs, mana = F.ComputeActionCost(TextCatalog.ActionType.CookwarePurchase, 0)
        Dim screen = Choose(4, 16, "fCook")
        Assert.Equal(2, CType(TestGame.Field(screen, "_items"), ArrayList).Count)
        Click(screen, 120, 130)
        Assert.Equal({gold - 2000, 30 - mana}, Settled(screen))
        Assert.Equal({True, False}, {SceneRenderer.Progress.dum(2), SceneRenderer.Progress.dum(4)})
        BackToMain()
    End Sub

    <Fact>
    Public Sub TheSeasonsMenuIsSavedWithoutEndingTheDayAndAnotherSeasonOnlyWhenConfirmed()
        NewGame()
        H.UnlockRecipe(1)
        H.UnlockRecipe(2)
        Dim day = F.gct
        Dim screen = Choose(4, 13, "fMenu")
        Click(screen, 500, 150)
        Pick(screen, "Menu_SelectionChanged", 2, 1, 2)
        Dim saves = CType(TestGame.Field(screen, "_saveButtons"), PictureBox())
        TestGame.Answer(DialogResult.OK)
        Click(saves(0), 10, 10)
        Assert.Equal({144, 2, 0}, {1, 2, 3}.Select(Function(slot) H.FindLodging(0, slot).FourthValue).ToArray())
        ' Saving spring's menu into summer asks first; declined, summer keeps its own.
        TestGame.Answer(DialogResult.Cancel)
        Click(saves(1), 10, 10)
        Assert.Equal(0, H.FindLodging(1, 2).FourthValue)
        Assert.True(screen.Visible)
        Click(Panel("BackButton", screen), 10, 10)
        Assert.Equal(day, F.gct)
        Assert.False(Panel("fResult").Visible)
        Assert.True(Panel("Disp").Visible AndAlso Panel("Disp").Enabled)
    End Sub

    <Fact>
    Public Sub WithoutGoldManaOrFertilizerTheJobCannotRunAndNothingChanges()
        NewGame(2)
        H.BuildRoom(1, 3)
        H.AddItemStock(1)
        H.dju(1).IsHidden = True
        F.Gold = 1000
        F.Energy = 4
        ' Planting 薬草 needs 1 fertilizer (none) and 5 mana.
        Dim screen = Choose(2, 35, "fBackyard")
        Click(screen, 280, 180)
        Pick(screen, "HandleSelectionChanged", 1, 1)
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Click(Panel("BackButton", screen), 10, 10)
        ' Installing the research hall needs 3000 gold and 20 mana.
        screen = Choose(2, 33, "fBackyard")
        Click(screen, 460, 180)
        Pick(screen, "HandleSelectionChanged", 1, 1, 3)
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Click(Panel("BackButton", screen), 10, 10)
        ' Developing with wheat needs 10 mana.
        screen = Choose(4, 12, "fCook")
        Click(screen, 320, 130)
        Assert.False(Panel("ExecuteButton", screen).Enabled)
        Assert.Null(Settled(screen))
        Assert.Equal({0, 0, 1, 1000, 4}, {Plot(1).ThirdValue, Plot(2).SecondValue, H.CountUnlockedRecipes(), F.gcs, F.gcu})
        Click(Panel("BackButton", screen), 10, 10)
        Assert.True(Panel("Disp").Visible AndAlso Panel("Disp").Enabled)
    End Sub
End Class
