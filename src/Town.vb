''' <summary>
''' Holds one town's state and runs its turn updates. The state covers owned lots, guilds,
''' facilities, landmarks, worker factions, researches, a fame counter, a population counter and a
''' list of lots for sale. Each record sits in a VB Collection keyed "ID" plus its id. The Find
''' methods scan these collections and return a newly built placeholder, never Nothing, when no id
''' matches. ApplyShopTurn turns each rented lot into sales, influence and guild experience, and
''' ApplyGuildTurn grows faction members, counts down contracts and refreshes guilds and vacant
''' lots. Serialize and Deserialize save and restore the whole state as one slash-separated string.
''' </summary>
Public Class Town

    '--------------------------------------------------------------------------------

    Public Const DefaultCapacity As Integer = 12

#Region "コレクション"

    ''' <summary>
    ''' Owned lots, keyed "ID" plus FirstStat. In this class FirstStat is the lot id, and SecondStat
    ''' to FifthStat are compared with the tenant's attributes. SixthStat holds the tenant guild's
    ''' character id, with 0 meaning no tenant, and SeventhStat counts down the contract turns.
    ''' EighthStat to TenthStat form the address, and EnabledFlag marks a level-up in the latest
    ''' shop turn.
    ''' </summary>
    Private lots As New Collection
    ''' <summary>
    ''' Guild skill records, keyed "ID" plus FirstValue, which is the character id passed to
    ''' SceneRenderer.Cities.GetCharacter. SecondValue is the level, FourthValue the experience
    ''' toward the next level and FinalValue a cooldown counted down each guild turn. The shop turn
    ''' reads indexes 0 to 5 as skill ranks.
    ''' </summary>
    Private guilds As New Collection
    ''' <summary>
    ''' Facilities in the order they were added, keyed "ID" plus a running FirstValue. SecondValue
    ''' holds the catalog id that HasFacility, CalculateBudget and CountFacilitiesOfKind match on.
    ''' </summary>
    Private facilities As New Collection
    ''' <summary>
    ''' Landmarks, laid out the same way as facilities: FirstValue is a running number used for the
    ''' key, and SecondValue is the catalog id that HasLandmark and CountFacilitiesOfKind compare.
    ''' </summary>
    Private landmarks As New Collection
    ''' <summary>
    ''' One record per worker kind, keyed "ID" plus Health, which holds the kind number. The rest of
    ''' the class reads Speed as the member count, Mana as current influence and Stamina as the
    ''' influence ceiling that the shop-turn report labels Max.
    ''' </summary>
    Private factions As New Collection
    ''' <summary>
    ''' Research records keyed "ID" plus CountValue. FirstFlag marks a research as offered (set by
    ''' AddResearch) and SecondFlag as bought (set by PurchaseResearch).
    ''' </summary>
    Private researches As New Collection
    ''' <summary>
    ''' Built once in New and never replaced. ClearAll and Deserialize only set its value, so the
    ''' counter must already exist when either of them runs.
    ''' </summary>
    Private fameCounter As Counter
    ''' <summary>
    ''' Built alongside the fame counter in New. Its value also drives the population tiers in
    ''' CalculateBudget, and so the member budget that ApplyGuildTurn compares against.
    ''' </summary>
    Private populationCounter As Counter
    ''' <summary>
    ''' Lots currently offered for purchase, rebuilt by RefreshVacantLots with ids starting at 1.
    ''' MoveLot takes a record from here, gives it a new id and adds it to lots.
    ''' </summary>
    Private vacantLots As New Collection

#End Region

    '--------------------------------------------------------------------------------

#Region "読取"

    '1個読取
    Public Function FindLot(ByVal id As Integer, Optional ByVal strict As Boolean = True) As ExtendedStatSet

        ' When no lot has this id, the caller gets this freshly built placeholder instead of
        ' Nothing. Anything written to the placeholder is kept nowhere, so callers such as
        ' AssignGuildToLot lose their changes for an unknown id.
        Dim result As New ExtendedStatSet("体験版　王国裏街道の宿場街")

        ' Any exception raised during the scan, such as an item that cannot be cast to
        ' ExtendedStatSet, is discarded, and the method returns whatever result holds at that
        ' point.
        Try
            For Each item As ExtendedStatSet In lots
                If item.FirstStat = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '1個読取
    Public Function FindGuild(ByVal id As Integer, Optional ByVal strict As Boolean = True) As SkillSet

        Dim result As New SkillSet("体験版　王国裏街道の宿場街")

        Try
            For Each item As SkillSet In guilds
                If item.FirstValue = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '1個読取
    Public Function FindFacility(ByVal id As Integer, Optional ByVal strict As Boolean = True) As ItemStatSet

        Dim result As New ItemStatSet("体験版　王国裏街道の宿場街")

        Try
            For Each item As ItemStatSet In facilities
                If item.FirstValue = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '1個読取
    Public Function FindLandmark(ByVal id As Integer, Optional ByVal strict As Boolean = True) As ItemStatSet

        Dim result As New ItemStatSet("体験版　王国裏街道の宿場街")

        Try
            For Each item As ItemStatSet In landmarks
                If item.FirstValue = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '1個読取
    Public Function FindFaction(ByVal id As Integer, Optional ByVal strict As Boolean = True) As ActivityRecord

        ' Factions are matched on Health, the worker kind number. The faction helpers below pass a
        ' TextCatalog.WorkerKind value straight in as the id.
        Dim result As New ActivityRecord("体験版　王国裏街道の宿場街")

        Try
            For Each item As ActivityRecord In factions
                If item.Health = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '1個読取
    Public Function FindResearch(ByVal id As Integer, Optional ByVal strict As Boolean = True) As FlagSet

        ' Research is matched on CountValue. IsResearchUnlocked and IsResearchCompleted read the
        ' flags of whatever comes back, placeholder included.
        Dim result As New FlagSet("体験版　王国裏街道の宿場街")

        Try
            For Each item As FlagSet In researches
                If item.CountValue = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

#End Region

    '--------------------------------------------------------------------------------

    Public Property Fame() As Integer
        Get
            Dim result As Integer
            ' The counter's value is narrowed with CInt, so a value that does not fit an Integer
            ' raises an exception here rather than being clipped.
            result = CInt(fameCounter.GetValue())
            Return result
        End Get
        Set(value As Integer) '設定
            fameCounter.SetValue(value)
        End Set
    End Property
    ''' <summary>
    ''' AddFame and RemoveFame pass the amount straight to the counter. Any limit on the resulting
    ''' value is up to Counter.
    ''' </summary>
    Public Sub AddFame(ByVal amount As Integer)
        fameCounter.Add(amount)
    End Sub
    Public Sub RemoveFame(ByVal amount As Integer)
        fameCounter.Subtract(amount)
    End Sub

    '--------------------------------------------------------------------------------

    Public Property Population() As Integer
        Get
            Dim result As Integer
            ' Population is read by CalculateBudget, so changing it moves the budget that
            ' ApplyGuildTurn compares total members against.
            result = CInt(populationCounter.GetValue())
            Return result
        End Get
        Set(value As Integer) '設定
            populationCounter.SetValue(value)
        End Set
    End Property
    Public Sub AddPopulation(ByVal amount As Integer)
        populationCounter.Add(amount)
    End Sub
    Public Sub RemovePopulation(ByVal amount As Integer)
        populationCounter.Subtract(amount)
    End Sub

    '--------------------------------------------------------------------------------

    '1個読取
    Public Function FindVacantLot(ByVal id As Integer, Optional ByVal strict As Boolean = True) As ExtendedStatSet

        ' Vacant lot ids run from 1 up to the count of the latest refresh. An id is only
        ' meaningful until RefreshVacantLots runs again and reuses the same numbers for new lots.
        Dim result As New ExtendedStatSet("体験版　王国裏街道の宿場街")

        Try
            For Each item As ExtendedStatSet In vacantLots
                If item.FirstStat = id Then
                    result = item
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    '--------------------------------------------------------------------------------

    '新規開始時の状態にする
    Public Sub New()
        ' The collections come from their field initializers; only the two counters are built
        ' here, both starting at 0. ClearAll and Deserialize later depend on them existing.
        fameCounter = New Counter("体験版　王国裏街道の宿場街", 0, "")
        populationCounter = New Counter("体験版　王国裏街道の宿場街", 0, "")
    End Sub

    '全データを破棄
    Private Sub ClearAll()

        ' ClearAll empties the existing Collection objects and zeroes the counters instead of
        ' replacing them. References handed out earlier by GetLots, GetGuilds, GetFacilities or
        ' GetBuildings therefore see the emptied contents.
        lots.Clear()
        guilds.Clear()
        facilities.Clear()
        landmarks.Clear()
        factions.Clear()
        researches.Clear()

        fameCounter.SetValue(0)
        populationCounter.SetValue(0)

        vacantLots.Clear()
    End Sub

    '書き込む
    Public Function Serialize() As String

        Dim result As String
        ' Nine sections in a fixed order: lots, guilds, facilities, landmarks, factions,
        ' researches, fame, population, vacant lots. Deserialize reads them back by the same
        ' indexes 0 to 8, so the order here and the order there must stay in step.
        Dim parts(8) As String

        For Each lot As ExtendedStatSet In lots
            ' Records within a section are separated by colons and sections by slashes. A record's
            ' own Serialize text must therefore contain neither ":" nor "/", or Deserialize would
            ' split it in the wrong places.
            parts(0) &= lot.Serialize() & ":"
            lot = Nothing
        Next
        parts(0) = GraphicsHelper.RemoveLastSeparator(parts(0))

        For Each guild As SkillSet In guilds
            parts(1) &= guild.Serialize() & ":"
            guild = Nothing
        Next
        parts(1) = GraphicsHelper.RemoveLastSeparator(parts(1))

        For Each facility As ItemStatSet In facilities
            parts(2) &= facility.Serialize() & ":"
            facility = Nothing
        Next
        parts(2) = GraphicsHelper.RemoveLastSeparator(parts(2))

        For Each landmark As ItemStatSet In landmarks
            parts(3) &= landmark.Serialize() & ":"
            landmark = Nothing
        Next
        parts(3) = GraphicsHelper.RemoveLastSeparator(parts(3))

        For Each faction As ActivityRecord In factions
            parts(4) &= faction.Serialize() & ":"
            faction = Nothing
        Next
        parts(4) = GraphicsHelper.RemoveLastSeparator(parts(4))

        For Each research As FlagSet In researches
            parts(5) &= research.Serialize() & ":"
            research = Nothing
        Next
        parts(5) = GraphicsHelper.RemoveLastSeparator(parts(5))

        ' The two counters are written as plain numbers, and Deserialize reads them back with
        ' CInt.
        parts(6) = CStr(fameCounter.GetValue())
        parts(7) = CStr(populationCounter.GetValue())

        For Each vacantLot As ExtendedStatSet In vacantLots
            parts(8) &= vacantLot.Serialize() & ":"
            vacantLot = Nothing
        Next
        parts(8) = GraphicsHelper.RemoveLastSeparator(parts(8))

        ' An empty collection leaves its part as Nothing, which Join writes as an empty section
        ' between two slashes. Deserialize treats that as having no records.
        result = Join(parts, "/")
        Return result
    End Function

    '読み込む
    Public Sub Deserialize(ByVal data As String)

        ' data must not be Nothing, because Split is called on it first. A string with fewer than
        ' nine sections still loads: the UBound checks skip the missing ones, which stay empty or
        ' zero because ClearAll runs first.
        Dim sections() As String = data.Split("/"c)

        '全データを破棄
        ClearAll()

        If UBound(sections) >= 0 Then

            ' An empty section means no records. Without this check, Split would return one empty
            ' string and a record would be built from it.
            If sections(0) <> "" Then

                Dim values() As String
                values = sections(0).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim lot As New ExtendedStatSet("体験版　王国裏街道の宿場街", values(index))
                    ' Each key comes from the parsed record's id. Two records with the same id in
                    ' one section make Collection.Add throw, and the town is left holding only
                    ' what was read before that point.
                    lots.Add(lot, "ID" & lot.FirstStat)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 1 Then

            If sections(1) <> "" Then

                Dim values() As String
                values = sections(1).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim guild As New SkillSet("体験版　王国裏街道の宿場街", values(index))
                    ' Guilds are keyed by character id, the same id that HasGuild and FindGuild
                    ' look up later.
                    guilds.Add(guild, "ID" & guild.FirstValue)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 2 Then

            If sections(2) <> "" Then

                Dim values() As String
                values = sections(2).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim facility As New ItemStatSet("体験版　王国裏街道の宿場街", values(index))
                    facilities.Add(facility, "ID" & facility.FirstValue)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 3 Then

            If sections(3) <> "" Then

                Dim values() As String
                values = sections(3).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim landmark As New ItemStatSet("体験版　王国裏街道の宿場街", values(index))
                    landmarks.Add(landmark, "ID" & landmark.FirstValue)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 4 Then

            If sections(4) <> "" Then

                Dim values() As String
                values = sections(4).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim faction As New ActivityRecord("体験版　王国裏街道の宿場街", values(index))
                    ' Factions are keyed by Health. After loading, FindFaction(kind) finds each
                    ' kind present in the string, and a kind missing from it falls back to the
                    ' placeholder.
                    factions.Add(faction, "ID" & faction.Health)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 5 Then

            If sections(5) <> "" Then

                Dim values() As String
                values = sections(5).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim research As New FlagSet("体験版　王国裏街道の宿場街", values(index))
                    researches.Add(research, "ID" & research.CountValue)
                Next
            End If
        End If

        ''''''''''''''''''''''''''''''

        If UBound(sections) >= 6 Then
            ' CInt throws on an empty or non-numeric section. A saved string that reaches this
            ' section must hold a number here.
            fameCounter.SetValue(CInt(sections(6)))
        End If

        If UBound(sections) >= 7 Then
            populationCounter.SetValue(CInt(sections(7)))
        End If

        If UBound(sections) >= 8 Then

            If sections(8) <> "" Then

                Dim values() As String
                values = sections(8).Split(":"c)

                For index As Integer = 0 To values.Length - 1
                    Dim vacantLot As New ExtendedStatSet("体験版　王国裏街道の宿場街", values(index))
                    ' Vacant lots keep their saved ids, so after loading FindVacantLot and MoveLot
                    ' accept the same ids that were shown before saving.
                    vacantLots.Add(vacantLot, "ID" & vacantLot.FirstStat)
                Next
            End If
        End If

    End Sub

    Public Sub InitializeFactions()

        ' ClearAll discards lots, guilds, facilities, landmarks, researches and vacant lots and
        ' zeroes fame and population. This sets up a whole new game, not just the factions.
        ClearAll()

        Dim kind As Integer
        Dim faction As ActivityRecord

        ' One faction per kind from WorkerKindMin to WorkerKindMax, with Health holding the kind
        ' so that FindFaction(kind) finds it. RunMeeting indexes a four-slot array by Health, so
        ' the kinds must stay within 0 to 3.
        For kind = SceneRenderer.Guilds.WorkerKindMin() To SceneRenderer.Guilds.WorkerKindMax()

            faction = New ActivityRecord("体験版　王国裏街道の宿場街")
            faction.Health = kind

            factions.Add(faction, "ID" & faction.Health)
        Next

        ' These starting amounts are passed only after the records exist. Run before the loop,
        ' FindFaction would return placeholders and the amounts would be lost.
        AddFactionInfluence(TextCatalog.WorkerKind.Adventurer, 15)
        AddFactionInfluence(TextCatalog.WorkerKind.Merchant, 10)
        AddFactionInfluence(TextCatalog.WorkerKind.Scholar, 20)
        AddFactionInfluence(TextCatalog.WorkerKind.Artisan, 15)

        For Each item As ActivityRecord In factions
            ' Stamina, shown as the influence Max in the shop-turn report, starts at 100 for each
            ' faction.
            item.Stamina = 100
        Next

        ' A new game also gets a fresh list of lots for sale.
        RefreshVacantLots()

    End Sub

#Region "上限"

    ''' <summary>
    ''' A base of 300, plus a bonus for each listed facility id present, plus population tiers, then
    ''' capped by Finance.Stage. With no facilities and population 35: 300 + 10×100 + 10×200 +
    ''' 10×300 + 5×400 = 8300. Stage 0 cuts that to 2500, and stage 1 keeps 8300 because it is below
    ''' 15000.
    ''' </summary>
    Public Function CalculateBudget() As Integer

        Dim result As Integer

        result = 300

        If HasFacility(1) Then
            result += 200
        End If
        If HasFacility(9) Then
            result += 500
        End If
        If HasFacility(10) Then
            result += 800
        End If
        If HasFacility(5) Then
            result += 5200
        End If
        If HasFacility(2) Then
            result += 400
        End If
        If HasFacility(3) Then
            result += 1600
        End If
        If HasFacility(6) Then
            result += 200
        End If
        If HasFacility(16) Then
            result += 2500
        End If
        If HasFacility(4) Then
            result += 5300
        End If

        ' The first 10 people are worth 100 each, the next 10 worth 200, the next 10 worth 300,
        ' the next 20 worth 400 and the next 50 worth 600. Each person past 100 is worth 800.
        ' Population 120 adds 1000 + 2000 + 3000 + 8000 + 30000 + 16000 = 60000.
        Dim current As Integer
        current = Population
        result += ClampedExcess(current, 0, 10) * 100
        result += ClampedExcess(current, 10, 20) * 200
        result += ClampedExcess(current, 20, 30) * 300
        result += ClampedExcess(current, 30, 50) * 400
        result += ClampedExcess(current, 50, 100) * 600
        If current > 100 Then
            result += (current - 100) * 800
        End If

        ' Only stages 0 and 1 cap the result. Case 2, and any stage not listed, return the full
        ' sum.
        Select Case SceneRenderer.Finance.Stage
            Case 0
                If result > 2500 Then
                    result = 2500
                End If
            Case 1
                If result > 15000 Then
                    result = 15000
                End If
            Case 2

        End Select

        Return result
    End Function

    ''' <summary>
    ''' Returns how far value lies above lower, held within 0 to width. For example (35, 30, 20)
    ''' gives 5, (35, 50, 50) gives 0 and (120, 50, 50) gives 50. CalculateBudget chains these calls
    ''' so each tier counts only its own slice of the population.
    ''' </summary>
    Private Function ClampedExcess(ByVal value As Integer, ByVal lower As Integer,
                                   ByVal width As Integer) As Integer

        Dim result As Integer = 0

        If value > lower Then
            result = value - lower
            If result > width Then
                result = width
            End If
        End If

        Return result
    End Function

