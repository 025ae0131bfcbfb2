' The main screen's menus: what CityState.BuildActions offers under each TavernScreen menu.
Public Class MenuTests
    ' TavernScreen's menus in order (index = MenuCategory) and the action numbers its submenu dispatches
    ' from each, in BuildActions' order. The 改築 menu also lists the floors as 100 + n.
    Private Shared ReadOnly Table As (Label As String, Actions As Integer())() = {
        ("改築", {1}), ("改装", {4, 5, 6, 7, 8}), ("裏庭", {2, 33, 34, 35}), ("店舗", {9, 31, 11, 37}),
        ("料理", {12, 13, 16}), ("アイテム", {30, 17, 18, 19, 20}), ("仕事", {32, 22, 24, 21, 23, 38}),
        ("休息", {25}), ("システム", {26, 27, 28, 29})}

    ''' <summary>
    ''' Fills a fresh VB Collection through BuildActions, with the menu index cast to MenuCategory,
    ''' and returns its entries as ListItems in the order BuildActions added them; the equality
    ''' assertion below depends on that order.
    ''' </summary>
    Private Shared Function Offered(ByVal menu As Integer) As List(Of ListItem)
        Dim list As New Microsoft.VisualBasic.Collection
        SceneRenderer.Finance.BuildActions(CType(menu, TextCatalog.MenuCategory), list)
        Return list.Cast(Of ListItem)().ToList()
    End Function

    <Fact>
    Public Sub EveryDispatchedActionIsOfferedUnderItsMenuWithItsLabel()
        TestGame.NewGame()
        ' Milestones 33, 16, 10 and 35 are added first, so the menus that a new game leaves empty
        ' (see the next test) have entries to compare.
        For Each scene In {33, 16, 10, 35}
            SceneRenderer.Finance.AddMilestone(scene)
        Next
        Dim labels = CType(TestGame.Field(TestGame.Main, "sm"), String())
        Dim floors = SceneRenderer.Facilities.gdm
        Assert.True(floors >= 1)
        For menu = 0 To Table.Length - 1
            Assert.Equal(Table(menu).Label, labels(menu))
            Dim expected = Table(menu).Actions.Select(Function(n) (CStr(n), SceneRenderer.Guilds.ActionTypeText(CType(n, TextCatalog.ActionType)))).ToList()
            If menu = 0 Then
                ' Floors are added after the action entries, counting down from the highest; with
                ' gdm = 2 the 改築 list ends ("102", "2F"), ("101", "1F").
                For n = floors To 1 Step -1
                    expected.Add((CStr(100 + n), n & "F"))
                Next
            End If
            Assert.All(expected, Sub(e) Assert.NotEqual("", e.Item2))
            ' Each entry's uo(0) and uo(1) are compared with the expected (number, label) pairs,
            ' so the order must match as well as the content.
            Assert.Equal(expected, Offered(menu).Select(Function(i) (i.uo(0), i.uo(1))).ToList())
        Next
    End Sub

    <Fact>
    Public Sub ANewGameKeepsTheMilestoneMenusClosed()
        TestGame.NewGame()
        Assert.Empty(Offered(0))
        Assert.Empty(Offered(2))
        Assert.Empty(Offered(3))
        ' Action 24 is absent from this list, so 仕事 shows five of the six actions in Table.
        Assert.Equal({"32", "22", "21", "23", "38"}, Offered(6).Select(Function(i) i.uo(0)).ToArray())
    End Sub
End Class
