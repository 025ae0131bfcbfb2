' CityState (SceneRenderer.Finance): action costs and block reasons, spending, the day's end, save and load.
Public Class CityStateTests
    Private Shared ReadOnly Property Finance As CityState
        Get
            Return SceneRenderer.Finance
        End Get
    End Property

    <Fact>
    Public Sub ActionCostsFollowTheirFormulas()
        TestGame.NewGame()
        Assert.Equal(54, Finance.ComputeActionCost(TextCatalog.ActionType.BuildFloor, 2))           ' 6 * (floors + 1)^2
        Assert.Equal(1900, Finance.ComputeActionCost(TextCatalog.ActionType.UpgradeGate, 1, 3))     ' 500 * 3 + 200 * 2^2 / 2
        Assert.Equal(10, Finance.ComputeActionCost(TextCatalog.ActionType.UpgradeGate, 4, 3))       ' top tier: only 5 * 2^2 / 2
        Assert.Equal(9, Finance.ComputeActionCost(TextCatalog.ActionType.Meeting, 4, 9))            ' Ceiling((3 + 4) * 1.2)
        Assert.Equal(144, Finance.ComputeActionCost(TextCatalog.ActionType.Upgrade, TextCatalog.BuildingWing.本館, 2))
        Assert.Equal(0, Finance.ComputeActionCost(CType(101, TextCatalog.ActionType)))              ' a floor entry
    End Sub

    <Fact>
    Public Sub AnAilmentBlocksOnlyItsGroupOfActions()
        TestGame.NewGame()
        For n = 1 To 38
            Assert.Equal("", Finance.GetBlockReason(CType(n, TextCatalog.ActionType)))
        Next
        ' condition, an action it blocks (with the reason's start), an action it leaves open
        For Each c In {(6, 32, "沈黙", 12), (6, 9, "沈黙", 20), (4, 101, "無気力", 9), (5, 20, "頭痛", 30), (7, 12, "味音痴", 13), (1, 30, "マナ酔い", 17)}
            Finance.AddCondition(c.Item1, 1)
            Assert.StartsWith(c.Item3, Finance.GetBlockReason(CType(c.Item2, TextCatalog.ActionType)))
            Assert.Equal("", Finance.GetBlockReason(CType(c.Item4, TextCatalog.ActionType)))
            Finance.ReduceCondition(c.Item1, 1)
            Assert.Equal("", Finance.GetBlockReason(CType(c.Item2, TextCatalog.ActionType)))
        Next
    End Sub

    <Fact>
    Public Sub ExpandingTheGardenSpendsManaAndGoldOrIsRefused()
        TestGame.NewGame()
        Dim message = ""
        Dim gold = Finance.gcs, mana = Finance.gcu
        Assert.True(SceneRenderer.Facilities.CanExpandGarden(message), message)
        SceneRenderer.Facilities.dmh()
        Assert.Equal(mana - 10, Finance.gcu)
        Assert.Equal(gold - 500 - SceneRenderer.GetCityLevel() * SceneRenderer.GetCityLevel() * 1000, Finance.gcs)
        Finance.Energy = Finance.ComputeActionCost(TextCatalog.ActionType.ExpandGarden, 1) - 1
        Finance.Gold = 0
        Assert.False(SceneRenderer.Facilities.CanExpandGarden(message))
        Assert.Contains("マナが足りません", message)
        Assert.Contains("お金が足りません", message)
    End Sub

    ''' <summary>The day's profit that CityState recorded in yesterday's slot: takings less the day's costs (SumDailyCounts).</summary>
    Private Shared Function Profit() As Integer
        Return Finance.FindZoneByType(TextCatalog.RecordPeriod.記録集計, 1)(TextCatalog.ReportItem.宿泊以外)
    End Function

    <Fact>
    Public Sub TheDaysEndAdvancesTheDayAndPaysItsCostsWhenGoldCoversThem()
        TestGame.NewGame()
        Dim report = CType(TestGame.Field(TestGame.Main, "fResult"), ReportPanel)
        Finance.Energy = 0
        Finance.AddCondition(2, 1)      ' poisoned for a day: no mana comes back
        Finance.AddCondition(6, 2)
        Finance.gda = True
        Dim gold = Finance.gcs
        report.RunDailySettlement()
        Assert.Equal(1, Finance.gct)
        Assert.False(Finance.gda)
        Assert.Equal(0, Finance.gcu)
        Assert.Equal({0, 1}, {Finance(2), Finance(6)})
        Assert.True(CBool(TestGame.Field(report, "_solvent")))
        Assert.Equal(gold + Profit(), Finance.gcs)
        report.RunDailySettlement()
        Assert.InRange(Finance.gcu, 9, 12)    ' 6 and 10..20% of MaxEnergy 30
        Assert.Equal(0, Finance(6))
        ' A debt deeper than the day's takings: the day's costs are not paid.
        Finance.Gold = -100000
        report.RunDailySettlement()
        Assert.False(CBool(TestGame.Field(report, "_solvent")))
        Assert.Equal(-100000 + Profit() + Finance.SumDailyCounts(), Finance.gcs)
    End Sub

    <Fact>
    Public Sub SavedStateLoadsBackTheSame()
        TestGame.NewGame()
        Finance.AddMilestone(16)
        Finance.AddCondition(6, 3)
        Finance.SpendGold(1234)
        Finance.AdvanceDay(New Microsoft.VisualBasic.Collection)
        Dim saved = Finance.SaveState()
        TestGame.NewGame()
        Finance.LoadState(saved)
        Assert.Equal(saved, Finance.SaveState())
        Assert.Equal({8000 - 1234, 1, 2}, {Finance.gcs, Finance.gct, Finance(6)})
        Assert.True(Finance.HasMilestone(16))
    End Sub

    <Fact>
    Public Sub AShortOrDamagedSaveLoadsAsTheCodeReadsIt()
        TestGame.NewGame()
        ' An older, shorter string: the parts it has are read, the rest start from zero, not from the game before.
        Finance.LoadState("120/5/7")
        Assert.Equal({120, 5, 7, 0}, {Finance.gcs, Finance.gct, Finance.gcu, Finance.gcv})
        Assert.False(Finance.HasMilestone(1))
        ' A part that is not a number is not read: the load throws.
        Assert.Throws(Of InvalidCastException)(Sub() Finance.LoadState("12x/5"))
    End Sub
End Class