#End Region

#Region "区(週)の更新"

    ''' <summary>
    ''' First loops over the lots: each lot with a tenant draws guests, books sales, earns faction
    ''' influence and guild experience, and may level its guild up. The summed influence and
    ''' capacity gains are then applied to the factions. Finally it hands out fertilizer and adds
    ''' the turn's four Finance gains, with progress reported through SceneRenderer.AddReport.
    ''' </summary>
    Public Sub ApplyShopTurn(ByVal reports As Collection)

        ' Per-kind totals, indexed by the tenant's SixthAttribute, so that attribute must be 0 to
        ' 3. They are applied to the factions only after every lot has been processed.
        Dim influenceGain(3) As Integer
        Dim capacityGain(3) As Integer

        SceneRenderer.AddReport(reports, "shop", "店舗情報", False, "ffffff", 0, "", "")

        Dim ratingBonus As Double

        ratingBonus = 0

        Dim firstRating As TextCatalog.Rating
        Dim secondRating As TextCatalog.Rating
        firstRating = CType(SceneRenderer.Finance.FirstRating, TextCatalog.Rating)
        secondRating = CType(SceneRenderer.Finance.SecondRating, TextCatalog.Rating)

        Dim totalSales As Integer = 0
        Dim totalInvestment As Integer = 0
        ' Each rating shifts a bonus shared by every lot this turn by a random number of tenths:
        ' the first four listed ratings lower it and the last three raise it. "/" on integers
        ' gives a Double in VB, so the tenths are not truncated.
        Select Case firstRating
            Case TextCatalog.Rating.Prosperous
                ratingBonus -= GraphicsHelper.RandomRange(2, 6) / 10
            Case TextCatalog.Rating.Developing
                ratingBonus -= GraphicsHelper.RandomRange(1, 4) / 10
            Case TextCatalog.Rating.Undeveloped
                ratingBonus -= GraphicsHelper.RandomRange(0, 2) / 10
            Case TextCatalog.Rating.Declining
                ratingBonus += GraphicsHelper.RandomRange(0, 2) / 10
            Case TextCatalog.Rating.ShadowProsperous
                ratingBonus += GraphicsHelper.RandomRange(1, 4) / 10
            Case TextCatalog.Rating.Fallen
                ratingBonus += GraphicsHelper.RandomRange(2, 6) / 10
            Case TextCatalog.Rating.Capital
                ratingBonus += GraphicsHelper.RandomRange(3, 8) / 10
        End Select

        ' The second rating uses the same table, and its effect adds to the first. Two ratings on
        ' the same side therefore stack.
        Select Case secondRating
            Case TextCatalog.Rating.Prosperous
                ratingBonus -= GraphicsHelper.RandomRange(2, 6) / 10
            Case TextCatalog.Rating.Developing
                ratingBonus -= GraphicsHelper.RandomRange(1, 4) / 10
            Case TextCatalog.Rating.Undeveloped
                ratingBonus -= GraphicsHelper.RandomRange(0, 2) / 10
            Case TextCatalog.Rating.Declining
                ratingBonus += GraphicsHelper.RandomRange(0, 2) / 10
            Case TextCatalog.Rating.ShadowProsperous
                ratingBonus += GraphicsHelper.RandomRange(1, 4) / 10
            Case TextCatalog.Rating.Fallen
                ratingBonus += GraphicsHelper.RandomRange(2, 6) / 10
            Case TextCatalog.Rating.Capital
                ratingBonus += GraphicsHelper.RandomRange(3, 8) / 10
        End Select

        Dim currentFestival As TextCatalog.Festival
        currentFestival = CType(SceneRenderer.Finance.CurrentFestival, TextCatalog.Festival)

        For Each lot As ExtendedStatSet In lots

            ' EnabledFlag is cleared on each lot, rented or not, and set again only on a level-up
            ' further down. This is why IsLotContracted reports only this turn's level-ups.
            lot.EnabledFlag = False

            If lot.SixthStat > 0 Then

                Dim guild As CharacterRecord = SceneRenderer.Cities.GetCharacter(lot.SixthStat)

                ' Each tenant's EighthAttribute adds to the investment total, which is paid in as
                ' gold in one AddGold call after the loop.
                totalInvestment += guild.EighthAttribute

                Dim skills As SkillSet = FindGuild(lot.SixthStat)

                '集客
                Dim chance As Integer = guild.NinthAttribute
                ' When the guild's SeventhAttribute exceeds the town's total members, its base
                ' chance is scaled by TotalMembers / (SeventhAttribute × 3). Example: chance 60,
                ' SeventhAttribute 50 and 30 members give 60 × 0.2 = 12. The 90 cap applies before
                ' each visitor's random bonus is added.
                Dim chanceRate As Double = 1
                If guild.SeventhAttribute > TotalMembers() Then
                    chanceRate = chanceRate * (TotalMembers() / (guild.SeventhAttribute * 3))
                End If
                chance = CInt(chance * chanceRate)
                If chance > 90 Then
                    chance = 90
                End If

                ' "^" binds tighter than "*", so this is 100 − 10 × (ThirdStat gap)² + 5 × the
                ' lot's ThirdStat. A lot ThirdStat of 2 against a guild ThirdAttribute of 3 gives
                ' 100 − 10 + 10 = 100 potential visitors before rates.
                Dim visitors As Integer = CInt(100 - Math.Abs(lot.ThirdStat - guild.ThirdAttribute) ^ 2 * 10 + lot.ThirdStat * 5)

                Dim visitRate As Double = 1
                ' A FifthStat gap of 0 raises the rate by 0.5, a gap of 1 or 2 lowers it, and
                ' larger gaps leave it unchanged.
                Select Case Math.Abs(lot.FifthStat - guild.FifthAttribute)
                    Case 0
                        visitRate += 0.5
                    Case 1
                        visitRate -= 0.2
                    Case 2
                        visitRate -= 0.5
                End Select

                visitRate += (skills(0) * 2) / 10

                Select Case CType(SceneRenderer.Finance.CurrentWeather, TextCatalog.Weather)
                    Case TextCatalog.Weather.Clear
                        visitRate += 0.3
                    Case TextCatalog.Weather.Cloudy
                        visitRate += 0.1
                    Case TextCatalog.Weather.Rain
                        visitRate -= 0.1
                    Case TextCatalog.Weather.Storm
                        visitRate -= 0.4
                    Case TextCatalog.Weather.Snow
                        visitRate -= 0.3
                End Select

                visitRate += ratingBonus
                ' The 0.1 floor keeps the visitor count positive. The check below still guarantees
                ' at least one visitor when rounding gives 0.
                If visitRate < 0.1 Then
                    visitRate = 0.1
                End If

                visitors = CInt(visitors * visitRate)
                If visitors < 1 Then
                    visitors = 1
                End If

                ' Capacity is 10 + skills(4) × (5 − SecondStat gap) + (2 − FourthStat gap) × 10.
                ' With skills(4) = 2 and gaps of 1 and 0 that is 10 + 8 + 20 = 38 slots. Gaps
                ' above 5 or 2 make those terms negative and shrink capacity.
                Dim capacity As Integer = 10 + skills(4) * (5 - Math.Abs(lot.SecondStat - guild.SecondAttribute)) + (2 - Math.Abs(lot.FourthStat - guild.FourthAttribute)) * 10
                ' With skills(5) = 1 and a FourthStat gap of 1, bonusChance is 10 + 5 − 2 = 13. It
                ' then loses 3 per point the lot's ThirdStat is above the guild's, and never goes
                ' below 0.
                Dim bonusChance As Integer = 10 + skills(5) * 5 - Math.Abs(lot.FourthStat - guild.FourthAttribute) * 2
                If guild.ThirdAttribute < lot.ThirdStat Then
                    bonusChance -= (lot.ThirdStat - guild.ThirdAttribute) * 3
                End If
                If bonusChance < 0 Then
                    bonusChance = 0
                End If

                Dim guests As Integer = 0
                ' Visitor number v succeeds when a 1–100 roll is at most chance + a random
                ' 0..bonusChance − 2v, so later visitors are less likely to come in. With chance
                ' 30 and bonusChance 0, visitor 15 would need a roll of at most 0. Once capacity
                ' reaches 0, the remaining visitors are skipped.
                For visitor As Integer = 1 To visitors
                    If capacity > 0 AndAlso GraphicsHelper.RandomRange(1, 100) <= chance + GraphicsHelper.RandomRange(0, bonusChance) - visitor * 2 Then
                        ' A successful visitor brings 1 guest plus up to skills(3) more. Each
                        ' extra succeeds at skills(3) × 7 percent, and only while capacity stays
                        ' above the running count, so one group never takes more slots than are
                        ' left.
                        Dim extra As Integer = 1
                        If skills(3) > 0 Then
                            For attempt As Integer = 1 To skills(3)
                                If capacity > extra AndAlso GraphicsHelper.RandomRange(1, 100) <= skills(3) * 7 Then
                                    extra += 1
                                End If
                            Next
                        End If
                        guests += extra
                        capacity -= extra
                    End If
                Next

                '売上
                Dim priceRate As Double = 1
                ' Sales are SeventhAttribute per guest times priceRate. The lot's figure is also
                ' kept on the guild record as SpecialValue, and the turn total feeds the Sales
                ' report item.
                skills.SpecialValue = CInt(guild.SeventhAttribute * priceRate * guests)
                totalSales += CInt(guild.SeventhAttribute * priceRate * guests)

                '影響力
                Dim influenceRate As Double = 0.7 + skills(1) / 10
                If guests < 6 Then
                    influenceRate -= 0.2
                ElseIf guests < 12 Then
                    influenceRate -= 0.1
                End If

                For stage As Integer = 1 To 10
                    If guests >= 10 + stage * 7 Then
                        influenceRate += 0.1
                    End If
                Next

                Select Case Math.Abs(lot.FourthStat - guild.FourthAttribute)
                    Case 0
                        influenceRate += 0.1
                    Case 1
                        influenceRate -= 0
                    Case 2
                        influenceRate -= 0.1
                End Select

                If HasLandmark(12) Then
                    influenceRate += 0.2
                End If
                If influenceRate < 0.1 Then
                    influenceRate = 0.1
                End If

                Dim influence As Integer = CInt(guild.EleventhAttribute * influenceRate)

                Dim festivalRate As Double = 2
                Dim classRate As Double = 1.5
                ' CurrentFestival holds one value, so at most one case applies. InfluenceFestival
                ' doubles every lot's influence. The guild festivals apply ×2, rounded up, when
                ' SixthAttribute is 0 to 3 in turn. The class festivals apply ×1.5, rounded up,
                ' when the lot's FourthStat is 1 to 3.
                Select Case currentFestival
                    Case TextCatalog.Festival.InfluenceFestival
                        influence *= 2
                    Case TextCatalog.Festival.FirstGuildFestival
                        If guild.SixthAttribute = 0 Then
                            influence = CInt(Math.Ceiling(influence * festivalRate))
                        End If
                    Case TextCatalog.Festival.SecondGuildFestival
                        If guild.SixthAttribute = 1 Then
                            influence = CInt(Math.Ceiling(influence * festivalRate))
                        End If
                    Case TextCatalog.Festival.ThirdGuildFestival
                        If guild.SixthAttribute = 2 Then
                            influence = CInt(Math.Ceiling(influence * festivalRate))
                        End If
                    Case TextCatalog.Festival.FourthGuildFestival
                        If guild.SixthAttribute = 3 Then
                            influence = CInt(Math.Ceiling(influence * festivalRate))
                        End If
                    Case TextCatalog.Festival.FirstClassFestival
                        If lot.FourthStat = 1 Then
                            influence = CInt(Math.Ceiling(influence * classRate))
                        End If
                    Case TextCatalog.Festival.SecondClassFestival
                        If lot.FourthStat = 2 Then
                            influence = CInt(Math.Ceiling(influence * classRate))
                        End If
                    Case TextCatalog.Festival.ThirdClassFestival
                        If lot.FourthStat = 3 Then
                            influence = CInt(Math.Ceiling(influence * classRate))
                        End If
                End Select

                ' A further doubling at skills(0) × 4 + skills(0)² \ 2 percent. skills(0) = 3
                ' gives 12 + 4 = 16 percent, and rank 0 never doubles.
                If skills(0) > 0 AndAlso CInt(skills(0) * 4 + skills(0) ^ 2 \ 2) >= GraphicsHelper.RandomRange(1, 100) Then
                    influence *= 2
                End If

                influenceGain(guild.SixthAttribute) += influence

                '経験値
                Dim affinity As Integer = 20 - Math.Abs(lot.ThirdStat - guild.ThirdAttribute) - Math.Abs(lot.SecondStat - guild.SecondAttribute) - Math.Abs(lot.FifthStat - guild.FifthAttribute) - Math.Abs(lot.FourthStat - guild.FourthAttribute) + skills(3)
                Dim expRate As Double = 1 * (affinity / 20) + skills(2) / 10
                Dim experience As Integer = CInt(20 * expRate)

                Dim facilityBonus As Integer = 2
                ' A flat +2 when the town has the facility paired with the guild's kind: kind 0
                ' with facility 5, kind 3 with 4, kind 1 with 8 and kind 2 with 12.
                If guild.SixthAttribute = 0 AndAlso HasFacility(5) Then
                    experience += facilityBonus
                ElseIf guild.SixthAttribute = 3 AndAlso HasFacility(4) Then
                    experience += facilityBonus
                ElseIf guild.SixthAttribute = 1 AndAlso HasFacility(8) Then
                    experience += facilityBonus
                ElseIf guild.SixthAttribute = 2 AndAlso HasFacility(12) Then
                    experience += facilityBonus
                End If

                Dim levelRate As Double = 2
                ' ExperienceFestival doubles experience, and the class festivals apply the same
                ' ×1.5 as for influence. The three level-band festivals double it for guild levels
                ' up to 10, 11 to 20, and 21 or more.
                Select Case currentFestival
                    Case TextCatalog.Festival.ExperienceFestival
                        experience *= 2
                    Case TextCatalog.Festival.FirstClassFestival
                        If lot.FourthStat = 1 Then
                            experience = CInt(Math.Ceiling(experience * classRate))
                        End If
                    Case TextCatalog.Festival.SecondClassFestival
                        If lot.FourthStat = 2 Then
                            experience = CInt(Math.Ceiling(experience * classRate))
                        End If
                    Case TextCatalog.Festival.ThirdClassFestival
                        If lot.FourthStat = 3 Then
                            experience = CInt(Math.Ceiling(experience * classRate))
                        End If
                    Case TextCatalog.Festival.NoviceFestival
                        If skills.SecondValue <= 10 Then
                            experience = CInt(Math.Ceiling(experience * levelRate))
                        End If
                    Case TextCatalog.Festival.VeteranFestival
                        If skills.SecondValue >= 11 AndAlso skills.SecondValue <= 20 Then
                            experience = CInt(Math.Ceiling(experience * levelRate))
                        End If
                    Case TextCatalog.Festival.MasterFestival
                        If skills.SecondValue >= 21 Then
                            experience = CInt(Math.Ceiling(experience * levelRate))
                        End If
                End Select

                skills.IncreaseFourthValue(experience)

                'レベルアップ
                If GetGuildLevelCost(skills.SecondValue) <= skills.FourthValue Then

                    skills.DecreaseFourthValue(GetGuildLevelCost(skills.SecondValue))
                    skills.SecondValue += 1
                    skills.IncreaseThirdValue(3)

                    Dim capacityBonus As Integer = skills(3) * 5
                    Dim multiplier As Integer = 1
                    If skills(0) > 0 AndAlso skills(0) * 8 >= GraphicsHelper.RandomRange(1, 100) Then
                        multiplier = 2
                    End If

                    ' The band uses the new level: going from 10 to 11 falls under the ≤ 20 case
                    ' and gives 10 + skills(3) × 5. A skills(0) × 8 percent roll doubles that
                    ' gain.
                    Select Case skills.SecondValue
                        Case Is <= 10
                            capacityGain(guild.SixthAttribute) += (5 + capacityBonus) * multiplier
                        Case Is <= 20
                            capacityGain(guild.SixthAttribute) += (10 + capacityBonus) * multiplier
                        Case Else
                            capacityGain(guild.SixthAttribute) += (20 + capacityBonus) * multiplier
                    End Select

                    Dim bonusRate As Integer = 0
                    Dim message As String = guild.Name & "がレベルアップ"
                    ' With a skills(5) rank, a 20 + skills(5) × 5 percent roll grants another
                    ' IncreaseThirdValue(1) and notes it in the message. Rank 2 gives 30 percent.
                    If skills(5) > 0 Then
                        bonusRate += 20
                        bonusRate += skills(5) * 5
                        If bonusRate >= GraphicsHelper.RandomRange(1, 100) Then
                            skills.IncreaseThirdValue(1)
                            message &= "(経験値+1)"
                        End If
                    End If

                    lot.EnabledFlag = True
                    SceneRenderer.AddReport(reports, "shop", message, True, "ffffff", 0, "", "")
                End If

            End If

            lot = Nothing
        Next

        ' Only the summed investment is added as gold here. totalSales goes into the report record
        ' but is not paid in by this method.
        SceneRenderer.Finance.AddGold(totalInvestment)

        SceneRenderer.Finance.RecordReport(TextCatalog.ReportItem.Investment, totalInvestment)
        SceneRenderer.Finance.RecordReport(TextCatalog.ReportItem.Sales, totalSales)

        '影響力'''''''''''''''''''''''''''''''''''''''''''''''''

        Dim limitReached As Boolean
        limitReached = False

        Dim limit As Integer
        ' One limit, taken from the inn reputation through GetTargetByStage, applies to every
        ' faction this turn.
        limit = GetTargetByStage()

        SceneRenderer.AddReport(reports, "influence", "ギルド影響力", False, "ffffff", 0, "", "")

        For kind As Integer = 0 To 3

            Dim faction As ActivityRecord
            faction = FindFaction(kind)

            ' Zero totals skip the call. For an unknown kind, FindFaction hands back a placeholder
            ' and the gains are dropped.
            If capacityGain(kind) > 0 Then
                faction.ReduceStamina(capacityGain(kind))
            End If

            If influenceGain(kind) > 0 Then
                faction.AddMana(influenceGain(kind))
            End If

            '最大をこえている値を下げる
            If faction.Stamina < faction.Mana Then
                faction.Mana = faction.Stamina
            End If

            '上限をこえている値を下げる
            If faction.Mana > limit Then
                faction.Mana = limit
                limitReached = True
            End If

            SceneRenderer.AddReport(reports, "influence", SceneRenderer.Guilds.WorkerKindText(CType(kind, TextCatalog.WorkerKind)) & "ギルド ",
                  True, "ffffff", 0, "", faction.Mana & "(+" & influenceGain(kind) & ")/ Max " &
                  faction.Stamina & "(+" & capacityGain(kind) & ")")

            faction = Nothing
        Next

        If limitReached Then
            SceneRenderer.AddReport(reports, "influence", "宿屋の知名度制限で、ギルド影響力の上限です", True, "ffffff", 0, "", "")
        End If

        Dim fertilizer As Integer

        ' Fertilizer is the summed bonus of tenants whose effect is Fertilizer. Nothing is
        ' delivered or reported when the sum is 0.
        fertilizer = SumFacilityBonus(TextCatalog.TownEffect.Fertilizer)

        If fertilizer > 0 Then
            SceneRenderer.Facilities.AddFertilizer(fertilizer)
            SceneRenderer.AddReport(reports, "shop", "店舗から肥料が" & fertilizer & "個届きました", True, "ffffff", 1, "", "")
        End If

        ' Each of the four gains receives, in turn, a facility count (Technology or Trade, split
        ' by flag), a random 1 to 5, and an effect bonus multiplied by the city level.
        SceneRenderer.Finance.AddFirstGain(CountFacilitiesOfKind(TextCatalog.TownStat.Technology, False))
        SceneRenderer.Finance.AddSecondGain(CountFacilitiesOfKind(TextCatalog.TownStat.Technology, True))
        SceneRenderer.Finance.AddThirdGain(CountFacilitiesOfKind(TextCatalog.TownStat.Trade, False))
        SceneRenderer.Finance.AddFourthGain(CountFacilitiesOfKind(TextCatalog.TownStat.Trade, True))

        SceneRenderer.Finance.AddFirstGain(GraphicsHelper.RandomRange(1, 5))
        SceneRenderer.Finance.AddSecondGain(GraphicsHelper.RandomRange(1, 5))
        SceneRenderer.Finance.AddThirdGain(GraphicsHelper.RandomRange(1, 5))
        SceneRenderer.Finance.AddFourthGain(GraphicsHelper.RandomRange(1, 5))

        Dim cityLevel As Integer
        cityLevel = SceneRenderer.GetCityLevel()

        SceneRenderer.Finance.AddFirstGain(SumFacilityBonus(TextCatalog.TownEffect.Strength) * cityLevel)
        SceneRenderer.Finance.AddSecondGain(SumFacilityBonus(TextCatalog.TownEffect.Speed) * cityLevel)
        SceneRenderer.Finance.AddThirdGain(SumFacilityBonus(TextCatalog.TownEffect.Skill) * cityLevel)
        SceneRenderer.Finance.AddFourthGain(SumFacilityBonus(TextCatalog.TownEffect.Defense) * cityLevel)

    End Sub

    '区(週)の更新
    Public Sub ApplyGuildTurn(ByVal reports As Collection)

        ' Becomes False when members already meet the budget. That skips every growth roll below
        ' and adds the at-limit message to the report.
        Dim withinLimit As Boolean = True

        ' Member counts per kind before this turn, used to show each kind's change in the report.
        Dim previous(3) As Integer

        For index As Integer = 0 To previous.Count - 1
            previous(index) = GetFactionMembers(CType(index, TextCatalog.WorkerKind))
        Next

        Dim cityLevel As Integer

        ' Growth rolls run only while total members are below the budget, both as reported by
        ' SceneRenderer.Progress.
        If SceneRenderer.Progress.TotalMembers() < SceneRenderer.Progress.CalculateBudget() Then

            Dim maps As Collection
            maps = SceneRenderer.Cities.GetMaps()

            For Each map As MapRecord In maps

                ' Only open maps with an id above 0 and level 10 or more qualify. For each of the
                ' four kinds, the first matching party's FourthValue sets how many rolls are made
                ' at 2 + ⌈√level⌉ percent, so level 16 gives 6 percent. VisitMap is called once
                ' per kind, so four times per qualifying map.
                If map.Id > 0 AndAlso SceneRenderer.Finance.IsMapOpen(map.Id) AndAlso SceneRenderer.Finance.GetMapLevel(map.Id) >= 10 Then

                    Dim mapLevel As Integer = SceneRenderer.Finance.GetMapLevel(map.Id)

                    For kind As Integer = 0 To 3
                        Dim partyBonus As Integer = GetPartyBonus(map.Id, kind)
                        SceneRenderer.Finance.VisitMap(map.Id)
                        Dim chance As Integer = CInt(2 + Math.Ceiling(Math.Sqrt(mapLevel)))

                        For count As Integer = 1 To partyBonus
                            If GraphicsHelper.RandomRange(1, 100) <= chance Then
                                AddFactionInfluence(CType(kind, TextCatalog.WorkerKind), 1)
                            End If
                        Next
                    Next

                End If

                map = Nothing
            Next

            For kind As Integer = 0 To 3

                Dim rate As Integer = 0
                Dim members As Integer = GetFactionMembers(CType(kind, TextCatalog.WorkerKind))
                ' Each kind also gets one base roll: 20 percent at 30 members or fewer, 15 percent
                ' up to 50, and 5 percent above that.
                If members <= 30 Then
                    rate = 20
                ElseIf members <= 50 Then
                    rate = 15
                Else
                    rate = 5
                End If

                If GraphicsHelper.RandomRange(1, 100) <= rate Then
                    AddFactionInfluence(CType(kind, TextCatalog.WorkerKind), 1)
                End If
            Next

            ' Kind index i is paired with statKinds(i) here and effectKinds(i) below. Each counted
            ' facility, and each bonus point, gives one roll at 1 percent for that kind. The
            ' Attraction bonus is added to all four kinds.
            Dim statKinds() As Integer = {7, 9, 8, 6}

            For index As Integer = 0 To statKinds.Count - 1
                Dim facilityCount As Integer = SceneRenderer.Progress.CountFacilitiesOfKind(CType(statKinds(index), TextCatalog.TownStat), False)
                If facilityCount > 0 Then

                    For count As Integer = 1 To facilityCount
                        If GraphicsHelper.RandomRange(1, 100) <= 1 Then
                            AddFactionInfluence(CType(index, TextCatalog.WorkerKind), 1)
                        End If
                    Next

                End If
            Next

            Dim effectKinds() As Integer = {15, 14, 13, 16}
            Dim commonBonus As Integer = SumFacilityBonus(TextCatalog.TownEffect.Attraction)

            For index As Integer = 0 To effectKinds.Count - 1
                Dim bonus As Integer = SumFacilityBonus(CType(effectKinds(index), TextCatalog.TownEffect)) + commonBonus
                If bonus > 0 Then
                    For count As Integer = 1 To bonus
                        If GraphicsHelper.RandomRange(1, 100) <= 1 Then
                            AddFactionInfluence(CType(index, TextCatalog.WorkerKind), 1)
                        End If
                    Next
                End If
            Next

        Else
            withinLimit = False
        End If

        ' When members exceed the budget, the loop runs once per member over the limit. Each pass
        ' gives 1 to a kind drawn with 25 percent odds each through AddFactionMembers. The count
        ' comes from this instance's TotalMembers and CalculateBudget.
        If SceneRenderer.Progress.TotalMembers() > SceneRenderer.Progress.CalculateBudget() Then

            Dim kind As TextCatalog.WorkerKind
            Dim roll As Integer

            For count As Integer = 1 To TotalMembers() - CalculateBudget()
                roll = GraphicsHelper.RandomRange(1, 100)
                If roll <= 25 Then
                    kind = TextCatalog.WorkerKind.Adventurer
                ElseIf roll <= 50 Then
                    kind = TextCatalog.WorkerKind.Merchant
                ElseIf roll <= 75 Then
                    kind = TextCatalog.WorkerKind.Artisan
                Else
                    kind = TextCatalog.WorkerKind.Scholar
                End If

                AddFactionMembers(kind, 1)

            Next

        End If

        SceneRenderer.AddReport(reports, "guild", "人口の推移", False, "ffffff", 0, "", "")

        For index As Integer = 0 To 3

            Dim label As String
            label = SceneRenderer.Guilds.WorkerKindText(CType(index, TextCatalog.WorkerKind)) & "ギルド "

            Dim current As String
            current = CStr(GetFactionMembers(CType(index, TextCatalog.WorkerKind)))

            Dim change As String

            change = CStr(GetFactionMembers(CType(index, TextCatalog.WorkerKind)) - previous(index))
            ' The sign follows the comparison, so no change shows as "+0" and a drop shows as "-"
            ' with a positive number.
            If GetFactionMembers(CType(index, TextCatalog.WorkerKind)) >= previous(index) Then
                change = "+" & (GetFactionMembers(CType(index, TextCatalog.WorkerKind)) - previous(index))
            Else
                change = "-" & (previous(index) - GetFactionMembers(CType(index, TextCatalog.WorkerKind)))
            End If

            SceneRenderer.AddReport(reports, "guild", label, True, "ffffff", 0, change, current)

        Next

        If Not withinLimit Then
            SceneRenderer.AddReport(reports, "guild", "人口が上限に達しています", True, "ffffff", 0, "", "")
        End If

        ' Each guild's cooldown (FinalValue) drops by 1 per turn and stops at 0. GetFreeGuilds
        ' offers only guilds whose cooldown has reached 0.
        For Each guild As SkillSet In guilds
            If guild.FinalValue > 0 Then
                guild.DecreaseFinalValue(1)
            End If
            guild = Nothing
        Next

        '契約の期限切れ

        For Each lot As ExtendedStatSet In lots

            If lot.SixthStat > 0 Then

                ' The remaining contract turns drop by 1, and the contract ends only when they
                ' reach exactly 0. The guild then gets a cooldown of 10 + (level \ 10) × 10 turns
                ' (level 25 gives 30), and the lot's tenant id is reset so the lot is free again.
                lot.SeventhStat -= 1
                If lot.SeventhStat = 0 Then
                    Dim character As CharacterRecord = SceneRenderer.Cities.GetCharacter(lot.SixthStat)
                    SceneRenderer.AddReport(reports, "shop", character.Name & "との契約が終了", True, "ffffff", 1, "", "")
                    Dim skills As SkillSet = FindGuild(lot.SixthStat)
                    skills.FinalValue = 10 + (skills.SecondValue \ 10) * 10
                    lot.SixthStat = 0
                End If
            End If

            lot = Nothing
        Next

        ' New guilds are founded after contracts expire, using the guild levels as they stand
        ' after this turn.
        UpdateNewGuilds(reports)

        ' The vacant list is rebuilt only when IsPeriodEnd(10) holds and the day of the month is
        ' 7, 17 or 27.
        If SceneRenderer.Finance.IsPeriodEnd(10) Then

            '空き店舗リストのリセット

            Select Case SceneRenderer.Finance.GetDayOfMonth()
                Case 7, 17, 27

                    RefreshVacantLots()

                    SceneRenderer.AddReport(reports, "shop", "空き店舗リストが更新されました", True, "ffffff", 0, "", "")

            End Select

        End If

        cityLevel = SceneRenderer.GetCityLevel()

        ' A random 0 to cityLevel × 5 is added to the fourth gain, whether or not the member
        ' budget was reached.
        SceneRenderer.Finance.AddFourthGain(GraphicsHelper.RandomRange(0, cityLevel * 5))

    End Sub

    ''' <summary>
    ''' Returns the FourthValue of the first party on this map for this kind, or 0 when none
    ''' matches. ApplyGuildTurn uses it as the number of rolls, so 0 means no rolls.
    ''' </summary>
    Private Function GetPartyBonus(ByVal mapId As Integer, ByVal kind As Integer) As Integer

        Dim result As Integer = 0

        Dim parties As Collection

        parties = SceneRenderer.Cities.GetParties()

        For Each party As PartyRecord In parties

            If party.SecondValue = mapId AndAlso party.ThirdValue = kind Then
                result = party.FourthValue
                Exit For
            End If
            party = Nothing
        Next

        Return result

    End Function

    ''' <summary>
    ''' For Tourism, each landmark whose label is in a fixed list and each facility with one of two
    ''' titles counts 1. For any other kind, it sums FourthValue from battle records tied to
    ''' landmark catalog ids and from status records tied to facility catalog ids, matching kind and
    ''' flag. A building owned twice counts twice.
    ''' </summary>
    Public Function CountFacilitiesOfKind(ByVal kind As TextCatalog.TownStat,
                                          Optional ByVal flag As Boolean = False) As Integer

        Dim result As Integer = 0

        If kind = TextCatalog.TownStat.Tourism Then

            For Each landmark As ItemStatSet In landmarks

                Dim name As String = SceneRenderer.Cities.GetLandmarkData(landmark.SecondValue).Label

                Select Case name
                    Case "オベリスク", "舞踏場", "塔", "教会", "勝利の門", "迎賓館", "病院", "武道場", "城", "刑務所"
                        result += 1
                End Select
            Next

            For Each facility As ItemStatSet In facilities

                Dim name As String = SceneRenderer.Cities.GetFacilityData(facility.SecondValue).Title

                If name = "天文台" OrElse name = "円形劇場" Then
                    result += 1
                End If
            Next

        Else

            Dim battleRecords As Collection = SceneRenderer.Cities.GetBattleRecords()
            Dim statusRecords As Collection

            For Each landmark As ItemStatSet In landmarks
                For Each record As BattleRecord In battleRecords
                    If record.SecondValue = landmark.SecondValue AndAlso record.ThirdValue = kind AndAlso record.FlagValue = flag Then
                        result += record.FourthValue
                    End If
                    record = Nothing
                Next
            Next

            statusRecords = SceneRenderer.Cities.GetStatusRecords()

            For Each facility As ItemStatSet In facilities
                For Each record As StatusRecord In statusRecords
                    If record.SecondValue = facility.SecondValue AndAlso record.ThirdValue = kind AndAlso record.IsEnabled = flag Then
                        result += record.FourthValue
                    End If
                    record = Nothing
                Next
            Next

        End If

        Return result

    End Function

    ''' <summary>
    ''' The enum value is passed as the faction id and the amount goes to ReduceSpeed on that
    ''' record. Like the other faction helpers, it only has an effect once the factions exist, after
    ''' InitializeFactions or Deserialize.
    ''' </summary>
    Public Sub AddFactionInfluence(ByVal kind As TextCatalog.WorkerKind, ByVal amount As Integer)
        FindFaction(kind).ReduceSpeed(amount)
    End Sub

    Public Sub AddFactionMembers(ByVal kind As TextCatalog.WorkerKind, ByVal amount As Integer)
        FindFaction(kind).BoostSpeed(amount)
    End Sub

    ''' <summary>
    ''' Speed is the value read as the member count. A kind with no record yields the placeholder's
    ''' Speed.
    ''' </summary>
    Public Function GetFactionMembers(ByVal kind As TextCatalog.WorkerKind) As Integer

        Dim result As Integer

        result = 0
        result = FindFaction(kind).Speed

        Return result
    End Function

    ''' <summary>
    ''' Sums Speed over every faction record, so it equals the sum of GetFactionMembers over the
    ''' kinds present.
    ''' </summary>
    Public Function TotalMembers() As Integer

        Dim result As Integer = 0

        For Each faction As ActivityRecord In factions
            result += faction.Speed
        Next

        Return result
    End Function

#End Region

#Region "ギルド"

    ''' <summary>
    ''' Any exception while reading leaves the result at 0.
    ''' </summary>
    Public Function GetFactionInfluence(ByVal kind As TextCatalog.WorkerKind) As Integer

        Dim result As Integer

        result = 0
        Try
            result = FindFaction(kind).Mana
        Catch ex As Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Maps the inn reputation tier to the influence ceiling used by ApplyShopTurn and RunMeeting.
    ''' Any reputation not listed gives 9999999.
    ''' </summary>
    Public Function GetTargetByStage() As Integer

        Dim result As Integer

        result = 0

        Dim limit As Integer
        limit = 0

        Select Case SceneRenderer.Facilities.GetReputation()
            Case TextCatalog.InnReputation.Fame50
                limit = 50
            Case TextCatalog.InnReputation.Fame100
                limit = 100
            Case TextCatalog.InnReputation.Fame200
                limit = 200
            Case TextCatalog.InnReputation.Fame300
                limit = 300
            Case TextCatalog.InnReputation.Fame500
                limit = 500
            Case TextCatalog.InnReputation.Fame700
                limit = 700
            Case TextCatalog.InnReputation.Fame1000
                limit = 1000
            Case TextCatalog.InnReputation.Fame1500
                limit = 1500
            Case TextCatalog.InnReputation.Fame3000
                limit = 3000
            Case TextCatalog.InnReputation.Fame5000
                limit = 5000
            Case TextCatalog.InnReputation.Fame10000
                limit = 10000
            Case TextCatalog.InnReputation.Fame30000
                limit = 30000
            Case Else
                limit = 9999999
        End Select

        result = limit

        Return result
    End Function

    Public Function GetFactionMaxInfluence(ByVal kind As TextCatalog.WorkerKind) As Integer

        Dim result As Integer

        result = 0
        Try
            result = FindFaction(kind).Stamina
        Catch ex As Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Passes the amount to AddMana on the faction with this id. Any exception is discarded, so
    ''' callers get no sign of failure.
    ''' </summary>
    Public Sub ReduceFactionCap(ByVal id As Integer, ByVal amount As Integer)
        Try
            FindFaction(id).AddMana(amount)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub IncreaseFactionStrength(ByVal kind As TextCatalog.WorkerKind, ByVal amount As Integer)
        Try
            FindFaction(kind).ReduceStamina(amount)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub IncreaseFactionReserve(ByVal kind As TextCatalog.WorkerKind, ByVal amount As Integer)
        Try
            FindFaction(kind).BoostMana(amount)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears IsEnabled on each faction before returning it, so every call starts a fresh meeting
    ''' selection. CalculateMeetingGold and RunMeeting count only the factions whose IsEnabled is
    ''' set after this.
    ''' </summary>
    Public Function GetAllFactions() As ArrayList

        Dim result As New ArrayList

        For Each faction As ActivityRecord In factions
            faction.IsEnabled = False
            result.Add(faction)
        Next

        Return result
    End Function

    '会合の費用
    Public Function CalculateMeetingGold() As Integer

        Dim result As Integer
        Dim count As Integer
        Dim total As Integer
        Dim rate As Double

        result = 0

        count = 0
        total = 0
        For Each faction As ActivityRecord In factions
            If faction.IsEnabled Then
                count += 1

                ' Each selected faction costs 50 + ⌈(Speed \ 5) × √Speed⌉. Speed 25 gives 50 + 25
                ' = 75, and Speed 16 gives 50 + 12 = 62.
                total += 50 + Math.Ceiling((faction.Speed \ 5) * Math.Sqrt(faction.Speed))

            End If
            faction = Nothing
        Next
        ' Each faction beyond the first adds 0.4 to the multiplier. Those two factions give 137 ×
        ' 1.4 = 191.8, stored in the Integer result as 192. With nothing selected the total is 0,
        ' so the cost is 0.
        rate = 1 + ((count - 1) * 4) / 10

        result = total * rate

        Return result
    End Function

    '会合を行う、結果
    Public Function RunMeeting() As String
        Dim result As String = "会合結果" & vbCrLf

        Dim count As Integer
        Dim goldCost As Integer
        Dim actionCost As Integer

        count = 0

        Dim memberCounts(3) As Integer

        For Each faction As ActivityRecord In factions
            If faction.IsEnabled Then
                ' The array is indexed by Health, so Health must be 0 to 3. It carries each
                ' selected faction's Stamina into the action-cost calculation.
                memberCounts(faction.Health) = faction.Stamina
                count += 1
            End If
            faction = Nothing
        Next

        actionCost = SceneRenderer.Finance.CalculateActionCost(TextCatalog.ActionType.Meeting, memberCounts(0), memberCounts(1), memberCounts(2), memberCounts(3))

        ' The gold cost comes from SceneRenderer.Progress, so it reflects the IsEnabled flags of
        ' the factions held there.
        goldCost = SceneRenderer.Progress.CalculateMeetingGold()

        Dim limit As Integer
        Dim rate As Double
        Dim bonus As Integer
        ' If either resource falls short, nothing is spent, the IsEnabled flags stay set, and only
        ' the header line is returned.
        If SceneRenderer.Finance.Gold >= goldCost AndAlso SceneRenderer.Finance.ActionPoints >= actionCost Then

            SceneRenderer.Finance.SpendGold(goldCost)
            SceneRenderer.Finance.SpendActionPoints(actionCost)

            limit = GetTargetByStage()

            ' Each faction beyond the first adds 0.3, and the Meeting facility bonus adds bonus /
            ' 5, so a bonus of 2 adds 0.4.
            rate = 1 + ((count - 1) * 3) / 10

            bonus = SumFacilityBonus(TextCatalog.TownEffect.Meeting)
            If bonus > 0 Then
                rate += bonus / 5
            End If

            For Each faction As ActivityRecord In factions
                If faction.IsEnabled Then

                    ' Clearing the flag uses up the selection, so a later meeting needs a fresh
                    ' choice.
                    faction.IsEnabled = False

                    ' The base gain is Stamina \ 10 + 5, scaled by rate and rounded up. Stamina
                    ' 100 with two factions and no bonus gives 15 × 1.3 = 19.5, so 20.
                    Dim gain As Integer = faction.Stamina \ 10 + 5
                    Dim before As Integer = faction.Mana

                    gain = CInt(Math.Ceiling(gain * rate))

                    faction.AddMana(gain)

                    ' Mana is clamped in the same order as in the shop turn: first to Stamina,
                    ' then to the reputation limit.
                    If faction.Stamina < faction.Mana Then
                        faction.Mana = faction.Stamina
                    End If

                    If faction.Mana > limit Then
                        faction.Mana = limit
                    End If

                    GraphicsHelper.AppendLine(result, SceneRenderer.Guilds.WorkerKindText(CType(faction.Health, TextCatalog.WorkerKind)) & "ギルド " & before & " → " & faction.Mana)
                End If
                faction = Nothing
            Next
        End If

        Return result
    End Function

#End Region

    '--------------------------------------------------------------------------------

#Region "ランドマーク"

    ''' <summary>
    ''' Returns the live collection, not a copy. Collection is a reference type, so callers that
    ''' change it change the town.
    ''' </summary>
    Public Function GetBuildings() As Collection

        Dim result As Collection
        result = landmarks

        Return result
    End Function

    Public Sub AddLandmark(ByVal id As Integer)
        Dim landmark As ItemStatSet
        landmark = New ItemStatSet("体験版　王国裏街道の宿場街")
        ' FirstValue is only a running number for the key, and the catalog id goes in SecondValue.
        ' The same building id can therefore be added twice under different keys.
        landmark.FirstValue = landmarks.Count + 1
        landmark.SecondValue = id
        landmarks.Add(landmark, "ID" & landmark.FirstValue)
    End Sub

    ''' <summary>
    ''' Compares the catalog id. ApplyShopTurn asks for landmark 12 this way.
    ''' </summary>
    Public Function HasLandmark(ByVal id As Integer) As Boolean
        Dim result As Boolean
        result = False

        For Each landmark As ItemStatSet In landmarks
            If landmark.SecondValue = id Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function

