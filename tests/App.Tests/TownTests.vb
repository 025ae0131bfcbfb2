' The town (Town): buying and selling a lot, buying a tool, and the game data's lookups (SaveManager).
Public Class TownTests
    ''' <summary>
    ''' Starts a new game with gold 100000 and energy 100, enough that the purchase cannot fail. It
    ''' buys the first vacant lot, which leaves the vacant list and joins the unassigned lots, then
    ''' sells it back. Both sums are checked against the price and the mana cost.
    ''' </summary>
    <Fact>
    Public Sub BuyingALotPaysItsPriceAndSellingItRefundsHalf()
        TestGame.NewGame()
        Dim town As Town = SceneRenderer.Progress, finance As CityState = SceneRenderer.Finance
        finance.Gold = 100000
        finance.Energy = 100
        Dim lot As ExtendedStatSet = town.GetVacantLotsList()(0)
        Dim price = town.CalculateLotCost(lot), mana = finance.ComputeActionCost(TextCatalog.ActionType.店舗屋台購入, 0)
        town.MoveLot(lot.FirstStat)
        Assert.Equal(1, town.LotCount())
        Assert.False(town.GetVacantLotsList().Contains(lot))
        Assert.True(town.GetUnassignedLots().Contains(lot))
        Assert.Equal(100000 - price, finance.Gold)
        Assert.Equal(100 - mana, finance.Energy)
        ' The sale's mana is costed at count 1, the number of lots held before the sale, while the
        ' purchase was costed at 0. The refund is the price halved with integer division, so a
        ' price of 1501 gives back 750.
        Dim refund = town.CalculateLotCost(lot, True), sellMana = finance.ComputeActionCost(TextCatalog.ActionType.店舗売却, 1)
        Assert.Equal(price \ 2, refund)
        town.DemolishLot(lot.FirstStat)
        Assert.Equal(0, town.LotCount())
        Assert.Equal(100000 - price + refund, finance.Gold)
        Assert.Equal(100 - mana - sellMana, finance.Energy)
    End Sub

    ''' <summary>
    ''' Each purchase is refused when it is one gold or one mana short, and succeeds at exactly
    ''' price and mana. The sale is refused when it is one mana short.
    ''' </summary>
    <Fact>
    Public Sub ALotIsNotBoughtWithoutMoneyOrManaNorSoldWithoutMana()
        TestGame.NewGame()
        Dim town As Town = SceneRenderer.Progress, finance As CityState = SceneRenderer.Finance
        Dim lot As ExtendedStatSet = town.GetVacantLotsList()(0)
        Dim price = town.CalculateLotCost(lot), mana = finance.ComputeActionCost(TextCatalog.ActionType.店舗屋台購入, 0)
        finance.Gold = price - 1
        finance.Energy = mana
        town.MoveLot(lot.FirstStat)
        finance.Gold = price
        finance.Energy = mana - 1
        town.MoveLot(lot.FirstStat)
        Assert.Equal(0, town.LotCount())
        Assert.True(town.GetVacantLotsList().Contains(lot))
        Assert.Equal(price, finance.Gold)
        finance.Energy = mana
        town.MoveLot(lot.FirstStat)
        Assert.Equal(1, town.LotCount())
        ' With one lot held, the sale needs ComputeActionCost at count 1. One mana less must leave
        ' the lot held and refund nothing, so gold stays at 0 after the exact-price purchase.
        finance.Energy = finance.ComputeActionCost(TextCatalog.ActionType.店舗売却, 1) - 1
        town.DemolishLot(lot.FirstStat)
        Assert.Equal(1, town.LotCount())
        Assert.Equal(0, finance.Gold)
    End Sub

    <Fact>
    Public Sub BuyingAToolPaysThePriceAndManaTheCookwareScreenShows()
        TestGame.NewGame()
        Dim town As Town = SceneRenderer.Progress, finance As CityState = SceneRenderer.Finance
        ' Tools come with finished town plans (CityState.CompleteQuest).
        town.AddResearch(2)
        town.AddResearch(4)
        Assert.Equal(2, town.PurchasableTools().Count)
        ' Gold is set to exactly the tool's price, so a successful purchase leaves 0.
        finance.Gold = town.ToolPrice(2)
        finance.Energy = 100
        ' The mana is costed from the tools owned before the purchase, here 0.
        Dim mana = finance.ManaCost(TextCatalog.ActionType.CookwarePurchase, town.OwnedToolCount())
        town.BuyTool(2)
        Assert.Equal(0, finance.Gold)
        Assert.Equal(100 - mana, finance.Energy)
        Assert.Equal(1, town.OwnedToolCount())
        Assert.Equal(2, CType(town.OwnedTools()(0), FlagSet).CountValue)
        ' Short of the price, the next tool stays on sale.
        finance.Gold = town.ToolPrice(4) - 1
        town.BuyTool(4)
        Assert.Equal(1, town.OwnedToolCount())
        ' Tool 2 has left the sale list, so the unbought tool 4 is now its first entry.
        Assert.Equal(4, CType(town.PurchasableTools()(0), FlagSet).CountValue)
        Assert.Equal(town.ToolPrice(4) - 1, finance.Gold)
    End Sub

    <Fact>
    Public Sub TheGameDataIsFoundByItsKeysAndAnUnknownIdReadsTheDefault()
        ' TestGame.Form starts and shows MainForm once, before the game data is read here.
        Assert.NotNull(TestGame.Form)
        Dim data As SaveManager = SceneRenderer.Cities
        Dim sections = {"Item Code", "Monster Id", "Skill Id", "Weapon FirstValue", "Quest First", "Shop Count",
                        "Npc Id", "Event Id", "Enemy FirstValue", "Area Count", "Map FirstValue", "Character Id",
                        "Party First", "Dialog Id", "Tile Id", "Spell Id", "Scene Id", "Flag Id", "Animation Id",
                        "Sound Id", "Bgm Id", "Trap Id", "Door Id", "Chest Id", "Cost Id", "Rank Id"}
        For Each section In sections
            ' Each entry pairs a record name with its key property. "Monster Id", for example,
            ' takes MonsterCollection and requires FindMonster(record.Id) to return that very
            ' record.
            Dim name = section.Split(" "c)(0), key = section.Split(" "c)(1)
            Dim records As Collection = CallByName(data, name & "Collection", CallType.Method)
            Assert.True(records.Count > 0, name)
            For Each record In records
                Assert.Same(record, CallByName(data, "Find" & name, CallType.Method, CallByName(record, key, CallType.Get)))
            Next
        Next
        ' The callers' short names reach the same records, with their values.
        Assert.Equal(CInt(TextCatalog.RoomTheme.DiningHall), data.dxx(37).Luck)
        Assert.Equal(data.dxx(37).Level, data.GetItemValue1(37))
        Assert.True(data.dvw() > 0)
        ' Id 9999 is not in the data, so each lookup must give an empty string, 0 or False instead
        ' of failing.
        Assert.Equal("", data.GetItemName(9999))
        Assert.Equal(0, data.GetItemValue1(9999))
        Assert.Equal(0, data.FindScene(9999).git)
        Assert.Equal("", data.FindDialog(9999).gjo)
        Assert.False(data.GetQuestFlag(9999))
        Assert.Equal("", data.GetMonsterName(9999))
    End Sub

End Class
