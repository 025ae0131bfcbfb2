' The inn (Hotel): building a floor and its refusals, a day's guests and income, the inn's state saved and loaded back.
Public Class HotelTests
    <Fact>
    Public Sub BuildingAFloorPaysManaAndMoneyAndAddsItsRooms()
        TestGame.NewGame()
        Dim hotel As Hotel = SceneRenderer.Facilities, finance As CityState = SceneRenderer.Finance
        Dim message = ""
        Dim energy = finance.Energy, gold = finance.Gold
        Assert.True(hotel.CanBuildFloor(message))
        hotel.BuildFloor()
        Assert.Equal(2, hotel.gdm)
        Assert.Equal(10, hotel.GetCellsOnFloor(2).Count)
        Assert.Equal(energy - finance.ComputeActionCost(TextCatalog.ActionType.BuildFloor, 1), finance.Energy)
        Assert.Equal(gold - 5000, finance.Gold)
    End Sub

    <Fact>
    Public Sub AFloorIsRefusedWithoutManaOrMoneyAndOverThreeFloorsARank()
        TestGame.NewGame()
        Dim hotel As Hotel = SceneRenderer.Facilities, finance As CityState = SceneRenderer.Finance
        Dim message = ""
        finance.Energy = finance.ComputeActionCost(TextCatalog.ActionType.BuildFloor, 1) - 1
        finance.Gold = 4999
        Assert.False(hotel.CanBuildFloor(message))
        Assert.Contains("マナが足りません", message)
        Assert.Contains("お金が足りません", message)
        finance.Energy = 1000
        finance.Gold = 1000000
        hotel.BuildFloor()
        Assert.True(hotel.CanBuildFloor(message))
        hotel.BuildFloor()
        Assert.Equal(3, hotel.gdm)
        Assert.False(hotel.CanBuildFloor(message))
        finance.Rank = 2
        Assert.True(hotel.CanBuildFloor(message))
    End Sub

    <Fact>
    Public Sub ADaysGuestsComeByThePriceAndPayForTheirRooms()
        TestGame.NewGame()
        Dim hotel As Hotel = SceneRenderer.Facilities, finance As CityState = SceneRenderer.Finance
        ' At the top price nobody takes the plain rooms of a new game; the inn loses reputation.
        hotel.gdq = TextCatalog.PriceLevel.TopLuxury
        Dim gold = finance.Gold
        RunDay()
        Assert.Equal(0, Today(TextCatalog.ReportItem.Guests))
        Assert.Equal(gold, finance.Gold)
        Assert.Equal(900, hotel.gds)
        ' At the lowest price guests come, each in a room, and pay its fee at half price.
        hotel.gdq = TextCatalog.PriceLevel.VeryCheap
        gold = finance.Gold
        RunDay()
        Dim guests = 0, fees = 0
        For Each cell As PlayerProfile In hotel.GetCellsOnFloor(1)
            If cell.Rank > 0 Then
                guests += 1
                fees += CInt(SceneRenderer.Cities.dxx(cell.Stamina).Range * 0.5)
            End If
        Next
        Assert.True(guests > 0)
        Assert.Equal(guests, Today(TextCatalog.ReportItem.Guests))
        Assert.Equal(fees, Today(TextCatalog.ReportItem.RoomRevenue))
        Assert.Equal(gold + fees + Today(TextCatalog.ReportItem.FoodRevenue), finance.Gold)
        ' With no cooking skill among the staff the dishes are still served; with no cleaning skill the rooms stay dirty.
        For Each staffId In {1, 2}
            hotel.FindStaff(staffId)(TextCatalog.DutyType.Cooking) = 0
        Next
        RunDay()
        Assert.True(Today(TextCatalog.ReportItem.DishesServed) > 0)
        For Each staffId In {1, 2}
            hotel.FindStaff(staffId)(TextCatalog.DutyType.Cleaning) = 0
        Next
        RunDay()
        Assert.Equal(0, Today(TextCatalog.ReportItem.Guests))
        ' Dishes with no popularity this season are still ordered, by chance alone.
        Dim plain As New Collection
        For Each line In {"900,a,10,0,1,0,0,0,0,0,0,0,0,1,0,0", "901,b,10,0,1,0,0,0,0,0,0,0,0,1,0,0"}
            Dim dish As New DishData
            dish.Load(line)
            plain.Add(dish)
        Next
        For i = 1 To 20
            Assert.Contains(hotel.ChooseMenuDish(plain), {900, 901})
        Next
    End Sub

    <Fact>
    Public Sub TheInnIsSavedAndLoadedBack()
        TestGame.NewGame()
        Dim hotel As Hotel = SceneRenderer.Facilities
        hotel.gdq = TextCatalog.PriceLevel.Cheap
        hotel.AddFertilizer(7)
        RunDay()
        Dim saved = hotel.dkz()
        ' SaveLoadMenu joins the inn with the other parts on ","
        Assert.DoesNotContain(",", saved)
        hotel.dlb()
        hotel.dla(saved)
        Assert.Equal(saved, hotel.dkz())
        Assert.Equal(CInt(TextCatalog.PriceLevel.Cheap), hotel.gdq)
        Assert.Equal(7, hotel.gdn)
    End Sub

    ''' <summary>The inn's part of the day's end, as ReportPanel.RunDailySettlement starts it.</summary>
    Private Sub RunDay()
        SceneRenderer.Finance.ResetDailyCounts()
        SceneRenderer.Facilities.SimulateDay(New Collection)
    End Sub

    Private Function Today(ByVal item As TextCatalog.ReportItem) As Integer
        Return SceneRenderer.Finance.FindZoneByType(TextCatalog.RecordPeriod.記録集計, 0)(item)
    End Function

End Class