#End Region

    '--------------------------------------------------------------------------------

#Region "施設"

    ''' <summary>
    ''' Returns the live collection, as GetBuildings does.
    ''' </summary>
    Public Function GetFacilities() As Collection

        Dim result As Collection
        result = facilities

        Return result
    End Function

    Public Sub AddFacility(ByVal id As Integer)
        Dim facility As ItemStatSet
        facility = New ItemStatSet("体験版　王国裏街道の宿場街")
        ' Follows the same numbering as AddLandmark: Count + 1 for the key and the catalog id in
        ' SecondValue.
        facility.FirstValue = facilities.Count + 1
        facility.SecondValue = id
        facilities.Add(facility, "ID" & facility.FirstValue)
    End Sub

    ''' <summary>
    ''' Compares the catalog id. CalculateBudget and the experience bonus in ApplyShopTurn call it
    ''' with catalog ids.
    ''' </summary>
    Public Function HasFacility(ByVal id As Integer) As Boolean
        Dim result As Boolean
        result = False

        For Each facility As ItemStatSet In facilities
            If facility.SecondValue = id Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function

#End Region

    '------------------------------------------------------------------

#Region "区画"

    '1個追加
    Public Sub AddLot(ByVal secondStat As Integer, ByVal thirdStat As Integer, ByVal fourthStat As Integer, ByVal fifthStat As Integer)

        Dim lot As ExtendedStatSet = New ExtendedStatSet("体験版　王国裏街道の宿場街")

        Dim newId As Integer = 1
        Dim candidate As Integer
        ' Takes the smallest id from 1 to 100 not held by an owned lot: with lots 1, 2 and 4, the
        ' new lot gets 3. If all 100 ids are taken, newId stays 1 and the keyed Add throws.
        For candidate = 1 To 100

            Dim used As Boolean

            used = False

            For Each existing As ExtendedStatSet In lots
                If existing.FirstStat = candidate Then
                    used = True
                    Exit For
                End If
            Next

            If Not used Then
                newId = candidate
                Exit For
            End If
        Next

        lot.FirstStat = newId
        lot.SecondStat = secondStat
        lot.ThirdStat = thirdStat
        lot.FourthStat = fourthStat
        lot.FifthStat = fifthStat

        lots.Add(lot, "ID" & lot.FirstStat)
    End Sub

    '読取
    Public Function GetLots() As Collection

        ' Returns the live collection of owned lots.
        Dim result As Collection
        result = lots

        Return result
    End Function

    '空き店舗リストを作り直す
    Public Sub RefreshVacantLots()
        Dim count As Integer
        Dim index As Integer

        ' The vacant list is cleared first, so ids from the previous list no longer find anything.
        vacantLots.Clear()

        ' The count of 5 to 10 lots comes from RandomRange with TotalWeeks + GameSeed as its third
        ' argument.
        count = GraphicsHelper.RandomRange(5, 10, SceneRenderer.Finance.TotalWeeks + SceneRenderer.Finance.GameSeed)

        For index = 1 To count

            GraphicsHelper.RandomRange(1, 100000, SceneRenderer.Finance.TotalWeeks + SceneRenderer.Finance.GameSeed + index * 10)

            Dim lot As ExtendedStatSet

            lot = New ExtendedStatSet("体験版　王国裏街道の宿場街")

            ' Each stat is 1 to 3, which bounds CalculateLotCost: the rate lies between 1.7 and
            ' 6.1.
            lot.SecondStat = GraphicsHelper.RandomRange(1, 3)
            lot.ThirdStat = GraphicsHelper.RandomRange(1, 3)
            lot.FourthStat = GraphicsHelper.RandomRange(1, 3)
            lot.FifthStat = GraphicsHelper.RandomRange(1, 3)

            ' Street values 1 to 4 line up with the four cases in FormatLotAddress.
            lot.EighthStat = GraphicsHelper.RandomRange(1, 4) '通り

            lot.NinthStat = GraphicsHelper.RandomRange(1, 20)
            lot.TenthStat = GraphicsHelper.RandomRange(1, 99)

            ' Ids restart at 1 on every refresh and match the keys used by FindVacantLot and
            ' MoveLot.
            lot.FirstStat = index

            vacantLots.Add(lot, "ID" & lot.FirstStat)
        Next

    End Sub

    Public Function GetVacantLotsList() As ArrayList
        Dim result As New ArrayList

        For Each lot As ExtendedStatSet In vacantLots
            result.Add(lot)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Owned lots with no tenant. SixthStat 0 is the empty marker used throughout.
    ''' </summary>
    Public Function GetUnassignedLots() As ArrayList
        Dim result As New ArrayList

        For Each lot As ExtendedStatSet In lots
            If lot.SixthStat = 0 Then
                result.Add(lot)
            End If
        Next

        Return result
    End Function

    '空き店舗を購入する
    Public Sub MoveLot(ByVal id As Integer)

        Dim lot As ExtendedStatSet
        Dim cost As Integer
        Dim actionCost As Integer
        Dim newId As Integer
        Dim candidate As Integer
        Dim used As Boolean

        Try

            lot = FindVacantLot(id)
            ' A purchase costs the full price. The action cost depends on the number of lots owned
            ' before the purchase.
            cost = CalculateLotCost(lot, False)

            actionCost = SceneRenderer.Finance.CalculateActionCost(TextCatalog.ActionType.BuyLot, LotCount(), 0, 0, 0)

            If SceneRenderer.Finance.Gold >= cost AndAlso SceneRenderer.Finance.ActionPoints >= actionCost Then

                newId = 1

                ' The bought lot gets the smallest owned-lot id from 1 to 1000 still free. Its
                ' vacant id is not kept.
                For candidate = 1 To 1000

                    used = False

                    For Each existing As ExtendedStatSet In lots
                        If existing.FirstStat = candidate Then
                            used = True
                            Exit For
                        End If
                    Next

                    If Not used Then
                        newId = candidate
                        Exit For
                    End If
                Next

                lot.FirstStat = newId

                lots.Add(lot, "ID" & lot.FirstStat)

                SceneRenderer.Finance.SpendGold(cost)
                SceneRenderer.Finance.SpendActionPoints(actionCost)

                ' Removal uses the original vacant key built from id, because lot.FirstStat now
                ' holds the new owned id.
                vacantLots.Remove("ID" & id)

            End If

        Catch ex As Exception
            ' Any exception shows an error naming the id. Steps already done before the exception
            ' are not undone.
            GraphicsHelper.ShowError(CStr(id), "", "", "", True, True)
        End Try
    End Sub

    '店舗を売却する
    Public Sub DemolishLot(ByVal id As Integer)

        Try

            Dim lot As ExtendedStatSet = FindLot(id)

            ' The refund is half the price, with integer division rounding down. Only action
            ' points are checked, and the lot is removed whether or not a guild is renting it.
            Dim refund As Integer = CalculateLotCost(lot, True)

            Dim actionCost As Integer = SceneRenderer.Finance.CalculateActionCost(TextCatalog.ActionType.SellLot, LotCount(), 0, 0, 0)

            If SceneRenderer.Finance.ActionPoints >= actionCost Then

                SceneRenderer.Finance.SpendActionPoints(actionCost)
                SceneRenderer.Finance.AddGold(refund)

                lots.Remove("ID" & id)

            End If

        Catch ex As Exception
            GraphicsHelper.ShowError(CStr(id), "", "", "", True, True)
        End Try
    End Sub

    ''' <summary>
    ''' The base is cityLevel² × 500, and the rate is 1 + 0.3 × SecondStat + ThirdStat²/10 +
    ''' FourthStat³/10 + 0.2 × FifthStat. City level 2 with all stats 1 gives 2000 × 1.7 = 3400
    ''' before RoundDigits. With halve set, that becomes 1700.
    ''' </summary>
    Public Function CalculateLotCost(ByVal lot As ExtendedStatSet, Optional ByVal halve As Boolean = False) As Integer

        Dim result As Integer
        result = 0

        Dim baseCost As Integer
        baseCost = CInt(SceneRenderer.GetCityLevel() ^ 2 * 500)

        Dim rate As Double
        rate = 1

        With lot
            rate += (.SecondStat * 3) / 10
            rate += (.ThirdStat ^ 2) / 10
            rate += (.FourthStat ^ 3) / 10
            rate += (.FifthStat * 2) / 10
        End With

        result = GraphicsHelper.RoundDigits(CInt(baseCost * rate), -2)

        If halve Then
            result = result \ 2
        End If

        Return result
    End Function

    '店舗の場所
    Public Function FormatLotAddress(ByVal lot As ExtendedStatSet) As String
        Dim result As String = ""

        With lot

            ' An EighthStat outside 1 to 4 leaves the address as an empty string.
            Select Case .EighthStat
                Case 1
                    result = "北通り" & .NinthStat & " - " & .TenthStat
                Case 2
                    result = "東通り" & .NinthStat & " - " & .TenthStat
                Case 3
                    result = "西通り" & .NinthStat & " - " & .TenthStat
                Case 4
                    result = "南通り" & .NinthStat & " - " & .TenthStat
            End Select

        End With

        Return result
    End Function

    '店舗数
    Public Function LotCount() As Integer

        Dim result As Integer
        result = lots.Count

        Return result
    End Function

    ''' <summary>
    ''' Returns EnabledFlag of the first lot rented by this guild. It is True only if that lot's
    ''' guild levelled up in the latest shop turn, and False when the guild rents nothing.
    ''' </summary>
    Public Function IsLotContracted(ByVal guildId As Integer) As Boolean

        Dim result As Boolean
        result = False

        For Each lot As ExtendedStatSet In lots

            If lot.SixthStat = guildId Then

                result = lot.EnabledFlag

                Exit For
            End If
            lot = Nothing
        Next

        Return result
    End Function

#End Region

#Region "ギルド一覧"

    Public Function GetGuilds() As Collection

        Dim result As Collection
        result = guilds

        Return result
    End Function

    ''' <summary>
    ''' The key is the character id, so adding the same id twice throws. UpdateNewGuilds calls
    ''' HasGuild first for this reason.
    ''' </summary>
    Public Sub AddGuild(ByVal id As Integer)
        Dim guild As SkillSet

        guild = New SkillSet("体験版　王国裏街道の宿場街")

        guild.FirstValue = id

        guilds.Add(guild, "ID" & id)
    End Sub

    ''' <summary>
    ''' FindGuild returns a placeholder on a miss. HasGuild therefore counts a guild as present only
    ''' when the returned FirstValue is above 0.
    ''' </summary>
    Public Function HasGuild(ByVal id As Integer) As Boolean

        Dim guild As SkillSet
        guild = FindGuild(id, False)

        Dim result As Boolean
        result = False

        If guild.FirstValue > 0 Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Founds a guild for each character that has none, is unlocked under GuildFounding and passes
    ''' IsGuildReady without requiring links. It reports each founding and returns how many were
    ''' added.
    ''' </summary>
    Public Function UpdateNewGuilds(ByVal reports As Collection) As Integer

        Dim result As Integer

        Dim characters As Collection
        characters = SceneRenderer.Cities.GetCharacters()

        Dim count As Integer
        count = 0

        For Each character As CharacterRecord In characters

            If Not HasGuild(character.Id) AndAlso SceneRenderer.Finance.IsUnlocked(TextCatalog.HelpTopic.GuildFounding, character.Id) AndAlso IsGuildReady(character.Id, False) Then

                AddGuild(character.Id)
                count += 1
                SceneRenderer.AddReport(reports, "shop", character.Name & "が設立", True, "ffffff", 0, "", "")

            End If

            character = Nothing
        Next

        result = count

        Return result
    End Function

    ''' <summary>
    ''' Each link whose Second is this id needs the guild in its Third to be level 15 or more. A
    ''' missing guild reads as the placeholder's level. With requireLinks, an id with no links
    ''' fails; without it, an id with no links passes.
    ''' </summary>
    Private Function IsGuildReady(ByVal id As Integer, Optional ByVal requireLinks As Boolean = False) As Boolean

        Dim result As Boolean = True

        Dim count As Integer
        count = 0

        Dim links As Collection
        links = SceneRenderer.Cities.GetTripleCounters()

        For Each link As TripleCounter In links

            If link.Second = id Then

                count += 1
                If GetGuildLevel(link.Third) < 15 Then
                    result = False
                    Exit For
                End If

            End If
            link = Nothing
        Next

        If requireLinks Then
            If count = 0 Then

                If result Then

                    result = False

                End If

            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Counts guilds that pass IsGuildReady with links required and stops once required is reached.
    ''' For required 0 or below, the result is True only when at least one such guild exists.
    ''' </summary>
    Public Function HasEnoughGuilds(ByVal required As Integer) As Boolean

        Dim result As Boolean
        result = False

        Dim count As Integer
        count = 0

        For Each guild As SkillSet In guilds

            If IsGuildReady(guild.FirstValue, True) Then

                count += 1

                If count >= required Then
                    result = True
                    Exit For
                End If

            End If
            guild = Nothing
        Next

        Return result
    End Function

    Public Function HasGuildAtLevel(ByVal level As Integer) As Boolean
        Dim result As Boolean
        result = False

        For Each guild As SkillSet In guilds

            If guild.SecondValue >= level Then

                result = True
                Exit For

            End If
        Next

        Return result
    End Function

    '1個読取
    Public Function GetGuildLevel(ByVal id As Integer) As Integer

        Dim result As Integer = 0

        result = FindGuild(id, False).SecondValue

        Return result
    End Function

    Public Function IsGuildAssigned(ByVal guildId As Integer) As Boolean
        Dim result As Boolean
        result = False

        For Each lot As ExtendedStatSet In lots

            If lot.SixthStat = guildId Then

                result = True
                Exit For

            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' A guild is free when it rents no lot and its cooldown has run out.
    ''' </summary>
    Public Function GetFreeGuilds() As ArrayList

        Dim result As New ArrayList

        For Each guild As SkillSet In guilds

            With guild

                If Not IsGuildAssigned(.FirstValue) AndAlso .FinalValue = 0 Then

                    result.Add(guild)

                End If
            End With
        Next

        Return result
    End Function

    ''' <summary>
    ''' One ListItem(10, False) per character, with the character id as its text.
    ''' </summary>
    Public Function GetShopEntries() As ArrayList

        Dim result As New ArrayList

        Dim characters As Collection
        characters = SceneRenderer.Cities.GetCharacters()

        For Each character As CharacterRecord In characters

            Dim entry As New ListItem(10, False)
            entry.Text = CStr(character.Id)
            result.Add(entry)

            character = Nothing
        Next

        Return result
    End Function

    Public Function GetUnoccupiedLots() As ArrayList

        Dim result As New ArrayList

        For Each lot As ExtendedStatSet In lots
            If lot.SixthStat = 0 Then
                result.Add(lot)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' The value becomes a lot's SeventhStat, the number of turns ApplyGuildTurn counts down: 20
    ''' plus 10 for every five levels, capped at 120. Level 12 gives 40, and level 50 or more gives
    ''' 120.
    ''' </summary>
    Public Function GetRentForLevel(ByVal level As Integer) As Integer

        Dim result As Integer

        result = 20 + (level \ 5) * 10

        If result > 120 Then
            result = 120
        End If

        Return result
    End Function

    Public Function CountOccupiedLots() As Integer

        Dim result As Integer

        result = 0

        For Each lot As ExtendedStatSet In lots
            If lot.SixthStat > 0 Then
                result += 1
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Only action points are checked, and the cost uses the character's EighthAttribute and
    ''' SeventhAttribute. Any tenant already on the lot is replaced, and an unknown lot id gives
    ''' FindLot's placeholder, so the assignment is lost.
    ''' </summary>
    Public Sub AssignGuildToLot(ByVal lotId As Integer, ByVal guildId As Integer)

        Dim skills As SkillSet
        skills = FindGuild(guildId)

        Dim character As CharacterRecord
        character = SceneRenderer.Cities.GetCharacter(guildId)

        Dim actionCost As Integer
        actionCost = SceneRenderer.Finance.CalculateActionCost(TextCatalog.ActionType.AssignGuild, character.EighthAttribute, character.SeventhAttribute, 0, 0)

        If SceneRenderer.Finance.ActionPoints >= actionCost Then

            SceneRenderer.Finance.SpendActionPoints(actionCost)

            Dim lot As ExtendedStatSet
            lot = FindLot(lotId)

            lot.SixthStat = guildId
            lot.SeventhStat = GetRentForLevel(skills.SecondValue)

        End If
    End Sub

    ''' <summary>
    ''' One guild record per rented lot, so a guild renting two lots appears twice.
    ''' </summary>
    Public Function GetAssignedGuilds() As ArrayList

        Dim result As New ArrayList

        For Each lot As ExtendedStatSet In lots
            If lot.SixthStat > 0 Then
                Dim guild As SkillSet = FindGuild(lot.SixthStat)
                result.Add(guild)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Remaining contract turns of the first lot rented by this guild, or 0 when it rents none.
    ''' </summary>
    Public Function GetLotContractTerm(ByVal guildId As Integer) As Integer

        Dim result As Integer

        result = 0

        For Each lot As ExtendedStatSet In lots

            If lot.SixthStat = guildId Then

                result = lot.SeventhStat
                Exit For

            End If
            lot = Nothing
        Next

        Return result
    End Function

    ''' <summary>
    ''' Each rented lot whose character has this effect as TwelfthAttribute adds its
    ''' ThirteenthAttribute. A guild renting several lots counts once per lot.
    ''' </summary>
    Public Function SumFacilityBonus(ByVal effect As TextCatalog.TownEffect) As Integer

        Dim result As Integer = 0

        For Each lot As ExtendedStatSet In lots
            If lot.SixthStat > 0 Then
                Dim character As CharacterRecord = SceneRenderer.Cities.GetCharacter(lot.SixthStat)
                If character.TwelfthAttribute = effect Then
                    result += character.ThirteenthAttribute
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' A level-up costs (level + 1) × 20 experience: level 0 needs 20 and level 4 needs 100.
    ''' </summary>
    Public Function GetGuildLevelCost(ByVal level As Integer) As Integer

        Dim result As Integer

        result = (level + 1) * 20

        Return result
    End Function

