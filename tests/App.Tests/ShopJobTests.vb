' The 店舗 and アイテム jobs: lots, store contracts and guidance, item sale, research, alchemy, purchase and medicine.

Public Class ShopJobTests
    ''' <summary>The quantity keypad of this screen answers the next question with n.</summary>
    Private Shared Function Keyed(ByVal screen As Control, ByVal n As Integer) As Timer
        ' The keypad is a private field of the screen; the timer polls it every 50 ms, so the
        ' answer can be given while the call that asks the question is still running.
        Dim keypad = TestGame.Field(screen, "Panel")
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Ticks do nothing until the screen has opened the keypad;
                                   ' after that one tick writes n, marks it confirmed and closes
                                   ' it.
                                   If Not CBool(TestGame.Field(keypad, "isOpen")) Then Return
                                   TestGame.SetField(keypad, "currentValue", n)
                                   TestGame.SetField(keypad, "confirmed", True)
                                   TestGame.SetField(keypad, "isOpen", False)
                                   ' The timer stops after a single answer, so a later question on
                                   ' the same screen is not answered with n as well.
                                   timer.Stop()
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Shared Sub NewGame()
        ' A report left open by an earlier test is closed before the new game starts.
        If Panel("fResult").Visible Then CloseReport()
        TestGame.NewGame()
        ' Milestone 10 is added, and Gold, Energy and MaxEnergy are set high so that the jobs
        ' below are not refused for lack of funds or mana.
        F.AddMilestone(10)
        F.Gold = 100000
        F.Energy = 500
        F.MaxEnergy = 500
    End Sub

    ''' <summary>Backyard plots with these halls built (1 research hall, 2 alchemy hall), as 裏庭→拡張 and 設置 do.</summary>
    Private Shared Sub Build(ParamArray halls As Integer())
        For Each hall In halls
            ' Each hall is built on the plot index that GetGardenPlotCount returns right after
            ' dmh; Build(1, 2) does this twice, once for each hall.
            SceneRenderer.Facilities.dmh()
            SceneRenderer.Facilities.BuildRoom(SceneRenderer.Facilities.GetGardenPlotCount(), hall)
        Next
    End Sub

    ''' <summary>The item screen's choice of this item, with n typed into the keypad where it asks.</summary>
    Private Shared Function Pick(ByVal item As Integer, Optional ByVal n As Integer = 0) As Control
        Dim shop = Panel("fItem"), grid = CType(TestGame.Field(shop, "Menu"), SelectableGrid)
        ' IndexOfItem must be positive for an offered item, so a missing item fails here with its
        ' number instead of a click landing on a wrong row.
        Assert.True(grid.IndexOfItem(item) > 0, "item " & item & " not offered")
        ' Without n no answer is arranged; a fresh Timer lets the Stop call below be the same in
        ' both cases.
        Dim keypad = If(n > 0, Keyed(shop, n), New Timer)
        ' The screen's handler is run directly with the item's row; stopping the watcher
        ' afterwards ends it even if the keypad never opened.
        Run(shop, "jpHomeMainButtonFunc", grid.IndexOfItem(item), True)
        keypad.Stop()
        Return shop
    End Function

    <Fact>
    Public Sub BuyingALotPaysItsPriceAndManaThenEndsTheDay()
        NewGame()
        Dim town = SceneRenderer.Progress, lot = CType(town.GetVacantLotsList()(1), ExtendedStatSet)
        ' Vacant lot (1) is the lot the click at (460, 130) is expected to buy, so its address,
        ' price and the purchase's mana are read before the click.
        Dim address = town.FormatLotAddress(lot), price = town.CalculateLotCost(lot), mana = F.ComputeActionCost(TextCatalog.ActionType.ShopPurchase, 0)
        Dim gold = F.gcs, energy = F.gcu, offered = town.GetVacantLotsList().Count
        Choose(3, 11)
        Dim shop = Panel("fStore")
        Click(shop, 460, 130)
        ' The expected pair is gold less the lot price and mana less the purchase cost, compared
        ' with what Settled reports.
        Assert.Equal({gold - price, energy - mana}, Settled(shop))
        Assert.Equal(address, town.FormatLotAddress(CType(town.GetLots()(1), ExtendedStatSet)))
        ' After the purchase the owned lot (1) carries the bought address, and the vacant list has
        ' exactly one entry fewer.
        Assert.Equal(offered - 1, town.GetVacantLotsList().Count)
        BackToMain()
    End Sub

    <Fact>
    Public Sub SellingALotBringsHalfItsPrice()
        NewGame()
        Dim town = SceneRenderer.Progress
        ' Two lots are moved to the inn; selling the second must leave LotCount at 1.
        town.MoveLot(1)
        town.MoveLot(2)
        Dim lot = CType(town.GetLots()(2), ExtendedStatSet)
        ' The expected gold adds CalculateLotCost called with True, and the mana cost of the sale
        ' is computed with the argument 2.
        Dim gold = F.gcs + town.CalculateLotCost(lot, True), energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.ShopSale, 2)
        Choose(3, 37)
        Dim shop = Panel("fStore")
        Click(shop, 460, 130)
        Assert.Equal({gold, energy}, Settled(shop))
        Assert.Equal(1, town.LotCount())
        BackToMain()
    End Sub

    <Fact>
    Public Sub ContractingAStorePutsItOnTheOwnedLotForItsPeriod()
        NewGame()
        Dim town = SceneRenderer.Progress
        town.MoveLot(1)
        ' Two guilds are added, but only store 2 is contracted below; afterwards guild 1 is
        ' expected to be the only applicant store.
        town.AddGuild(1)
        town.AddGuild(2)
        Dim store = SceneRenderer.Cities.GetStore(2), lot = CType(town.GetLots()(1), ExtendedStatSet)
        ' The contract's mana depends on store 2's EighthAttribute and SeventhAttribute, so the
        ' cost is computed from that store.
        Dim gold = F.gcs, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Contract, store.EighthAttribute, store.SeventhAttribute)
        Choose(3, 31)
        Dim contract = Panel("fContract"), grid = CType(TestGame.Field(contract, "plBase"), SelectableGrid)
        Run(contract, "plBase_ItemClicked", grid.IndexOfItem(2), True)
        ' The probe reads the owned lot's SixthStat and SeventhStat, which are expected to be the
        ' contracted store id 2 and the rent for level 0.
        Assert.Equal({gold, energy, 2, town.GetRentForLevel(0)}, Settled(contract, Function() {lot.SixthStat, lot.SeventhStat}))
        Assert.Equal({1}, town.GetApplicantStores().Cast(Of SkillSet)().Select(Function(g) g.FirstValue))
        BackToMain()
    End Sub

    <Fact>
    Public Sub GuidanceSpendsTheStoresExperienceOnItsAbilities()
        NewGame()
        Dim town = SceneRenderer.Progress
        town.MoveLot(1)
        town.AddGuild(3)
        town.ContractStore(1, 3)
        Dim guild = town.FindGuild(3), store = SceneRenderer.Cities.GetStore(3)
        ' ThirdValue starts at 7; after the undo and three more presses of button 4, the final
        ' check expects guild(4) at 2 and ThirdValue at 1.
        guild.ThirdValue = 7
        Dim gold = F.gcs, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Guidance, store.EighthAttribute, store.SeventhAttribute)
        Choose(3, 9)
        Dim contract = Panel("fContract"), grid = CType(TestGame.Field(contract, "plBase"), SelectableGrid)
        Run(contract, "plBase_ItemClicked", grid.IndexOfItem(3), True)
        Dim guidance = CType(TestGame.Field(contract, "fInstruction"), Control)
        Dim buttons = CType(TestGame.Field(guidance, "_buttons"), PictureBox())
        Click(buttons(4), 10, 10)
        Click(Panel("cInit", guidance), 10, 10)   ' 元に戻す: nothing left to carry out
        Assert.False(Panel("ExecuteButton", guidance).Enabled)
        ' The execute button is disabled, so no settlement opens and Settled gives Nothing.
        Assert.Null(Settled(guidance))
        ' energy plus one guidance cost equals the gcu read before the job, so the undo has left
        ' mana uncharged.
        Assert.Equal(energy + F.ComputeActionCost(TextCatalog.ActionType.Guidance, store.EighthAttribute, store.SeventhAttribute), F.gcu)
        Click(buttons(4), 10, 10)
        Click(buttons(4), 10, 10)
        Click(buttons(4), 10, 10)
        Assert.Equal({gold, energy, 2, 1}, Settled(guidance, Function() {guild(4), guild.ThirdValue}))
        ' Executing from the guidance panel also closes the contract screen underneath it.
        Assert.False(contract.Visible)
        BackToMain()
    End Sub

    <Fact>
    Public Sub SellingItemsBringsTheirPrice()
        NewGame()
        Dim hotel = SceneRenderer.Facilities
        hotel.AddItemStock(1, 5)
        hotel.AddItemStock(4, 3)
        ' Three of item 1 are sold through Pick(1, 3), so the expected gold rises by 3 × gjr and
        ' the sale's mana cost is computed for 3.
        Dim gold = F.gcs + 3 * SceneRenderer.Cities.FindDialog(1).gjr, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Sell, 3)
        Choose(5, 17)
        Dim shop = Pick(1, 3)
        ' Short of the sale's mana the inn keeps its items and is paid nothing.
        Dim mana = F.gcu, money = F.gcs
        ' mana - energy is the sale's cost, so Energy is set one below it before ApplyItemUsage is
        ' called directly with the screen's pItemList.
        F.Energy = mana - energy - 1
        hotel.ApplyItemUsage(CType(TestGame.Field(shop, "pItemList"), ArrayList))
        Assert.Equal({money, 5, 3}, {F.gcs, hotel.GetItemStock(1), hotel.GetItemStock(4)})
        F.Energy = mana
        ' With the mana restored, the sale goes through: item 1 goes from 5 to 2, item 4 stays at
        ' 3, and gold is unchanged.
        Assert.Equal({gold, energy, 2, 3}, Settled(shop, Function() {hotel.GetItemStock(1), hotel.GetItemStock(4)}))
        BackToMain()
    End Sub

    <Fact>
    Public Sub ResearchUsesUpItemsTowardsKnowingThem()
        NewGame()
        Dim hotel = SceneRenderer.Facilities
        ' Research is run with a hall of kind 1 (the research hall) built.
        Build(1)
        hotel.AddItemStock(1, 5)
        hotel.AddItemStock(4, 3)
        Dim gold = F.gcs, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Research, 1, 2)
        Choose(5, 18)
        Dim shop = Pick(1, 2)
        ' Pick(1, 2) uses two of item 1, taking the stock from 5 to 3, and dju(1).Intellect is
        ' expected to read 2 afterwards.
        Assert.Equal({gold, energy, 3, 2}, Settled(shop, Function() {hotel.GetItemStock(1), hotel.dju(1).Intellect}))
        BackToMain()
    End Sub

    ''' <summary>
    ''' Alchemy from the game data's own materials: with the halls built, 錬金 first offers
    ''' nothing; once the research hall has opened the pantry (scene 142), the day's pantry sells 薬草
    ''' and 清水; bought and researched, they open the alchemy hall (scene 143) and make 回復薬
    ''' makeable, and 錬金 uses up the materials, charges the mana and ends the day.
    ''' </summary>
    <Fact>
    Public Sub AlchemyMakesAnItemFromMaterialsBoughtAndResearchedInPlay()
        NewGame()
        Dim hotel = SceneRenderer.Facilities
        Build(1, 2)
        Choose(5, 19)
        ' Nothing can be made yet, so the alchemy screen settles nothing and is left through its
        ' back button.
        Assert.Null(Settled(Panel("fItem")))
        Click(Panel("BackButton", Panel("fItem")), 10, 10)
        ' 8 of item 1 covers 5 researched plus 3 used by the recipe, and 4 of item 6 covers 3 plus
        ' 1; each pass of the loop is one day, and the loop fails once the day reaches dvw.
        While hotel.GetItemStock(1) < 8 OrElse hotel.GetItemStock(6) < 4
            Assert.True(F.gct < SceneRenderer.Cities.dvw(), "薬草 and 清水 are not both on sale within the trial")
            If hotel.GetPantryStock(1) + hotel.GetPantryStock(6) = 0 Then
                ' OK is set up for the confirmation that 休息 shows, since on a day with an empty
                ' pantry the test rests instead.
                TestGame.Answer(DialogResult.OK)
                Assert.NotNull(Settled(Sub() Choose(7, TextCatalog.ActionType.Rest)))
            Else
                Choose(5, 20)
                For Each item In {1, 6}
                    ' The whole pantry stock of each item is bought, so a day that sells only one
                    ' of the two still counts toward the totals.
                    If hotel.GetPantryStock(item) > 0 Then Pick(item, hotel.GetPantryStock(item))
                Next
                Assert.NotNull(Settled(Panel("fItem")))
            End If
            BackToMain()
        End While
        ' Researching 5 of item 1 and 3 of item 6 must set milestone 143, which the assertion
        ' below checks.
        For Each research In {({1, 5}), ({6, 3})}
            Choose(5, 18)
            Assert.NotNull(Settled(Pick(research(0), research(1))))
            BackToMain()
        Next
        Assert.True(F.HasMilestone(143))
        Dim gold = F.gcs, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Alchemy, 1, 1), herbs = hotel.GetItemStock(1), water = hotel.GetItemStock(6)
        Choose(5, 19)
        Dim shop = Pick(21, 1)
        ' Making one of item 21 uses 3 of item 1 and 1 of item 6, and leaves gold unchanged.
        Assert.Equal({gold, energy, 1, herbs - 3, water - 1}, Settled(shop, Function() {hotel.GetItemStock(21), hotel.GetItemStock(1), hotel.GetItemStock(6)}))
        BackToMain()
    End Sub

    <Fact>
    Public Sub BuyingFromTheDaysPantryStocksTheItem()
        NewGame()
        Dim hotel = SceneRenderer.Facilities
        F.AddMilestone(142)
        ' With milestone 142 set, musicMenuAct ends a day so the pantry has stock before the
        ' purchase.
        Run(TestGame.Main, "musicMenuAct")
        BackToMain()
        ' One of item 1 bought is expected to cost 5 × gjr, whereas the sale test above adds 1 ×
        ' gjr for each item sold.
        Dim pantry = hotel.GetPantryStock(1), gold = F.gcs - 5 * SceneRenderer.Cities.FindDialog(1).gjr, energy = F.gcu - F.ComputeActionCost(TextCatalog.ActionType.Buy, 1)
        Choose(5, 20)
        Dim shop = Pick(1, 1)
        Assert.Equal({gold, energy, 1, pantry - 1}, Settled(shop, Function() {hotel.GetItemStock(1), hotel.GetPantryStock(1)}))
        BackToMain()
    End Sub

    <Fact>
    Public Sub AMedicineRestoresManaOnceADayWithoutEndingIt()
        NewGame()
        Dim hotel = SceneRenderer.Facilities
        Build(1)
        hotel.AddItemStock(1, 7)
        ' Seven of item 1 are stocked and ActivateItem(1, 5) is called before the use; after one
        ' use the stock is expected to read 1.
        hotel.ActivateItem(1, 5)
        F.Energy = 100
        Choose(5, 30)
        Dim shop = Pick(1)
        ' The day does not end (Settled is Nothing), yet mana rises by gju and gda becomes true.
        Assert.Null(Settled(shop))
        Assert.Equal({100 + SceneRenderer.Cities.FindDialog(1).gju, 1}, {F.gcu, hotel.GetItemStock(1)})
        Assert.True(F.gda)
        Assert.False(shop.Visible)
        ' A second choice on the same day does not open the screen, and the stock stays at 1.
        Choose(5, 30)
        Assert.False(shop.Visible)
        Assert.Equal(1, hotel.GetItemStock(1))
    End Sub

    <Fact>
    Public Sub NothingToSellLeavesTheScreenWithoutAChoice()
        NewGame()
        Dim gold = F.gcs
        ' Items sold since the screen last listed them do not come back through its sort buttons.
        SceneRenderer.Facilities.AddItemStock(1, 5)
        Choose(5, 17)
        BackToMain()
        SceneRenderer.Facilities.FindItem(1).Agility = 0
        Choose(5, 17)
        Dim shop = Panel("fItem")
        ' Sort button 0 re-sorts the list; with nothing left to sell, the Menu grid stays hidden
        ' while the screen stays open.
        Click(CType(TestGame.Field(shop, "pSortButtonPicture"), PictureBox())(0), 10, 10)
        Assert.False(Panel("Menu", shop).Visible)
        Assert.True(shop.Visible)
        Assert.Null(Settled(shop))
        Assert.Equal(gold, F.gcs)
    End Sub

    <Fact>
    Public Sub ALotBeyondTheGoldIsRefusedAndNothingChanges()
        NewGame()
        Dim town = SceneRenderer.Progress
        ' Spending gcs − cost + 1 leaves gold one short of vacant lot (0)'s cost, for example
        ' 100000 and a cost of 3000 leave 2999.
        F.SpendGold(F.gcs - town.CalculateLotCost(CType(town.GetVacantLotsList()(0), ExtendedStatSet)) + 1)
        Dim gold = F.gcs
        Choose(3, 11)
        Dim shop = Panel("fStore")
        ' This test clicks (260, 130), where the purchase test clicks (460, 130); the
        ' ExecuteButton must stay inactive and no lot is bought.
        Click(shop, 260, 130)
        Assert.False(CType(TestGame.Field(shop, "ExecuteButton"), OverlayPictureBox).Active)
        Assert.Null(Settled(shop))
        Assert.Equal(gold, F.gcs)
        Assert.Equal(0, town.LotCount())
        Assert.True(shop.Visible)
    End Sub
End Class
