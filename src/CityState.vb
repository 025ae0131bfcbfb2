''' <summary>
''' Keeps the saved state behind Gold, Day, Energy, the two ratings, ten conditions and the
''' festival, plus keyed collections of friends, projects, quests, missions, stock entries, record
''' zones and milestones. SaveState writes it as 39 '/'-separated fields with list items joined by
''' ':', and LoadState clears everything and reads back the fields present, by position. AdvanceDay
''' and AdvanceQuestsAndMissions run the daily simulation and append messages to the report
''' collection they are given. A quest timer that runs out calls CompleteQuest, which applies the
''' plan's effects. Record zones exist only after StartNewGame or a load that contains them, and
''' most rules read catalogues through SceneRenderer.
''' </summary>
Public Class CityState

    Private _gold As Counter
    Private _day As Counter
    Private _energy As Counter
    Private _maxEnergy As Counter
    Private _weather As Counter
    Private _economy As Counter
    Private _rank As Counter
    ''' <summary>
    ''' Ten Counters, indexes 0 to 9, reached through the default Condition property. AdvanceDay
    ''' reads index 2 through Me(2), and GetBlockReason reads indexes 1, 4, 5, 6 and 7 the same way.
    ''' </summary>
    Private _conditions(9) As Counter
    Private _tournamentFlag As Counter
    ''' <summary>
    ''' Records in this and the later collections are added under the key "ID" followed by the
    ''' record's id field, and LoadState, RemoveQuest, RemoveMilestone and CompleteQuest remove or
    ''' rebuild items by that key. AddTravel is the one path that adds without a key. A second keyed
    ''' Add with the same key raises an error.
    ''' </summary>
    Private _friends As New Microsoft.VisualBasic.Collection
    Private _projects As New Microsoft.VisualBasic.Collection
    Private _quests As New Microsoft.VisualBasic.Collection
    Private _auxValueA As Counter
    Private _auxValueB As Counter
    ''' <summary>
    ''' Stored as 1 or 0 behind DayPending. When AdvanceDay finds it set, it clears glc on every
    ''' quest and then sets it back to False.
    ''' </summary>
    Private _dayPending As Counter
    Private _commodities As New Microsoft.VisualBasic.Collection
    Private _travels As New Microsoft.VisualBasic.Collection
    Private _missions As New Microsoft.VisualBasic.Collection
    Private _stockA As Counter
    Private _stockB As Counter
    Private _security As Counter
    Private _securityAccumA As Counter
    Private _securityAccumB As Counter
    Private _seed As Counter
    ''' <summary>
    ''' Save field 33 comes from aba and goes back in through abc. ClearState calls abb on it, and
    ''' BuildSaveKey hands abd the elapsed seconds.
    ''' </summary>
    Private _playTime As New PlayTimeTracker()
    Private _stockEntries As New Microsoft.VisualBasic.Collection
    Private _zones As New Microsoft.VisualBasic.Collection
    Private _milestones As New Microsoft.VisualBasic.Collection
    Private _festivalKind As Counter
    Private _festivalDaysLeft As Counter

    Public Const MaxSlots As Integer = 1000
    Public Const MaxDays As Integer = 30
    Public Const SeasonMonths As Integer = 12
    Public Const SeasonMonthsAlt As Integer = 12

    ''' <summary>
    ''' Start of the current play-time interval. StartNewGame, TouchTimer and BuildSaveKey set it to
    ''' Now, and BuildSaveKey measures the seconds since it. SaveState does not write it.
    ''' </summary>
    Private _timerStart As DateTime

    ''' <summary>
    ''' Eleven entries, indexes 0 to 10. ResetDailyCounts zeroes them, SumDailyCounts totals them
    ''' and dcz hands out this very array.
    ''' </summary>
    Public _dailyCounts(10) As Integer
    Public _dailyTotals(10) As Integer

    ''' <summary>
    ''' Builds every scalar Counter with the same three arguments, with 0 as the second. The
    ''' collections and _playTime are created in their declarations, so a new object has no record
    ''' zones and no starting friend until StartNewGame adds them or LoadState restores them from a
    ''' save.
    ''' </summary>
    Public Sub New()
        _gold = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _day = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _energy = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _maxEnergy = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _weather = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _economy = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _rank = New Counter("体験版　王国裏街道の宿場街", 0, "")
        ' The bound 10 - 1 covers the ten slots of _conditions(9).
        For i As Integer = 0 To 10 - 1
            _conditions(i) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        Next
        _tournamentFlag = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _auxValueA = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _auxValueB = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _dayPending = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _stockA = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _stockB = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _security = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _securityAccumA = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _securityAccumB = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _seed = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _festivalKind = New Counter("体験版　王国裏街道の宿場街", 0, "")
        _festivalDaysLeft = New Counter("体験版　王国裏街道の宿場街", 0, "")
    End Sub

    'セーブ用変数--------------------------------------------------------------------
    Public Property Gold As Integer
        Get
            ' Each scalar property follows this pattern: CInt of yr() on read and ys(value) on
            ' write, while the Add, Reduce, Use and Spend subs pass their amount to yp or yq. No
            ' range is checked here. Limits such as Energy at most MaxEnergy, or Economy and
            ' Security between 1 and 7, are kept by AddEnergyCapped, UpdateEconomy and
            ' UpdateSecurity.
            Return CInt(_gold.yr())
        End Get
        Set(value As Integer)
            _gold.ys(value)
        End Set
    End Property
    Public Sub AddGold(amount As Integer)
        _gold.yp(amount)
    End Sub
    Public Sub SpendGold(amount As Integer)
        _gold.yq(amount)
    End Sub

    Public Property Day As Integer
        Get
            Return CInt(_day.yr())
        End Get
        Set(value As Integer)
            _day.ys(value)
        End Set
    End Property

    Public Property Energy As Integer
        Get
            Return CInt(_energy.yr())
        End Get
        Set(value As Integer)
            _energy.ys(value)
        End Set
    End Property
    Public Sub AddEnergy(amount As Integer)
        _energy.yp(amount)
    End Sub
    Public Sub UseEnergy(amount As Integer)
        _energy.yq(amount)
    End Sub

    Public Property MaxEnergy As Integer
        Get
            Return CInt(_maxEnergy.yr())
        End Get
        Set(value As Integer)
            _maxEnergy.ys(value)
        End Set
    End Property
    Public Sub AddMaxEnergy(amount As Integer)
        _maxEnergy.yp(amount)
    End Sub
    Public Sub ReduceMaxEnergy(amount As Integer)
        _maxEnergy.yq(amount)
    End Sub

    Public Property Weather As Integer
        Get
            Return CInt(_weather.yr())
        End Get
        Set(value As Integer)
            _weather.ys(value)
        End Set
    End Property

    Public Property Economy As Integer
        Get
            Return CInt(_economy.yr())
        End Get
        Set(value As Integer)
            _economy.ys(value)
        End Set
    End Property

    Public Property Rank As Integer
        Get
            Return CInt(_rank.yr())
        End Get
        Set(value As Integer)
            _rank.ys(value)
        End Set
    End Property

    Default Public Property Condition(ByVal index As Integer) As Integer
        Get
            Dim retInt As Integer = 0
            ' Only the upper bound is checked. Index 10 or above reads as 0 and ignores writes, so
            ' Me(12) gives 0 and no error.
            If index < 10 Then
                retInt = CInt(_conditions(index).yr())
            End If
            Return retInt
        End Get
        Set(value As Integer)
            If index < 10 Then
                _conditions(index).ys(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' AddCondition and ReduceCondition apply the same upper-bound test and do nothing for an index
    ''' of 10 or more.
    ''' </summary>
    Public Sub AddCondition(index As Integer, amount As Integer)
        If index < 10 Then
            _conditions(index).yp(amount)
        End If
    End Sub
    Public Sub ReduceCondition(index As Integer, amount As Integer)
        If index < 10 Then
            _conditions(index).yq(amount)
        End If
    End Sub

    Public Property TournamentFlag As Boolean
        Get
            Dim retBool As Boolean
            ' Only a stored 1 reads as True. Any other value, such as a 2 loaded from a save,
            ' reads as False.
            If _tournamentFlag.yr() = 1 Then
                retBool = True
            Else
                retBool = False
            End If
            Return retBool
        End Get
        Set(value As Boolean)
            If value = True Then
                _tournamentFlag.ys(1)
            Else
                _tournamentFlag.ys(0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scans _friends in order for the first record whose Quantity equals id. When none matches,
    ''' the result is a record built from the constructor string that was never added to _friends,
    ''' so AddFriendship, SetFriendFlag and the other wrappers then act on a record outside the
    ''' collection. An exception inside the loop is caught and whatever retCls holds at that moment
    ''' is returned.
    ''' </summary>
    Public Function FindFriend(id As Integer, Optional flag As Boolean = True) As ProgressRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As ProgressRecord = New ProgressRecord(DEFSTR)

        Try
            For Each w3 As ProgressRecord In _friends
                If w3.Quantity = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _projects, matching FirstCounter. GetProjectLevel and AdvanceProject both
    ''' go through it.
    ''' </summary>
    Public Function FindProject(id As Integer, Optional flag As Boolean = True) As ExtendedCounters
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As ExtendedCounters = New ExtendedCounters(DEFSTR)

        Try
            For Each w3 As ExtendedCounters In _projects
                If w3.FirstCounter = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _quests, matching gkx. ProcessProposals compares the result's gkx with 0 to
    ''' decide that no quest exists for the id.
    ''' </summary>
    Public Function FindQuest(id As Integer, Optional flag As Boolean = True) As ProposalEntry
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As ProposalEntry = New ProposalEntry(DEFSTR)

        Try
            For Each w3 As ProposalEntry In _quests
                If w3.gkx = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' AddStockA and ReduceStockA act on _auxValueA, and AddStockB and ReduceStockB act on
    ''' _auxValueB. CompleteQuest calls AddStockA(1) for 水花の伝承 plans and AddStockB(1) for 提案 plans.
    ''' StockA and StockB themselves change only through AddStockC/D, their setters and
    ''' UpdateEconomy.
    ''' </summary>
    Public Property AuxValueA As Integer
        Get
            Return CInt(_auxValueA.yr())
        End Get
        Set(value As Integer)
            _auxValueA.ys(value)
        End Set
    End Property
    Public Sub AddStockA(amount As Integer)
        _auxValueA.yp(amount)
    End Sub
    Public Sub ReduceStockA(amount As Integer)
        _auxValueA.yq(amount)
    End Sub

    Public Property AuxValueB As Integer
        Get
            Return CInt(_auxValueB.yr())
        End Get
        Set(value As Integer)
            _auxValueB.ys(value)
        End Set
    End Property
    Public Sub AddStockB(amount As Integer)
        _auxValueB.yp(amount)
    End Sub
    Public Sub ReduceStockB(amount As Integer)
        _auxValueB.yq(amount)
    End Sub

    Public Property DayPending As Boolean
        Get
            Dim retBool As Boolean
            If _dayPending.yr() = 1 Then
                retBool = True
            Else
                retBool = False
            End If
            Return retBool
        End Get
        Set(value As Boolean)
            If value = True Then
                _dayPending.ys(1)
            Else
                _dayPending.ys(0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same lookup over _commodities, matching gld. LoadState restores these records under "ID"
    ''' &amp; gld.
    ''' </summary>
    Public Function FindCommodity(id As Integer, Optional flag As Boolean = True) As CommodityRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As CommodityRecord = New CommodityRecord(DEFSTR)

        Try
            For Each w3 As CommodityRecord In _commodities
                If w3.gld = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _travels, matching glf.
    ''' </summary>
    Public Function FindTravel(id As Integer, Optional flag As Boolean = True) As TravelRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As TravelRecord = New TravelRecord(DEFSTR)

        Try
            For Each w3 As TravelRecord In _travels
                If w3.glf = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _missions, matching glj. CompleteQuest uses it to read the mission's glo
    ''' before the mission is removed.
    ''' </summary>
    Public Function FindMission(id As Integer, Optional flag As Boolean = True) As MissionRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As MissionRecord = New MissionRecord(DEFSTR)

        Try
            For Each w3 As MissionRecord In _missions
                If w3.glj = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' AddStockC and ReduceStockC reach _stockA, and AddStockD and ReduceStockD reach _stockB.
    ''' UpdateEconomy compares both with the city threshold and sets both to 0 as soon as either
    ''' reaches it.
    ''' </summary>
    Public Property StockA As Integer
        Get
            Return CInt(_stockA.yr())
        End Get
        Set(value As Integer)
            _stockA.ys(value)
        End Set
    End Property
    Public Sub AddStockC(amount As Integer)
        _stockA.yp(amount)
    End Sub
    Public Sub ReduceStockC(amount As Integer)
        _stockA.yq(amount)
    End Sub

    Public Property StockB As Integer
        Get
            Return CInt(_stockB.yr())
        End Get
        Set(value As Integer)
            _stockB.ys(value)
        End Set
    End Property
    Public Sub AddStockD(amount As Integer)
        _stockB.yp(amount)
    End Sub
    Public Sub ReduceStockD(amount As Integer)
        _stockB.yq(amount)
    End Sub

    ''' <summary>
    ''' UpdateSecurity moves this by one step at a time between 1 and 7. StartNewGame sets it to 3.
    ''' </summary>
    Public Property Security As Integer
        Get
            Return CInt(_security.yr())
        End Get
        Set(value As Integer)
            _security.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' AddStockE and ReduceStockE act on _securityAccumA, and AddStockF and ReduceStockF act on
    ''' _securityAccumB. In UpdateSecurity, A reaching the threshold pushes Security up and B pushes
    ''' it down.
    ''' </summary>
    Public Property SecurityAccumA As Integer
        Get
            Return CInt(_securityAccumA.yr())
        End Get
        Set(value As Integer)
            _securityAccumA.ys(value)
        End Set
    End Property
    Public Sub AddStockE(amount As Integer)
        _securityAccumA.yp(amount)
    End Sub
    Public Sub ReduceStockE(amount As Integer)
        _securityAccumA.yq(amount)
    End Sub

    Public Property SecurityAccumB As Integer
        Get
            Return CInt(_securityAccumB.yr())
        End Get
        Set(value As Integer)
            _securityAccumB.ys(value)
        End Set
    End Property
    Public Sub AddStockF(amount As Integer)
        _securityAccumB.yp(amount)
    End Sub
    Public Sub ReduceStockF(amount As Integer)
        _securityAccumB.yq(amount)
    End Sub

    ''' <summary>
    ''' Set once in StartNewGame to a value from 1 to 100000 and saved in field 32. AdvanceDay adds
    ''' Day and Energy to it to seed the festival rolls.
    ''' </summary>
    Public Property Seed As Integer
        Get
            Return CInt(_seed.yr())
        End Get
        Set(value As Integer)
            _seed.ys(value)
        End Set
    End Property

    ''' <summary>
    ''' Same lookup over _stockEntries, matching FirstCounter, the id that AddStockEntry hands out.
    ''' </summary>
    Public Function FindStockEntry(id As Integer, Optional flag As Boolean = True) As CounterSet
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As CounterSet = New CounterSet(DEFSTR)

        Try
            For Each w3 As CounterSet In _stockEntries
                If w3.FirstCounter = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _zones, matching the zone id held in Gold. FindZoneByType is the
    ''' period-and-slot lookup the record logic uses.
    ''' </summary>
    Public Function FindZone(id As Integer, Optional flag As Boolean = True) As SlotRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As SlotRecord = New SlotRecord(DEFSTR)

        Try
            For Each w3 As SlotRecord In _zones
                If w3.Gold = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' Same lookup over _milestones, matching glp. ResetMilestone changes glq through it.
    ''' </summary>
    Public Function FindMilestone(id As Integer, Optional flag As Boolean = True) As MilestoneRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As MilestoneRecord = New MilestoneRecord(DEFSTR)

        Try
            For Each w3 As MilestoneRecord In _milestones
                If w3.glp = id Then
                    retCls = w3
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return retCls
    End Function

    ''' <summary>
    ''' A FestivalKind of 0 means no festival. In that state FestivalDaysLeft holds the cooldown
    ''' AdvanceDay checks before rolling for a new festival. While a festival runs, it holds the
    ''' days shown as left.
    ''' </summary>
    Public Property FestivalKind As Integer
        Get
            Return CInt(_festivalKind.yr())
        End Get
        Set(value As Integer)
            _festivalKind.ys(value)
        End Set
    End Property
    Public Property FestivalDaysLeft As Integer
        Get
            Return CInt(_festivalDaysLeft.yr())
        End Get
        Set(value As Integer)
            _festivalDaysLeft.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' AddStockG and ReduceStockG act on _festivalDaysLeft. AdvanceDay calls ReduceStockG(1) once
    ''' per day in the running state, and in the idle state whenever the value is positive.
    ''' </summary>
    Public Sub AddStockG(amount As Integer)
        _festivalDaysLeft.yp(amount)
    End Sub
    Public Sub ReduceStockG(amount As Integer)
        _festivalDaysLeft.yq(amount)
    End Sub

    ''' <summary>
    ''' Returns every field that SaveState writes to its empty state: each scalar gets ys(0), each
    ''' collection is cleared and _playTime gets abb(). _dailyCounts, _dailyTotals and _timerStart
    ''' are left as they are. LoadState and StartNewGame call this first, so no saved field from the
    ''' previous run carries over.
    ''' </summary>
    Private Sub ClearState()
        _gold.ys(0)
        _day.ys(0)
        _energy.ys(0)
        _maxEnergy.ys(0)
        _weather.ys(0)
        _economy.ys(0)
        _rank.ys(0)
        _conditions(0).ys(0)
        _conditions(1).ys(0)
        _conditions(2).ys(0)
        _conditions(3).ys(0)
        _conditions(4).ys(0)
        _conditions(5).ys(0)
        _conditions(6).ys(0)
        _conditions(7).ys(0)
        _conditions(8).ys(0)
        _conditions(9).ys(0)
        _tournamentFlag.ys(0)
        _friends.Clear()
        _projects.Clear()
        _quests.Clear()
        _auxValueA.ys(0)
        _auxValueB.ys(0)
        _dayPending.ys(0)
        _commodities.Clear()
        _travels.Clear()
        _missions.Clear()
        _stockA.ys(0)
        _stockB.ys(0)
        _security.ys(0)
        _securityAccumA.ys(0)
        _securityAccumB.ys(0)
        _seed.ys(0)
        _playTime.abb()
        _stockEntries.Clear()
        _zones.Clear()
        _milestones.Clear()
        _festivalKind.ys(0)
        _festivalDaysLeft.ys(0)
    End Sub
    ''' <summary>
    ''' Builds the 39 fields, indexes 0 to 38, that LoadState reads back strictly by position.
    ''' Scalars are CStr of yr(), and each list field is the items' own text joined with ':',
    ''' through Serialize for four record types and eye, eyo, eze, fac or fak for the rest. Item
    ''' texts must not contain '/' or ':', since LoadState splits on both. A new field belongs at
    ''' the end in both methods, because LoadState skips every index past the end of a shorter
    ''' string.
    ''' </summary>
    Public Function SaveState() As String
        Dim s As String
        Dim parts(38) As String
        Dim w3 As ProgressRecord
        Dim w4 As ExtendedCounters
        Dim w5 As ProposalEntry
        Dim w6 As CommodityRecord
        Dim w7 As TravelRecord
        Dim w7y As MissionRecord
        Dim ewy As CounterSet
        Dim ea4 As SlotRecord

        parts(0) = CStr(_gold.yr())
        parts(1) = CStr(_day.yr())
        parts(2) = CStr(_energy.yr())
        parts(3) = CStr(_maxEnergy.yr())
        parts(4) = CStr(_weather.yr())
        parts(5) = CStr(_economy.yr())
        parts(6) = CStr(_rank.yr())
        parts(7) = CStr(_conditions(0).yr())
        parts(8) = CStr(_conditions(1).yr())
        parts(9) = CStr(_conditions(2).yr())
        parts(10) = CStr(_conditions(3).yr())
        parts(11) = CStr(_conditions(4).yr())
        parts(12) = CStr(_conditions(5).yr())
        parts(13) = CStr(_conditions(6).yr())
        parts(14) = CStr(_conditions(7).yr())
        parts(15) = CStr(_conditions(8).yr())
        parts(16) = CStr(_conditions(9).yr())
        parts(17) = CStr(_tournamentFlag.yr())
        For Each w3 In _friends
            ' Each item is followed by ':', and the joined text is then passed through
            ' GraphicsHelper.RemoveLastSeparator before it is stored. With an empty collection the loop adds
            ' nothing and the part is still Nothing when RemoveLastSeparator gets it.
            parts(18) = parts(18) & w3.Serialize() & ":"
        Next
        parts(18) = GraphicsHelper.RemoveLastSeparator(parts(18))
        For Each w4 In _projects
            parts(19) = parts(19) & w4.Serialize() & ":"
        Next
        parts(19) = GraphicsHelper.RemoveLastSeparator(parts(19))
        For Each w5 In _quests
            parts(20) = parts(20) & w5.eye() & ":"
        Next
        parts(20) = GraphicsHelper.RemoveLastSeparator(parts(20))

        parts(21) = CStr(_auxValueA.yr())
        parts(22) = CStr(_auxValueB.yr())
        parts(23) = CStr(_dayPending.yr())
        For Each w6 In _commodities
            parts(24) = parts(24) & w6.eyo() & ":"
        Next
        parts(24) = GraphicsHelper.RemoveLastSeparator(parts(24))
        For Each w7 In _travels
            parts(25) = parts(25) & w7.eze() & ":"
        Next
        parts(25) = GraphicsHelper.RemoveLastSeparator(parts(25))
        For Each w7y In _missions
            parts(26) = parts(26) & w7y.fac() & ":"
        Next
        parts(26) = GraphicsHelper.RemoveLastSeparator(parts(26))

        parts(27) = CStr(_stockA.yr())
        parts(28) = CStr(_stockB.yr())
        parts(29) = CStr(_security.yr())
        parts(30) = CStr(_securityAccumA.yr())
        parts(31) = CStr(_securityAccumB.yr())
        parts(32) = CStr(_seed.yr())

        ' Field 33 is whatever aba() returns, and LoadState passes it to abc without parsing it.
        parts(33) = _playTime.aba()
        For Each ewy In _stockEntries
            parts(34) = parts(34) & ewy.Serialize() & ":"
        Next
        parts(34) = GraphicsHelper.RemoveLastSeparator(parts(34))
        For Each ea4 In _zones
            parts(35) = parts(35) & ea4.Serialize() & ":"
        Next
        parts(35) = GraphicsHelper.RemoveLastSeparator(parts(35))

        For Each ecx As MilestoneRecord In _milestones
            parts(36) = parts(36) & ecx.fak() & ":"
        Next
        parts(36) = GraphicsHelper.RemoveLastSeparator(parts(36))
        parts(37) = CStr(_festivalKind.yr())
        parts(38) = CStr(_festivalDaysLeft.yr())

        ' A 39-slot array joined with '/' yields 38 separators, and that count is what lets
        ' LoadState find every field by index.
        s = Join(parts, "/")

        Return s
    End Function
    ''' <summary>
    ''' Splits on '/', clears all saved fields with ClearState, then applies each field only if the
    ''' string reaches its index, so a short string leaves the later fields at their cleared values.
    ''' Numeric fields go through CInt, which raises an error on empty or non-numeric text. An empty
    ''' s therefore fails on field 0 after ClearState has already wiped the state.
    ''' </summary>
    Public Sub LoadState(s As String)
        Dim parts() As String
        parts = s.Split("/"c)
        ClearState()
        If UBound(parts) >= 0 Then
            _gold.ys(CInt(parts(0)))
        End If
        If UBound(parts) >= 1 Then
            _day.ys(CInt(parts(1)))
        End If
        If UBound(parts) >= 2 Then
            _energy.ys(CInt(parts(2)))
        End If
        If UBound(parts) >= 3 Then
            _maxEnergy.ys(CInt(parts(3)))
        End If
        If UBound(parts) >= 4 Then
            _weather.ys(CInt(parts(4)))
        End If
        If UBound(parts) >= 5 Then
            _economy.ys(CInt(parts(5)))
        End If
        If UBound(parts) >= 6 Then
            _rank.ys(CInt(parts(6)))
        End If
        If UBound(parts) >= 7 Then
            _conditions(0).ys(CInt(parts(7)))
        End If
        If UBound(parts) >= 8 Then
            _conditions(1).ys(CInt(parts(8)))
        End If
        If UBound(parts) >= 9 Then
            _conditions(2).ys(CInt(parts(9)))
        End If
        If UBound(parts) >= 10 Then
            _conditions(3).ys(CInt(parts(10)))
        End If
        If UBound(parts) >= 11 Then
            _conditions(4).ys(CInt(parts(11)))
        End If
        If UBound(parts) >= 12 Then
            _conditions(5).ys(CInt(parts(12)))
        End If
        If UBound(parts) >= 13 Then
            _conditions(6).ys(CInt(parts(13)))
        End If
        If UBound(parts) >= 14 Then
            _conditions(7).ys(CInt(parts(14)))
        End If
        If UBound(parts) >= 15 Then
            _conditions(8).ys(CInt(parts(15)))
        End If
        If UBound(parts) >= 16 Then
            _conditions(9).ys(CInt(parts(16)))
        End If
        If UBound(parts) >= 17 Then
            _tournamentFlag.ys(CInt(parts(17)))
        End If

        Dim sita() As String
        Dim i As Integer
        Dim DEFSTR As String
        ' Each list field works the same way. Empty text adds no records. Otherwise every
        ' ':'-separated piece goes to the record type's string constructor, and the record is
        ' stored under "ID" plus the id that constructor produced. Two pieces with the same id
        ' make the keyed Add raise an error. sita is reused for every list field.
        If UBound(parts) >= 18 Then
            If parts(18) <> "" Then
                Dim w3 As ProgressRecord
                sita = parts(18).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w3 = New ProgressRecord(DEFSTR, sita(i))
                    _friends.Add(w3, "ID" & w3.Quantity)
                Next
            End If
        End If

        If UBound(parts) >= 19 Then
            If parts(19) <> "" Then
                Dim w4 As ExtendedCounters
                sita = parts(19).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w4 = New ExtendedCounters(DEFSTR, sita(i))
                    _projects.Add(w4, "ID" & w4.FirstCounter)
                Next
            End If
        End If
        If UBound(parts) >= 20 Then
            If parts(20) <> "" Then
                Dim w5 As ProposalEntry
                sita = parts(20).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w5 = New ProposalEntry(DEFSTR, sita(i))
                    _quests.Add(w5, "ID" & w5.gkx)
                Next
            End If
        End If

        If UBound(parts) >= 21 Then
            _auxValueA.ys(CInt(parts(21)))
        End If
        If UBound(parts) >= 22 Then
            _auxValueB.ys(CInt(parts(22)))
        End If
        If UBound(parts) >= 23 Then
            _dayPending.ys(CInt(parts(23)))
        End If
        If UBound(parts) >= 24 Then
            If parts(24) <> "" Then
                Dim w6 As CommodityRecord
                sita = parts(24).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w6 = New CommodityRecord(DEFSTR, sita(i))
                    _commodities.Add(w6, "ID" & w6.gld)
                Next
            End If
        End If
        If UBound(parts) >= 25 Then
            If parts(25) <> "" Then
                Dim w7 As TravelRecord
                sita = parts(25).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w7 = New TravelRecord(DEFSTR, sita(i))
                    ' Travel records are keyed here by "ID" & glf, although AddTravel stores them
                    ' without a key, so every glf in a save must be distinct. AddTravel assigns
                    ' glf from _travels.Count + 1.
                    _travels.Add(w7, "ID" & w7.glf)
                Next
            End If
        End If

        If UBound(parts) >= 26 Then
            If parts(26) <> "" Then
                Dim w7y As MissionRecord
                sita = parts(26).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    w7y = New MissionRecord(DEFSTR, sita(i))
                    _missions.Add(w7y, "ID" & w7y.glj)
                Next
            End If
        End If

        If UBound(parts) >= 27 Then
            _stockA.ys(CInt(parts(27)))
        End If
        If UBound(parts) >= 28 Then
            _stockB.ys(CInt(parts(28)))
        End If
        If UBound(parts) >= 29 Then
            _security.ys(CInt(parts(29)))
        End If
        If UBound(parts) >= 30 Then
            _securityAccumA.ys(CInt(parts(30)))
        End If
        If UBound(parts) >= 31 Then
            _securityAccumB.ys(CInt(parts(31)))
        End If
        If UBound(parts) >= 32 Then
            _seed.ys(CInt(parts(32)))
        End If
        If UBound(parts) >= 33 Then
            ' abc receives the raw field text, even when it is empty.
            _playTime.abc(parts(33))
        End If
        If UBound(parts) >= 34 Then
            If parts(34) <> "" Then
                Dim ewy As CounterSet
                sita = parts(34).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    ewy = New CounterSet(DEFSTR, sita(i))
                    _stockEntries.Add(ewy, "ID" & ewy.FirstCounter)
                Next
            End If
        End If
        If UBound(parts) >= 35 Then
            If parts(35) <> "" Then
                Dim ea4 As SlotRecord
                sita = parts(35).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    ea4 = New SlotRecord(DEFSTR, sita(i))
                    _zones.Add(ea4, "ID" & ea4.Gold)
                Next
            End If
        End If

        If UBound(parts) >= 36 Then
            If parts(36) <> "" Then
                Dim ecx As MilestoneRecord
                sita = parts(36).Split(":"c)
                For i = 0 To sita.Length - 1
                    DEFSTR = "体験版　王国裏街道の宿場街"
                    ecx = New MilestoneRecord(DEFSTR, sita(i))
                    _milestones.Add(ecx, "ID" & ecx.glp)
                Next
            End If
        End If
        If UBound(parts) >= 37 Then
            _festivalKind.ys(CInt(parts(37)))
        End If
        If UBound(parts) >= 38 Then
            _festivalDaysLeft.ys(CInt(parts(38)))
        End If

    End Sub
    'セーブ用変数--------------------------------------------------------------------

    Public Sub ResetDailyCounts()
        ' Zeroes all eleven _dailyCounts entries, then items 0 to ReportItemMax of the 記録集計 zone
        ' with Copper 0, which is the zone ApplyZoneEffect writes the current figures into. Before
        ' any zones exist, FindZoneByType returns a record outside _zones and the second loop
        ' reaches no stored zone.
        Dim cls As SlotRecord
        For i As Integer = 0 To _dailyCounts.Count - 1
            _dailyCounts(i) = 0
        Next
        cls = FindZoneByType(TextCatalog.RecordPeriod.記録集計, 0)
        For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
            cls(i) = 0
        Next
    End Sub

    Public Function SumDailyCounts() As Integer
        ' Totals all eleven entries. AdvanceDay subtracts this total from the lodging sum to get
        ' the value it stores at index 6.
        Dim retInt As Integer = 0
        For i As Integer = 0 To _dailyCounts.Count - 1
            retInt = retInt + _dailyCounts(i)
        Next
        Return retInt
    End Function

    '健康度による怪我人の発生確率
    Private Function RollInjury(ba As Integer) As Boolean
        ' Every caller passes city.gkr as ba, and each True result is one successful roll in
        ' AdvanceQuestsAndMissions. ba of 1 or lower makes the threshold 100 or more, so every
        ' value from 1 to 100 passes.
        Dim ret As Boolean = False
        ' The threshold is (11 - ba) * 8 + 20, compared with GraphicsHelper.RandomRange(1, 100). ba 3
        ' gives 84, ba 10 gives 28 and ba 11 gives 20. A lower ba raises the threshold.
        If (11 - ba) * 8 + 20 >= GraphicsHelper.RandomRange(1, 100) Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Works in three passes: it lowers every positive gla by one, rolls each mission's outcome
    ''' against its city, then lowers every positive gky and calls CompleteQuest for each quest
    ''' whose gky reaches 0. Missions are rolled before the quest timers, so a mission gets its last
    ''' roll before CompleteQuest returns its items and removes it from _missions. A 'ニュース' report
    ''' is added at the end on every call.
    ''' </summary>
    Public Sub AdvanceQuestsAndMissions(mhc As Microsoft.VisualBasic.Collection)
        Dim quest As ProposalEntry
        For Each quest In _quests
            ' gla is the wait before a rearmed quest is shown again. CompleteQuest sets it from
            ' the plan's gmd, and GetQuestsReadyToShow hides the quest until it reaches 0.
            If quest.gla > 0 Then
                quest.gla -= 1
            End If
        Next

        Dim mission As MissionRecord
        Dim city As Assignment
        For Each mission In _missions
            ' city comes from SceneRenderer.Cities.FindNpc for the mission's gll. Its gkr, gks and
            ' gkp drive the injury thresholds, the level term and the multiplier below.
            city = SceneRenderer.Cities.FindNpc(mission.gll)
            ' A mission whose glk is below 20 gets only an ezp call with 20 to 50 on this pass and
            ' skips every risk roll.
            If mission.glk < 20 Then
                mission.ezp(GraphicsHelper.RandomRange(20, 50))
            Else
                Dim risk As Integer
                ' risk = gkr * RandomRange(20, 30) + cityLevel^2 * RandomRange(3, 8), then multiplied by project
                ' level + 1. Example: gkr 2 with 25, city level 3 with 5, and project level 1
                ' give (50 + 45) * 2 = 190.
                risk = CInt(city.gkr * GraphicsHelper.RandomRange(20, 30) + GetCityLevel(city.gks) ^ 2 * GraphicsHelper.RandomRange(3, 8))
                Dim mult As Integer = GetProjectLevel(city.gkp) + 1
                risk = risk * mult
                ' r splits the pass into three bands: 1 to 30 checks glm against risk, 31 to 60
                ' checks gln against risk, and 61 to 100 rolls only for reward items.
                Dim r As Integer = GraphicsHelper.RandomRange(1, 100)
                ' First come two RollInjury tries, each passing 1 to ezz on success. If glm
                ' reaches risk, four more such tries follow, then ezq gets 10 to risk \ 2 and one
                ' reward roll is made. Otherwise ezq gets risk \ 2 to risk. With risk 190 the
                ' success draw runs from 10 to 95 and the failure draw from 95 to 190.
                If r <= 30 Then
                    For i As Integer = 1 To 2
                        If RollInjury(city.gkr) = True Then
                            mission.ezz(1)
                        End If
                    Next
                    If mission.glm >= risk Then
                        For i As Integer = 1 To 4
                            If RollInjury(city.gkr) = True Then
                                mission.ezz(1)
                            End If
                        Next
                        mission.ezq(GraphicsHelper.RandomRange(10, risk \ 2))
                        If RollInjury(city.gkr) = True Then
                            Dim gemN As Integer = PickRewardItem(mission.gll)
                            If gemN > 0 Then
                                AddStockEntry(mission.gll, gemN)
                            End If
                        End If
                    Else
                        mission.ezq(GraphicsHelper.RandomRange(risk \ 2, risk))
                    End If
                ElseIf r <= 60 Then
                    ' When risk is at most gln, m1 grows with gln / risk. For example, gln 90 and
                    ' risk 30 give 12 + 3 = 15, so each of the two successful tries passes 3 to 7
                    ' (15 \ 4 to 15 \ 2) to ezz, and the cap of 30 limits that range to 7 to 15.
                    ' When risk is above gln, a single ezz call with 1 to 3 is made and no reward
                    ' is rolled.
                    If risk <= mission.gln Then
                        Dim m1 As Integer = CInt(12 + Math.Ceiling(mission.gln / risk))
                        If m1 > 30 Then
                            m1 = 30
                        End If
                        For i As Integer = 1 To 2
                            If RollInjury(city.gkr) = True Then
                                mission.ezz(GraphicsHelper.RandomRange(m1 \ 4, m1 \ 2))
                            End If
                        Next
                        If RollInjury(city.gkr) = True Then
                            Dim gemN As Integer = PickRewardItem(mission.gll)
                            If gemN > 0 Then
                                AddStockEntry(mission.gll, gemN)
                            End If
                        End If
                    Else
                        mission.ezz(GraphicsHelper.RandomRange(1, 3))
                    End If
                Else
                    ' haniN starts at 3, and each of three rolls adds one with chance (11 - gkr) *
                    ' 10 out of 100, so gkr 4 gives 70. Each of the 3 to 6 reward rolls must pass
                    ' RollInjury, and a PickRewardItem result of 0 adds nothing.
                    Dim haniN As Integer = 3
                    For i As Integer = 1 To 3
                        If GraphicsHelper.RandomRange(1, 100) <= (11 - city.gkr) * 10 Then
                            haniN = haniN + 1
                        End If
                    Next
                    For i As Integer = 1 To haniN
                        If RollInjury(city.gkr) = True Then
                            Dim gemN As Integer = PickRewardItem(mission.gll)
                            If gemN > 0 Then
                                AddStockEntry(mission.gll, gemN)
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' gky is the running timer StartMission sets. It is decremented only while positive, so
        ' CompleteQuest fires once, on the pass where gky goes from 1 to 0.
        For Each quest In _quests
            If quest.gky > 0 Then
                quest.gky -= 1
                If quest.gky = 0 Then
                    CompleteQuest(quest.gkx, mhc)
                End If
            End If
        Next

        SceneRenderer.AddReport(mhc, "city", "ニュース", False, "ffffff", 0, "", "")
    End Sub

    ''' <summary>
    ''' Moves the city to the next day and appends each change to mhc. Order matters here.
    ''' _day.yp(1) runs before every date test, so the season day, season index, year and Day Mod
    ''' 120 all see the new day. The day's record is compared before RotateDailyRecords shifts the
    ''' slots, and the season totals are copied before RotateSeasonRecords. ProcessProposals runs
    ''' last, so new proposals are checked against the state left by all of the day's updates.
    ''' </summary>
    Public Sub AdvanceDay(mhc As Microsoft.VisualBasic.Collection)
        TournamentFlag = False
        _day.yp(1)

        Dim maxRestore As Integer = 400
        ' Energy comes back only while condition 2 is 0: first 6 points, then 10% to 20% of
        ' MaxEnergy, each added through AddEnergyCapped. With MaxEnergy 25, CInt(2.5) is 2 and
        ' CInt(5.0) is 5 under banker's rounding, so 2 to 5 are added. The 400 cap matters only
        ' once MaxEnergy * 0.2 passes 400.
        If Me(2) = 0 Then
            AddEnergyCapped(6)
            Dim str As Integer
            str = GraphicsHelper.RandomRange(CInt(MaxEnergy * 0.1), CInt(MaxEnergy * 0.2))
            If str > maxRestore Then
                str = maxRestore
            End If
            AddEnergyCapped(str)
        End If

        ' Conditions at 0 are skipped, so only positive conditions are passed to yq(1) each day.
        For i As Integer = 0 To _conditions.Count - 1
            If _conditions(i).yr() > 0 Then
                _conditions(i).yq(1)
            End If
        Next

        '景気の設定
        Dim befN As Integer = Economy
        ' Economy is read before and after UpdateEconomy so the report appears only on days the
        ' rating moved. Both values are cast to TextCatalog.Rating for RatingText. The security
        ' block below works the same way.
        UpdateEconomy()
        If befN <> Economy Then
            SceneRenderer.AddReport(mhc, "city", "景気が" & SceneRenderer.Guilds.RatingText(CType(befN, TextCatalog.Rating)) & "から" & SceneRenderer.Guilds.RatingText(CType(Economy, TextCatalog.Rating)) & "になりました", True, "ffffff", 1, "", "")
        End If

        '治安の設定
        Dim befA As Integer = Security
        UpdateSecurity()
        If befA <> Security Then
            SceneRenderer.AddReport(mhc, "city", "治安が" & SceneRenderer.Guilds.RatingText(CType(befA, TextCatalog.Rating)) & "から" & SceneRenderer.Guilds.RatingText(CType(Security, TextCatalog.Rating)) & "になりました", True, "ffffff", 1, "", "")
        End If

        '世界共通の天気を決める
        DecideWeather()
        ' DecideWeather runs every day, so this weather message is added every day.
        SceneRenderer.AddReport(mhc, "city", "今日の天気は" & SceneRenderer.Guilds.WeatherText(CType(Weather, TextCatalog.Weather)) & "です", True, "ffffff", 1, "", "")

        ' The festival logic has two states keyed on FestivalKind. With no festival, a positive
        ' FestivalDaysLeft is a cooldown, handled first, and a random festival may start only once
        ' that value is 0.
        If FestivalKind = 0 Then
            If FestivalDaysLeft > 0 Then
                ReduceStockG(1)
            End If
            ' Day Mod 120 below 80 keeps random festivals to the first 80 days of each 120-day
            ' year, from year 2 on. The ElseIf belongs to this test. It is reached on day 1 of
            ' season 3 (Day Mod 120 = 90), cooldown or not, and there it starts a fixed 30-day
            ' festival.
            If FestivalDaysLeft = 0 AndAlso GetYear() > 1 AndAlso Day Mod 120 < 80 Then
                ' vq gets 2, 1, 100 and a seed of Seed + Day + Energy. rolls(0) decides whether a
                ' festival starts, and rolls(1) is later passed to RandomRange to pick the kind.
                Dim rolls() As Integer = GraphicsHelper.vq(2, 1, 100, Seed + Day + Energy)
                ' chance is 10 in year 2, 15 in year 3 and 20 from year 4. A rolls(0) at or below
                ' chance starts a festival.
                Dim chance As Integer = 10
                If GetYear() > 3 Then
                    chance = chance + 10
                ElseIf GetYear() > 2 Then
                    chance = chance + 5
                End If
                If rolls(0) <= chance Then
                    ' Year 2 offers 4 kinds, year 3 adds 3 more and year 4 onward adds another 3,
                    ' for 10 in all. This branch already requires a year above 1, so kinds holds
                    ' at least 4 entries here. The chosen festival runs with FestivalDaysLeft 10.
                    Dim kinds As New Microsoft.VisualBasic.Collection
                    If GetYear() > 1 Then
                        kinds.Add(TextCatalog.Festival.収穫祭)
                        kinds.Add(TextCatalog.Festival.花祭り)
                        kinds.Add(TextCatalog.Festival.音楽祭)
                        kinds.Add(TextCatalog.Festival.市場祭)
                    End If
                    If GetYear() > 2 Then
                        kinds.Add(TextCatalog.Festival.競馬大会)
                        kinds.Add(TextCatalog.Festival.魔法大会)
                        kinds.Add(TextCatalog.Festival.狩猟大会)
                    End If
                    If GetYear() > 3 Then
                        kinds.Add(TextCatalog.Festival.舞踏会)
                        kinds.Add(TextCatalog.Festival.仮装祭)
                        kinds.Add(TextCatalog.Festival.星祭り)
                    End If
                    If kinds.Count > 0 Then
                        ' The bounds 1 to kinds.Count match the 1-based Collection index, and
                        ' rolls(1) is the third argument.
                        FestivalKind = CInt(kinds(GraphicsHelper.RandomRange(1, kinds.Count, rolls(1))))
                        FestivalDaysLeft = 10
                    End If
                End If
            ElseIf GetSeasonIndex() = 3 AndAlso GetDayOfSeason() = 1 Then
                ' Odd years get 武闘大会 and even years 料理大会, so year 1, on Day 90, holds 武闘大会.
                If GetYear() Mod 2 = 1 Then
                    FestivalKind = TextCatalog.Festival.武闘大会
                Else
                    FestivalKind = TextCatalog.Festival.料理大会
                End If
                FestivalDaysLeft = 30
            End If
            ' FestivalKind can be above 0 here only if one of the two starts above set it today,
            ' so this is the opening message.
            If FestivalKind > 0 Then
                SceneRenderer.AddReport(mhc, "city", SceneRenderer.Guilds.FestivalText(CType(FestivalKind, TextCatalog.Festival)) & "を開催します", True, "ffffff", 1, "", "")
            End If
        Else
            ' For a running festival, FestivalDaysLeft is tested after ReduceStockG(1). A value of
            ' 0 ends the festival and sets FestivalDaysLeft to 5, which the idle branch then
            ' treats as the cooldown before the next random roll. Any other value is reported as
            ' days left.
            ReduceStockG(1)
            If FestivalDaysLeft = 0 Then
                SceneRenderer.AddReport(mhc, "city", SceneRenderer.Guilds.FestivalText(CType(FestivalKind, TextCatalog.Festival)) & "が終了しました", True, "ffffff", 1, "", "")
                FestivalKind = 0
                FestivalDaysLeft = 5
            Else
                SceneRenderer.AddReport(mhc, "city", SceneRenderer.Guilds.FestivalText(CType(FestivalKind, TextCatalog.Festival)) & "が開催中です(あと" & FestivalDaysLeft & "日)", True, "ffffff", 1, "", "")
            End If
        End If

        ' AddQuest starts each quest with glc True. The first day after DayPending is set clears
        ' glc on every quest at once.
        If DayPending = True Then
            For Each w2y As ProposalEntry In _quests
                w2y.glc = False
            Next
            DayPending = False
        End If

        '友好度低下
        If GetDayOfSeason() = 1 Then
            ' Runs only on day 1 of a season. Friends with Quantity 0, such as the one
            ' StartNewGame adds, and friends with Level 0 are skipped. Every other friend is
            ' picked with chance 5 + 4 * city level out of 100, and SetLevel then gets 2 to 4 +
            ' level \ 2. City level 3 gives a chance of 17 and a value from 2 to 5. A negative
            ' Level afterwards becomes 0, and c counts the friends picked for the report.
            Dim c As Integer = 0
            For Each wc As ProgressRecord In _friends
                If wc.Quantity > 0 Then
                    If wc.Level > 0 Then
                        Dim base As Integer = GetCityLevel(wc.Quantity)
                        If 5 + base * 4 >= GraphicsHelper.RandomRange(1, 100) Then
                            wc.SetLevel(GraphicsHelper.RandomRange(2, 4 + base \ 2))
                            If wc.Level < 0 Then
                                wc.Level = 0
                            End If
                            c = c + 1
                        End If
                    End If
                End If
            Next
            If c > 0 Then
                SceneRenderer.AddReport(mhc, "city", c & "都市で友好度が減少しました", True, "ffffff", 0, "", "")
            End If
        End If

        '最高消費額記録処理
        Dim cls As SlotRecord = FindZoneByType(TextCatalog.RecordPeriod.記録集計, 0)
        ' lodg_nbr has 31 slots, indexes 0 to 30, so ReportItemMax must not exceed 30. It copies
        ' the 記録集計 zone with Copper 0, which holds today's figures until the rotation below.
        Dim lodg_nbr(30) As Integer
        Dim lodg_sum As Integer = 0
        Dim lodg_sum_amari As Integer
        For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
            lodg_nbr(i) = cls(i)
            ' The three empty Case lines leave the Select and reach the sum. Every other item
            ' takes Continue For and is copied but not summed, so lodg_sum covers only 宿, 軽食 and
            ' 食事.
            Select Case CType(i, TextCatalog.ReportItem)
                Case TextCatalog.ReportItem.宿
                Case TextCatalog.ReportItem.軽食
                Case TextCatalog.ReportItem.食事
                Case Else
                    Continue For
            End Select
            lodg_sum = lodg_sum + lodg_nbr(i)
        Next
        ' Index 6 is then replaced by lodg_sum minus SumDailyCounts, and ApplyZoneEffect records
        ' the same difference under 宿泊以外. For example, 宿 120, 軽食 30 and 食事 50 with daily counts
        ' totalling 150 give 50. The loop below compares this difference, not the zone's own index
        ' 6, with the best record.
        lodg_sum_amari = SumDailyCounts()
        lodg_nbr(6) = lodg_sum - lodg_sum_amari
        ApplyZoneEffect(TextCatalog.ReportItem.宿泊以外, lodg_sum - lodg_sum_amari)
        ' cls2 holds the best value per item. Walking from ReportItemMax down to 0, an item that
        ' beats its best is stored and reported with '更新'. Other items are reported plainly,
        ' except 商品 at 0, which is left out. 商品 reports use the 'shop' category and all others
        ' 'hotel'.
        Dim cls2 As SlotRecord = FindZoneByType(TextCatalog.RecordPeriod.最高消費額, 0)
        For i As Integer = SceneRenderer.Guilds.ReportItemMax() To 0 Step -1
            Dim wt As TextCatalog.ReportItem = CType(i, TextCatalog.ReportItem)
            Dim wt2 As String = SceneRenderer.Guilds.ReportItemText(CType(i, TextCatalog.ReportItem))
            Dim wt3 As String = CStr(lodg_nbr(i))
            Dim wt4 As String = "hotel"
            Dim wf As Boolean = True
            If wt = TextCatalog.ReportItem.商品 Then
                wt4 = "shop"
                If lodg_nbr(i) = 0 Then
                    wf = False
                End If
            End If
            If lodg_nbr(i) > cls2(i) Then
                cls2(i) = lodg_nbr(i)
                SceneRenderer.AddReport(mhc, wt4, wt2, True, "ffffff", 1, "更新", wt3)
            ElseIf wf = True Then
                SceneRenderer.AddReport(mhc, wt4, wt2, True, "ffffff", 1, "", wt3)
            End If
        Next

        ' This must come after the comparison above. Every 記録集計 zone's Copper moves on by one and
        ' 31 wraps to 0, so the zone read as today's becomes Copper 1 and the zone that held
        ' Copper 30 becomes the current one.
        RotateDailyRecords()

        ' On day 1 of a season, the 年記録 zone with Copper 0 is copied first and each item raises
        ' 最高記録 where it is larger. Only then does RotateSeasonRecords move the slots. In the other
        ' order the copy would read the zone the rotation has just emptied.
        If GetDayOfSeason() = 1 Then
            Dim lodg_nbr5(30) As Integer
            Dim cls4 As SlotRecord = FindZoneByType(TextCatalog.RecordPeriod.年記録, 0)
            For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
                lodg_nbr5(i) = cls4(i)
            Next
            Dim cls5 As SlotRecord = FindZoneByType(TextCatalog.RecordPeriod.最高記録, 0)
            For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
                If cls5(i) < lodg_nbr5(i) Then
                    cls5(i) = lodg_nbr5(i)
                End If
            Next
            RotateSeasonRecords()
        End If

        ' Day Mod 120 = 0 also falls on day 1 of a season, so on those days both the season step
        ' above and RotateYearRecords run.
        If Day Mod 120 = 0 Then
            RotateYearRecords()
        End If

        ProcessProposals(mhc)

    End Sub

    ''' <summary>
    ''' Picks a reward tier for place id from its highest rank in EventCollection, then returns gko
    ''' of the first Equipment with that gkm and tier, or 0 when none matches. Rank 4 draws tier 1
    ''' to 4 at 30, 25, 25 and 20 out of 100. Rank 3 draws tier 1 to 3 at 40, 35 and 25. Any other
    ''' rank uses tier 1. For example, rank 3 with a roll of 60 gives tier 2.
    ''' </summary>
    Private Function PickRewardItem(id As Integer) As Integer
        Dim ret As Integer
        Dim items As Microsoft.VisualBasic.Collection
        items = SceneRenderer.Cities.EventCollection()
        Dim mc As Integer
        mc = Me.GetMaxRank(id)
        Dim imin As Integer = 1
        Dim retN As Integer = 0
        If mc = 4 Then
            Dim ir As Integer = GraphicsHelper.RandomRange(1, 100)
            If ir <= 30 Then
                imin = 1
            ElseIf ir <= 55 Then
                imin = 2
            ElseIf ir <= 80 Then
                imin = 3
            Else
                imin = 4
            End If
        ElseIf mc = 3 Then
            Dim ir As Integer = GraphicsHelper.RandomRange(1, 100)
            If ir <= 40 Then
                imin = 1
            ElseIf ir <= 75 Then
                imin = 2
            Else
                imin = 3
            End If
        End If

        For Each item As Equipment In items
            If item.gkm = id AndAlso item.gkn = imin Then
                retN = item.gko
                Exit For
            End If
        Next
        ret = retN

        Return ret
    End Function
    ''' <summary>
    ''' Each season has a ten-entry table, and one index is drawn from 0 to 9. A value's count in
    ''' its table is how many of the ten indexes lead to it. Season 3's table holds 1 five times,
    ''' season 1's is the only one with 4 and season 3's the only one with 3. Case Else repeats the
    ''' season 0 table. GetSeasonIndex gives 0 to 3 for any Day of 0 or more.
    ''' </summary>
    Private Sub DecideWeather()
        Dim wI As Integer()
        Select Case GetSeasonIndex()
            Case 0
                wI = {0, 0, 0, 0, 0, 1, 1, 1, 2, 2}
            Case 1
                wI = {0, 0, 0, 0, 0, 0, 1, 1, 2, 4}
            Case 2
                wI = {0, 0, 0, 1, 1, 1, 1, 2, 2, 2}
            Case 3
                wI = {0, 0, 1, 1, 1, 1, 1, 2, 3, 3}
            Case Else
                wI = {0, 0, 0, 0, 0, 1, 1, 1, 2, 2}
        End Select
        Weather = wI(GraphicsHelper.RandomRange(0, wI.Count - 1))
    End Sub

    ''' <summary>
    ''' thr is the city level times 100, for example 300 at level 3. Nothing happens until StockA or
    ''' StockB reaches thr. Then Economy moves one step, up or down within 1 to 7, and both
    ''' accumulators are set to 0, so the next step needs a fresh build-up.
    ''' </summary>
    Private Sub UpdateEconomy()
        Dim thr As Integer
        thr = SceneRenderer.GetCityLevel() * 100
        Dim checkAgaru As Boolean = False
        Dim checkHageshiku As Boolean = False
        If StockA >= thr Then
            checkAgaru = True
        End If
        If StockB >= thr Then
            checkHageshiku = True
        End If
        If checkAgaru = True OrElse checkHageshiku = True Then
            Dim wN1 As Integer = 0
            Dim chg As Boolean = True
            If checkAgaru = True AndAlso checkHageshiku = False Then
                ' Only StockA reached thr. wN1 is StockB as a percentage of thr, and a value
                ' above 100 from RandomRange(1, 100 + wN1) lowers Economy instead. Example: thr 300 and
                ' StockB 150 give wN1 50, so 101 to 150 of the range 1 to 150 lower it.
                wN1 = CInt((StockB / thr) * 100)

                '景気が下がる
                If GraphicsHelper.RandomRange(1, 100 + wN1) > 100 Then
                    chg = False
                End If

            ElseIf checkAgaru = False AndAlso checkHageshiku = True Then
                ' Mirror case: only StockB reached thr, so the default rise becomes a fall unless
                ' the roll lands above 100. With thr 300 and StockA 150, wN1 is 50 and only 101 to
                ' 150 of 1 to 150 keep the rise.
                wN1 = CInt((StockA / thr) * 100)
                If GraphicsHelper.RandomRange(1, 100 + wN1) <= 100 Then
                    chg = False
                End If
            ElseIf GraphicsHelper.RandomRange(1, 200) <= 100 Then
                chg = False
            End If

            If chg = True Then
                '景気が上がる
                If Economy < 7 Then
                    Economy = Economy + 1
                End If
            Else
                ' Falls stop at 1 and rises stop at 7. A value already outside that range is left
                ' outside it.
                If Economy > 1 Then
                    Economy = Economy - 1
                End If
            End If

            StockB = 0
            StockA = 0
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as UpdateEconomy, with SecurityAccumA in place of StockA and
    ''' SecurityAccumB in place of StockB. Security moves within 1 to 7, and both accumulators are
    ''' reset after any step.
    ''' </summary>
    Private Sub UpdateSecurity()
        Dim thr As Integer
        thr = SceneRenderer.GetCityLevel() * 100
        Dim checkAgaru As Boolean = False
        Dim checkHageshiku As Boolean = False
        If SecurityAccumA >= thr Then
            checkAgaru = True
        End If
        If SecurityAccumB >= thr Then
            checkHageshiku = True
        End If
        If checkAgaru = True OrElse checkHageshiku = True Then
            Dim wN1 As Integer = 0
            Dim chg As Boolean = True
            If checkAgaru = True AndAlso checkHageshiku = False Then
                wN1 = CInt((SecurityAccumB / thr) * 100)

                If GraphicsHelper.RandomRange(1, 100 + wN1) > 100 Then
                    chg = False
                End If

            ElseIf checkAgaru = False AndAlso checkHageshiku = True Then
                wN1 = CInt((SecurityAccumA / thr) * 100)
                If GraphicsHelper.RandomRange(1, 100 + wN1) <= 100 Then
                    chg = False
                End If
            ElseIf GraphicsHelper.RandomRange(1, 200) <= 100 Then
                chg = False
            End If

            If chg = True Then
                If Security < 7 Then
                    Security = Security + 1
                End If
            Else
                If Security > 1 Then
                    Security = Security - 1
                End If
            End If

            SecurityAccumB = 0
            SecurityAccumA = 0
        End If
    End Sub


    ''' <summary>
    ''' Returns the highest gkn among EventCollection items whose gkm equals mindf, or 0 when none
    ''' does. PickRewardItem treats only 3 and 4 specially.
    ''' </summary>
    Public Function GetMaxRank(mindf As Integer) As Integer
        Dim retN As Integer = 0
        Dim items As Microsoft.VisualBasic.Collection
        items = SceneRenderer.Cities.EventCollection()
        For Each item As Equipment In items
            '場所
            If item.gkm = mindf Then
                If retN = 0 OrElse retN < item.gkn Then
                    retN = item.gkn
                End If
            End If
        Next

        Return retN
    End Function

    'エリア追加
    Private Sub AddStockEntry(planId As Integer, minea As Integer)
        ' Counts one item minea for plan planId. Every existing entry with that plan and item gets
        ' auk(1), and there is no Exit For, so each matching entry is hit. Otherwise a new entry
        ' starts with FourthCounter 1 and takes the smallest unused FirstCounter from 1 to 10000.
        ' With ids 1, 2 and 4 in use it gets 3, so ids freed by ReturnStockEntries are reused.
        Dim f9 As Boolean = False
        For Each entry As CounterSet In Me._stockEntries
            If entry.SecondCounter = planId Then
                If entry.ThirdCounter = minea Then
                    f9 = True
                    entry.auk(1)
                End If
            End If
        Next

        If f9 = False Then
            Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
            Dim w1 As New CounterSet(DEFSTR)
            With w1
                .SecondCounter = planId
                .ThirdCounter = minea
                .FourthCounter = 1
                Dim mins As Integer = 1
                ' If every id from 1 to 10000 were taken, mins would stay 1 and the keyed Add
                ' below would raise an error for the repeated key.
                For j As Integer = 1 To 10000
                    Dim f As Boolean = False
                    For Each cls As CounterSet In Me._stockEntries
                        If cls.FirstCounter = j Then
                            f = True
                            Exit For
                        End If
                    Next
                    If f = False Then
                        '空き
                        mins = j
                        Exit For
                    End If
                Next
                .FirstCounter = mins
            End With
            _stockEntries.Add(w1, "ID" & w1.FirstCounter)
        End If

    End Sub
    ''' <summary>
    ''' Moves every entry for planId out of _stockEntries. For each one it hands item and count
    ''' to Facilities.AddItemStock, records them through AddTravel and removes the entry. It returns the
    ''' total count.
    ''' </summary>
    Private Function ReturnStockEntries(planId As Integer) As Integer
        Dim ret As Integer = 0
        ' Walks from Count down to 1 because Collection indexes are 1-based and removing an item
        ' shifts the later ones. Counting down means each removal moves only items already
        ' visited.
        For i As Integer = Me._stockEntries.Count To 1 Step -1
            Dim entry As CounterSet = CType(_stockEntries.Item(i), CounterSet)
            If entry.SecondCounter = planId Then
                '帰還
                SceneRenderer.Facilities.AddItemStock(entry.ThirdCounter, entry.FourthCounter)
                ' AddTravel records FourthCounter under the same plan and item before the entry is
                ' removed, so GetTravelValue still has the figure once the stock entry is gone.
                Me.AddTravel(planId, entry.ThirdCounter, entry.FourthCounter)
                Me._stockEntries.Remove("ID" & entry.FirstCounter)
                ret = ret + entry.FourthCounter
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Stores the id with glq True under "ID" &amp; id. A repeated id makes the keyed Add raise an
    ''' error, so a possible repeat needs a HasMilestone check first.
    ''' </summary>
    Public Sub AddMilestone(id As Integer)
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim w2 As New MilestoneRecord(DEFSTR)
        With w2
            .glp = id
            .glq = True
        End With
        _milestones.Add(w2, "ID" & w2.glp)
    End Sub
    ''' <summary>
    ''' Presence alone counts. Milestone 146 still returns True after ResetMilestone sets its glq to
    ''' False.
    ''' </summary>
    Public Function HasMilestone(id As Integer) As Boolean
        Dim ret As Boolean = False
        Dim w2 As MilestoneRecord
        For Each w2 In _milestones
            If w2.glp = id Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Lists the HireId of every HireCandidate not yet held as a milestone whose 雇用取得 requirements all
    ''' pass.
    ''' </summary>
    Public Function GetAvailableHires() As Microsoft.VisualBasic.Collection
        Dim ret As New Microsoft.VisualBasic.Collection
        Dim ewx As Microsoft.VisualBasic.Collection
        ewx = SceneRenderer.Cities.RankCollection()
        For Each item As HireCandidate In ewx
            If Me.HasMilestone(item.HireId) = False Then
                If Me.AreRequirementsMet(TextCatalog.HelpTopic.雇用取得, item.HireId) = True Then
                    ret.Add(item.HireId)
                End If
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Zone ids run 1, 2, 3 and so on in insertion order, with Silver holding the RecordPeriod and
    ''' Copper the slot number. _zones is only ever cleared as a whole, in ClearState, so Count + 1
    ''' is never an id already in use.
    ''' </summary>
    Private Sub AddZone(gef_k As TextCatalog.RecordPeriod, gem_lg As Integer)
        Dim w2 As SlotRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        w2 = New SlotRecord(DEFSTR)
        w2.Gold = _zones.Count + 1
        w2.Silver = CInt(gef_k)
        w2.Copper = gem_lg
        _zones.Add(w2, "ID" & w2.Gold)
    End Sub
    ''' <summary>
    ''' Hands gef_k and gem_count to bwq for the single 宿泊記録 zone, and for 記録集計, 年記録 and 最終記録 only
    ''' on the slot with Copper 0, the slot the rotate methods treat as current. 最高消費額 and 最高記録 fall
    ''' into Case Else and change only through AdvanceDay's comparisons.
    ''' </summary>
    Public Sub ApplyZoneEffect(gef_k As TextCatalog.ReportItem, gem_count As Integer)
        Dim zone As SlotRecord
        For Each zone In _zones
            Select Case CType(zone.Silver, TextCatalog.RecordPeriod)
                Case TextCatalog.RecordPeriod.宿泊記録
                    zone.bwq(CInt(gef_k), gem_count)
                Case TextCatalog.RecordPeriod.記録集計
                    If zone.Copper = 0 Then
                        zone.bwq(CInt(gef_k), gem_count)
                    End If
                Case TextCatalog.RecordPeriod.年記録
                    If zone.Copper = 0 Then
                        zone.bwq(CInt(gef_k), gem_count)
                    End If
                Case TextCatalog.RecordPeriod.最終記録
                    If zone.Copper = 0 Then
                        zone.bwq(CInt(gef_k), gem_count)
                    End If
                Case Else
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Returns the stored zone with that period and slot. When none exists, as before StartNewGame,
    ''' it returns a new SlotRecord outside _zones, so reads give that record's values and writes
    ''' never reach _zones.
    ''' </summary>
    Public Function FindZoneByType(gef_k As TextCatalog.RecordPeriod, Optional gem_lg As Integer = 0) As SlotRecord
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim retCls As SlotRecord = New SlotRecord(DEFSTR)
        Dim zone As SlotRecord
        For Each zone In _zones
            With zone
                If .Silver = CInt(gef_k) AndAlso .Copper = gem_lg Then
                    retCls = zone
                    Exit For
                End If
            End With
        Next
        Return retCls
    End Function
    ''' <summary>
    ''' Turns the 31 slots, Copper 0 to 30, by one. Unlike the season and year rotations, nothing is
    ''' zeroed here, so the new Copper 0 zone keeps its values from 31 days earlier until
    ''' ResetDailyCounts clears it.
    ''' </summary>
    Private Sub RotateDailyRecords()
        Dim zone As SlotRecord
        For Each zone In _zones
            If zone.Silver = CInt(TextCatalog.RecordPeriod.記録集計) Then
                With zone
                    .Copper += 1
                    If .Copper > 30 Then
                        .Copper = 0
                    End If
                End With
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only 年記録 zones move. Their 13 slots, Copper 0 to 12, each go up by one, and the one passing
    ''' 12 returns to 0 with all its items zeroed, so the new current slot starts empty.
    ''' </summary>
    Private Sub RotateSeasonRecords()
        Dim zone As SlotRecord
        For Each zone In _zones
            Select Case CType(zone.Silver, TextCatalog.RecordPeriod)
                Case TextCatalog.RecordPeriod.年記録
                    With zone
                        .Copper += 1
                        If .Copper > 12 Then
                            .Copper = 0
                            For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
                                zone(i) = 0
                            Next
                        End If
                    End With
                Case Else
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Applies the same rotation to the 13 最終記録 slots. AdvanceDay calls it when Day Mod 120 is 0.
    ''' </summary>
    Private Sub RotateYearRecords()
        Dim zone As SlotRecord
        For Each zone In _zones
            Select Case CType(zone.Silver, TextCatalog.RecordPeriod)
                Case TextCatalog.RecordPeriod.最終記録
                    With zone
                        .Copper += 1
                        If .Copper > 12 Then
                            .Copper = 0
                            For i As Integer = 0 To SceneRenderer.Guilds.ReportItemMax()
                                zone(i) = 0
                            Next
                        End If
                    End With
                Case Else
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Starts a fresh run after ClearState: rank 1, MaxEnergy 30 with Energy set from it, 8000
    ''' gold, Economy and Security at 3, friend 0 and a random Seed. It then creates 60 record zones
    ''' with ids 1 to 60: one each for 最高消費額, 最高記録 and 宿泊記録, then 13 年記録 slots, 31 記録集計 slots and 13
    ''' 最終記録 slots. FindZoneByType and the rotate methods expect exactly this layout.
    ''' </summary>
    Public Sub StartNewGame()
        ClearState()
        _timerStart = Now
        Rank = 1
        MaxEnergy = 30
        Energy = MaxEnergy
        Gold = 8000
        Economy = 3
        Security = 3
        AddFriend(0)
        Seed = GraphicsHelper.RandomRange(1, 100000)
        AddZone(TextCatalog.RecordPeriod.最高消費額, 0)
        AddZone(TextCatalog.RecordPeriod.最高記録, 0)
        AddZone(TextCatalog.RecordPeriod.宿泊記録, 0)
        For i As Integer = 0 To 12
            AddZone(TextCatalog.RecordPeriod.年記録, i)
        Next
        For i As Integer = 0 To 30
            AddZone(TextCatalog.RecordPeriod.記録集計, i)
        Next
        For i As Integer = 0 To 12
            AddZone(TextCatalog.RecordPeriod.最終記録, i)
        Next

    End Sub


    ''' <summary>
    ''' Builds a 14-field header joined with '\': a fixed tag, the version text, the current time,
    ''' abd's play-time text, Day, Gold, TotalMembers, SceneRenderer.Finance.Energy and MaxEnergy,
    ''' then five empty fields. The time text contains '/' and ':', which stay distinct from the '\'
    ''' joiner. _timerStart is reset afterwards, so abd only ever receives the seconds since the
    ''' previous call, StartNewGame or TouchTimer.
    ''' </summary>
    Public Function BuildSaveKey() As String
        Dim retStr As String = ""
        Dim parts(13) As String

        parts(0) = "psbktrial"
        parts(1) = ProgramVersion.VersionText(False, False)
        parts(2) = Now.ToString("yyyy/MM/dd HH:mm:ss")
        parts(3) = _playTime.abd(DateDiff(DateInterval.Second, _timerStart, Now))
        parts(4) = CStr(Day)
        parts(5) = CStr(Gold)
        parts(6) = CStr(SceneRenderer.Progress.TotalMembers())
        parts(7) = CStr(SceneRenderer.Finance.Energy)
        parts(8) = CStr(MaxEnergy)
        parts(9) = ""
        parts(10) = ""
        parts(11) = ""
        parts(12) = ""
        parts(13) = ""

        retStr = Join(parts, "\")
        _timerStart = Now

        Return retStr

    End Function

    ''' <summary>
    ''' Restarts the interval without recording it, so the time since the last reset is left out of
    ''' the next BuildSaveKey figure.
    ''' </summary>
    Public Sub TouchTimer()
        _timerStart = Now
    End Sub

    ''' <summary>
    ''' Turns a day count given as text into '&lt;year&gt;年目&lt;season&gt;&lt;day&gt;日', using the
    ''' same calendar as GetYear, GetSeasonIndex and GetDayOfSeason. In VB, \ binds tighter than
    ''' Mod, so the season is (r1 \ 30) Mod 4 + 1. For 275 this gives year 2 + 1 = 3, season 9 Mod 4
    ''' + 1 = 2 (夏) and day 5 + 1, so '3年目夏6日'. Non-numeric text makes CInt raise an error.
    ''' </summary>
    Public Function FormatDate(s2 As String) As String
        Dim retStr As String = ""
        Dim r1 As Integer
        r1 = CInt(s2)
        retStr = CStr(r1 \ 120 + 1) & "年目"
        Select Case r1 \ 30 Mod 4 + 1
            Case 1
                retStr = retStr & "春"
            Case 2
                retStr = retStr & "夏"
            Case 3
                retStr = retStr & "秋"
            Case 4
                retStr = retStr & "冬"
        End Select
        retStr = retStr & CStr(r1 Mod 30 + 1) & "日"
        Return retStr
    End Function

    ''' <summary>
    ''' The calendar uses 30-day seasons, four to a 120-day year, and Day 0 is year 1, season 0, day
    ''' 1. Day 275 gives day of season 6, season index 1 and year 3.
    ''' </summary>
    Public Function GetDayOfSeason() As Integer
        Dim retN As Integer = Day Mod 30 + 1
        Return retN
    End Function
    Public Function GetSeasonIndex() As Integer
        Dim retN As Integer
        retN = (Day Mod 120) \ 30
        Return retN
    End Function
    Public Function GetYear() As Integer
        Dim retN As Integer = Day \ 120 + 1
        Return retN
    End Function
    ''' <summary>
    ''' Computes basYok * (4 - me_lv) + RA(me_lv) * (ju_lv - 1)^2 / 2, so me_lv must be 0 to 4 to
    ''' index the five-entry tables, and the base part shrinks as me_lv rises. ju_lv 1 leaves only
    ''' the base part. me_lv 0 reads RA(0), which is 0, so the cost is four times the base.
    ''' </summary>
    Private Function ComputeTieredCost(id As TextCatalog.ActionType, me_lv As Integer, ju_lv As Integer, basYok As Integer, RA() As Integer) As Integer
        Dim retInt As Integer = CInt(basYok * (4 - me_lv) + RA(me_lv) * (ju_lv - 1) ^ 2 / 2)
        Return retInt
    End Function

    ''' <summary>
    ''' Returns the cost of an action id. me_lv, ju_lv, shu and sub_mokuhyo mean different things in
    ''' each case. An id with no Case, including the floor ids above 100 and kate_do_sade_kaihou,
    ''' costs 0. Double results go through CInt, which rounds a half to the even integer.
    ''' </summary>
    Public Function ComputeActionCost(id As TextCatalog.ActionType, Optional me_lv As Integer = 0, Optional ju_lv As Integer = 0, Optional shu As Integer = 0, Optional sub_mokuhyo As Integer = 0) As Integer
        Dim ret As Integer = 0
        Dim retInt As Integer = 0
        Select Case id
            Case TextCatalog.ActionType.kate_do_kinu_taiatari
                ' me_lv 2 gives 6 * 3^2 = 54. kate_do_ale_group below uses the same formula.
                retInt = CInt(6 * (me_lv + 1) ^ 2)
            Case TextCatalog.ActionType.kate_do_kinu_koutai
                retInt = CInt(5 * me_lv ^ 2)
            Case TextCatalog.ActionType.kate_do_fine_kyushu
                retInt = 500
                ' Each fine table goes through ComputeTieredCost, where the base term vanishes at
                ' me_lv 4. For fine_kyushu with me_lv 4 and ju_lv 2, the cost is 0 + 5 * 1 / 2 =
                ' 2.5, which CInt rounds to 2.
                Dim RA() As Integer = {0, 200, 160, 120, 5}
                retInt = ComputeTieredCost(id, me_lv, ju_lv, retInt, RA)
            Case TextCatalog.ActionType.kate_do_fine_yasai
                retInt = 200
                ' me_lv 2 and ju_lv 3 give 200 * 2 + 70 * 4 / 2 = 540.
                Dim RA() As Integer = {0, 100, 70, 40, 4}
                retInt = ComputeTieredCost(id, me_lv, ju_lv, retInt, RA)
            Case TextCatalog.ActionType.kate_do_fine_hikigane
                retInt = 80
                Dim RA() As Integer = {0, 40, 25, 10, 3}
                retInt = ComputeTieredCost(id, me_lv, ju_lv, retInt, RA)
            Case TextCatalog.ActionType.kate_do_fine_simin
                retInt = 30
                Dim RA() As Integer = {0, 20, 12, 4, 3}
                retInt = ComputeTieredCost(id, me_lv, ju_lv, retInt, RA)
            Case TextCatalog.ActionType.kate_do_fine_komugi
                retInt = 10
                Dim RA() As Integer = {0, 10, 6, 2, 2}
                retInt = ComputeTieredCost(id, me_lv, ju_lv, retInt, RA)
            Case TextCatalog.ActionType.kate_do_iroha_kino
                retInt = 4 + me_lv * 3
                ' Example me_lv 4, ju_lv 9: Ceiling(2 * 3) = 6, and 6 \ 2 + 3 = 6. Results
                ' from 100 go through GraphicsHelper.RoundDigits with 1, and results from 1000 with 2.
                retInt = CInt(Math.Ceiling(Math.Sqrt(me_lv) * Math.Sqrt(ju_lv)) \ 2 + 3)
                Select Case retInt
                    Case Is >= 1000
                        retInt = GraphicsHelper.RoundDigits(retInt, 2)
                    Case Is >= 100
                        retInt = GraphicsHelper.RoundDigits(retInt, 1)
                End Select
            Case TextCatalog.ActionType.kate_do_iroha_kidoku
                retInt = 0
            Case TextCatalog.ActionType.kate_do_iroha_hitei
                ' me_lv 3 gives 16 + 2 * 27 = 70.
                retInt = CInt(16 + 2 * me_lv ^ 3)
            Case TextCatalog.ActionType.kate_do_alps_system
                ' Depends only on the city level. Level 5 gives Ceiling(25 * 4) = 100.
                retInt = CInt(Math.Ceiling(SceneRenderer.GetCityLevel() ^ 2 * 4))
            Case TextCatalog.ActionType.kate_do_siz1_mage_shueki
                ' Example me_lv 2, ju_lv 3, CountUnlockedRecipes() 100: 5 + 8 + 12 + Ceiling(1000 / 40) = 50.
                retInt = CInt(5 + (me_lv - 1) ^ 2 * 8 + ju_lv * 4 + Math.Ceiling(SceneRenderer.Facilities.CountUnlockedRecipes() ^ 1.5 / 40))
            Case TextCatalog.ActionType.kate_do_siz1_system
                retInt = 0
            Case TextCatalog.ActionType.kate_do_siz1_kitei
                retInt = 0
            Case TextCatalog.ActionType.kate_do_siz1_shimin
                retInt = 0
            Case TextCatalog.ActionType.kate_do_ale_group
                retInt = CInt(6 * (me_lv + 1) ^ 2)
            Case TextCatalog.ActionType.kate_do_kingdom_tasuke_system
                ' Three bands joined with no jump. Up to 1000 the cost is Ceiling(Sqrt(me_lv) / 3)
                ' + 3, which is 14 at 1000. Up to 10000 it is 14 + Ceiling(Sqrt(me_lv - 1000)),
                ' which is 109 at 10000. Beyond that it is 109 + Ceiling(2 * Sqrt(me_lv - 10000)).
                ' For example, 100 gives 7 and 5000 gives 78.
                Select Case me_lv
                    Case Is <= 1000
                        retInt = CInt(Math.Ceiling(Math.Sqrt(me_lv) / 3) + 3)
                    Case Is <= 10000
                        Dim wNum As Integer = me_lv - 1000
                        retInt = CInt(Math.Ceiling(Math.Sqrt(1000) / 3) + 3)
                        retInt = CInt(retInt + Math.Ceiling(Math.Sqrt(wNum)))
                    Case Else
                        Dim wNum As Integer = me_lv - 10000
                        retInt = CInt(Math.Ceiling(Math.Sqrt(1000) / 3) + 3)
                        retInt = CInt(retInt + Math.Ceiling(Math.Sqrt(9000)))
                        retInt = CInt(retInt + Math.Ceiling(Math.Sqrt(wNum) * 2))
                End Select
            Case TextCatalog.ActionType.kate_do_kingdom_kaihatsu
                ' (me_lv - 1) \ 2 steps the level in pairs: me_lv 1 and 2 give 3, 3 and 4 give 12,
                ' 5 and 6 give 27. VB's \ truncates toward zero, so me_lv 0 also gives 3. A
                ' positive ju_lv multiplies the result.
                retInt = CInt(3 * (1 + (me_lv - 1) \ 2) ^ 2)
                If ju_lv > 0 Then
                    retInt = retInt * ju_lv
                End If
            Case TextCatalog.ActionType.kate_do_kingdom_kaizen
                ' Uses the same pairing with 5 as the factor, so me_lv 5 gives 45, multiplied by
                ' ju_lv when ju_lv is positive.
                retInt = CInt(5 * (1 + (me_lv - 1) \ 2) ^ 2)
                If ju_lv > 0 Then
                    retInt = retInt * ju_lv
                End If
            Case TextCatalog.ActionType.kate_do_kume_group
                retInt = 3 * me_lv
            Case TextCatalog.ActionType.kate_do_sade_drrn
                retInt = CInt(me_lv ^ 2)
            Case TextCatalog.ActionType.kate_do_sade_kuitome
                ' Both inputs at 0 give 0, and ju_lv 0 or 1 makes the log 0 and the cost 4.
                ' Example me_lv 2, ju_lv 10: Log(10) is about 2.30 and 2^1.6 about 3.03, a
                ' product near 6.98, so 4 + 7 = 11.
                If ju_lv > 0 OrElse me_lv > 0 Then
                    retInt = CInt(4 + Math.Ceiling(Math.Log(Math.Max(ju_lv, 1)) * me_lv ^ 1.6))
                End If
            Case TextCatalog.ActionType.kate_do_tyuukyou_sekkei
                retInt = CInt(me_lv ^ 2)
            Case TextCatalog.ActionType.kate_do_sade_kinniku
                retInt = 0
                ' Each positive input adds Ceiling(Sqrt(x) * 1.2), and the sum is scaled by 1 +
                ' 0.2 for each positive input after the first. Inputs 4, 9, 0, 0 give 3 + 4 = 7,
                ' scaled by 1.2 to 8.4, rounded up to 9. With no positive input the sum stays 0.
                Dim iatta() As Integer = {me_lv, ju_lv, shu, sub_mokuhyo}
                Dim iR1 As Integer = 0
                Dim iR2 As Double
                For i As Integer = 0 To iatta.Count - 1
                    If iatta(i) > 0 Then
                        iR1 += 1
                        retInt = CInt(retInt + Math.Ceiling(Math.Sqrt(iatta(i)) * 1.2))
                    End If
                Next
                iR2 = 1 + (iR1 - 1) * 2 / 10

                retInt = CInt(Math.Ceiling(retInt * iR2))
            Case TextCatalog.ActionType.kate_do_twit_reco
                retInt = 0
            Case TextCatalog.ActionType.kate_do_mana_ideal
                retInt = 0
            Case TextCatalog.ActionType.kate_do_mugen
                retInt = 0
            Case TextCatalog.ActionType.kate_do_futsukayoi_watch
                retInt = 0
            Case TextCatalog.ActionType.kate_do_yokasaicompany_watch
                retInt = 0
            Case TextCatalog.ActionType.kate_do_mana_kaifuku
                retInt = 0
            Case TextCatalog.ActionType.kate_do_taikai
                ' Example me_lv 1000, ju_lv 16: 40 * 4 / 1.5 is about 106.7, Ceiling gives
                ' 107, then RoundDigits with 1. Anything below 10 is raised to 10. ComputeTravelReward
                ' passes the reward total as me_lv and the mission duration as ju_lv.
                retInt = CInt(Math.Ceiling(me_lv / 25 * Math.Sqrt(ju_lv) / 1.5))
                If retInt < 10 Then
                    retInt = 10
                ElseIf retInt >= 100 Then
                    If retInt < 1000 Then
                        retInt = GraphicsHelper.RoundDigits(retInt, 1)
                    Else
                        retInt = GraphicsHelper.RoundDigits(retInt, 2)
                    End If
                End If
            Case TextCatalog.ActionType.kate_do_iroha_kiroku
                ' me_lv 100 and ju_lv 30 give 10 + Ceiling(10 * 10 / 10) = 20. Results of 100 or
                ' more go through RoundDigits with 1, and results of 1000 or more with 2.
                retInt = CInt(10 + Math.Ceiling(Math.Sqrt(me_lv) * (ju_lv / 3) / 10))
                If retInt >= 100 Then
                    If retInt < 1000 Then
                        retInt = GraphicsHelper.RoundDigits(retInt, 1)
                    Else
                        retInt = GraphicsHelper.RoundDigits(retInt, 2)
                    End If
                End If
            Case TextCatalog.ActionType.kate_do_kinu_kihon
                ' me_lv 2 gives 10 + Ceiling(5.66 * 4) = 33. me_lv 0 or less keeps the flat 10.
                retInt = 10
                If me_lv > 0 Then
                    retInt = CInt(retInt + Math.Ceiling(me_lv ^ 2.5 * 4))
                End If
            Case TextCatalog.ActionType.kate_do_ale_koukoku
                retInt = 0
                ' me_lv is read as a BuildingWing. Each wing has a flat cost from 8 to 30, and any
                ' other value costs 0.
                Select Case CType(me_lv, TextCatalog.BuildingWing)
                    Case TextCatalog.BuildingWing.西棟
                        retInt = 20
                    Case TextCatalog.BuildingWing.別館
                        retInt = 8
                    Case TextCatalog.BuildingWing.南棟
                        retInt = 12
                    Case TextCatalog.BuildingWing.本館
                        retInt = 16
                    Case TextCatalog.BuildingWing.東棟
                        retInt = 10
                    Case TextCatalog.BuildingWing.北棟
                        retInt = 14
                    Case TextCatalog.BuildingWing.離れ
                        retInt = 30
                End Select
            Case TextCatalog.ActionType.kate_do_ale_kakuchou
                retInt = 0
                ' The per-wing base matches ale_koukoku, multiplied by (ju_lv + 1)^2. rate is 1,
                ' so 本館 with ju_lv 2 costs 16 * 9 = 144.
                Dim wing As TextCatalog.BuildingWing = CType(me_lv, TextCatalog.BuildingWing)
                Dim rate As Double = 1
                Select Case wing
                    Case TextCatalog.BuildingWing.西棟
                        retInt = CInt(20 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.別館
                        retInt = CInt(8 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.南棟
                        retInt = CInt(12 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.本館
                        retInt = CInt(16 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.東棟
                        retInt = CInt(10 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.北棟
                        retInt = CInt(14 * (ju_lv + 1) ^ 2 * rate)
                    Case TextCatalog.BuildingWing.離れ
                        retInt = CInt(30 * (ju_lv + 1) ^ 2 * rate)
                End Select
            Case TextCatalog.ActionType.kate_do_ale_miryou
                ' me_lv 4 gives 80.
                retInt = CInt(me_lv ^ 2 * 5)
            Case TextCatalog.ActionType.kate_do_yobi
                retInt = 0
        End Select

        ret = retInt
        Return ret
    End Function
    ''' <summary>
    ''' Returns the message for a condition that blocks the action, or "" when the action is
    ''' allowed. Condition 5 blocks the 学校 actions and kume_group. Condition 1 blocks
    ''' mana_kaifuku unless Facilities.HasActiveSideEffectItem() is True. Condition 4 blocks the kinu, fine and ale
    ''' actions. Condition 6 blocks the iroha, sade, taikai and alps actions, and condition 7
    ''' blocks siz1_mage_shueki.
    ''' </summary>
    Public Function GetBlockReason(id As TextCatalog.ActionType) As String
        Dim ret As String = ""
        ' Ids above 100 are the floor entries BuildActions makes for 魔導研究所. Mapping them to
        ' kate_do_kinu_koutai puts them under the same condition 4 test as the kinu actions.
        If CInt(id) > 100 Then
            id = TextCatalog.ActionType.kate_do_kinu_koutai
        End If
        Select Case id
            Case TextCatalog.ActionType.kate_do_kingdom_tasuke_system, TextCatalog.ActionType.kate_do_kingdom_kaihatsu, TextCatalog.ActionType.kate_do_kingdom_kaizen, TextCatalog.ActionType.kate_do_kume_group
                If Me(5) > 0 Then
                    ret = "頭痛がするため、この行動はできません"
                End If

            Case TextCatalog.ActionType.kate_do_mana_kaifuku
                If Me(1) > 0 AndAlso Not SceneRenderer.Facilities.HasActiveSideEffectItem() Then
                    ret = "マナ酔いがするため、この行動はできません"
                End If
            Case TextCatalog.ActionType.kate_do_kinu_taiatari, TextCatalog.ActionType.kate_do_kinu_kihon, TextCatalog.ActionType.kate_do_kinu_koutai, TextCatalog.ActionType.kate_do_fine_kyushu, TextCatalog.ActionType.kate_do_fine_yasai, TextCatalog.ActionType.kate_do_fine_hikigane, TextCatalog.ActionType.kate_do_fine_simin, TextCatalog.ActionType.kate_do_fine_komugi, TextCatalog.ActionType.kate_do_ale_koukoku, TextCatalog.ActionType.kate_do_ale_kakuchou, TextCatalog.ActionType.kate_do_ale_miryou
                If Me(4) > 0 Then
                    ret = "無気力のため、この行動はできません"
                End If
            Case TextCatalog.ActionType.kate_do_iroha_kino, TextCatalog.ActionType.kate_do_iroha_hitei, TextCatalog.ActionType.kate_do_sade_drrn, TextCatalog.ActionType.kate_do_sade_kuitome, TextCatalog.ActionType.kate_do_tyuukyou_sekkei, TextCatalog.ActionType.kate_do_sade_kinniku, TextCatalog.ActionType.kate_do_iroha_kiroku, TextCatalog.ActionType.kate_do_taikai, TextCatalog.ActionType.kate_do_alps_system
                If Me(6) > 0 Then
                    ret = "沈黙のため、この行動はできません"
                End If
            Case TextCatalog.ActionType.kate_do_siz1_mage_shueki
                If Me(7) > 0 Then
                    ret = "味音痴のため、この行動はできません"
                End If
        End Select
        Return ret
    End Function

    Public Sub BuildActions(ty As TextCatalog.MenuCategory, ByRef mhc As Microsoft.VisualBasic.Collection)
        ' mhc is cleared first, so a closed menu, with milestone 33, 16 or 10 missing, comes back
        ' empty. The list keeps the order of the AddAction calls.
        mhc.Clear()
        Select Case ty
            Case TextCatalog.MenuCategory.魔導研究所
                If Me.HasMilestone(33) = False Then
                    Exit Sub
                End If

                AddAction(TextCatalog.ActionType.kate_do_kinu_taiatari, mhc)
                ' Floors are listed from gdm down to 1, each as id floor + 100 with it_i True, so
                ' AddAction labels them '<floor>F'. A gdm of 0 or less adds no floors.
                For hitl As Integer = SceneRenderer.Facilities.gdm To 1 Step -1
                    AddAction(CType(hitl + 100, TextCatalog.ActionType), mhc, True)
                Next
            Case TextCatalog.MenuCategory.酒場
                AddAction(TextCatalog.ActionType.kate_do_fine_kyushu, mhc)
                AddAction(TextCatalog.ActionType.kate_do_fine_yasai, mhc)
                AddAction(TextCatalog.ActionType.kate_do_fine_hikigane, mhc)
                AddAction(TextCatalog.ActionType.kate_do_fine_simin, mhc)
                AddAction(TextCatalog.ActionType.kate_do_fine_komugi, mhc)
            Case TextCatalog.MenuCategory.スポンサー探し
                If Me.HasMilestone(16) = False Then
                    Exit Sub
                End If
                AddAction(TextCatalog.ActionType.kate_do_kinu_kihon, mhc)
                AddAction(TextCatalog.ActionType.kate_do_ale_koukoku, mhc)
                AddAction(TextCatalog.ActionType.kate_do_ale_kakuchou, mhc)
                AddAction(TextCatalog.ActionType.kate_do_ale_miryou, mhc)
            Case TextCatalog.MenuCategory.最重寮
                If Me.HasMilestone(10) = False Then
                    Exit Sub
                End If
                AddAction(TextCatalog.ActionType.kate_do_iroha_kino, mhc)
                AddAction(TextCatalog.ActionType.kate_do_iroha_kiroku, mhc)
                AddAction(TextCatalog.ActionType.kate_do_iroha_hitei, mhc)
                AddAction(TextCatalog.ActionType.kate_do_alps_system, mhc)
            Case TextCatalog.MenuCategory.国民投票
                AddAction(TextCatalog.ActionType.kate_do_siz1_mage_shueki, mhc)
                AddAction(TextCatalog.ActionType.kate_do_siz1_system, mhc)
                AddAction(TextCatalog.ActionType.kate_do_ale_group, mhc)
            Case TextCatalog.MenuCategory.学校
                AddAction(TextCatalog.ActionType.kate_do_mana_kaifuku, mhc)
                AddAction(TextCatalog.ActionType.kate_do_kingdom_tasuke_system, mhc)
                AddAction(TextCatalog.ActionType.kate_do_kingdom_kaihatsu, mhc)
                AddAction(TextCatalog.ActionType.kate_do_kingdom_kaizen, mhc)
                AddAction(TextCatalog.ActionType.kate_do_kume_group, mhc)
            Case TextCatalog.MenuCategory.教祖への目標
                AddAction(TextCatalog.ActionType.kate_do_taikai, mhc)
                AddAction(TextCatalog.ActionType.kate_do_sade_kuitome, mhc)
                ' kate_do_sade_kinniku appears in this menu only once milestone 35 exists.
                If Me.HasMilestone(35) = True Then
                    AddAction(TextCatalog.ActionType.kate_do_sade_kinniku, mhc)
                End If
                AddAction(TextCatalog.ActionType.kate_do_sade_drrn, mhc)
                AddAction(TextCatalog.ActionType.kate_do_tyuukyou_sekkei, mhc)
                AddAction(TextCatalog.ActionType.kate_do_sade_kaihou, mhc)
            Case TextCatalog.MenuCategory.観測所
                AddAction(TextCatalog.ActionType.kate_do_mana_ideal, mhc)
                AddAction(TextCatalog.ActionType.kate_do_mugen, mhc)
                AddAction(TextCatalog.ActionType.kate_do_futsukayoi_watch, mhc)
                AddAction(TextCatalog.ActionType.kate_do_yokasaicompany_watch, mhc)
            Case TextCatalog.MenuCategory.城
                AddAction(TextCatalog.ActionType.kate_do_twit_reco, mhc)
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Wraps one action as a ListItem(3, False) whose ftd ends up as the label: ActionTypeText for
    ''' ordinary actions, or the number above 100 followed by 'F' when it_i is True, so 103 becomes
    ''' '3F'.
    ''' </summary>
    Private Sub AddAction(action As TextCatalog.ActionType, ByRef mhc As Microsoft.VisualBasic.Collection, Optional it_i As Boolean = False)
        Dim cls As New ListItem(3, False)
        With cls
            .ftd = CStr(CInt(action))
            If it_i = False Then
                .ftd = SceneRenderer.Guilds.ActionTypeText(action)
            Else
                .ftd = CStr(CInt(action) - 100) & "F"
            End If
        End With
        mhc.Add(cls)
    End Sub

    '体力の回復
    Public Sub AddEnergyCapped(amount As Integer)
        ' After AddEnergy, an Energy above MaxEnergy is set to MaxEnergy, so even an amount of 0
        ' pulls Energy down after MaxEnergy has been lowered.
        AddEnergy(amount)
        '上限がある場合は上限を超えないようにする
        If Energy > MaxEnergy Then
            Energy = MaxEnergy
        End If

    End Sub

    Public Sub RestoreEnergy()
        ' Runs only when SceneRenderer.Finance(2) is 0. The amount is 30% of MaxEnergy, rounded by
        ' CInt and capped at 1000, so MaxEnergy 45 gives 13.5, rounded to 14.
        If SceneRenderer.Finance(2) = 0 Then
            Dim amount As Integer = CInt(MaxEnergy * 0.3)
            Dim cap As Integer = 1000
            If amount > cap Then
                amount = cap
            End If
            AddEnergyCapped(amount)
        End If
    End Sub
    '習得状況
    Public Function AreRequirementsMet(q101 As TextCatalog.HelpTopic, id As Integer) As Boolean
        ' Every requirement row matching the topic and id must pass. Rows are checked in order and the
        ' first failure ends the loop. An id with no rows counts as met.
        Dim ret As Boolean = True
        ' Requirement rows come from SoundCollection and are filtered by Topic and TargetId on
        ' every call. Kind chooses the check, and FirstParameter and SecondParameter become
        ' CheckRequirement's int2 and int3.
        Dim ewx As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.SoundCollection()
        Dim str2 As Boolean = False
        For Each aohg As RequirementRow In ewx
            With aohg
                If .Topic = CInt(q101) AndAlso .TargetId = id Then
                    Dim str As Boolean = CheckRequirement(CType(.Kind, TextCatalog.ContentKind), .FirstParameter, .SecondParameter)
                    If str2 = True Then
                        GraphicsHelper.Log(CStr(aohg.RowId), CStr(str), "", "", False, True)
                    End If
                    '取得条件チェック
                    If str = False Then
                        ret = False
                        Exit For
                    End If
                End If
            End With
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Checks one requirement row. int2 is mostly the subject id and int3 the threshold or a mode
    ''' switch. sekkyoku_certain uses a positive int3 as a friendship minimum and otherwise
    ''' IsFriendNew. sekkyoku_rankai uses 0 for IsProjectDone and otherwise a project level. A kind
    ''' with no Case returns False, which fails the whole AreRequirementsMet check.
    ''' </summary>
    Public Function CheckRequirement(kind As TextCatalog.ContentKind, int2 As Integer, int3 As Integer) As Boolean
        Dim retBool As Boolean = False
        Select Case kind
            Case TextCatalog.ContentKind.sekkyoku_certain
                If int3 > 0 Then
                    If GetFriendship(int2) >= int3 Then
                        retBool = True
                    End If
                Else
                    If IsFriendNew(int2) = True Then
                        retBool = True
                    End If
                End If
            Case TextCatalog.ContentKind.sekkyoku_certain_prospects
                retBool = GetFriendFlag(int2)
            Case TextCatalog.ContentKind.sekkyoku_kaihatsu_heisoku
                retBool = SceneRenderer.Progress.IsResearchUnlocked(int2)
            Case TextCatalog.ContentKind.sekkyoku_kinyouhouku
                If SceneRenderer.Facilities.GetDecorationCount(CType(int2, TextCatalog.Ingredient)) >= int3 Then
                    retBool = True
                End If
            Case TextCatalog.ContentKind.sekkyoku_potion
                If SceneRenderer.Progress.GetFactionMembers(CType(int2, TextCatalog.WorkerKind)) >= int3 Then
                    retBool = True
                End If
            Case TextCatalog.ContentKind.sekkyoku_bukky
                If SceneRenderer.Progress.TotalMembers() >= int3 Then
                    retBool = True
                End If
            Case TextCatalog.ContentKind.sekkyoku_heisoku
                retBool = SceneRenderer.Facilities.IsRecipeUnlocked(int2)
            Case TextCatalog.ContentKind.sekkyoku_killing_bee
                retBool = SceneRenderer.Progress.HasLandmark(int2)
            Case TextCatalog.ContentKind.sekkyoku_kouchi_shindo
                retBool = SceneRenderer.Facilities.IsItemReady(int2)
            Case TextCatalog.ContentKind.sekkyoku_rankai
                If int3 = 0 Then
                    retBool = IsProjectDone(int2)
                Else
                    If GetProjectLevel(int2) >= int3 Then
                        retBool = True
                    End If
                End If
            Case TextCatalog.ContentKind.sekkyoku_fear
                ' int3 0 asks whether the quest is completed and 1 whether it exists at all. Any
                ' other int3 returns False.
                If int3 = 0 Then
                    retBool = IsQuestCompleted(int2)
                Else
                    If int3 = 1 Then
                        retBool = HasQuest(int2)
                    End If
                End If
            Case TextCatalog.ContentKind.sekkyoku_offer
                retBool = SceneRenderer.Progress.HasFacility(int2)
            Case TextCatalog.ContentKind.sekkyoku_date
                retBool = CheckGameStat(CType(int2, TextCatalog.GameStat), int3)

            Case TextCatalog.ContentKind.sekkyoku_pc
                ' int3 0 tests IsInstalled. Any other value is a minimum for GetFacilityUse with 0
                ' as its second argument.
                If int3 = 0 Then
                    If SceneRenderer.Facilities.IsInstalled(int2) = True Then
                        retBool = True
                    End If
                Else
                    If SceneRenderer.Facilities.GetFacilityUse(int2, 0) >= int3 Then
                        retBool = True
                    End If
                End If

            Case TextCatalog.ContentKind.sekkyoku_kitei
                If SceneRenderer.Facilities.GetRoomLevel(CType(int2, TextCatalog.BuildingWing)) >= int3 Then
                    retBool = True
                End If
            Case TextCatalog.ContentKind.sekkyoku_money
                If CInt(SceneRenderer.Facilities.GetHotelRank()) >= int2 Then
                    retBool = True
                End If
            Case TextCatalog.ContentKind.sekkyoku_key
                ' int3 0 tests IsAssigned and 1 tests IsStaffAvailable. Other values return False.
                If int3 = 0 Then
                    If SceneRenderer.Facilities.IsAssigned(int2) = True Then
                        retBool = True
                    End If
                ElseIf int3 = 1 Then
                    retBool = SceneRenderer.Facilities.IsStaffAvailable(int2)
                End If
        End Select
        Return retBool
    End Function

    ''' <summary>
    ''' Compares one game statistic with the threshold dd, mostly as value &gt;= dd. The three 最高消費額
    ''' checks read items 1, 3 and 6 of that best-record zone, and item 6 is the difference
    ''' AdvanceDay derives from lodg_sum. A stat with no Case returns False.
    ''' </summary>
    Private Function CheckGameStat(stat As TextCatalog.GameStat, dd As Integer) As Boolean
        Dim retBool As Boolean = False
        Select Case stat
            Case TextCatalog.GameStat.sekkyoku_date_hini
                If Me.Day >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_date_tsukihi
                If Me.Gold >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_date_playmin
                If SceneRenderer.Facilities.gdn >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_date_sa1
                If Me.Energy >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_date_sa2
                If Me.MaxEnergy >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_shoki
                dd = 0
            Case TextCatalog.GameStat.sekkyoku_get_point
                If SceneRenderer.Progress.dsm(TextCatalog.TownStat.獲得ポイント, False) >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_kaihuku_shokuji
                If Me.FindZoneByType(TextCatalog.RecordPeriod.最高消費額, 0)(1) >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_shoppingwork
                If Me.FindZoneByType(TextCatalog.RecordPeriod.最高消費額, 0)(3) >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_shopping
                If Me.FindZoneByType(TextCatalog.RecordPeriod.最高消費額, 0)(6) >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_kaitaku
                If SceneRenderer.Facilities.CountAssignedStaff() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_project
                If CountProjectsWithLevel() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_yuukou
                If CountFlaggedFriends() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_mage
                If SceneRenderer.Facilities.CountUnlockedRecipes() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_shisetsu
                If SceneRenderer.Facilities.dok() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_zenmetu
                If SceneRenderer.Facilities.SumFacilityCounts() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_buki
                If SceneRenderer.Facilities.CountReadyItems() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_pc
                If SceneRenderer.Facilities.gdm >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_kinyu
                retBool = SceneRenderer.Facilities.HasShownItem()
            Case TextCatalog.GameStat.sekkyoku_eat
                retBool = SceneRenderer.Facilities.HasAnyItemStock()
            Case TextCatalog.GameStat.sekkyoku_lv1
                retBool = SceneRenderer.Facilities.CanCraftAny()
            Case TextCatalog.GameStat.sekkyoku_kiroku
                If SceneRenderer.Facilities.SumCropYield(TextCatalog.Occupation.幸福回復, TextCatalog.RankTier.鉄のペン) >= dd Then
                    retBool = True
                End If

            Case TextCatalog.GameStat.sekkyoku_pcmoney
                If SceneRenderer.Facilities.gdr >= dd Then
                    retBool = True
                End If

            Case TextCatalog.GameStat.sekkyoku_toge_sentei
                ' dd is on the left here, but the test is the same: a GetGardenPlotCount of dd or
                ' more passes.
                If dd <= SceneRenderer.Facilities.GetGardenPlotCount() Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_Rukred
                If SceneRenderer.Progress.due() >= dd Then
                    retBool = True
                End If
            Case TextCatalog.GameStat.sekkyoku_Rukred_seal_white2
                retBool = SceneRenderer.Progress.HasEnoughGuilds(dd)

            Case TextCatalog.GameStat.sekkyoku_Rukred_seal_red
                retBool = SceneRenderer.Progress.HasGuildAtLevel(dd)

            Case TextCatalog.GameStat.sekkyoku_murabushi
                If SceneRenderer.Progress.GetFactionMaxInfluence(TextCatalog.WorkerKind.あたし) >= dd Then
                    retBool = True
                End If

            Case TextCatalog.GameStat.sekkyoku_cancel
                If SceneRenderer.Progress.GetFactionMaxInfluence(TextCatalog.WorkerKind.あざみ) >= dd Then
                    retBool = True
                End If

            Case TextCatalog.GameStat.sekkyoku_bug
                If SceneRenderer.Progress.GetFactionMaxInfluence(TextCatalog.WorkerKind.バグ) >= dd Then
                    retBool = True
                End If

            Case TextCatalog.GameStat.sekkyoku_vibration
                If SceneRenderer.Progress.GetFactionMaxInfluence(TextCatalog.WorkerKind.振動隊長) >= dd Then
                    retBool = True
                End If

        End Select
        Return retBool
    End Function

    ''' <summary>
    ''' Empty text is rejected before IsNumeric is asked.
    ''' </summary>
    Private Function IsNumericText(padd As String) As Boolean
        Dim retBool = False
        If padd <> "" Then
            If IsNumeric(padd) Then
                retBool = True
            End If
        End If
        Return retBool
    End Function

    ''' <summary>
    ''' A new friend starts with Enabled True, which IsFriendNew reports. The id is also the key, so
    ''' adding an id that is already a friend raises an error. StartNewGame adds id 0 this way.
    ''' </summary>
    Public Sub AddFriend(id As Integer)
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"

        Dim w2 As New ProgressRecord(DEFSTR)
        With w2
            .Quantity = id
            .Enabled = True
        End With
        _friends.Add(w2, "ID" & w2.Quantity)
    End Sub
    Public Sub AddFriendship(id As Integer, amount As Integer)
        ' These wrappers all go through FindFriend, so an id with no friend record reaches a
        ' record outside _friends and the change is not kept. The Try block discards any exception
        ' from the call.
        Try
            FindFriend(id).awl(amount)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub AddFriendPoints(id As Integer, amount As Integer)
        Try
            FindFriend(id).SetLevel(amount)
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetFriendship(id As Integer) As Integer
        Dim retInt As Integer = 0
        Try
            ' An id with no friend record reads the Level of a newly built record.
            retInt = FindFriend(id).Level
        Catch ex As Exception

        End Try
        Return retInt
    End Function

    Public Sub SetFriendFlag(id As Integer)
        Try
            FindFriend(id).Locked = True
        Catch ex As Exception

        End Try
    End Sub


    Public Function GetFriendFlag(id As Integer) As Boolean
        Dim retBool As Boolean = False
        Try
            ' Locked is the flag SetFriendFlag sets and CountFlaggedFriends counts. GetRewardParts
            ' doubles a 冒険者登録 plan's parts while it is True.
            retBool = FindFriend(id, False).Locked
        Catch ex As Exception

        End Try
        Return retBool
    End Function

    Public Function CountFlaggedFriends() As Integer
        Dim retNum As Integer = 0
        ' CheckGameStat's sekkyoku_yuukou compares this count with its threshold.
        For Each friend1 As ProgressRecord In _friends
            If friend1.Locked = True Then
                retNum = retNum + 1
            End If
        Next
        Return retNum
    End Function

    Public Function IsFriendNew(id As Integer) As Boolean
        Dim retBool As Boolean = False
        Try
            retBool = FindFriend(id).Enabled
        Catch ex As Exception

        End Try
        Return retBool
    End Function

    ''' <summary>
    ''' Returns SixthAttribute of the MapRecord FindMonster gives for id. Friendship decay, mission
    ''' risk and the 冒険者登録 gain all use it as the city level.
    ''' </summary>
    Public Function GetCityLevel(id As Integer) As Integer
        Dim retNum As Integer = 0
        retNum = SceneRenderer.Cities.FindMonster(id).SixthAttribute
        Return retNum
    End Function

    Public Function GetItemList() As ArrayList
        ' Adds one ListItem(10, False) for each MapRecord from dwy with an Id above 0, with ftd
        ' holding the Id as text.
        Dim mhc As ArrayList = New ArrayList
        Dim ret8 As Microsoft.VisualBasic.Collection
        ret8 = SceneRenderer.Cities.dwy()
        For Each dckk As MapRecord In ret8
            If dckk.Id > 0 Then
                Dim data As ListItem = New ListItem(10, False)
                data.ftd = CStr(dckk.Id)
                mhc.Add(data)
            End If
        Next
        Return mhc
    End Function

    ''' <summary>
    ''' Creates the quest entry for plan rel_i. gkz comes from the plan's gmc, and glc starts True
    ''' until a DayPending day clears it. The plan id is the key, so a second AddQuest for the same
    ''' id raises an error, which is why ProcessProposals looks the quest up first.
    ''' </summary>
    Public Sub AddQuest(rel_i As Integer)
        Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
        Dim w2 As New ProposalEntry(DEFSTR)
        Dim cls As ProposalRecord = SceneRenderer.Cities.FindChest(rel_i)
        With w2
            .gkx = rel_i
            .gkz = cls.gmc
            .glc = True
        End With
        _quests.Add(w2, "ID" & w2.gkx)
    End Sub
    ''' <summary>
    ''' True for any stored quest, running, waiting or finished.
    ''' </summary>
    Public Function HasQuest(id As Integer) As Boolean
        Dim ret As Boolean = False
        Dim w2 As ProposalEntry
        For Each w2 In _quests
            If w2.gkx = id Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function

    Public Function IsQuestCompleted(id As Integer) As Boolean
        Dim retBool As Boolean = False
        Try
            ' glb is set by CompleteQuest and set back to False when a quest is rearmed, so this
            ' reads whether the last completion still stands.
            retBool = FindQuest(id, False).glb
        Catch ex As Exception

        End Try
        Return retBool
    End Function

    ''' <summary>
    ''' Counts quests whose gky timer is still above 0. CountRunningQuests below applies the same
    ''' test.
    ''' </summary>
    Public Function CountActiveQuests() As Integer
        Dim retIntInit As Integer = 0
        For Each quest As ProposalEntry In _quests
            If quest.gky > 0 Then
                retIntInit = retIntInit + 1
            End If
        Next
        Return retIntInit
    End Function
    ''' <summary>
    ''' Scans every plan in ChestCollection. For each plan without a quest whose ピルエット取得
    ''' requirements pass, it calls AddQuest and then applies the plan kind's first effect: 冒険者登録
    ''' adds the friend, 冒険者探索 adds the project, and the proposal kinds add a report. When mhc is
    ''' Nothing, the 提案 and 認可 reports are skipped. A quest added earlier in the scan already counts
    ''' in later requirement checks.
    ''' </summary>
    Public Sub ProcessProposals(Optional mhc As Microsoft.VisualBasic.Collection = Nothing)
        Dim list As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.ChestCollection()
        Dim index As Integer = 0
        For Each rec As ProposalRecord In list
            ' A FindQuest result with gkx 0 is taken to mean rec.glz has no quest yet.
            If FindQuest(rec.glz, False).gkx = 0 Then
                If AreRequirementsMet(TextCatalog.HelpTopic.ピルエット取得, rec.glz) = True Then
                    Me.AddQuest(rec.glz)
                    index += 1
                    Select Case CType(rec.gme, TextCatalog.TownPlan)
                        Case TextCatalog.TownPlan.幸せのスキル
                            Continue For
                        Case TextCatalog.TownPlan.水花の伝承
                            Continue For
                        Case TextCatalog.TownPlan.冒険者登録
                            AddFriend(rec.gmf)
                        Case TextCatalog.TownPlan.冒険者探索
                            AddProject(rec.gmf, False)
                        Case TextCatalog.TownPlan.提案, TextCatalog.TownPlan.認可
                            If IsNothing(mhc) Then
                                Continue For
                            End If
                            SceneRenderer.AddReport(mhc, "city", rec.gma & "が提案できます", True, "ffffff", 0, "", "")

                        Case TextCatalog.TownPlan.工房許可
                            SceneRenderer.AddReport(mhc, "city", rec.gma & "が可能です", True, "ffffff", 0, "", "")

                    End Select
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lists the ids of quests whose gky is above 0 as ListItem(10, False) entries, with ftd
    ''' holding the id.
    ''' </summary>
    Public Function GetActiveQuestList() As ArrayList
        Dim mhc As ArrayList = New ArrayList
        Dim cls As ProposalEntry
        For Each cls In _quests
            If cls.gky > 0 Then
                Dim data As ListItem = New ListItem(10, False)
                data.ftd = CStr(cls.gkx)
                mhc.Add(data)
            End If
        Next
        Return mhc
    End Function

    ''' <summary>
    ''' Repeating plans get a '第n回' prefix, with n one above the Progress counter: gdv for 大会祭種 and
    ''' gdu for ダンジョン拡張. So gdu 4 gives '第5回'.
    ''' </summary>
    Public Function GetQuestTitle(index As Integer) As String
        Dim s As String
        Dim rec As ProposalRecord = SceneRenderer.Cities.FindChest(index)
        Select Case CType(rec.gme, TextCatalog.TownPlan)
            Case TextCatalog.TownPlan.大会祭種
                s = "第" & CStr(SceneRenderer.Progress.gdv + 1) & "回" & rec.gma
            Case TextCatalog.TownPlan.ダンジョン拡張
                s = "第" & CStr(SceneRenderer.Progress.gdu + 1) & "回" & rec.gma
            Case Else
                s = rec.gma
        End Select
        Return s
    End Function
    Public Function GetQuestProgress(id As Integer) As Integer
        Dim ret As Integer = 0
        ' Returns gky, the running timer. An id with no quest reads gky of a newly built entry.
        ret = FindQuest(id, True).gky
        Return ret
    End Function

    Public Function GetQuestsReadyToShow() As ArrayList
        Dim mhc As ArrayList = New ArrayList
        For Each gel As ProposalEntry In _quests
            With gel
                Dim gec_h As Boolean = True
                Select Case CType(SceneRenderer.Cities.FindChest(.gkx).gme, TextCatalog.TownPlan)
                    Case TextCatalog.TownPlan.大会祭種
                End Select
                ' A quest is listed only when gky and gla are both 0 and glb is False. gky above 0
                ' means it is running, gla above 0 means it is waiting to return, and glb True
                ' means its result stands.
                If .gky > 0 OrElse .gla > 0 Then
                    gec_h = False
                ElseIf .glb = True Then
                    '開発されている物は非表示にする
                    gec_h = False
                End If
                If gec_h = True Then
                    mhc.Add(gel)
                End If
            End With
        Next
        Return mhc
    End Function

    ''' <summary>
    ''' Applies a plan's effects once: the whole Select runs only while glb is False and ends by
    ''' setting glb True. After that, a quest whose gkz is False is rearmed: gla is set from the
    ''' plan's gmd and glb goes back to False, so the quest reappears in GetQuestsReadyToShow once
    ''' AdvanceQuestsAndMissions has brought gla down to 0.
    ''' </summary>
    Public Sub CompleteQuest(id As Integer, mhc As Microsoft.VisualBasic.Collection)
        Dim gev As ProposalEntry = FindQuest(id)
        Dim cls As ProposalRecord = SceneRenderer.Cities.FindChest(id)

        If gev.glb = False Then
            Dim gemC As Integer = 0
            Dim gecZ As String = ""
            Select Case CType(cls.gme, TextCatalog.TownPlan)
                Case TextCatalog.TownPlan.建設
                    SceneRenderer.Progress.AddLandmark(cls.gmf)
                    ' The report names the building by removing 'の建設' from the plan name.
                    gecZ = cls.gma.Replace("の建設", "")
                    SceneRenderer.AddReport(mhc, "city", gecZ & "が完成しました", True, "ffffff", 0, "", "")
                Case TextCatalog.TownPlan.開発
                    SceneRenderer.Progress.AddResearch(cls.gmf)
                    gecZ = cls.gma.Replace("の開発", "")
                    SceneRenderer.AddReport(mhc, "city", gecZ & "が完成しました", True, "ffffff", 0, "", "")
                    ' A second report is added when the researched item's ggx is True.
                    If SceneRenderer.Cities.dyb(cls.gmf).ggx = True Then
                        SceneRenderer.AddReport(mhc, "city", gecZ & "が購入できます", True, "ffffff", 0, "", "")
                    End If
                Case TextCatalog.TownPlan.ダンジョン拡張
                    SceneRenderer.Progress.AddFame(1)
                    SceneRenderer.AddReport(mhc, "city", "人工ダンジョンの拡張が終了しました", True, "ffffff", 0, "", "")
                Case TextCatalog.TownPlan.冒険者登録
                    Dim clsEnt1 As Integer = GetCityLevel(cls.gmf)
                    ' minum1 = 4 + cityLevel^2 is the divisor. Higher friendship multiplies it
                    ' by 1.5, 3, 5 or 7 and shifts the clamp range. Example: city level 2,
                    ' friendship 15 and GetFactionMembers 200 give 8 * 3 = 24, and 200 \ 24 = 8, inside 4 to
                    ' 11, so +8. minum1 is at least 4, so the division never has a zero
                    ' divisor.
                    Dim minum1 As Integer = CInt(4 + 1 * clsEnt1 ^ 2)
                    Dim min_max As Integer = 8
                    Dim min_min As Integer = 5
                    Select Case GetFriendship(cls.gmf)
                        Case 0

                        Case Is <= 10
                            minum1 = CInt(minum1 * 1.5)
                            min_max = 8
                            min_min = 5
                        Case Is <= 20
                            minum1 = minum1 * 3
                            min_max = 11
                            min_min = 4
                        Case Is <= 30
                            minum1 = minum1 * 5
                            min_max = 14
                            min_min = 3
                        Case Else
                            minum1 = minum1 * 7
                            min_max = 18
                            min_min = 2
                    End Select
                    Dim gzz_min As Integer
                    gzz_min = SceneRenderer.Progress.GetFactionMembers(TextCatalog.WorkerKind.あたし) \ minum1
                    If gzz_min < min_min Then
                        gzz_min = min_min
                    ElseIf gzz_min > min_max Then
                        gzz_min = min_max
                    End If
                    AddFriendship(cls.gmf, gzz_min)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "しました", True, "ffffff", 0, "", "")
                    Dim clcity As MapRecord = SceneRenderer.Cities.FindMonster(cls.gmf)
                    SceneRenderer.AddReport(mhc, "city", clcity.Name & "の友好度" & GetFriendship(cls.gmf) & "(+" & gzz_min & ")", True, "ffffff", 0, "", "")
                    ' After the friendship gain, every NPC assignment in that city whose
                    ' exploration plan exists, is not yet a quest and now meets its requirements
                    ' is announced. The same scan follows 工房許可 and a 冒険者探索 return.
                    Dim w8 As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.NpcCollection()
                    For Each cls3 As Assignment In w8
                        If cls3.gks = cls.gmf Then
                            Dim minsid As Integer = GetQuestIdByType(TextCatalog.TownPlan.冒険者探索, cls3.gkp)
                            If minsid > 0 Then
                                If HasQuest(minsid) = False Then
                                    If AreRequirementsMet(TextCatalog.HelpTopic.ピルエット取得, minsid) = True Then
                                        SceneRenderer.AddReport(mhc, "city", cls3.gkq & "が探索可能です", True, "ffffff", 0, "", "")
                                    End If
                                End If
                            End If
                        End If
                    Next
                Case TextCatalog.TownPlan.工房許可
                    ' Sets the city's flag, then calls IncrementDecoration for every CitySpecialty
                    ' of that city and reports each ingredient.
                    SetFriendFlag(cls.gmf)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "しました", True, "ffffff", 0, "", "")
                    Dim sitigeba As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.SkillCollection()
                    Dim cls5 As CitySpecialty
                    For Each cls5 In sitigeba
                        If cls5.CityId = cls.gmf Then
                            SceneRenderer.Facilities.IncrementDecoration(CType(cls5.Ingredient, TextCatalog.Ingredient))
                            SceneRenderer.AddReport(mhc, "city", SceneRenderer.Guilds.IngredientText(CType(cls5.Ingredient, TextCatalog.Ingredient)) & "が流通します", True, "ffffff", 0, "", "")
                        End If
                    Next
                    Dim w8 As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.NpcCollection()
                    Dim cls3 As Assignment
                    For Each cls3 In w8
                        If cls3.gks = cls.gmf Then
                            Dim minsid As Integer = GetQuestIdByType(TextCatalog.TownPlan.冒険者探索, cls3.gkp)
                            If minsid > 0 Then
                                If HasQuest(minsid) = False Then
                                    If AreRequirementsMet(TextCatalog.HelpTopic.ピルエット取得, minsid) = True Then
                                        SceneRenderer.AddReport(mhc, "city", cls3.gkq & "が探索可能です", True, "ffffff", 0, "", "")
                                    End If
                                End If
                            End If
                        End If
                    Next
                Case TextCatalog.TownPlan.大会祭種
                    SceneRenderer.Progress.AddPopulation(1)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "が終了しました", True, "ffffff", 0, "", "")
                Case TextCatalog.TownPlan.冒険者探索
                    ' The mission's glo becomes the exploration gain, capped at 50. Stock entries
                    ' are returned and counted before the mission is removed, and AdvanceProject
                    ' then applies the capped gain to the place's project.
                    Dim cls2 As MissionRecord = FindMission(cls.gmf)
                    gemC = cls2.glo
                    If gemC > 50 Then
                        gemC = 50
                    End If
                    Dim min1 As Integer = ReturnStockEntries(cls.gmf)
                    AdvanceProject(cls.gmf, gemC)
                    '除去
                    _missions.Remove("ID" & cls2.glj)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "から帰還(探索+" & gemC & ")", True, "ffffff", 0, "", "")
                    If min1 > 0 Then

                        SceneRenderer.AddReport(mhc, "city", min1 & "個のアイテムを受け取りました", True, "ffffff", 0, "", "")
                    End If

                    ' The follow-up scan uses the gks of the returned mission's NPC, so every
                    ' assignment that shares that place is checked.
                    Dim mineid As Integer = SceneRenderer.Cities.FindNpc(cls.gmf).gks
                    Dim w8 As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.NpcCollection()
                    For Each cls3 As Assignment In w8
                        '判定場所
                        If cls3.gks = mineid Then
                            Dim minsid As Integer = GetQuestIdByType(TextCatalog.TownPlan.冒険者探索, cls3.gkp)
                            If minsid > 0 Then
                                If HasQuest(minsid) = False Then
                                    If AreRequirementsMet(TextCatalog.HelpTopic.ピルエット取得, minsid) = True Then
                                        SceneRenderer.AddReport(mhc, "city", cls3.gkq & "が探索可能です", True, "ffffff", 0, "", "")
                                    End If
                                End If
                            End If
                        End If
                    Next

                Case TextCatalog.TownPlan.水花の伝承
                    AddStockA(1)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "が終了しました", True, "ffffff", 0, "", "")

                Case TextCatalog.TownPlan.提案
                    AddStockB(1)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "が終了しました", True, "ffffff", 0, "", "")

                Case TextCatalog.TownPlan.幸せのスキル
                    With SceneRenderer.Progress
                        .AddFacility(cls.gmf)
                    End With

                    SceneRenderer.AddReport(mhc, "city", cls.gma & "が完了しました", True, "ffffff", 0, "", "")

                    ' Only the four area titles below grant an ingredient. Any other title gets
                    ' the facility and its report only.
                    Dim cls2 As LabelledCounter = SceneRenderer.Cities.FindArea(cls.gmf)
                    Select Case cls2.Title
                        Case "牧場"
                            SceneRenderer.Facilities.IncrementDecoration(TextCatalog.Ingredient.豚肉)
                            SceneRenderer.AddReport(mhc, "city", "豚肉が流通します", True, "ffffff", 0, "", "")

                        Case "水田"
                            SceneRenderer.Facilities.IncrementDecoration(TextCatalog.Ingredient.米)
                            SceneRenderer.AddReport(mhc, "city", "米が流通します", True, "ffffff", 0, "", "")

                        Case "生け簀"
                            SceneRenderer.Facilities.IncrementDecoration(TextCatalog.Ingredient.魚)
                            SceneRenderer.AddReport(mhc, "city", "魚が流通します", True, "ffffff", 0, "", "")

                        Case "船着き場"
                            SceneRenderer.AddReport(mhc, "city", "魚が流通します", True, "ffffff", 0, "", "")

                            SceneRenderer.Facilities.IncrementDecoration(TextCatalog.Ingredient.魚)
                        Case Else

                    End Select
                Case TextCatalog.TownPlan.認可
                    ' 認可 passes 1 to _rank.yp, the counter behind Rank.
                    _rank.yp(1)
                    SceneRenderer.AddReport(mhc, "city", cls.gma & "が認可されました", True, "ffffff", 0, "", "")

            End Select
            gev.glb = True

        End If
        If gev.gkz = False Then
            gev.gla = cls.gmd
            gev.glb = False

        End If
    End Sub
    ''' <summary>
    ''' Returns glz of the first plan in ChestCollection with kind kID and gmf unkID, or 0 when none
    ''' matches. Callers treat only values above 0 as a plan.
    ''' </summary>
    Public Function GetQuestIdByType(kID As TextCatalog.TownPlan, unkID As Integer) As Integer
        Dim retInt As Integer = 0
        Dim list As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.ChestCollection()
        Dim clsTrn As ProposalRecord
        For Each clsTrn In list
            With clsTrn
                If .gme = CInt(kID) Then
                    If .gmf = unkID Then
                        retInt = .glz
                        Exit For
                    End If
                End If

            End With
        Next
        Return retInt
    End Function

    ''' <summary>
    ''' Sums the four reward parts and prices them with the taikai formula. For a ダンジョン拡張 plan with
    ''' gdu 14, the parts total 2250 and the duration is 14, so 90 * 3.742 / 1.5 is about 224.5,
    ''' rounded up to 225 and then passed to RoundDigits with 1.
    ''' </summary>
    Public Function ComputeTravelReward(id As Integer) As Integer
        Dim retInt As Integer = 0
        Dim wI() As Integer = GetRewardParts(id)
        Dim wTot As Integer = 0
        For n As Integer = 0 To wI.Count - 1
            wTot += wI(n)
        Next
        retInt = ComputeActionCost(TextCatalog.ActionType.kate_do_taikai, wTot, GetMissionDuration(id), 0, 0)
        Return retInt
    End Function

    ''' <summary>
    ''' Returns four parts, indexes 0 to 3, so every reward part's PartIndex must lie in that range.
    ''' Repeating kinds replace the table values using round bands: rounds 1 to 10 give r 1, 11
    ''' to 20 give 3, 21 to 30 give 6, 31 to 50 give 10, 51 to 100 give 15, and above that 20.
    ''' </summary>
    Public Function GetRewardParts(id As Integer) As Integer()
        Dim ret() As Integer
        Dim retNN(3) As Integer
        Dim list As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.CostCollection()
        Dim clstnr As ProposalRecord
        Dim kind As TextCatalog.TownPlan
        Dim index As Integer
        For Each clsTrn As PlanRewardPart In list
            With clsTrn
                If .PlanId = id Then
                    ' PartIndex picks the slot. A later part with the same PartIndex overwrites an
                    ' earlier one instead of adding to it.
                    retNN(.PartIndex) = .Amount
                End If
            End With
        Next
        clstnr = SceneRenderer.Cities.FindChest(id)
        kind = CType(clstnr.gme, TextCatalog.TownPlan)
        index = 0
        Select Case kind
            ' Round gdu + 1 picks r. With gdu 14, round 15 gives r 3, so parts 0 to 3 become 300,
            ' 1200, 600 and 150, replacing any table amounts.
            Case TextCatalog.TownPlan.ダンジョン拡張
                index = SceneRenderer.Progress.gdu + 1
                Dim r As Integer = 1
                Select Case index
                    Case Is <= 10
                        r = 1
                    Case Is <= 20
                        r = 3
                    Case Is <= 30
                        r = 6
                    Case Is <= 50
                        r = 10
                    Case Is <= 100
                        r = 15
                    Case Else
                        r = 20
                End Select
                retNN(3) = r * 50
                retNN(0) = r * 100
                retNN(2) = r * 200
                retNN(1) = r * 400
            Case TextCatalog.TownPlan.大会祭種
                ' 大会祭種 uses the same bands with different weights: part 3 gets 400 per r, part 0
                ' 200, part 2 100 and part 1 50.
                index = SceneRenderer.Progress.gdv + 1
                Dim r As Integer = 1
                Select Case index
                    Case Is <= 10
                        r = 1
                    Case Is <= 20
                        r = 3
                    Case Is <= 30
                        r = 6
                    Case Is <= 50
                        r = 10
                    Case Is <= 100
                        r = 15
                    Case Else
                        r = 20
                End Select
                retNN(3) = r * 400
                retNN(0) = r * 200
                retNN(2) = r * 100
                retNN(1) = r * 50
            Case TextCatalog.TownPlan.冒険者登録
                ' A flagged city doubles every table amount of a 冒険者登録 plan.
                If GetFriendFlag(clstnr.gmf) = True Then
                    index = 2
                    retNN(3) *= index
                    retNN(0) *= index
                    retNN(2) *= index
                    retNN(1) *= index
                End If
        End Select
        ret = retNN
        Return ret
    End Function

    Public Sub ProcessAllMissions()
        Dim list As Microsoft.VisualBasic.Collection = SceneRenderer.Cities.ChestCollection()
        Dim clsN As ProposalRecord
        For Each clsN In list
            ' The loop reads parts 0 to 3, the four slots GetRewardParts returns.
            Dim wb() As Integer = SceneRenderer.Finance.GetRewardParts(clsN.glz)
            Dim wInt As Integer = 0
            For i As Integer = 0 To 3
                wInt += wb(i)
            Next
            Me.ComputeActionCost(TextCatalog.ActionType.kate_do_taikai, wInt, GetMissionDuration(clsN.glz), 0, 0)
        Next

    End Sub
    ''' <summary>
    ''' Sets the quest timer to the mission duration and passes each reward part to Progress.IncreaseFactionReserve
    ''' under WorkerKind i. WorkerKind values 0 to 3 must line up with the part indexes. The
    ''' priced cost is then taken from Energy.
    ''' </summary>
    Public Sub StartMission(ByVal index As Integer)
        Dim gev As ProposalEntry = FindQuest(index, True)
        gev.gky = GetMissionDuration(index)
        Dim wI() As Integer = GetRewardParts(index)
        For i As Integer = 0 To wI.Count - 1
            SceneRenderer.Progress.IncreaseFactionReserve(CType(i, TextCatalog.WorkerKind), wI(i))
        Next
        Dim WY As Integer = ComputeTravelReward(index)
        Me.UseEnergy(WY)


        Dim cls As ProposalRecord = SceneRenderer.Cities.FindChest(index)
        Select Case CType(cls.gme, TextCatalog.TownPlan)
            Case TextCatalog.TownPlan.冒険者探索
                Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
                Dim cls4 As New MissionRecord(DEFSTR)
                Dim clsCity As Assignment = SceneRenderer.Cities.FindNpc(cls.gmf)
                ' The mission is keyed by the plan's gmf, so starting the same place again while
                ' its mission is still in _missions makes the keyed Add raise an error.
                With cls4
                    .glj = cls.gmf
                    ' glk starts at 50 plus 5 for each point of GetFactionMembers(あざみ).
                    .glk = 50 + SceneRenderer.Progress.GetFactionMembers(TextCatalog.WorkerKind.あざみ) * 5
                    .gll = cls.gmf
                    ' In VB, ^ binds tighter than \, so GetFactionMembers is divided by (gkr + 1)^2. gkr 2
                    ' with GetFactionMembers 90 adds 10. gln is then held at 20 or more.
                    .gln = CInt(20 + SceneRenderer.Progress.dsm(TextCatalog.TownStat.あざみ, False) * 12 - SceneRenderer.Progress.dsm(TextCatalog.TownStat.あざみ, True) * 8 + SceneRenderer.Progress.SumFacilityBonus(TextCatalog.TownEffect.献身死亡比率) * 6 - SceneRenderer.Progress.SumFacilityBonus(TextCatalog.TownEffect.自暴自棄) * 4 + SceneRenderer.Progress.GetFactionMembers(TextCatalog.WorkerKind.あざみ) \ (clsCity.gkr + 1) ^ 2)
                    If .gln < 20 Then
                        .gln = 20
                    End If
                    ' glm is built like gln from the 爽やか figures, the member share and two
                    ' facility bonuses. A positive gdu, the counter that also numbers ダンジョン拡張
                    ' rounds, adds 1 to gdu more. The result is held at 20 or more, and
                    ' AdvanceQuestsAndMissions compares it with the mission's risk.
                    .glm = CInt(20 + SceneRenderer.Progress.dsm(TextCatalog.TownStat.爽やか, False) * 8 - SceneRenderer.Progress.dsm(TextCatalog.TownStat.爽やか, True) * 5 + SceneRenderer.Progress.GetFactionMembers(TextCatalog.WorkerKind.あざみ) \ (clsCity.gkr + 1) ^ 2 + SceneRenderer.Progress.SumFacilityBonus(TextCatalog.TownEffect.食事の友) * 5 - SceneRenderer.Progress.SumFacilityBonus(TextCatalog.TownEffect.怠惰) * 3)
                    '転生時ボーナス
                    If SceneRenderer.Progress.gdu > 0 Then
                        .glm += GraphicsHelper.RandomRange(1, SceneRenderer.Progress.gdu)
                    End If
                    If .glm < 20 Then
                        .glm = 20
                    End If
                End With
                _missions.Add(cls4, "ID" & cls4.glj)
        End Select
    End Sub
    ''' <summary>
    ''' The two repeating kinds grow by 2 days for every 5 rounds, starting at 10 and capped at 60,
    ''' so gdu 23 gives 18 and gdu 125 reaches the cap. 冒険者探索 multiplies the plan's gmb by project
    ''' level + 1, so gmb 5 at level 2 gives 15. Every other kind uses gmb unchanged.
    ''' </summary>
    Public Function GetMissionDuration(index As Integer) As Integer
        Dim retInt As Integer

        Dim cls As ProposalRecord = SceneRenderer.Cities.FindChest(index)
        Select Case CType(cls.gme, TextCatalog.TownPlan)
            Case TextCatalog.TownPlan.ダンジョン拡張
                retInt = (SceneRenderer.Progress.gdu \ 5) * 2 + 10
                If retInt > 60 Then
                    retInt = 60
                End If
            Case TextCatalog.TownPlan.大会祭種
                retInt = (SceneRenderer.Progress.gdv \ 5) * 2 + 10
                If retInt > 60 Then
                    retInt = 60
                End If

            Case TextCatalog.TownPlan.冒険者探索
                Dim ac2 As Integer = GetProjectLevel(cls.gmf) + 1

                retInt = cls.gmb * ac2
            Case Else
                retInt = cls.gmb
        End Select
        Return retInt
    End Function
    Public Function CountRunningQuests() As Integer
        Dim retNum As Integer = 0
        For Each quest As ProposalEntry In _quests
            If quest.gky > 0 Then
                retNum = retNum + 1
            End If
        Next
        Return retNum
    End Function

    ''' <summary>
    ''' Does nothing if a project with that id already exists, so a repeated call leaves the first
    ''' project and its FirstFlag unchanged.
    ''' </summary>
    Public Sub AddProject(id As Integer, Optional flg1 As Boolean = False)
        Dim f9 As Boolean = False
        For Each proj As ExtendedCounters In _projects
            If proj.FirstCounter = id Then
                f9 = True
                Exit For
            End If
        Next
        If f9 = False Then
            Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
            Dim w2 As New ExtendedCounters(DEFSTR)
            With w2
                .FirstCounter = id
                .FirstFlag = flg1
            End With
            _projects.Add(w2, "ID" & w2.FirstCounter)
        End If
    End Sub
    ''' <summary>
    ''' Returns FirstFlag of the matching project, or False when there is none.
    ''' </summary>
    Public Function IsProjectDone(id As Integer) As Boolean
        Dim ret As Boolean = False
        For Each proj As ExtendedCounters In _projects
            With proj
                If .FirstCounter = id Then
                    '保持
                    ret = .FirstFlag
                    Exit For
                End If
            End With
        Next
        Return ret
    End Function
    Public Function GetProjectLevel(id As Integer) As Integer
        Dim ret As Integer = 0
        ' ThirdCounter is the level that AdvanceProject raises each time SecondCounter reaches
        ' 100.
        ret = FindProject(id, False).ThirdCounter
        Return ret
    End Function

    ''' <summary>
    ''' After AddToSecondCounter(amount), a SecondCounter of 100 or more raises ThirdCounter by one
    ''' and sets SecondCounter to 0. A reading of 110 keeps nothing of the extra 10, and at most one
    ''' level is gained per call. An id with no project reaches a record outside _projects.
    ''' </summary>
    Public Sub AdvanceProject(id As Integer, amount As Integer)
        Dim clp As ExtendedCounters = FindProject(id, True)
        clp.AddToSecondCounter(amount)
        If clp.SecondCounter >= 100 Then
            clp.ThirdCounter += 1
            clp.SecondCounter = 0
        End If

    End Sub
    ''' <summary>
    ''' CheckGameStat's sekkyoku_project compares this count of projects with a level above 0.
    ''' </summary>
    Public Function CountProjectsWithLevel() As Integer
        Dim ret As Integer = 0
        For Each proj As ExtendedCounters In _projects
            If proj.ThirdCounter > 0 Then
                ret += 1
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Adds one ListItem(10, False) per NPC assignment in the catalogue, with ftd holding its gkp.
    ''' _commodities is not read.
    ''' </summary>
    Public Function GetCommodityList() As ArrayList
        Dim mhc As ArrayList = New ArrayList
        Dim clsRet As Microsoft.VisualBasic.Collection

        clsRet = SceneRenderer.Cities.NpcCollection()
        For Each edx As Assignment In clsRet
            Dim data As ListItem = New ListItem(10, False)
            data.ftd = CStr(edx.gkp)
            mhc.Add(data)

        Next
        Return mhc
    End Function

    ''' <summary>
    ''' Keeps one TravelRecord per plan-and-item pair. A match gets ezb(vm). Otherwise a new record
    ''' starts with gli set to vm and glf set to Count + 1, and it is stored without a key, unlike
    ''' the other collections.
    ''' </summary>
    Private Sub AddTravel(planId As Integer, minea As Integer, Optional vm As Integer = 1)
        Dim flg1 As Boolean = False
        For Each cls As TravelRecord In Me._travels
            With cls
                If .glg = planId Then
                    If .glh = minea Then
                        '存在する
                        .ezb(vm)
                        flg1 = True
                        Exit For
                    End If
                End If
            End With
        Next
        If flg1 = False Then
            Dim DEFSTR As String = "体験版　王国裏街道の宿場街"
            Dim w1 As New TravelRecord(DEFSTR)
            With w1
                .glf = _travels.Count + 1
                .glg = planId
                .glh = minea
                .gli = vm
            End With
            _travels.Add(w1)
        End If
    End Sub

    ''' <summary>
    ''' Returns gli of the first record for the pair, or 0 when there is none.
    ''' </summary>
    Public Function GetTravelValue(planId As Integer, minea As Integer) As Integer
        Dim ret As Integer = 0
        For Each cls1 As TravelRecord In Me._travels
            With cls1
                If .glg = planId Then
                    If .glh = minea Then
                        '存在する
                        ret = .gli
                        Exit For
                    End If
                End If
            End With
        Next
        Return ret
    End Function

    Public Sub ResetMilestone()
        ' Sets glq to False on milestone 146 but keeps the record, so HasMilestone(146) stays
        ' True. Without that milestone, the change reaches only a newly built record.
        FindMilestone(146, True).glq = False
    End Sub

    Public Sub RemoveQuest(id As Integer)
        ' The scan confirms the quest exists before Remove, since Collection.Remove with a missing
        ' key raises an error. The loop stops right after the removal.
        For Each gel1 As ProposalEntry In _quests
            If gel1.gkx = id Then
                _quests.Remove("ID" & id)
                Exit For
            End If
        Next
    End Sub
    Public Sub RemoveMilestone(ByVal mnu As Integer)
        Try
            ' A missing id makes Remove raise an error, which the Try discards.
            _milestones.Remove("ID" & mnu)
        Catch ex As Exception

        End Try

    End Sub

    ' Names the callers use ------------------------------------------------------------
    ' Short names follow declaration order (methods from ddd = AddGold, properties from
    ' gcs = Gold); skipped letters are members the declarations no longer hold. The English
    ' names are the callers' words for the same members (Mana and ActionPoints are Energy).

    ''' <summary>Today's expense entries (room 0, staff 1, food 2) that SumDailyCounts adds up.</summary>
    Public ReadOnly Property dcz As Integer()
        Get
            ' Arrays are reference types, so callers get _dailyCounts itself and their writes land
            ' in it directly.
            Return _dailyCounts
        End Get
    End Property

    Public ReadOnly Property gcs As Integer
        Get
            Return Gold
        End Get
    End Property
    Public ReadOnly Property gct As Integer
        Get
            Return Day
        End Get
    End Property
    Public ReadOnly Property gcu As Integer
        Get
            Return Energy
        End Get
    End Property
    Public Property gcv As Integer
        Get
            Return MaxEnergy
        End Get
        Set(value As Integer)
            ' The write goes straight to MaxEnergy without touching Energy. AddEnergyCapped is
            ' what later pulls Energy down to the new limit.
            MaxEnergy = value
        End Set
    End Property
    Public ReadOnly Property gcw As Integer
        Get
            Return Weather
        End Get
    End Property
    Public ReadOnly Property gcx As Integer
        Get
            Return Economy
        End Get
    End Property
    Public ReadOnly Property gcy As Integer
        Get
            Return Rank
        End Get
    End Property
    Public Property gda As Boolean
        Get
            Return TournamentFlag
        End Get
        Set(value As Boolean)
            TournamentFlag = value
        End Set
    End Property
    Public Property gdd As Boolean
        Get
            Return DayPending
        End Get
        Set(value As Boolean)
            DayPending = value
        End Set
    End Property
    Public ReadOnly Property gdg As Integer
        Get
            Return Security
        End Get
    End Property
    Public ReadOnly Property gdj As Integer
        Get
            Return Seed
        End Get
    End Property

    Public Function ded(id As Integer, Optional flag As Boolean = True) As ProposalEntry
        ' Forwards to FindQuest, so an id with no quest gives a new ProposalEntry outside _quests.
        Return FindQuest(id, flag)
    End Function
    Public Sub dgs()
        StartNewGame()
    End Sub

    Public ReadOnly Property Mana As Integer
        Get
            Return Energy
        End Get
    End Property
    Public ReadOnly Property ActionPoints As Integer
        Get
            Return Energy
        End Get
    End Property
    Public Sub SpendActionPoints(amount As Integer)
        UseEnergy(amount)
    End Sub
    ''' <summary>
    ''' ManaCost, CalcManaCost and CalculateActionCost pass all five arguments unchanged to
    ''' ComputeActionCost.
    ''' </summary>
    Public Function ManaCost(id As TextCatalog.ActionType, Optional me_lv As Integer = 0, Optional ju_lv As Integer = 0, Optional shu As Integer = 0, Optional sub_mokuhyo As Integer = 0) As Integer
        Return ComputeActionCost(id, me_lv, ju_lv, shu, sub_mokuhyo)
    End Function
    Public Function CalcManaCost(id As TextCatalog.ActionType, Optional me_lv As Integer = 0, Optional ju_lv As Integer = 0, Optional shu As Integer = 0, Optional sub_mokuhyo As Integer = 0) As Integer
        Return ComputeActionCost(id, me_lv, ju_lv, shu, sub_mokuhyo)
    End Function
    Public Function CalculateActionCost(id As TextCatalog.ActionType, Optional me_lv As Integer = 0, Optional ju_lv As Integer = 0, Optional shu As Integer = 0, Optional sub_mokuhyo As Integer = 0) As Integer
        Return ComputeActionCost(id, me_lv, ju_lv, shu, sub_mokuhyo)
    End Function
    ''' <summary>The four weekly gains: StockA and StockB feed UpdateEconomy, SecurityAccumA and B UpdateSecurity.</summary>
    Public Sub AddFirstGain(amount As Integer)
        AddStockC(amount)
    End Sub
    Public Sub AddSecondGain(amount As Integer)
        AddStockD(amount)
    End Sub
    Public Sub AddThirdGain(amount As Integer)
        AddStockE(amount)
    End Sub
    Public Sub AddFourthGain(amount As Integer)
        AddStockF(amount)
    End Sub
    Public ReadOnly Property FirstRating As Integer
        Get
            Return Economy
        End Get
    End Property
    Public ReadOnly Property SecondRating As Integer
        Get
            Return Security
        End Get
    End Property
    Public ReadOnly Property CurrentWeather As Integer
        Get
            Return Weather
        End Get
    End Property
    Public ReadOnly Property CurrentFestival As Integer
        Get
            Return FestivalKind
        End Get
    End Property
    Public ReadOnly Property GameSeed As Integer
        Get
            Return Seed
        End Get
    End Property
    Public ReadOnly Property TotalWeeks As Integer
        Get
            ' Returns Day itself, the same count the calendar methods split into 30-day seasons.
            Return Day
        End Get
    End Property
    ''' <summary>Town stage 0 to 2: AuxValueA, raised by one each time CompleteQuest finishes a 水花の伝承 plan.</summary>
    Public ReadOnly Property Stage As Integer
        Get
            Return AuxValueA
        End Get
    End Property
    Public Function GetDayOfMonth() As Integer
        ' Returns the 1-to-30 day within the current season.
        Return GetDayOfSeason()
    End Function
    ''' <summary>Town's name for HasMilestone (a scene already seen).</summary>
    Public Function IsPeriodEnd(id As Integer) As Boolean
        Return HasMilestone(id)
    End Function
    Public Sub RecordReport(gef_k As TextCatalog.ReportItem, gem_count As Integer)
        ApplyZoneEffect(gef_k, gem_count)
    End Sub
    Public Function IsUnlocked(q101 As TextCatalog.HelpTopic, id As Integer) As Boolean
        Return AreRequirementsMet(q101, id)
    End Function
    ''' <summary>Town's names for the city (friend) records: open = GetFriendFlag, level = GetFriendship.</summary>
    Public Function IsMapOpen(id As Integer) As Boolean
        Return GetFriendFlag(id)
    End Function
    Public Function GetMapLevel(id As Integer) As Integer
        Return GetFriendship(id)
    End Function
    Public Sub VisitMap(id As Integer)
        SetFriendFlag(id)
    End Sub

End Class