#End Region

#Region "研究"

    Public Sub AddResearch(ByVal id As Integer)

        Dim research As FlagSet

        ' FirstFlag marks the research as offered, and PurchaseResearch later sets SecondFlag. The
        ' key is the id, so adding the same id twice throws.
        research = New FlagSet("体験版　王国裏街道の宿場街")

        research.CountValue = id

        research.FirstFlag = True

        researches.Add(research, "ID" & id)
    End Sub

    ''' <summary>
    ''' Any exception while reading leaves the result False.
    ''' </summary>
    Public Function IsResearchUnlocked(ByVal id As Integer) As Boolean

        Dim result As Boolean
        result = False

        Try
            result = FindResearch(id, False).FirstFlag
        Catch ex As Exception
        End Try

        Return result
    End Function

    Public Function IsResearchCompleted(ByVal id As Integer) As Boolean
        Dim result As Boolean
        result = False

        Try
            result = FindResearch(id, False).SecondFlag
        Catch ex As Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Offered, not yet bought, and active in the catalog's tagged record.
    ''' </summary>
    Public Function GetAvailableResearches() As ArrayList

        Dim result As New ArrayList

        For Each research As FlagSet In researches

            With research

                Dim tagged As TaggedRecord
                tagged = SceneRenderer.Cities.GetTaggedRecord(.CountValue)

                If .FirstFlag AndAlso Not .SecondFlag AndAlso tagged.IsActive Then
                    result.Add(research)
                End If

            End With
        Next

        Return result
    End Function

    Public Function GetCompletedResearches() As ArrayList

        Dim result As New ArrayList

        For Each research As FlagSet In researches

            With research

                Dim tagged As TaggedRecord
                tagged = SceneRenderer.Cities.GetTaggedRecord(.CountValue)

                If .SecondFlag AndAlso tagged.IsActive Then
                    result.Add(research)
                End If

            End With
        Next

        Return result
    End Function

    Public Sub PurchaseResearch(ByVal id As Integer)

        Dim cost As Integer
        cost = GetResearchCost(id)

        Dim actionCost As Integer
        ' The action cost grows with the number of researches already bought. Gold and action
        ' points are both checked before either is spent.
        actionCost = SceneRenderer.Finance.CalculateActionCost(TextCatalog.ActionType.CookwarePurchase, CountCompletedResearch(), 0, 0, 0)

        If SceneRenderer.Finance.Gold >= cost AndAlso SceneRenderer.Finance.ActionPoints >= actionCost Then

            SceneRenderer.Finance.SpendGold(cost)
            SceneRenderer.Finance.SpendActionPoints(actionCost)

            FindResearch(id, True).SecondFlag = True

        End If
    End Sub

    ''' <summary>
    ''' Ids not in the table, including those in the empty last case, cost 0.
    ''' </summary>
    Public Function GetResearchCost(ByVal id As Integer) As Integer

        Dim result As Integer
        result = 0

        Dim researchId As Integer
        researchId = id

        Select Case researchId
            Case 2
                result = 2000
            Case 4
                result = 5000
            Case 9
                result = 25000
            Case 10
                result = 27000
            Case 11
                result = 68000
            Case 12
                result = 36000
            Case 15
                result = 100000
            Case 16
                result = 80000
            Case 18
                result = 47000
            Case 23
                result = 15000
            Case 24
                result = 38000
            Case 3, 5, 6, 7, 8, 13, 14, 17

        End Select

        Return result
    End Function

    ''' <summary>
    ''' Counts bought researches, which PurchaseResearch uses to price the action cost.
    ''' </summary>
    Public Function CountCompletedResearch() As Integer

        Dim result As Integer
        result = 0

        For Each research As FlagSet In researches
            If research.SecondFlag Then
                result += 1
            End If
        Next

        Return result
    End Function

#End Region

#Region "削除"

    ''' <summary>
    ''' The method returns right after the removal, so the loop does not continue over the changed
    ''' collection. An unknown id leaves the guilds unchanged.
    ''' </summary>
    Public Sub RemoveGuild(ByVal id As Integer)

        For Each guild As SkillSet In guilds

            If guild.FirstValue = id Then

                guilds.Remove("ID" & guild.FirstValue)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removing a key that is not present raises an exception, which is discarded here.
    ''' </summary>
    Public Sub RemoveResearch(ByVal id As Integer)

        Try
            researches.Remove("ID" & id)
        Catch ex As Exception

        End Try

    End Sub

#End Region


#Region "呼び出し側の名前"

    ' Names the callers use: the short names follow declaration order (Get and Set of Fame and
    ' Population count as methods, New does not).
    Public Function dse() As String
        Return Serialize()
    End Function
    Public Sub dsf(ByVal data As String)
        Deserialize(data)
    End Sub
    Public Function dsm(ByVal kind As TextCatalog.TownStat, Optional ByVal flag As Boolean = False) As Integer
        Return CountFacilitiesOfKind(kind, flag)
    End Function
    Public Function due() As Integer
        Return CountOccupiedLots()
    End Function
    Public Function dum(ByVal id As Integer) As Boolean
        Return IsResearchCompleted(id)
    End Function
    ' Properties: Fame = gdu (rounds of dungeon expansion, AddFame on each), Population = gdv
    ' (rounds of the tournament, AddPopulation on each).
    Public Property gdu() As Integer
        Get
            Return Fame
        End Get
        Set(value As Integer)
            Fame = value
        End Set
    End Property
    Public Property gdv() As Integer
        Get
            Return Population
        End Get
        Set(value As Integer)
            Population = value
        End Set
    End Property
    ' Store contracts (ContractPanel): applicants are free guilds, the lots offered are owned lots
    ' without a tenant, and the stores shown for sale are the guilds renting a lot. Cookware
    ' (CookingScreen) is the research list: a completed research is an owned tool.
    Public Function GetApplicantStores() As ArrayList
        Return GetFreeGuilds()
    End Function
    Public Function GetVacantLots() As ArrayList
        Return GetUnoccupiedLots()
    End Function
    Public Function GetStoresForSale() As ArrayList
        Return GetAssignedGuilds()
    End Function
    Public Function GetLotName(ByVal lot As ExtendedStatSet) As String
        Return FormatLotAddress(lot)
    End Function
    Public Function GetContractPeriod(ByVal level As Integer) As Integer
        Return GetRentForLevel(level)
    End Function
    Public Function GetSalePeriod(ByVal guildId As Integer) As Integer
        Return GetLotContractTerm(guildId)
    End Function
    ''' <summary>
    ''' Passes straight through to FindGuild, so a miss returns the placeholder record.
    ''' </summary>
    Public Function MarkChecked(ByVal id As Integer, Optional ByVal strict As Boolean = True) As SkillSet
        Return FindGuild(id, strict)
    End Function
    ''' <summary>
    ''' Passes straight through to IsLotContracted, so it is True only for a guild whose lot
    ''' levelled it up in the latest shop turn.
    ''' </summary>
    Public Function CanLevelUp(ByVal guildId As Integer) As Boolean
        Return IsLotContracted(guildId)
    End Function
    Public Sub ContractStore(ByVal lotId As Integer, ByVal guildId As Integer)
        AssignGuildToLot(lotId, guildId)
    End Sub
    Public Function PurchasableTools() As ArrayList
        Return GetAvailableResearches()
    End Function
    Public Function OwnedTools() As ArrayList
        Return GetCompletedResearches()
    End Function
    Public Function ToolPrice(ByVal id As Integer) As Integer
        Return GetResearchCost(id)
    End Function
    Public Sub BuyTool(ByVal id As Integer)
        PurchaseResearch(id)
    End Sub
    Public Function OwnedToolCount() As Integer
        Return CountCompletedResearch()
    End Function

#End Region

End Class
