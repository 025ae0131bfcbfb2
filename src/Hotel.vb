''' <summary>
''' Holds the whole state of an inn simulation (room cells on each floor, the day's guests, staff,
''' seasonal menu slots, backyard plots, security zones, recipes, ingredients and items) and runs
''' its daily turn. StartNewGame or Deserialize fill the state, and both begin with ResetState.
''' SimulateDay then checks guests into rooms, serves them dishes, grades their stay and moves
''' rating, reputation and staff skills; ProcessDailyEvents harvests plots, unlocks facilities and
''' staff and refills the pantry. Every Find method that returns a record scans linearly and returns
''' a fresh blank record when nothing matches, so writes through a missed lookup are lost. Money and
''' mana go through SceneRenderer.Finance, and Serialize writes all state as 24 slash-separated
''' fields that Deserialize reads by index.
''' </summary>
Public Class Hotel
    Public Const SmallTierCap As Integer = 3
    Public Const MidTierCap As Integer = 5
    ''' <summary>
    ''' CanExpandGarden compares the plot count with the literal 15 instead of this constant, so a
    ''' change to the limit has to be made in both places.
    ''' </summary>
    Public Const MaxGardenPlots As Integer = 15

    ''' <summary>
    ''' Number of floors built. BuildFloor raises it and then builds ten new cells for the new
    ''' floor, ResetState sets it to 0, StartNewGame sets it to 1, and CheckInGuest refuses guests
    ''' less often as it grows.
    ''' </summary>
    Private floorCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    Public Property FloorCount As Integer
        Get
            Return floorCounter.yr()
        End Get
        Set(value As Integer)
            floorCounter.ys(value)
        End Set
    End Property

    ''' <summary>
    ''' Item stock keyed "ID" &amp; Strength. Strength is the item id, Agility the units held,
    ''' Intellect the aging progress, IsHidden whether the item has become ready, and IsLocked
    ''' whether it is unlocked for crafting.
    ''' </summary>
    Private items As New Collection
    ''' <summary>
    ''' Scans items by Strength. If nothing matches, or an element fails the cast to FlagRecord (the
    ''' exception is swallowed), the caller gets the blank record built before the loop, which is
    ''' not stored in the collection.
    ''' </summary>
    Public Function FindItem(ByVal id As Integer, Optional ByVal required As Boolean = True) As FlagRecord
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New FlagRecord(key)
        Try
            For Each entry In items
                Dim candidate As FlagRecord = entry
                If candidate.Strength = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Room cells of every floor. Level is the cell id, counting on across floors. Experience is
    ''' the floor and Health the position 1–10. Stamina holds the facility id, 0 for empty or
    ''' covered cells. IsVisible marks a cell covered by a wider room to its left, Rank holds
    ''' today's guest id and Score the dirty flag.
    ''' </summary>
    Private cells As New Collection
    ''' <summary>
    ''' Same scan as FindItem, matched on the cell id Level. SimulateDay reaches a guest's seat
    ''' through FindCellIdByGroup and then this method.
    ''' </summary>
    Public Function FindCell(ByVal id As Integer, Optional ByVal required As Boolean = True) As PlayerProfile
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New PlayerProfile(key)
        Try
            For Each entry In cells
                Dim candidate As PlayerProfile = entry
                If candidate.Level = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Backyard plots keyed "ID" &amp; FirstValue. SecondValue is what BuildRoom stores (an id
    ''' looked up with FindDoor), 0 while empty. ThirdValue is a planted crop, FourthValue the
    ''' harvest countdown and FifthValue the building level.
    ''' </summary>
    Private gardenPlots As New Collection
    ''' <summary>
    ''' Scans plots by FirstValue and returns a blank ItemStatSet for an unknown id, so PlantCrop or
    ''' GrowGardenPlot on a bad id change nothing stored.
    ''' </summary>
    Public Function FindGardenPlot(ByVal id As Integer, Optional ByVal required As Boolean = True) As ItemStatSet
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New ItemStatSet(key)
        Try
            For Each entry In gardenPlots
                Dim candidate As ItemStatSet = entry
                If candidate.FirstValue = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Per-facility records keyed "ID" &amp; First. IsUnlocked means the facility can be placed,
    ''' Third counts guests housed in it, and the indexed slots hold the grade tallies that
    ''' RecordFacilityRating writes and GetFacilityUse reads.
    ''' </summary>
    Private installations As New Collection
    ''' <summary>
    ''' Scans installations by First. An uninstalled facility id yields a blank record, so tallies
    ''' recorded for it are dropped.
    ''' </summary>
    Public Function FindInstallation(ByVal id As Integer, Optional ByVal required As Boolean = True) As InventorySlots
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New InventorySlots(key)
        Try
            For Each entry In installations
                Dim candidate As InventorySlots = entry
                If candidate.First = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Staff records keyed "ID" &amp; First, the staff id. IsUnlocked means hireable, IsHidden
    ''' means assigned to work, and IsDisabled marks selection for ApplyStaffTraining. The default
    ''' indexer holds the level per duty and ReadSlot/WriteSlot the stored experience per duty.
    ''' </summary>
    Private staffMembers As New Collection
    ''' <summary>
    ''' Scans staff by First. An unknown id gives a blank member, so HireStaff, AssignStaff and
    ''' UnassignStaff on a bad id have no lasting effect.
    ''' </summary>
    Public Function FindStaff(ByVal id As Integer, Optional ByVal required As Boolean = True) As ExtendedInventory
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New ExtendedInventory(key)
        Try
            For Each entry In staffMembers
                Dim candidate As ExtendedInventory = entry
                If candidate.First = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Dish recipes keyed "ID" &amp; Count, the dish id. Flag means the dish has been developed,
    ''' and Limit is read back as its stock, the number of times it has been served.
    ''' </summary>
    Private recipes As New Collection
    ''' <summary>
    ''' Scans recipes by Count. A dish never unlocked gives a blank record, which IsRecipeUnlocked
    ''' relies on to return that record's Flag.
    ''' </summary>
    Public Function FindRecipe(ByVal id As Integer, Optional ByVal required As Boolean = True) As CounterRecord
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New CounterRecord(key)
        Try
            For Each entry In recipes
                Dim candidate As CounterRecord = entry
                If candidate.Count = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' One security zone per inn part, keyed "ID" &amp; First (the part). Second, Third and Fourth
    ''' hold the upper, middle and lower tier counts, as GetZoneStat maps them. Fifth is the
    ''' durability, which SimulateDay restores only while it is below 10, and Sixth the repair
    ''' progress toward the next point.
    ''' </summary>
    Private zones As New Collection
    ''' <summary>
    ''' Scans zones by First. An unknown part reads a blank zone whose counts feed GetSecurityWeight
    ''' and GetRepairThreshold as they stand.
    ''' </summary>
    Public Function FindZone(ByVal id As Integer, Optional ByVal required As Boolean = True) As CounterSet2
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New CounterSet2(key)
        Try
            For Each entry In zones
                Dim candidate As CounterSet2 = entry
                If candidate.First = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function

    ''' <summary>
    ''' Stock that PlantCrop spends per crop (crop.gjt) and that AddFertilizer adds to.
    ''' </summary>
    Public Property Reserve As Integer
        Get
            Return reserveCounter.yr()
        End Get
        Set(value As Integer)
            reserveCounter.ys(value)
        End Set
    End Property
    Public Sub AddReserve(ByVal amount As Integer)
        reserveCounter.yp(amount)
    End Sub
    Public Sub SpendReserve(ByVal amount As Integer)
        reserveCounter.yq(amount)
    End Sub
    Private reserveCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    ''' <summary>
    ''' Ingredient records, one per ingredient id from StartNewGame, added without keys. Primary is
    ''' the ingredient, Secondary the amount held and IsActive whether it is selected for the next
    ''' UnlockRandomRecipe.
    ''' </summary>
    Private decorations As New Collection
    ''' <summary>
    ''' Scans by Primary, the only way to reach these records because they carry no key.
    ''' </summary>
    Public Function FindDecoration(ByVal id As Integer, Optional ByVal required As Boolean = True) As TripleRecord
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New TripleRecord(key)
        Try
            For Each entry In decorations
                Dim candidate As TripleRecord = entry
                If candidate.Primary = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Today's pantry offer, rebuilt by RefreshPantry. Strength is the item id and Agility the
    ''' units still on offer, and UsePantryItems moves units from here into items.
    ''' </summary>
    Private pantryItems As New Collection
    Public Function FindPantryItem(ByVal id As Integer, Optional ByVal required As Boolean = True) As FlagRecord
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New FlagRecord(key)
        Try
            For Each entry In pantryItems
                Dim candidate As FlagRecord = entry
                If candidate.Strength = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Leader staff id per duty index 0–5, with 0 meaning no leader. The six counters are built in
    ''' New and zeroed by ResetState.
    ''' </summary>
    Private leaders(5) As Counter
    ''' <summary>
    ''' Duties 6 and above read as 0 and ignore writes. A negative duty is not caught by the test
    ''' and indexes outside the array.
    ''' </summary>
    Default Public Property Leader(ByVal duty As Integer) As Integer
        Get
            Dim staffId As Integer = 0
            If duty < 6 Then
                staffId = leaders(duty).yr()
            End If
            Return staffId
        End Get
        Set(value As Integer)
            If duty < 6 Then
                leaders(duty).ys(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Menu slots. FirstValue is the id, built as day × 20 + slot by StartNewGame. SecondValue is
    ''' the day index, which the food code compares with the season index, ThirdValue the slot and
    ''' FourthValue the dish id, 0 when the slot is empty.
    ''' </summary>
    Private lodgings As New Collection
    ''' <summary>
    ''' Scans slots by id. The (day, slot) overload further down is the one SetLodgingLevel uses.
    ''' </summary>
    Public Function FindLodging(ByVal id As Integer, Optional ByVal required As Boolean = True) As StatSet
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New StatSet(key)
        Try
            For Each entry In lodgings
                Dim candidate As StatSet = entry
                If candidate.FirstValue = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Guests of the current day only. SimulateDay clears the list first and CheckInGuest adds each
    ''' guest with Rank = count + 1, so ids run 1, 2, 3 and match the Rank stored on their cell.
    ''' </summary>
    Private guests As New Collection
    ''' <summary>
    ''' Scans guests by Rank. Grading and GetCellIconName rely on this to map a cell's Rank back to
    ''' its guest.
    ''' </summary>
    Public Function FindGuest(ByVal id As Integer, Optional ByVal required As Boolean = True) As ResourceState
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New ResourceState(key)
        Try
            For Each entry In guests
                Dim candidate As ResourceState = entry
                If candidate.Rank = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function
    ''' <summary>
    ''' Accumulated evaluation points. SimulateDay adds the day's score and caps the total at
    ''' GetRankCap, and GetHotelRank turns it into a rank.
    ''' </summary>
    Public Property Rating As Integer
        Get
            Return ratingCounter.yr()
        End Get
        Set(value As Integer)
            ratingCounter.ys(value)
        End Set
    End Property
    Public Sub AddRating(ByVal amount As Integer)
        ratingCounter.yp(amount)
    End Sub
    Public Sub SpendRating(ByVal amount As Integer)
        ratingCounter.yq(amount)
    End Sub
    Private ratingCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    ''' <summary>
    ''' Read both as the price level in GetScaleFactor and as the selector for the rating divisor in
    ''' SimulateDay. StartNewGame sets it to 1.
    ''' </summary>
    Public Property Difficulty As Integer
        Get
            Return difficultyCounter.yr()
        End Get
        Set(value As Integer)
            difficultyCounter.ys(value)
        End Set
    End Property
    Private difficultyCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    ''' <summary>
    ''' Tally of arrived guests by occupation (Third), rank tier (Fourth) and gender (Fifth), with
    ''' the count in Second. CheckInGuest adds one per guest through AddCropStock.
    ''' </summary>
    Private crops As New Collection
    Public Function FindCrop(ByVal id As Integer, Optional ByVal required As Boolean = True) As InventoryRecord
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New InventoryRecord(key)
        Try
            For Each entry In crops
                Dim candidate As InventoryRecord = entry
                If candidate.First = id Then
                    found = candidate
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return found
    End Function

    ''' <summary>
    ''' SimulateDay raises it by the day's guest count when GetRestaurantRank finds a Bath-theme
    ''' facility.
    ''' </summary>
    Public Property Popularity As Integer
        Get
            Return popularityCounter.yr()
        End Get
        Set(value As Integer)
            popularityCounter.ys(value)
        End Set
    End Property

    Public Sub AddPopularity(ByVal amount As Integer)
        popularityCounter.yp(amount)
    End Sub
    Public Sub SpendPopularity(ByVal amount As Integer)
        popularityCounter.yq(amount)
    End Sub
    Private popularityCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    ''' <summary>
    ''' Reputation runs from 1 to 2000, with 1000 as the start after a reset. SimulateDay clamps it
    ''' to that range and reports it as an offset from 1000.
    ''' </summary>
    Private reputationCounter As New Counter("体験版　王国裏街道の宿場街", 0, "")
    Public Property Reputation As Integer
        Get
            Return reputationCounter.yr()
        End Get
        Set(value As Integer)
            reputationCounter.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Only the leader counters need explicit construction, because the array declaration leaves
    ''' its six elements Nothing; every other counter is built by its field initializer.
    ''' </summary>
    Public Sub New()
        leaders(0) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        leaders(1) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        leaders(2) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        leaders(3) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        leaders(4) = New Counter("体験版　王国裏街道の宿場街", 0, "")
        leaders(5) = New Counter("体験版　王国裏街道の宿場街", 0, "")
    End Sub
    ''' <summary>
    ''' Empties every collection and counter before StartNewGame or Deserialize fills them.
    ''' Reputation resets to 1000, not 0, so a saved string that stops before field 23 loads with
    ''' the starting reputation.
    ''' </summary>
    Private Sub ResetState()
        floorCounter.ys(0)
        items.Clear()
        cells.Clear()
        gardenPlots.Clear()
        installations.Clear()
        staffMembers.Clear()
        recipes.Clear()
        zones.Clear()
        reserveCounter.ys(0)
        decorations.Clear()
        pantryItems.Clear()
        leaders(0).ys(0)
        leaders(1).ys(0)
        leaders(2).ys(0)
        leaders(3).ys(0)
        leaders(4).ys(0)
        leaders(5).ys(0)
        lodgings.Clear()
        guests.Clear()
        ratingCounter.ys(0)
        difficultyCounter.ys(0)
        crops.Clear()
        popularityCounter.ys(0)
        reputationCounter.ys(1000)
    End Sub
    ''' <summary>
    ''' Writes 24 fields joined by "/" in the fixed order Deserialize reads back by index. Each list
    ''' field is its records' own Serialize text, each followed by ":", passed through
    ''' RemoveLastSeparator. A record's text must not contain "/" or ":", or the split on load would
    ''' cut it apart.
    ''' </summary>
    Public Function Serialize() As String
        Dim result As String = ""
        ' Indexes 0 to 23. A list field with no records stays Nothing, which Join writes as empty
        ' text, and Deserialize skips empty list fields.
        Dim parts(23) As String
        parts(0) = floorCounter.yr()
        For Each entry As FlagRecord In items
            parts(1) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(1) = GraphicsHelper.RemoveLastSeparator(parts(1))
        For Each entry As PlayerProfile In cells
            parts(2) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(2) = GraphicsHelper.RemoveLastSeparator(parts(2))
        For Each entry As ItemStatSet In gardenPlots
            parts(3) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(3) = GraphicsHelper.RemoveLastSeparator(parts(3))
        For Each entry As InventorySlots In installations
            parts(4) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(4) = GraphicsHelper.RemoveLastSeparator(parts(4))
        For Each entry As ExtendedInventory In staffMembers
            parts(5) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(5) = GraphicsHelper.RemoveLastSeparator(parts(5))
        For Each entry As CounterRecord In recipes
            parts(6) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(6) = GraphicsHelper.RemoveLastSeparator(parts(6))
        For Each entry As CounterSet2 In zones
            parts(7) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(7) = GraphicsHelper.RemoveLastSeparator(parts(7))
        ' Scalar counters sit at fixed indexes between the lists: 8 reserve, 11–16 leaders, 19
        ' rating, 20 difficulty, 22 popularity, 23 reputation.
        parts(8) = reserveCounter.yr()
        For Each entry As TripleRecord In decorations
            parts(9) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(9) = GraphicsHelper.RemoveLastSeparator(parts(9))
        For Each entry As FlagRecord In pantryItems
            parts(10) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(10) = GraphicsHelper.RemoveLastSeparator(parts(10))
        parts(11) = leaders(0).yr()
        parts(12) = leaders(1).yr()
        parts(13) = leaders(2).yr()
        parts(14) = leaders(3).yr()
        parts(15) = leaders(4).yr()
        parts(16) = leaders(5).yr()
        For Each entry As StatSet In lodgings
            parts(17) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(17) = GraphicsHelper.RemoveLastSeparator(parts(17))
        For Each entry As ResourceState In guests
            parts(18) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(18) = GraphicsHelper.RemoveLastSeparator(parts(18))
        parts(19) = ratingCounter.yr()
        parts(20) = difficultyCounter.yr()
        For Each entry As InventoryRecord In crops
            parts(21) &= entry.Serialize & ":"
            entry = Nothing
        Next
        parts(21) = GraphicsHelper.RemoveLastSeparator(parts(21))
        parts(22) = popularityCounter.yr()
        parts(23) = reputationCounter.yr()
        result = Join(parts, "/")
        Return result
    End Function
    ''' <summary>
    ''' Reverses Serialize. Each field is read only if the split produced its index, so a shorter
    ''' string leaves later fields at their ResetState values. Scalar fields go through CInt, which
    ''' throws on empty or non-numeric text. List records are added under "ID" plus their id, so a
    ''' repeated id makes Collection.Add throw; neither error is caught here.
    ''' </summary>
    Public Sub Deserialize(ByVal data As String)
        Dim parts() As String = data.Split("/"c)
        ' The reset comes before any field is read, so loading replaces state instead of merging
        ' with it. A Nothing argument already throws at Split, before any state is touched.
        ResetState()
        If UBound(parts) >= 0 Then
            floorCounter.ys(CInt(parts(0)))
        End If
        ' An empty list field stands for a list that was empty when saved. Splitting it would
        ' otherwise produce one empty record string.
        If UBound(parts) >= 1 AndAlso parts(1) <> "" Then
            Dim values() As String = parts(1).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New FlagRecord(key, values(index))
                items.Add(record, "ID" & record.Strength)
            Next
        End If
        If UBound(parts) >= 2 AndAlso parts(2) <> "" Then
            Dim values() As String = parts(2).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New PlayerProfile(key, values(index))
                ' Cells reloaded here get keys, unlike the cells AddFloorCells makes. Every lookup
                ' scans linearly, so both kinds behave the same.
                cells.Add(record, "ID" & record.Level)
            Next
        End If
        If UBound(parts) >= 3 AndAlso parts(3) <> "" Then
            Dim values() As String = parts(3).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New ItemStatSet(key, values(index))
                gardenPlots.Add(record, "ID" & record.FirstValue)
            Next
        End If
        If UBound(parts) >= 4 AndAlso parts(4) <> "" Then
            Dim values() As String = parts(4).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New InventorySlots(key, values(index))
                installations.Add(record, "ID" & record.First)
            Next
        End If
        If UBound(parts) >= 5 AndAlso parts(5) <> "" Then
            Dim values() As String = parts(5).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New ExtendedInventory(key, values(index))
                staffMembers.Add(record, "ID" & record.First)
            Next
        End If
        If UBound(parts) >= 6 AndAlso parts(6) <> "" Then
            Dim values() As String = parts(6).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New CounterRecord(key, values(index))
                recipes.Add(record, "ID" & record.Count)
            Next
        End If
        If UBound(parts) >= 7 AndAlso parts(7) <> "" Then
            Dim values() As String = parts(7).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New CounterSet2(key, values(index))
                zones.Add(record, "ID" & record.First)
            Next
        End If
        If UBound(parts) >= 8 Then
            reserveCounter.ys(CInt(parts(8)))
        End If
        If UBound(parts) >= 9 AndAlso parts(9) <> "" Then
            Dim values() As String = parts(9).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New TripleRecord(key, values(index))
                decorations.Add(record, "ID" & record.Primary)
            Next
        End If
        If UBound(parts) >= 10 AndAlso parts(10) <> "" Then
            Dim values() As String = parts(10).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New FlagRecord(key, values(index))
                pantryItems.Add(record, "ID" & record.Strength)
            Next
        End If
        If UBound(parts) >= 11 Then
            leaders(0).ys(CInt(parts(11)))
        End If
        If UBound(parts) >= 12 Then
            leaders(1).ys(CInt(parts(12)))
        End If
        If UBound(parts) >= 13 Then
            leaders(2).ys(CInt(parts(13)))
        End If
        If UBound(parts) >= 14 Then
            leaders(3).ys(CInt(parts(14)))
        End If
        If UBound(parts) >= 15 Then
            leaders(4).ys(CInt(parts(15)))
        End If
        If UBound(parts) >= 16 Then
            leaders(5).ys(CInt(parts(16)))
        End If
        If UBound(parts) >= 17 AndAlso parts(17) <> "" Then
            Dim values() As String = parts(17).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New StatSet(key, values(index))
                lodgings.Add(record, "ID" & record.FirstValue)
            Next
        End If
        If UBound(parts) >= 18 AndAlso parts(18) <> "" Then
            Dim values() As String = parts(18).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New ResourceState(key, values(index))
                guests.Add(record, "ID" & record.Rank)
            Next
        End If
        If UBound(parts) >= 19 Then
            ratingCounter.ys(CInt(parts(19)))
        End If
        If UBound(parts) >= 20 Then
            difficultyCounter.ys(CInt(parts(20)))
        End If
        If UBound(parts) >= 21 AndAlso parts(21) <> "" Then
            Dim values() As String = parts(21).Split(":"c)
            For index = 0 To values.Length - 1
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim record As New InventoryRecord(key, values(index))
                crops.Add(record, "ID" & record.First)
            Next
        End If
        If UBound(parts) >= 22 Then
            popularityCounter.ys(CInt(parts(22)))
        End If
        If UBound(parts) >= 23 Then
            reputationCounter.ys(CInt(parts(23)))
        End If
    End Sub
    ''' <summary>
    ''' Builds a fresh inn after ResetState. It creates floor 1 with facility 37 at position 1 and
    ''' facility 1 at positions 2–5, one zone per inn part, one ingredient record per ingredient,
    ''' thirteen staff, two unlocked facilities, one grain, recipe 144 and the grid of menu slots.
    ''' </summary>
    Public Sub StartNewGame()
        ResetState()
        ' Difficulty 1 also selects the rating divisor 8 in SimulateDay. Reputation is set to the
        ' starting 1000 even though ResetState already did so.
        FloorCount = 1
        Difficulty = 1
        Reputation = 1000
        AddFloorCells(1)
        ' Position 1 gets facility 37 before positions 2–5 get facility 1. SetCellRoom marks the
        ' cells to a room's right as covered when its facility spans more than one cell, and a
        ' later call sets those cells' facility id again.
        SetCellRoom(1, 1, 37)
        For position = 2 To 5
            SetCellRoom(1, position, 1)
        Next
        ' Each zone starts with zero tier counts and zero durability (Fifth) and is keyed by part,
        ' so FindZone and the zone loops in SimulateDay find exactly one per part.
        For part = SceneRenderer.Guilds.InnPartMin() To SceneRenderer.Guilds.InnPartMax()
            Dim key = "体験版　王国裏街道の宿場街"
            Dim zone As New CounterSet2(key)
            zone.First = part
            zone.Fifth = 0
            zones.Add(zone, "ID" & zone.First)
        Next
        ' Ingredient records are added without keys, so FindDecoration finds them by scanning
        ' Primary.
        For ingredientId = SceneRenderer.Guilds.IngredientMin() To SceneRenderer.Guilds.IngredientMax()
            Dim key = "体験版　王国裏街道の宿場街"
            Dim decoration As New TripleRecord(key)
            decoration.Primary = ingredientId
            decorations.Add(decoration)
        Next
        ' Staff ids 1 to 13 take their five starting duty levels from the profile fields Width,
        ' Height, Depth, Weight and Price returned by FindBgm, in duty order 0 to 4.
        For staffId = 1 To 13
            Dim key = "体験版　王国裏街道の宿場街"
            Dim member As New ExtendedInventory(key)
            Dim profile As ProgressRecord2 = SceneRenderer.Cities.FindBgm(staffId)
            With member
                .First = staffId
                Dim skills() As Integer = New Integer() {profile.Width, profile.Height, profile.Depth, profile.Weight, profile.Price}
                For index = 0 To skills.Count - 1
                    member(index) = skills(index)
                Next
                ' Staff 1 and 2 start both unlocked and assigned (IsHidden), so from the first day
                ' they count in SumStaffSkill, earn output and gain experience.
                If staffId <= 2 Then
                    .IsUnlocked = True
                    .IsHidden = True
                End If
            End With
            staffMembers.Add(member, "ID" & member.First)
        Next
        ' Facilities 1 and 37, the two placed on floor 1, are the only ones GetFacilityOptions
        ' offers at the start, until ProcessDailyEvents unlocks more.
        SetInstalled(1, True)
        SetInstalled(37, True)
        IncrementDecoration(TextCatalog.Ingredient.Grain)
        UnlockRecipe(144)
        ' Eleven days (0–10) of 20 slots make 220 menu slots. Ids are day × 20 + slot, so day 2
        ' slot 3 is 43. Slot 1 of each day starts with dish 144, the recipe unlocked just above.
        Dim perDay As Integer = 20
        For day = 0 To 10
            For slot = 1 To perDay
                Dim key = "体験版　王国裏街道の宿場街"
                Dim lodging As New StatSet(key)
                With lodging
                    .FirstValue = day * perDay + slot
                    .SecondValue = day
                    .ThirdValue = slot
                    If slot = 1 Then
                        .FourthValue = 144
                    End If
                End With
                lodgings.Add(lodging, "ID" & lodging.FirstValue)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sum of three income estimates, none of which rolls dice. SimulateDay stores the same three
    ''' parts in Finance.dcz before running the day.
    ''' </summary>
    Public Function CalculateRevenue() As Integer
        Dim total As Integer = CalculateRoomIncome() + CalculateStaffIncome() + CalculateFoodIncome()
        Return total
    End Function
    ''' <summary>
    ''' Adds facility.Cost for each cell holding a facility id. Covered cells have Stamina 0 and add
    ''' nothing.
    ''' </summary>
    Private Function CalculateRoomIncome() As Integer
        Dim total As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                total += facility.Cost
            End If
            cell = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Only assigned staff (IsHidden) count, and a leader of any duty earns double through
    ''' CalculateStaffOutput's doubleLeader flag.
    ''' </summary>
    Public Function CalculateStaffIncome() As Integer
        Dim total As Integer = 0
        For Each member As ExtendedInventory In staffMembers
            If member.IsHidden Then
                total += CalculateStaffOutput(member.First, True)
            End If
            member = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Dish income from the slots whose day index equals the current season index and which hold a
    ''' dish. A dish placed in several slots counts once per slot.
    ''' </summary>
    Private Function CalculateFoodIncome() As Integer
        Dim total As Integer = 0
        For Each lodging As StatSet In lodgings
            If lodging.SecondValue = SceneRenderer.Finance.GetSeasonIndex() AndAlso lodging.FourthValue > 0 Then
                Dim dish As DishData = SceneRenderer.Cities.FindScene(lodging.FourthValue)
                total += dish.git
            End If
            lodging = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Largest total of dish.giu over day indexes 0 to 3 only, even though the slot grid runs to
    ''' day 10.
    ''' </summary>
    Public Function FindPeakDayDemand() As Integer
        Dim peak As Integer = 0
        For day = 0 To 3
            Dim demand As Integer = 0
            For Each lodging As StatSet In lodgings
                If lodging.SecondValue = day AndAlso lodging.FourthValue > 0 Then
                    Dim dish As DishData = SceneRenderer.Cities.FindScene(lodging.FourthValue)
                    demand += dish.giu
                End If
                lodging = Nothing
            Next
            If peak < demand Then
                peak = demand
            End If
        Next
        Return peak
    End Function
    ''' <summary>
    ''' Runs one day in a fixed order: room check-in, dining, zone repairs, grading and rating,
    ''' security, reputation, then staff experience. Grading needs the guests made at check-in and
    ''' the energy and shield they gained while dining, so the stages cannot be reordered. Every
    ''' message goes into report through SceneRenderer.AddReport.
    ''' </summary>
    Public Sub SimulateDay(ByVal report As Collection)
        ' The income forecasts are stored before the guests are cleared and the cells reset, so
        ' they describe the state the day starts from.
        SceneRenderer.Finance.dcz(0) = CalculateRoomIncome()
        SceneRenderer.Finance.dcz(1) = CalculateStaffIncome()
        SceneRenderer.Finance.dcz(2) = CalculateFoodIncome()
        ' The previous day's guests are dropped; CheckInGuest numbers today's guests from 1.
        guests.Clear()
        Dim roomRevenue As Integer = 0
        ' Room upkeep per point of cleaning skill; above 1, rooms can turn dirty in CheckInGuest.
        ' Room cost 300 against cleaning skill 200 gives 1.5. Math.Max keeps a zero skill from
        ' making the load infinite.
        Dim cleaningLoad As Double = SumRoomCost() / Math.Max(1, SumStaffSkill(TextCatalog.DutyType.Cleaning))
        SceneRenderer.AddReport(report, "hotel", "宿屋情報", False, "ffffff", 0, "", "")
        Dim priceScale As Double = GetScaleFactor()
        Dim fame As Integer = SceneRenderer.Progress.dsm(TextCatalog.TownStat.Fame, False)
        Dim stableLevel As Integer = GetRoomLevel(TextCatalog.BuildingWing.Stable)
        Dim chapelLevel As Integer = GetRoomLevel(TextCatalog.BuildingWing.Chapel)
        Dim dirtyFlag As Integer = 0
        Dim hasDirtyRoom As Boolean = False
        Dim dirtyCount As Integer = 0
        ' Every cell's Rank and Score are reset, so a room left empty today shows neither a guest
        ' nor dirt. Score then receives the dirty flag that CheckInGuest sets ByRef.
        For Each cell As PlayerProfile In cells
            cell.Rank = 0
            cell.Score = 0
            dirtyFlag = 0
            If cell.Stamina > 0 Then
                cell.Rank = CheckInGuest(cell.Stamina, cleaningLoad, fame, stableLevel, chapelLevel, dirtyFlag)
            End If
            If cell.Rank > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                ' The room charge is facility.Range times the price factor, so Range 100 at factor
                ' 1.5 earns 150.
                roomRevenue += CInt(facility.Range * priceScale)
                AddFacilityCount(cell.Stamina, 1)
            End If
            cell.Score = dirtyFlag
            If dirtyFlag = 1 Then
                hasDirtyRoom = True
                dirtyCount += 1
            End If
            cell = Nothing
        Next
        SceneRenderer.Finance.AddGold(roomRevenue)
        SceneRenderer.Finance.ApplyZoneEffect(TextCatalog.ReportItem.RoomRevenue, roomRevenue)
        SceneRenderer.Finance.ApplyZoneEffect(TextCatalog.ReportItem.Guests, guests.Count)
        ' Popularity rises by the guest count only when GetRestaurantRank finds a Bath-theme
        ' facility.
        If GetRestaurantRank() > 0 Then
            AddPopularity(guests.Count)
        End If
        If hasDirtyRoom Then
            SceneRenderer.AddReport(report, "hotel", "部屋が汚れて使用できませんでした", True, "ffffff", 0, "", "")
        End If
        Dim foodRevenue As Integer = 0
        Dim dishesServed As Integer = 0
        Dim menu As New Collection
        Dim materials As Collection = SceneRenderer.Cities.AnimationCollection()
        Dim cookingSkill As Integer = SumStaffSkill(TextCatalog.DutyType.Cooking)
        Dim totalDemand As Integer = 0
        Dim orderChance As Integer = 0
        Dim ordersLate As Boolean = False
        ' The rank before today's rating change. The dining check, the bath check and the grading
        ' below all compare against it.
        Dim reputationRank As TextCatalog.InnReputation = GetHotelRank()
        Dim diningComplaint As Integer = 0
        ' GetBathRank returns the Speed of the first Dining-theme facility. Higher grades start
        ' lower but add more per filled slot relative to kitchen capacity, and 15 − price × 10
        ' adds 5 at factor 1 but takes 15 at factor 3. Grade 1, capacity 5, three dishes, factor 1
        ' gives 40 + 18 + 5 = 63. Without a Dining facility no case matches and the chance stays
        ' 0.
        Select Case GetBathRank()
            Case 1
                orderChance = CInt(40 + Math.Ceiling(30 / GetKitchenCapacity() * CountLodgingsOnFloor(SceneRenderer.Finance.GetSeasonIndex())) + (15 - priceScale * 10))
                ' A dining grade below what the inn's rank expects cuts the chance by a multiple
                ' of the rank value and raises the dining complaint.
                If reputationRank = TextCatalog.InnReputation.Good Then
                    orderChance -= (reputationRank - 1) * 6
                    diningComplaint = 1
                ElseIf reputationRank >= TextCatalog.InnReputation.Fine Then
                    orderChance -= (reputationRank - 1) * 12
                    diningComplaint = 1
                End If
            Case 2
                orderChance = CInt(30 + Math.Ceiling(40 / GetKitchenCapacity() * CountLodgingsOnFloor(SceneRenderer.Finance.GetSeasonIndex())) + (15 - priceScale * 10))
                If reputationRank >= TextCatalog.InnReputation.Superior Then
                    orderChance -= (reputationRank - 1) * 14
                    diningComplaint = 1
                End If
            Case 3
                orderChance = CInt(20 + Math.Ceiling(50 / GetKitchenCapacity() * CountLodgingsOnFloor(SceneRenderer.Finance.GetSeasonIndex())) + (15 - priceScale * 10))
        End Select
        If diningComplaint = 1 Then
            SceneRenderer.AddReport(report, "hotel", "宿泊客は食堂のランクに不満です", True, "ffffff", 0, "", "")
        End If
        Dim bathComplaint As Integer = 0
        ' GetRestaurantRank returns the Speed of the first Bath-theme facility. bathComplaint 1
        ' reports that there is no bath and 2 that its grade is too low; the grade required rises
        ' with the reputation rank.
        Select Case GetRestaurantRank()
            Case 0
                If reputationRank = TextCatalog.InnReputation.Decent Then
                    bathComplaint = 1
                ElseIf reputationRank = TextCatalog.InnReputation.Respectable Then
                    bathComplaint = 1
                ElseIf reputationRank >= TextCatalog.InnReputation.Good Then
                    bathComplaint = 1
                End If
            Case 1
                If reputationRank >= TextCatalog.InnReputation.Good AndAlso reputationRank <= TextCatalog.InnReputation.Fine Then
                    bathComplaint = 2
                ElseIf reputationRank >= TextCatalog.InnReputation.Excellent Then
                    bathComplaint = 2
                End If
            Case 2
                If reputationRank >= TextCatalog.InnReputation.Superior Then
                    bathComplaint = 2
                End If
            Case 3
        End Select
        If bathComplaint = 1 Then
            SceneRenderer.AddReport(report, "hotel", "宿泊客は風呂がないので不満です", True, "ffffff", 0, "", "")
        ElseIf bathComplaint = 2 Then
            SceneRenderer.AddReport(report, "hotel", "宿泊客は風呂のランクに不満です", True, "ffffff", 0, "", "")
        End If
        ' Today's menu holds the dishes in the slots whose day index equals the season index. A
        ' dish in two slots appears twice, which doubles its weight in ChooseMenuDish's uniform
        ' pick.
        For Each lodging As StatSet In lodgings
            If lodging.SecondValue = SceneRenderer.Finance.GetSeasonIndex() AndAlso lodging.FourthValue > 0 Then
                Dim dish As DishData = SceneRenderer.Cities.FindScene(lodging.FourthValue)
                menu.Add(dish)
                totalDemand += dish.giu
            End If
            lodging = Nothing
        Next
        ' Cooking load; above 1, each served dish may be late. A total demand of 50 against
        ' cooking skill 20 gives 2.5.
        Dim demandRatio As Double = totalDemand / Math.Max(1, cookingSkill)
        Dim lateCount As Integer = 0
        Dim unhappyCount As Integer = 0
        If menu.Count > 0 Then
            ' Each guest keeps ordering until an order roll fails or their appetite (Score) runs
            ' out. The Do loop runs at least once, so a guest with no appetite still makes one
            ' roll.
            For Each guest As ResourceState In guests
                Dim finished As Boolean = False
                Dim ordered As New Collection
                Dim orderCount As Integer = 0
                Do
                    Dim dish As DishData = SceneRenderer.Cities.FindScene(ChooseMenuDish(menu))
                    Dim seasonTrait As Integer = 0
                    Select Case SceneRenderer.Finance.GetSeasonIndex()
                        Case 0
                            seasonTrait = dish.gix
                        Case 1
                            seasonTrait = dish.giy
                        Case 2
                            seasonTrait = dish.giz
                        Case 3
                            seasonTrait = dish.gja
                    End Select
                    ' An order succeeds when the roll is at most orderChance plus 8 per point of
                    ' the dish's season trait; 63 with trait 3 gives a threshold of 87.
                    If orderChance + seasonTrait * 8 >= GraphicsHelper.RandomRange(1, 100) Then
                        foodRevenue += dish.gis
                        ' ordered keeps a per-guest tally of dishes. A dish ordered a second time
                        ' still earns money but gives no preference bonus.
                        GraphicsHelpers.AddOrIncrementCount(ordered, dish.giq, 1)
                        Dim repeated As Boolean = False
                        For Each orderedEntry As ListItem In ordered
                            If CInt(orderedEntry.uo(0)) = dish.giq AndAlso CInt(orderedEntry.uo(1)) > 1 Then
                                repeated = True
                                Exit For
                            End If
                        Next
                        If Not repeated Then
                            ' For each of the guest's five preference slots that is set and equals
                            ' some material's gji, energy rises by 2, plus (trait − 2) × 3 when
                            ' the season trait is 3 or more. Trait 5 gives 2 + 9 = 11 per matching
                            ' slot.
                            For slot = 0 To 4
                                If guest(slot) > 0 Then
                                    For Each ingredientRecord As Material In materials
                                        If ingredientRecord.gji = guest(slot) Then
                                            guest.IncreaseEnergy(2)
                                            If seasonTrait < 3 Then
                                                Exit For
                                            End If
                                            guest.IncreaseEnergy((seasonTrait - 2) * 3)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' Each served dish adds one to its recipe's stock, which
                        ' UnlockRandomRecipe checks against 100 for dishes that need it, and the
                        ' dish's gjd is taken off the guest's appetite.
                        AddRecipeStock(dish.giq, 1)
                        guest.DecreaseScore(dish.gjd)
                        dishesServed += 1
                        orderCount += 1
                        ' A late order adds 1 to the guest's shield. The threshold is CInt(4 ×
                        ' ratio), so a ratio of 2.5 makes rolls below 10 late.
                        If demandRatio > 1 AndAlso GraphicsHelper.RandomRange(1, 100) < CInt(4 * demandRatio) Then
                            guest.IncreaseShield(1)
                            ordersLate = True
                            lateCount += 1
                        End If
                    Else
                        ' A failed roll ends the meal. A guest who ordered nothing gains shield
                        ' equal to a tenth of their room's Cooldown and counts as unhappy. The
                        ' room comes from FindCellIdByGroup, which returns 0 for an unknown guest,
                        ' leading FindCell to a blank record.
                        finished = True
                        Dim seat As PlayerProfile = FindCell(FindCellIdByGroup(guest.Rank), True)
                        Dim seatFacility As SummaryRecord = SceneRenderer.Cities.dxx(seat.Stamina)
                        If orderCount = 0 Then
                            guest.IncreaseShield(seatFacility.Cooldown \ 10)
                            unhappyCount += 1
                        End If
                    End If
                Loop While guest.Score > 0 AndAlso Not finished
                guest = Nothing
            Next
        Else
            GraphicsHelper.Log("No Menu", "", "", "", False, True)
        End If
        SceneRenderer.Finance.AddGold(foodRevenue)
        SceneRenderer.Finance.ApplyZoneEffect(TextCatalog.ReportItem.FoodRevenue, foodRevenue)
        SceneRenderer.Finance.ApplyZoneEffect(TextCatalog.ReportItem.DishesServed, dishesServed)
        If ordersLate Then
            SceneRenderer.AddReport(report, "hotel", "料理の注文が間に合いませんでした", True, "ffffff", 0, "", "")
        End If
        If unhappyCount > 0 Then
            SceneRenderer.AddReport(report, "hotel", unhappyCount & "人が料理の種類と質に不満です", True, "ffffff", 0, "", "")
        End If
        ' Hospitality is summed here but capped below by serviceCap, after the zone loop has added
        ' each zone's security weight to that cap.
        Dim hospitality As Integer = SumStaffSkill(TextCatalog.DutyType.Hospitality)
        Dim maintenance As Integer = SumStaffSkill(TextCatalog.DutyType.Maintenance)
        Dim serviceCap As Integer = 20
        ' Each zone turns maintenance skill into repair points: maintenance \ threshold whole
        ' repairs, plus one more, only when there are already at least two, with a chance equal to
        ' the remainder's share of the threshold. The threshold is never below 10, so the integer
        ' division cannot fail.
        For Each zone As CounterSet2 In zones
            Dim part As TextCatalog.InnPart = zone.First
            serviceCap += GetSecurityWeight(part, zone.Fourth, zone.Third, zone.Second)
            Dim threshold As Integer = GetRepairThreshold(part, zone.Fourth, zone.Third, zone.Second)
            Dim repairs As Integer = maintenance \ threshold
            Dim remainder As Integer = maintenance Mod threshold
            If repairs > 1 AndAlso Math.Ceiling(remainder / threshold * 100) >= GraphicsHelper.RandomRange(1, 100) Then
                repairs += 1
            End If
            zone.AddToSixth(repairs)
            ' Each 100 points of progress restore one durability point while Fifth is below 10. At
            ' 10 the progress is held at 100 instead of growing.
            If zone.Sixth >= 100 AndAlso zone.Fifth < 10 Then
                zone.SubtractFromSixth(100)
                zone.eqj(1)
                SceneRenderer.AddReport(report, "hotel", SceneRenderer.Guilds.InnPartText(zone.First) & "の耐久が回復しました(" & zone.Fifth & ")", True, "ffffff", 0, "", "")
            ElseIf zone.Sixth > 100 Then
                zone.Sixth = 100
            End If
            zone = Nothing
        Next
        Dim evaluationScore As Integer = 0
        Dim bathRank As Integer = GetRestaurantRank()
        Dim penalty As Integer = 0
        Dim gradeCounts(4) As Integer
        Dim bonusTotal As Integer = 0
        Dim gradeBonus(4) As Integer
        Dim ratingDivisor As Integer = 0
        ' Divisor for the top grade's bonus, from 8 at Difficulty 1 to 13 at 6. The Select covers
        ' those six values only.
        Select Case Difficulty
            Case 1
                ratingDivisor = 8
            Case 2
                ratingDivisor = 9
            Case 3
                ratingDivisor = 10
            Case 4
                ratingDivisor = 11
            Case 5
                ratingDivisor = 12
            Case 6
                ratingDivisor = 13
        End Select
        ' Hospitality is capped at serviceCap, which is 20 plus every zone's security weight (the
        ' same sum GetMaxZoneValue computes). Each guest is then compared with the whole capped
        ' value, not a share of it.
        If serviceCap < hospitality Then
            hospitality = serviceCap
        End If
        For Each cell As PlayerProfile In cells
            If cell.Rank > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                Dim guest As ResourceState = FindGuest(cell.Rank, True)
                ' Service demand comes from the occupation (Width), rank tier (Bonus), room theme
                ' (Luck) and room grade (Speed), plus 10 for each floor above the first.
                Dim demand As Integer = RollServiceDemand(guest.Width, guest.Bonus, facility.Luck, facility.Speed)
                demand += (cell.Experience - 1) * 10
                ' High prices raise demand. At price factor 2 the multiplier is 1 + 1/1.5, so a
                ' demand of 60 becomes 100.
                If priceScale > 1 Then
                    demand = CInt(Math.Ceiling(demand * (1 + (priceScale - 1) / 1.5)))
                End If
                ' Surplus hospitality becomes energy and a shortfall becomes shield, point for
                ' point.
                If hospitality >= demand Then
                    guest.IncreaseEnergy(hospitality - demand)
                Else
                    guest.IncreaseShield(demand - hospitality)
                End If
                ' Low prices please guests: at factor 0.5 a room with Cooldown 30 adds 15 energy.
                If priceScale < 1 Then
                    guest.IncreaseEnergy(CInt(Math.Ceiling(facility.Cooldown * (1 - priceScale))))
                End If
                ' The bath grade adds a tenth of Cooldown per grade level. The Select below adds
                ' shield when the bath is below what the inn's rank expects, in step with the bath
                ' complaint above.
                guest.IncreaseEnergy(CInt(facility.Cooldown / 10 * bathRank))
                Select Case bathRank
                    Case 0
                        If reputationRank = TextCatalog.InnReputation.Decent Then
                            guest.IncreaseShield(facility.Cooldown \ 4)
                        ElseIf reputationRank = TextCatalog.InnReputation.Respectable Then
                            guest.IncreaseShield(facility.Cooldown \ 3)
                        ElseIf reputationRank >= TextCatalog.InnReputation.Good Then
                            guest.IncreaseShield(facility.Cooldown \ 2)
                        End If
                    Case 1
                        If reputationRank = TextCatalog.InnReputation.Good OrElse reputationRank = TextCatalog.InnReputation.Fine Then
                            guest.IncreaseShield(facility.Cooldown \ 3)
                        ElseIf reputationRank >= TextCatalog.InnReputation.Excellent Then
                            guest.IncreaseShield(facility.Cooldown \ 2)
                        End If
                    Case 2
                        If reputationRank >= TextCatalog.InnReputation.Superior Then
                            guest.IncreaseShield(facility.Cooldown \ 2)
                        End If
                End Select
                ' Grades run from 0 (best) to 4 (worst), matching gradeNames. With Cooldown 40 and
                ' divisor 8, energy 90 and shield 0 give margin 90 ≥ 80, so grade 0 and 40 \ 8 + 1
                ' = 6 points. Energy 50 and shield 10 give margin 40 with shield ≤ 20, so grade 1
                ' and 2 points. When energy equals shield the guest falls to grade 3 or 4.
                Dim grade As Integer = 0
                If guest.Energy > guest.Shield Then
                    Dim margin As Integer = guest.Energy - guest.Shield
                    If margin >= facility.Cooldown * 2 AndAlso guest.Shield = 0 Then
                        grade = 0
                        evaluationScore += facility.Cooldown \ ratingDivisor + 1
                    ElseIf margin >= facility.Cooldown \ 1 AndAlso guest.Shield <= facility.Cooldown \ 2 Then
                        evaluationScore += 2
                        grade = 1
                    Else
                        evaluationScore += 1
                        grade = 2
                    End If
                ElseIf guest.Shield >= facility.Cooldown * 1.5 Then
                    grade = 4
                    penalty += facility.Cooldown \ 10
                Else
                    grade = 3
                    penalty += 1
                End If
                ' Reserve keeps the grade for GetCellIconName. gradeBonus weights each grade by
                ' the guest's rank tier for the reputation formula below.
                guest.Reserve = grade
                RecordFacilityRating(cell.Stamina, grade)
                gradeCounts(grade) += 1
                bonusTotal += guest.Bonus
                gradeBonus(grade) += guest.Bonus
            End If
            cell = Nothing
        Next
        Dim gradeNames() As String = {"最高", "良い", "普通", "悪い", "最悪"}
        For index = 0 To gradeCounts.Count - 1
            SceneRenderer.AddReport(report, "hotel", "評価　" & gradeNames(index), True, "ffffff", 0, "", gradeCounts(index) & "人")
        Next
        ' Penalties from grades 3 and 4 come off after all guests are scored, and the day's gain
        ' never goes below zero.
        evaluationScore -= penalty
        If evaluationScore < 0 Then
            evaluationScore = 0
        End If
        SceneRenderer.Finance.ApplyZoneEffect(TextCatalog.ReportItem.RatingGain, evaluationScore)
        Dim previousRank As TextCatalog.InnReputation = GetHotelRank()
        ' The rank is read before and after adding the points, so crossing a threshold is reported
        ' once. The cap from GetRankCap depends on the town's Vanity stat.
        AddRating(evaluationScore)
        Dim ratingCap As Integer = GetRankCap()
        If Rating > ratingCap Then
            Rating = ratingCap
            SceneRenderer.AddReport(report, "hotel", "宿屋の評価が上限に達しています", True, "ffffff", 0, "", "")
        End If
        Dim newRank As TextCatalog.InnReputation = GetHotelRank()
        If previousRank <> newRank Then
            SceneRenderer.AddReport(report, "hotel", "宿屋の評価が" & SceneRenderer.Guilds.InnReputationText(newRank) & "になりました", True, "ffffff", 0, "", "")
        End If
        ' Threat is the security requirement over the staff's security skill. This is floating
        ' division, so a zero security skill gives infinity, which always counts as above 1.
        Dim threatRatio As Double = CalculateSecurityLevel() / SumStaffSkill(TextCatalog.DutyType.Security)
        Dim securityRating As TextCatalog.Rating = SceneRenderer.Finance.gdg
        Dim intrusionChance As Integer = 10 - securityRating
        Dim intruded As Boolean = False
        ' Above 1, a roll against (10 − security rating) × threat decides whether one random tier
        ' or durability point is lost. The suspicious-figure report is made whenever threat is
        ' above 1, whether or not damage happened.
        If threatRatio > 1 AndAlso GraphicsHelper.RandomRange(1, 100, SceneRenderer.Finance.gdj + SceneRenderer.Finance.gct) <= intrusionChance * threatRatio Then
            ' Candidates cover every zone tier whose count is above 0. One is picked by a 1-based
            ' index, and the zone is then found again by part so that tier can be lowered.
            Dim candidates As New Collection
            For Each zone As CounterSet2 In zones
                If zone.Fourth > 0 Then
                    AddDamageCandidate(candidates, zone.First, TextCatalog.ServiceTier.Lower)
                End If
                If zone.Third > 0 Then
                    AddDamageCandidate(candidates, zone.First, TextCatalog.ServiceTier.Middle)
                End If
                If zone.Second > 0 Then
                    AddDamageCandidate(candidates, zone.First, TextCatalog.ServiceTier.Upper)
                End If
                If zone.Fifth > 0 Then
                    AddDamageCandidate(candidates, zone.First, TextCatalog.ServiceTier.Durability)
                End If
                zone = Nothing
            Next
            intruded = True
            If candidates.Count > 0 Then
                Dim target As ListItem = candidates(GraphicsHelper.RandomRange(1, candidates.Count, SceneRenderer.Finance.gdj + SceneRenderer.Finance.gct))
                For Each zone As CounterSet2 In zones
                    If zone.First = CInt(target.uo(0)) Then
                        Dim tier As TextCatalog.ServiceTier = CInt(target.uo(1))
                        Dim message As String = "警備の隙を突かれ" & SceneRenderer.Guilds.InnPartText(zone.First) & "の"
                        Select Case tier
                            Case TextCatalog.ServiceTier.Lower
                                zone.Fourth -= 1
                                message &= "下流にダメージ"
                            Case TextCatalog.ServiceTier.Middle
                                zone.Third -= 1
                                message &= "中流にダメージ"
                            Case TextCatalog.ServiceTier.Upper
                                zone.Second -= 1
                                message &= "上流にダメージ"
                            Case TextCatalog.ServiceTier.Durability
                                zone.Fifth -= 1
                                message &= "耐久にダメージ"
                        End Select
                        SceneRenderer.AddReport(report, "hotel", message, True, "ffffff", 0, "", "")
                        Exit For
                    End If
                    zone = Nothing
                Next
            End If
        ElseIf threatRatio > 1 Then
            intruded = True
        End If
        If intruded Then
            SceneRenderer.AddReport(report, "hotel", "宿屋の周囲に怪しい人影があります", True, "ffffff", 0, "", "")
        End If
        ' The change starts at −20 per dirty room, −10 per late order and −40 after an intrusion.
        ' Each grade then adds its weight × its share of the total rank tiers, rounded up per
        ' grade. Ten tier-1 guests, six graded 0 and four graded 1, give ceil(4.8) + ceil(0.8) =
        ' 6.
        Dim gradeWeights() As Integer = {8, 2, 0, -30, -60}
        Dim reputationChange As Integer = 0 - dirtyCount * 20 - lateCount * 10
        If intruded Then
            reputationChange -= 40
        End If
        If guests.Count > 0 Then
            For index = 0 To 4
                reputationChange = CInt(reputationChange + Math.Ceiling(gradeWeights(index) / bonusTotal * gradeBonus(index)))
            Next
            ' With fewer than 30 guests the whole change, penalties included, is scaled by guests
            ' / 30, so the 6 above becomes ceil(6 / 30 × 10) = 2. A day with no guests is a flat
            ' −100.
            If guests.Count < 30 Then
                reputationChange = CInt(Math.Ceiling(reputationChange / 30 * guests.Count))
            End If
        Else
            reputationChange = -100
        End If
        ' Reputation is clamped to 1..2000. The report shows the signed change and the offset from
        ' 1000.
        Reputation += reputationChange
        If Reputation > 2000 Then
            Reputation = 2000
        ElseIf Reputation < 1 Then
            Reputation = 1
        End If
        If reputationChange >= 0 Then
            SceneRenderer.AddReport(report, "hotel", "評判", True, "ffffff", 0, "+" & reputationChange, CStr(Reputation - 1000))
        Else
            SceneRenderer.AddReport(report, "hotel", "評判", True, "ffffff", 0, CStr(reputationChange), CStr(Reputation - 1000))
        End If
        ' Each assigned member gains 1 plus a random 0 to (aptitude + 1) \ 2 experience in every
        ' duty, and 3 more in the duty they lead. ApplyStaffLevelUps then turns the experience
        ' into levels.
        For duty = SceneRenderer.Guilds.DutyTypeMin() To SceneRenderer.Guilds.DutyTypeMax()
            For Each member As ExtendedInventory In staffMembers
                If member.IsHidden Then
                    SceneRenderer.Cities.FindBgm(member.First)
                    Dim aptitude As Integer = GetStaffAptitude(member.First, duty)
                    Dim gain As Integer = 1 + GraphicsHelper.RandomRange(0, (aptitude + 1) \ 2)
                    If Leader(duty) = member.First Then
                        gain += 3
                    End If
                    member.WriteSlot(duty, member.ReadSlot(duty) + gain)
                    ApplyStaffLevelUps(member.First, duty)
                End If
                member = Nothing
            Next
        Next
    End Sub
    ''' <summary>
    ''' End-of-day step: grows and harvests farm plots, unlocks facilities and staff whose
    ''' requirements are now met, and restocks the pantry.
    ''' </summary>
    Public Sub ProcessDailyEvents(ByVal report As Collection)
        For Each plot As ItemStatSet In gardenPlots
            ' Only plots whose SecondValue equals the Farm wing value and which hold a crop count
            ' down. Harvest fires when the countdown reaches 1, not 0, and yields 10 of the crop;
            ' a crop planted with countdown 6 is harvested on the fifth call.
            If plot.SecondValue = TextCatalog.BuildingWing.Farm AndAlso plot.ThirdValue > 0 Then
                plot.DecreaseFourthValue(1)
                If plot.FourthValue = 1 Then
                    SceneRenderer.AddReport(report, "hotel", "裏庭で" & GetItemName(plot.ThirdValue) & "を収穫しました", True, "ffffff", 0, "", "")
                    AddItemStock(plot.ThirdValue, 10)
                    plot.ThirdValue = 0
                    plot.FourthValue = 0
                End If
            End If
            plot = Nothing
        Next
        Dim unlockedFacilities As Integer = 0
        Dim facilityDefs As Collection = SceneRenderer.Cities.dwx()
        For Each facility As SummaryRecord In facilityDefs
            ' SetInstalled makes the facility appear in GetFacilityOptions. A facility already
            ' installed is skipped, so each unlock is reported once.
            If Not IsInstalled(facility.Code) AndAlso SceneRenderer.Finance.AreRequirementsMet(TextCatalog.HelpTopic.FacilityUnlock, facility.Code) Then
                SetInstalled(facility.Code, True)
                SceneRenderer.AddReport(report, "hotel", facility.Title & "が設置可能", True, "ffffff", 0, "", "")
                unlockedFacilities += 1
            End If
        Next
        Dim unlockedStaff As Integer = 0
        For Each member As ExtendedInventory In staffMembers
            ' Newly qualifying staff become hireable but are not assigned.
            If Not member.IsUnlocked AndAlso SceneRenderer.Finance.AreRequirementsMet(TextCatalog.HelpTopic.StaffUnlock, member.First) Then
                member.IsUnlocked = True
                unlockedStaff += 1
            End If
            member = Nothing
        Next
        ' The day's new stock of アイテム→購入 (nothing else restocks the pantry).
        RefreshPantry()
    End Sub
    ''' <summary>
    ''' Picks one dish id from the menu. When the menu has one entry, no dish has a season trait of
    ''' 1–5, or an even roll comes up (half the time), it picks uniformly among menu entries.
    ''' Otherwise it uses PickFavoringFirst over the ranked list.
    ''' </summary>
    Public Function ChooseMenuDish(ByVal menu As Collection) As Integer
        Dim chosen As Integer = 0
        Dim dishIds(menu.Count - 1) As Integer
        For index = 1 To menu.Count
            Dim menuDish As DishData = menu(index)
            dishIds(index - 1) = menuDish.giq
        Next
        GraphicsHelper.Shuffle(dishIds, 0)
        Dim ranked As New ArrayList
        ' Dishes with trait 5 are appended first, so the ranked list runs from the highest
        ' current-season trait down to 1. A trait of 0 or above 5 is never ranked.
        For trait = 5 To 1 Step -1
            For index = 0 To dishIds.Count - 1
                Dim dish As DishData = SceneRenderer.Cities.FindScene(dishIds(index))
                Dim traitValue As Integer = 0
                Select Case SceneRenderer.Finance.GetSeasonIndex()
                    Case 0
                        traitValue = dish.gix
                    Case 1
                        traitValue = dish.giy
                    Case 2
                        traitValue = dish.giz
                    Case 3
                        traitValue = dish.gja
                End Select
                If traitValue = trait Then
                    ' The dish id is written first and is read back as uo(0) when the ranked list
                    ' is used.
                    Dim entry As New ListItem(10, False)
                    entry.ftd = CStr(dishIds(index))
                    entry.ftd = CStr(traitValue)
                    ranked.Add(entry)
                End If
            Next
        Next
        ' The menu is 1-based, so RandomRange(1, menu.Count) covers every entry, and duplicate
        ' entries raise a dish's share.
        If menu.Count = 1 OrElse ranked.Count = 0 OrElse GraphicsHelper.RandomRange(1, 100) Mod 2 = 0 Then
            chosen = CType(menu(GraphicsHelper.RandomRange(1, menu.Count)), DishData).giq
        Else
            chosen = CInt(CType(ranked(GraphicsHelper.PickFavoringFirst(ranked.Count) - 1), ListItem).uo(0))
        End If
        Return chosen
    End Function
    ''' <summary>
    ''' Decides whether the room holding facilityId gets a guest today; if so it creates the guest
    ''' and returns its Rank, otherwise 0. dirtyFlag becomes 1 when the room turned dirty, which
    ''' also turns the guest away.
    ''' </summary>
    Private Function CheckInGuest(ByVal facilityId As Integer, ByVal cleaningLoad As Double, ByVal fame As Integer, ByVal stableLevel As Integer, ByVal chapelLevel As Integer, ByRef dirtyFlag As Integer) As Integer
        Dim guestId As Integer = 0
        dirtyFlag = 0
        Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(facilityId)
        Dim theme As TextCatalog.RoomTheme = facility.Luck
        Dim accepted As Boolean = True
        Dim occupation As Integer = 0
        Dim occupations As New Collection
        Dim femaleChance As Integer = 50
        Dim arrivalFactor As Double = 1
        ' Higher reputation lowers this factor: 1000 gives 1.0, 2000 gives 0.5 and 1 gives just
        ' under 1.5. It multiplies the chance of turning the guest away.
        Dim reputationFactor As Double = (2000 - Reputation) / 1000 / 2 + 0.5
        If reputationFactor > 1.5 Then
            reputationFactor = 1.5
        ElseIf reputationFactor < 0.5 Then
            reputationFactor = 0.5
        End If
        ' The arrival factor starts at 1 ± 0.2, and each theme shifts it further. It scales the
        ' same refusal chance, so themes with larger additions refuse guests more often.
        arrivalFactor += GraphicsHelper.RandomRange(-20, 20) / 100
        ' Each theme lists the occupations it can attract, and chapel and stable levels each give
        ' 20% per level of adding certain extra ones. A theme not listed here, such as Bath or
        ' Dining, never takes a guest.
        Select Case theme
            Case TextCatalog.RoomTheme.Basic
                GraphicsHelpers.AddOrIncrementCount(occupations, 3, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 7, 1)
                femaleChance = 30
                arrivalFactor += GraphicsHelper.RandomRange(-10, 10) / 100
            Case TextCatalog.RoomTheme.Rustic
                GraphicsHelpers.AddOrIncrementCount(occupations, 1, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 8, 1)
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 2, 1)
                End If
                femaleChance = 65
                arrivalFactor -= GraphicsHelper.RandomRange(0, 20) / 100
            Case TextCatalog.RoomTheme.Cozy
                GraphicsHelpers.AddOrIncrementCount(occupations, 6, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 9, 1)
                If stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 5, 1)
                End If
                femaleChance = 55
                arrivalFactor += GraphicsHelper.RandomRange(10, 30) / 100
            Case TextCatalog.RoomTheme.Refined
                GraphicsHelpers.AddOrIncrementCount(occupations, 3, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 1, 1)
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 2, 1)
                End If
                femaleChance = 80
                arrivalFactor += GraphicsHelper.RandomRange(20, 60) / 100
            Case TextCatalog.RoomTheme.Royal
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) AndAlso stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 4, 1)
                End If
                GraphicsHelpers.AddOrIncrementCount(occupations, 9, 1)
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 2, 1)
                End If
                arrivalFactor += GraphicsHelper.RandomRange(20, 120) / 100
            Case TextCatalog.RoomTheme.Noble
                If stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 5, 1)
                End If
                GraphicsHelpers.AddOrIncrementCount(occupations, 1, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 7, 1)
                femaleChance = 35
                arrivalFactor += GraphicsHelper.RandomRange(30, 90) / 100
            Case TextCatalog.RoomTheme.Artisan
                If stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 5, 1)
                End If
                GraphicsHelpers.AddOrIncrementCount(occupations, 3, 1)
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 2, 1)
                End If
                arrivalFactor -= GraphicsHelper.RandomRange(10, 50) / 100
            Case TextCatalog.RoomTheme.Tranquil
                GraphicsHelpers.AddOrIncrementCount(occupations, 1, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 6, 1)
                femaleChance = 75
                arrivalFactor += GraphicsHelper.RandomRange(0, 20) / 100
            Case TextCatalog.RoomTheme.Scholarly
                GraphicsHelpers.AddOrIncrementCount(occupations, 3, 1)
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) AndAlso stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 4, 1)
                End If
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 2, 1)
                End If
                femaleChance = 70
                arrivalFactor -= GraphicsHelper.RandomRange(0, 40) / 100
            Case TextCatalog.RoomTheme.Oriental
                If chapelLevel * 20 >= GraphicsHelper.RandomRange(1, 100) AndAlso stableLevel * 20 >= GraphicsHelper.RandomRange(1, 100) Then
                    GraphicsHelpers.AddOrIncrementCount(occupations, 4, 1)
                End If
                GraphicsHelpers.AddOrIncrementCount(occupations, 6, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 8, 1)
                femaleChance = 60
                arrivalFactor += GraphicsHelper.RandomRange(-20, 20) / 100
            Case TextCatalog.RoomTheme.Exotic
                GraphicsHelpers.AddOrIncrementCount(occupations, 9, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 8, 1)
                GraphicsHelpers.AddOrIncrementCount(occupations, 7, 1)
                femaleChance = 30
                arrivalFactor += GraphicsHelper.RandomRange(20, 80) / 100
            Case Else
                accepted = False
        End Select
        If accepted Then
            ' Dirt is possible only when the cleaning load is above 1. With Defense 16 and load
            ' 1.5 the chance is ceil(4 × 1.5) = 6.
            Dim dirtChance As Integer = CInt(Math.Ceiling(Math.Sqrt(facility.Defense) * cleaningLoad))
            If cleaningLoad > 1 AndAlso dirtChance >= GraphicsHelper.RandomRange(1, 100) Then
                accepted = False
                dirtyFlag = 1
            End If
            ' Refusal grows with the rank multiplier and price factor and shrinks as floors are
            ' added. Floor count 1, multiplier 3, price factor 1 and neutral arrival and
            ' reputation factors give CInt(31 × 2.3 × 1/3) = 24. The dirt result above does not
            ' skip this roll.
            Dim floorFactor As Integer = 32 - FloorCount * 1
            Dim rankFactor As Double = (1 + GetRankMultiplier()) / 2
            Dim priceFactor As Double = Math.Pow(GetScaleFactor(), 2) / 3
            If CInt(floorFactor * (0.3 + rankFactor) * (priceFactor / 1) * arrivalFactor * reputationFactor) > GraphicsHelper.RandomRange(1, 100) Then
                accepted = False
            End If
        End If
        ' The occupation is a uniform pick among the collected occupation entries, read back by
        ' uo(0).
        If accepted AndAlso occupations.Count > 0 Then
            occupation = CInt(CType(occupations(GraphicsHelper.RandomRange(1, occupations.Count)), ListItem).uo(0))
            Dim key As String = "体験版　王国裏街道の宿場街"
            Dim guest As New ResourceState(key)
            With guest
                ' Rank is the guest id and Width the occupation. Height is the gender, 1 with
                ' femaleChance percent, Depth an age group from 1 to 4, and Bonus a rank tier
                ' chosen from the room grade.
                .Rank = guests.Count + 1
                .Width = occupation
                .Height = 0
                If GraphicsHelper.RandomRange(1, 100) <= femaleChance Then
                    .Height = 1
                End If
                .Depth = GraphicsHelper.RandomRange(1, 4)
                ' Grade 1 rooms always get tier 1, and grade 2 rooms get tier 2 with a chance of
                ' 20 plus a fame-based roll. Grade 3 rooms test one roll first for tier 3, then
                ' for tier 2. A room grade outside 1–3 leaves Bonus at its default.
                If facility.Speed = 1 Then
                    .Bonus = 1
                ElseIf facility.Speed = 2 Then
                    If GraphicsHelper.RandomRange(1, 100) <= 20 + GraphicsHelper.RandomRange(fame \ 2, fame) Then
                        .Bonus = 2
                    Else
                        .Bonus = 1
                    End If
                ElseIf facility.Speed = 3 Then
                    Dim roll As Integer = GraphicsHelper.RandomRange(1, 100)
                    If roll <= 10 + GraphicsHelper.RandomRange(fame \ 3, fame \ 2) Then
                        .Bonus = 3
                    ElseIf roll <= 20 + GraphicsHelper.RandomRange(fame \ 2, fame) Then
                        .Bonus = 2
                    Else
                        .Bonus = 1
                    End If
                End If
                .Score = CalculateAppetite(.Width, .Height, .Depth, .Bonus)
                Dim preferences As Collection = BuildPreferences(.Width, .Height, .Depth, .Bonus)
                ' Two to five preferences, capped at the number of distinct ids BuildPreferences
                ' produced, are copied from the shuffled ids into the guest's slots.
                Dim preferenceCount As Integer = GraphicsHelper.RandomRange(2, 5)
                If preferenceCount > preferences.Count Then
                    preferenceCount = preferences.Count
                End If
                Dim preferenceIds(preferences.Count - 1) As Integer
                For index = 1 To preferences.Count
                    Dim entry As ListItem = preferences(index)
                    preferenceIds(index - 1) = CInt(entry.uo(0))
                Next
                Dim shuffled() As Integer = GraphicsHelper.Shuffle(preferenceIds, 0)
                For index = 0 To preferenceCount - 1
                    guest(index) = shuffled(index)
                Next
                ' Counts the arrival in the occupation/tier/gender tally.
                AddCropStock(guest.Width, guest.Bonus, guest.Height, 1)
            End With
            guestId = guest.Rank
            guests.Add(guest, "ID" & guest.Rank)
        End If
        Return guestId
    End Function
    ''' <summary>
    ''' Appetite is 30 times a factor: 1 plus an occupation roll in tenths, plus 0.2–0.6 for men,
    ''' then ×6 for Aristocrat and ×3 for Gentry. A male soldier rolling 1.2 and 0.4 as Gentry gets
    ''' 30 × 2.6 × 3 = 234.
    ''' </summary>
    Private Function CalculateAppetite(ByVal occupation As TextCatalog.Occupation, ByVal gender As TextCatalog.Gender, ByVal ageGroup As TextCatalog.AgeGroup, ByVal rankTier As TextCatalog.RankTier) As Integer
        Dim appetite As Integer = 30
        Dim factor As Double = 1
        Select Case occupation
            Case TextCatalog.Occupation.Laborer
                factor += GraphicsHelper.RandomRange(2, 10) / 10
            Case TextCatalog.Occupation.Adventurer
                factor += GraphicsHelper.RandomRange(4, 12) / 10
            Case TextCatalog.Occupation.Soldier
                factor += GraphicsHelper.RandomRange(6, 18) / 10
            Case TextCatalog.Occupation.Scholar
                factor += GraphicsHelper.RandomRange(0, 3) / 10
            Case TextCatalog.Occupation.Sailor
                factor += GraphicsHelper.RandomRange(4, 8) / 10
            Case TextCatalog.Occupation.Craftsman
                factor += GraphicsHelper.RandomRange(3, 9) / 10
            Case TextCatalog.Occupation.Merchant
                factor += GraphicsHelper.RandomRange(1, 11) / 10
            Case TextCatalog.Occupation.Farmer
                factor += GraphicsHelper.RandomRange(1, 5) / 10
            Case TextCatalog.Occupation.Hunter
                factor += GraphicsHelper.RandomRange(3, 7) / 10
        End Select
        If gender = TextCatalog.Gender.Male Then
            factor += GraphicsHelper.RandomRange(2, 6) / 10
        End If
        If rankTier = TextCatalog.RankTier.Aristocrat Then
            factor *= 6
        ElseIf rankTier = TextCatalog.RankTier.Gentry Then
            factor *= 3
        End If
        appetite = CInt(appetite * factor)
        Return appetite
    End Function
    ''' <summary>
    ''' Gathers preference ids through AddOrIncrementCount, where a repeated id stays one entry with
    ''' a raised count, so Count is the number of distinct ids. Season, gender, age and occupation
    ''' add fixed ids, then three random dish-trait ids are added, or five to seven when three or
    ''' fewer distinct ids were collected.
    ''' </summary>
    Private Function BuildPreferences(ByVal occupation As TextCatalog.Occupation, ByVal gender As TextCatalog.Gender, ByVal ageGroup As TextCatalog.AgeGroup, ByVal rankTier As TextCatalog.RankTier) As Collection
        Dim preferences As New Collection
        If SceneRenderer.Finance.GetSeasonIndex() = 1 Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 4, 1)
        ElseIf SceneRenderer.Finance.GetSeasonIndex() = 3 Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 2, 1)
            GraphicsHelpers.AddOrIncrementCount(preferences, 13, 1)
        End If
        If gender = TextCatalog.Gender.Female OrElse ageGroup = TextCatalog.AgeGroup.Child Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 1, 1)
            GraphicsHelpers.AddOrIncrementCount(preferences, 9, 1)
        End If
        If occupation = TextCatalog.Occupation.Laborer OrElse (ageGroup <> TextCatalog.AgeGroup.Child AndAlso gender = TextCatalog.Gender.Male) Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 24, 1)
            GraphicsHelpers.AddOrIncrementCount(preferences, 6, 1)
            GraphicsHelpers.AddOrIncrementCount(preferences, 8, 1)
        End If
        If gender = TextCatalog.Gender.Female AndAlso ageGroup <> TextCatalog.AgeGroup.Child Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 5, 1)
            GraphicsHelpers.AddOrIncrementCount(preferences, 7, 1)
        End If
        If ageGroup = TextCatalog.AgeGroup.Child OrElse ageGroup = TextCatalog.AgeGroup.Elder Then
            GraphicsHelpers.AddOrIncrementCount(preferences, 10, 1)
        End If
        Select Case occupation
            Case TextCatalog.Occupation.Scholar
                GraphicsHelpers.AddOrIncrementCount(preferences, 23, 1)
            Case TextCatalog.Occupation.Soldier
                GraphicsHelpers.AddOrIncrementCount(preferences, 10, 1)
            Case TextCatalog.Occupation.Laborer
                GraphicsHelpers.AddOrIncrementCount(preferences, 18, 1)
            Case TextCatalog.Occupation.Adventurer
                GraphicsHelpers.AddOrIncrementCount(preferences, 25, 1)
            Case TextCatalog.Occupation.Sailor
                GraphicsHelpers.AddOrIncrementCount(preferences, 16, 1)
            Case TextCatalog.Occupation.Craftsman
                GraphicsHelpers.AddOrIncrementCount(preferences, 17, 1)
            Case TextCatalog.Occupation.Merchant
                GraphicsHelpers.AddOrIncrementCount(preferences, 19, 1)
            Case TextCatalog.Occupation.Farmer
                GraphicsHelpers.AddOrIncrementCount(preferences, 22, 1)
            Case TextCatalog.Occupation.Hunter
                GraphicsHelpers.AddOrIncrementCount(preferences, 26, 1)
        End Select
        Dim extraCount As Integer = 3
        If preferences.Count <= 3 Then
            extraCount += GraphicsHelper.RandomRange(2, 4)
        End If
        For index = 1 To extraCount
            GraphicsHelpers.AddOrIncrementCount(preferences, GraphicsHelper.RandomRange(SceneRenderer.Guilds.DishTraitMin(), SceneRenderer.Guilds.DishTraitMax()), 1)
        Next
        Return preferences
    End Function
    ''' <summary>
    ''' Each candidate carries the part id and then the tier, which SimulateDay reads back as uo(0)
    ''' and uo(1).
    ''' </summary>
    Private Sub AddDamageCandidate(ByVal candidates As Collection, ByVal partId As Integer, ByVal tier As TextCatalog.ServiceTier)
        Dim candidate As New ListItem(5, False)
        candidate.ftd = CStr(partId)
        candidate.ftd = CStr(CInt(tier))
        candidates.Add(candidate)
    End Sub
    ''' <summary>
    ''' Weight per inn part, shared by the repair threshold and the security weight; any other part
    ''' counts as 1.
    ''' </summary>
    Private Function GetPartWeight(ByVal part As TextCatalog.InnPart) As Integer
        GetPartWeight = 1
        Select Case part
            Case TextCatalog.InnPart.Backyard
                GetPartWeight = 1
            Case TextCatalog.InnPart.Courtyard
                GetPartWeight = 2
            Case TextCatalog.InnPart.Wall
                GetPartWeight = 4
            Case TextCatalog.InnPart.Gate
                GetPartWeight = 5
            Case TextCatalog.InnPart.Lobby
                GetPartWeight = 3
        End Select
    End Function
    ''' <summary>
    ''' Repair points needed per repair: weight² × 10, plus 9 × weight × (2 per lower, 4 per middle
    ''' and 6 per upper tier), plus (weight − 1)³ / 2 × 10. An empty weight-1 zone needs 10; a
    ''' weight-5 zone with one lower tier needs 250 + 90 + 320 = 660.
    ''' </summary>
    Private Function GetRepairThreshold(ByVal part As TextCatalog.InnPart, ByVal lower As Integer, ByVal middle As Integer, ByVal upper As Integer) As Integer
        Dim weight = GetPartWeight(part)
        GetRepairThreshold = CInt(Math.Pow(weight, 2) * 10 + (lower * 2 + middle * 4 + upper * 6) * 9.0 * weight + Math.Pow(weight - 1, 3) / 2 * 10)
    End Function
    ''' <summary>
    ''' Service capacity a zone adds: tier counts weighted 1, 3 and 6, times (3 × weight + 2) × 2. A
    ''' weight-5 zone with one upper tier adds 6 × 17 × 2 = 204.
    ''' </summary>
    Private Function GetSecurityWeight(ByVal part As TextCatalog.InnPart, ByVal lower As Integer, ByVal middle As Integer, ByVal upper As Integer) As Integer
        Dim weight = GetPartWeight(part)
        GetSecurityWeight = (lower + middle * 3 + upper * 6) * (weight * 3 + 2) * 2
    End Function
    ''' <summary>
    ''' The same 20-plus-weights sum that caps hospitality in SimulateDay, computed over the part
    ''' range instead of the zone list.
    ''' </summary>
    Public Function GetMaxZoneValue() As Integer
        Dim total As Integer = 20
        For part = SceneRenderer.Guilds.InnPartMin() To SceneRenderer.Guilds.InnPartMax()
            Dim zone = FindZone(part, True)
            total += GetSecurityWeight(part, zone.Fourth, zone.Third, zone.Second)
        Next
        GetMaxZoneValue = total
    End Function
    ''' <summary>
    ''' Smallest repair threshold among the parts. Zero serves as "none yet", which works because
    ''' every threshold is at least 10.
    ''' </summary>
    Public Function GetMinZoneCost() As Integer
        Dim lowest As Integer = 0
        For part = SceneRenderer.Guilds.InnPartMin() To SceneRenderer.Guilds.InnPartMax()
            Dim zone = FindZone(part, True)
            Dim threshold = GetRepairThreshold(part, zone.Fourth, zone.Third, zone.Second)
            If lowest = 0 OrElse threshold < lowest Then
                lowest = threshold
            End If
        Next
        GetMinZoneCost = lowest
    End Function
    ''' <summary>
    ''' Adds amount to the matching tally. A new tally starts at 1 whatever amount is passed, and
    ''' its id is the list size plus 1.
    ''' </summary>
    Public Sub AddCropStock(ByVal occupation As TextCatalog.Occupation, ByVal rankTier As TextCatalog.RankTier, ByVal gender As Integer, Optional ByVal amount As Integer = 1)
        Dim exists As Boolean = False
        For Each crop As InventoryRecord In crops
            If crop.Third = occupation AndAlso crop.Fourth = rankTier AndAlso crop.Fifth = gender Then
                crop.axn(amount)
                exists = True
                Exit For
            End If
            crop = Nothing
        Next
        If exists = False Then
            Dim key As String = "体験版　王国裏街道の宿場街"
            Dim crop As New InventoryRecord(key)
            crop.First = crops.Count + 1
            crop.Third = occupation
            crop.Fourth = rankTier
            crop.Fifth = gender
            crop.Second = 1
            crops.Add(crop, "ID" & crop.First)
        End If
    End Sub
    ''' <summary>
    ''' One entry per occupation id in the Guilds range.
    ''' </summary>
    Public Function GetRangeOptions() As ArrayList
        Dim options As New ArrayList
        For occupation = SceneRenderer.Guilds.OccupationMin() To SceneRenderer.Guilds.OccupationMax()
            Dim entry As New ListItem(10, False)
            entry.ftd = CStr(occupation)
            options.Add(entry)
        Next
        GetRangeOptions = options
    End Function
    ''' <summary>
    ''' Count for one occupation, tier and gender combination, 0 if never seen.
    ''' </summary>
    Public Function GetCropYield(ByVal occupation As TextCatalog.Occupation, ByVal rankTier As TextCatalog.RankTier, ByVal gender As Integer) As Integer
        Dim amount As Integer = 0
        For Each crop As InventoryRecord In crops
            If crop.Third = occupation AndAlso crop.Fourth = rankTier AndAlso crop.Fifth = gender Then
                amount = crop.Second
                Exit For
            End If
            crop = Nothing
        Next
        GetCropYield = amount
    End Function
    ''' <summary>
    ''' Same count with both genders added together.
    ''' </summary>
    Public Function SumCropYield(ByVal occupation As TextCatalog.Occupation, ByVal rankTier As TextCatalog.RankTier) As Integer
        Dim total As Integer = 0
        For Each crop As InventoryRecord In crops
            If crop.Third = occupation AndAlso crop.Fourth = rankTier Then
                total += crop.Second
            End If
            crop = Nothing
        Next
        SumCropYield = total
    End Function
    Public Sub LogCrops()
        For Each crop As InventoryRecord In crops
            GraphicsHelper.Log(CStr(crop.Third), CStr(crop.Fourth), CStr(crop.Fifth), CStr(crop.Second), False, True)
        Next
    End Sub
    ''' <summary>
    ''' Price factor from Difficulty read as a PriceLevel: 0.5, 0.8, 1, 1.5, 2 or 3. Any other value
    ''' returns 0, because factor starts at 0 and replaces result.
    ''' </summary>
    Public Function GetScaleFactor() As Double
        Dim result As Double = 1
        Dim level As TextCatalog.PriceLevel = Difficulty
        Dim factor As Double = 0
        Select Case level
            Case TextCatalog.PriceLevel.VeryLow
                factor = 0.5
            Case TextCatalog.PriceLevel.Low
                factor = 0.8
            Case TextCatalog.PriceLevel.Normal
                factor = 1
            Case TextCatalog.PriceLevel.High
                factor = 1.5
            Case TextCatalog.PriceLevel.VeryHigh
                factor = 2
            Case TextCatalog.PriceLevel.TopLuxury
                factor = 3
        End Select
        result = factor
        Return result
    End Function
    ''' <summary>
    ''' Same table for an explicit level, the one the dly alias exposes.
    ''' </summary>
    Public Function GetScaleFactor(ByVal level As TextCatalog.PriceLevel) As Double
        Dim result As Double = 1
        Dim factor As Double = 0
        Dim selected As TextCatalog.PriceLevel = level
        Select Case selected
            Case TextCatalog.PriceLevel.VeryLow
                factor = 0.5
            Case TextCatalog.PriceLevel.Low
                factor = 0.8
            Case TextCatalog.PriceLevel.Normal
                factor = 1
            Case TextCatalog.PriceLevel.High
                factor = 1.5
            Case TextCatalog.PriceLevel.VeryHigh
                factor = 2
            Case TextCatalog.PriceLevel.TopLuxury
                factor = 3
        End Select
        result = factor
        Return result
    End Function
    ''' <summary>
    ''' Buckets Rating into thirteen ranks; for example, 800 is Modest and 5001 is Respectable.
    ''' Anything above 2,000,000 is Mythic.
    ''' </summary>
    Public Function GetHotelRank() As TextCatalog.InnReputation
        Dim rank As TextCatalog.InnReputation
        Select Case Rating
            Case Is <= 50
                rank = TextCatalog.InnReputation.Shabby
            Case 51 To 250
                rank = TextCatalog.InnReputation.Humble
            Case 251 To 1000
                rank = TextCatalog.InnReputation.Modest
            Case 1001 To 5000
                rank = TextCatalog.InnReputation.Decent
            Case 5001 To 15000
                rank = TextCatalog.InnReputation.Respectable
            Case 15001 To 30000
                rank = TextCatalog.InnReputation.Good
            Case 30001 To 60000
                rank = TextCatalog.InnReputation.Fine
            Case 60001 To 100000
                rank = TextCatalog.InnReputation.Excellent
            Case 100001 To 200000
                rank = TextCatalog.InnReputation.Superior
            Case 200001 To 400000
                rank = TextCatalog.InnReputation.Famous
            Case 400001 To 1000000
                rank = TextCatalog.InnReputation.Renowned
            Case 1000001 To 2000000
                rank = TextCatalog.InnReputation.Legendary
            Case Else
                rank = TextCatalog.InnReputation.Mythic
        End Select
        Return rank
    End Function
    ''' <summary>
    ''' Rating ceiling chosen by the town's Vanity stat, 0 to 11. A stat of 12 or more allows
    ''' 9,999,999, above every rank threshold.
    ''' </summary>
    Public Function GetRankCap() As Integer
        Dim cap As Integer = 0
        Select Case SceneRenderer.Progress.dsm(TextCatalog.TownStat.Vanity, False) '見栄
            Case 0
                cap = 800
            Case 1
                cap = 4000
            Case 2
                cap = 13000
            Case 3
                cap = 27000
            Case 4
                cap = 55000
            Case 5
                cap = 90000
            Case 6
                cap = 180000
            Case 7
                cap = 350000
            Case 8
                cap = 550000
            Case 9
                cap = 800000
            Case 10
                cap = 1300000
            Case 11
                cap = 1800000
            Case Else
                cap = 9999999
        End Select
        Return cap
    End Function
    ''' <summary>
    ''' Falls from 3 at Shabby to 0.4 at Mythic. CheckInGuest feeds it into the refusal chance, so
    ''' low ranks turn guests away more often.
    ''' </summary>
    Public Function GetRankMultiplier() As Double
        Dim result As Double
        Dim multiplier As Double = 0
        Select Case GetHotelRank()
            Case TextCatalog.InnReputation.Shabby
                multiplier = 3
            Case TextCatalog.InnReputation.Humble
                multiplier = 2.7
            Case TextCatalog.InnReputation.Modest
                multiplier = 2.4
            Case TextCatalog.InnReputation.Decent
                multiplier = 2.2
            Case TextCatalog.InnReputation.Respectable
                multiplier = 2
            Case TextCatalog.InnReputation.Good
                multiplier = 1.8
            Case TextCatalog.InnReputation.Fine
                multiplier = 1.6
            Case TextCatalog.InnReputation.Excellent
                multiplier = 1.4
            Case TextCatalog.InnReputation.Superior
                multiplier = 1.2
            Case TextCatalog.InnReputation.Famous
                multiplier = 1
            Case TextCatalog.InnReputation.Renowned
                multiplier = 0.8
            Case TextCatalog.InnReputation.Legendary
                multiplier = 0.6
            Case TextCatalog.InnReputation.Mythic
                multiplier = 0.4
        End Select
        result = multiplier
        Return result
    End Function
    ''' <summary>
    ''' Maps a score to five evaluation words, with thresholds at 300, 800, 1400 and 1800; a score
    ''' of exactly 1400 counts as Good.
    ''' </summary>
    Public Function GetPriceTierName(ByVal score As Integer) As String
        Dim name As String = ""
        Select Case score
            Case Is >= 1800
                name = SceneRenderer.Guilds.EvaluationText(TextCatalog.Evaluation.Excellent)
            Case Is >= 1400
                name = SceneRenderer.Guilds.EvaluationText(TextCatalog.Evaluation.Good)
            Case Is >= 800
                name = SceneRenderer.Guilds.EvaluationText(TextCatalog.Evaluation.Average)
            Case Is >= 300
                name = SceneRenderer.Guilds.EvaluationText(TextCatalog.Evaluation.Poor)
            Case Else
                name = SceneRenderer.Guilds.EvaluationText(TextCatalog.Evaluation.Terrible)
        End Select
        Return name
    End Function
    ''' <summary>
    ''' Demand = ceil(occupation roll × (4 − rank multiplier) × 2/3 × theme factor × quality
    ''' multiplier). Quality gives ×3 for Premium or ×2 for Fine, and the two top rank tiers add 0.4
    ''' or 0.2. A merchant rolling 60 in a Fine Basic room, Gentry, multiplier 3: 60 × 2/3 × 2/3 ×
    ''' 2.2 ≈ 58.7, so 59. The multiplier comes from SceneRenderer.Facilities.
    ''' </summary>
    Private Function RollServiceDemand(ByVal occupation As TextCatalog.Occupation, ByVal rankTier As TextCatalog.RankTier, ByVal theme As TextCatalog.RoomTheme, ByVal quality As TextCatalog.ItemQuality) As Integer
        Dim demand As Integer = 0
        Dim baseValue As Integer = 0
        Dim multiplier As Double = 1
        Select Case occupation
            Case TextCatalog.Occupation.Farmer
                baseValue = GraphicsHelper.RandomRange(20, 50)
            Case TextCatalog.Occupation.Merchant
                baseValue = GraphicsHelper.RandomRange(40, 95)
            Case TextCatalog.Occupation.Laborer
                baseValue = GraphicsHelper.RandomRange(15, 60)
            Case TextCatalog.Occupation.Soldier
                baseValue = GraphicsHelper.RandomRange(75, 100)
            Case TextCatalog.Occupation.Adventurer
                baseValue = GraphicsHelper.RandomRange(65, 85)
            Case TextCatalog.Occupation.Craftsman
                baseValue = GraphicsHelper.RandomRange(30, 55)
            Case TextCatalog.Occupation.Scholar
                baseValue = GraphicsHelper.RandomRange(15, 40)
            Case TextCatalog.Occupation.Hunter
                baseValue = GraphicsHelper.RandomRange(50, 70)
            Case TextCatalog.Occupation.Sailor
                baseValue = GraphicsHelper.RandomRange(60, 80)
        End Select
        If quality = TextCatalog.ItemQuality.Premium Then
            multiplier = 3
        ElseIf quality = TextCatalog.ItemQuality.Fine Then
            multiplier = 2
        End If
        If rankTier = TextCatalog.RankTier.Aristocrat Then
            multiplier += 0.4
        ElseIf rankTier = TextCatalog.RankTier.Gentry Then
            multiplier += 0.2
        End If
        Dim levelFactor As Double = (4 - SceneRenderer.Facilities.GetRankMultiplier()) * 2 / 3
        levelFactor = levelFactor * GetThemeFactor(theme)
        demand = CInt(Math.Ceiling(baseValue * levelFactor * multiplier))
        RollServiceDemand = demand
    End Function
    ''' <summary>
    ''' Theme weight over 15, so Basic is 10/15 ≈ 0.67 and Royal 60/15 = 4. A theme not listed, such
    ''' as Bath or Dining, gives 0.
    ''' </summary>
    Private Function GetThemeFactor(ByVal theme As TextCatalog.RoomTheme) As Double
        Dim result As Double = 1
        Dim weight As Integer = 0
        Dim selected As TextCatalog.RoomTheme = theme
        Select Case selected
            Case TextCatalog.RoomTheme.Basic
                weight = 10
            Case TextCatalog.RoomTheme.Rustic
                weight = 14
            Case TextCatalog.RoomTheme.Refined
                weight = 18
            Case TextCatalog.RoomTheme.Cozy
                weight = 23
            Case TextCatalog.RoomTheme.Tranquil
                weight = 28
            Case TextCatalog.RoomTheme.Scholarly
                weight = 33
            Case TextCatalog.RoomTheme.Oriental
                weight = 38
            Case TextCatalog.RoomTheme.Exotic
                weight = 43
            Case TextCatalog.RoomTheme.Noble
                weight = 48
            Case TextCatalog.RoomTheme.Artisan
                weight = 54
            Case TextCatalog.RoomTheme.Royal
                weight = 60
        End Select
        result = weight / 15
        Return result
    End Function
    ''' <summary>
    ''' RollServiceDemand without the rank factor. Bound 0 or 1 pins the occupation roll to its
    ''' minimum or maximum, and any other bound keeps the random roll. ExportFoodReport uses it to
    ''' print demand ranges.
    ''' </summary>
    Private Function GetServiceDemandBound(ByVal occupation As TextCatalog.Occupation, ByVal rankTier As TextCatalog.RankTier, ByVal theme As TextCatalog.RoomTheme, ByVal quality As TextCatalog.ItemQuality, ByVal bound As Integer) As Integer
        Dim demand As Integer = 0
        Dim baseValue As Integer = 0
        Dim multiplier As Double = 1
        Select Case occupation
            Case TextCatalog.Occupation.Farmer
                baseValue = GraphicsHelper.RandomRange(20, 50)
                If bound = 0 Then
                    baseValue = 20
                ElseIf bound = 1 Then
                    baseValue = 50
                End If
            Case TextCatalog.Occupation.Merchant
                baseValue = GraphicsHelper.RandomRange(40, 95)
                If bound = 0 Then
                    baseValue = 40
                ElseIf bound = 1 Then
                    baseValue = 95
                End If
            Case TextCatalog.Occupation.Laborer
                baseValue = GraphicsHelper.RandomRange(15, 60)
                If bound = 0 Then
                    baseValue = 15
                ElseIf bound = 1 Then
                    baseValue = 60
                End If
            Case TextCatalog.Occupation.Soldier
                baseValue = GraphicsHelper.RandomRange(75, 100)
                If bound = 0 Then
                    baseValue = 75
                ElseIf bound = 1 Then
                    baseValue = 100
                End If
            Case TextCatalog.Occupation.Adventurer
                baseValue = GraphicsHelper.RandomRange(65, 85)
                If bound = 0 Then
                    baseValue = 65
                ElseIf bound = 1 Then
                    baseValue = 85
                End If
            Case TextCatalog.Occupation.Craftsman
                baseValue = GraphicsHelper.RandomRange(30, 55)
                If bound = 0 Then
                    baseValue = 30
                ElseIf bound = 1 Then
                    baseValue = 55
                End If
            Case TextCatalog.Occupation.Scholar
                baseValue = GraphicsHelper.RandomRange(15, 40)
                If bound = 0 Then
                    baseValue = 15
                ElseIf bound = 1 Then
                    baseValue = 40
                End If
            Case TextCatalog.Occupation.Hunter
                baseValue = GraphicsHelper.RandomRange(50, 70)
                If bound = 0 Then
                    baseValue = 50
                ElseIf bound = 1 Then
                    baseValue = 70
                End If
            Case TextCatalog.Occupation.Sailor
                baseValue = GraphicsHelper.RandomRange(60, 80)
                If bound = 0 Then
                    baseValue = 60
                ElseIf bound = 1 Then
                    baseValue = 80
                End If
        End Select
        If quality = TextCatalog.ItemQuality.Premium Then
            multiplier = 3
        ElseIf quality = TextCatalog.ItemQuality.Fine Then
            multiplier = 2
        End If
        If rankTier = TextCatalog.RankTier.Aristocrat Then
            multiplier += 0.4
        ElseIf rankTier = TextCatalog.RankTier.Gentry Then
            multiplier += 0.2
        End If
        Dim levelFactor As Double = 1
        levelFactor = levelFactor * GetThemeFactor(theme)
        demand = CInt(Math.Ceiling(baseValue * levelFactor * multiplier))
        GetServiceDemandBound = demand
    End Function
    ''' <summary>
    ''' For each theme, quality 1–3, each occupation the theme can attract and each tier up to the
    ''' quality, writes the minimum, maximum and mean demand, then copies the text to the clipboard.
    ''' Clipboard.SetText needs an STA thread.
    ''' </summary>
    Public Sub ExportFoodReport()
        Dim report As String = ""
        For themeId = SceneRenderer.Guilds.RoomThemeMin() To SceneRenderer.Guilds.RoomThemeMax()
            ' These lists repeat CheckInGuest's occupation choices, including the ones that need a
            ' chapel or stable roll, so the two have to be changed together.
            Dim occupations() As Integer
            Dim theme As TextCatalog.RoomTheme = themeId
            Select Case theme
                Case TextCatalog.RoomTheme.Basic
                    occupations = New Integer() {3, 7}
                Case TextCatalog.RoomTheme.Rustic
                    occupations = New Integer() {1, 8, 2}
                Case TextCatalog.RoomTheme.Cozy
                    occupations = New Integer() {6, 9, 5}
                Case TextCatalog.RoomTheme.Refined
                    occupations = New Integer() {3, 1, 2}
                Case TextCatalog.RoomTheme.Royal
                    occupations = New Integer() {4, 9, 2}
                Case TextCatalog.RoomTheme.Noble
                    occupations = New Integer() {5, 1, 7}
                Case TextCatalog.RoomTheme.Artisan
                    occupations = New Integer() {5, 3, 2}
                Case TextCatalog.RoomTheme.Tranquil
                    occupations = New Integer() {1, 6}
                Case TextCatalog.RoomTheme.Scholarly
                    occupations = New Integer() {3, 4, 2}
                Case TextCatalog.RoomTheme.Oriental
                    occupations = New Integer() {4, 6, 8}
                Case TextCatalog.RoomTheme.Exotic
                    occupations = New Integer() {9, 7, 8}
                ' A one-element array of 0 makes the occupations(0) > 0 test skip themes that take
                ' no guests.
                Case Else
                    occupations = New Integer(0) {}
            End Select
            If occupations(0) > 0 Then
                For quality = 1 To 3
                    For index = 0 To occupations.Count - 1
                        For tier = 1 To quality
                            Dim bounds(1) As Integer
                            For bound = 0 To 1
                                Dim demand = GetServiceDemandBound(occupations(index), tier, theme, quality, bound)
                                bounds(bound) = demand
                            Next
                            report = GraphicsHelper.AddLine(report, SceneRenderer.Guilds.RoomThemeText(theme) & " " & SceneRenderer.Guilds.ItemQualityText(quality) & " " & SceneRenderer.Guilds.OccupationText(occupations(index)) & " " & SceneRenderer.Guilds.RankTierText(tier) & " " & "最小値" & " = " & bounds(0) & " " & "最大値" & " = " & bounds(1) & " " & "平均値" & " = " & (bounds(0) + bounds(1)) / 2)
                        Next
                    Next
                Next
            End If
        Next
        Clipboard.SetText(report)
    End Sub
    ''' <summary>裏庭を1区画広げる (ExpandGarden)。CanExpandGarden で確かめてから呼ばれ、BuildFloor と同じくマナと費用を払う</summary>
    Public Sub dmh()
        ' The mana cost grows with the current plot count, read before AddGardenPlot adds the new
        ' plot.
        Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.ExpandGarden, gardenPlots.Count, 0, 0, 0)
        Dim moneyCost As Integer = GetGardenExpandCost()
        SceneRenderer.Finance.UseEnergy(manaCost)
        SceneRenderer.Finance.SpendGold(moneyCost)
        AddGardenPlot()
    End Sub
    ''' <summary>
    ''' The new plot gets id count + 1 and an empty SecondValue. Nothing here removes a single plot,
    ''' so the ids stay contiguous.
    ''' </summary>
    Private Sub AddGardenPlot()
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim plot As New ItemStatSet(key)
        plot.FirstValue = gardenPlots.Count + 1
        plot.SecondValue = 0
        gardenPlots.Add(plot, "ID" & plot.FirstValue)
    End Sub
    Public Function GetGardenPlotCount() As Integer
        Dim count As Integer = gardenPlots.Count
        Return count
    End Function
    ''' <summary>
    ''' True if any plot's SecondValue equals kind.
    ''' </summary>
    Public Function HasRoomKind(ByVal kind As TextCatalog.BuildingWing) As Boolean
        Dim found As Boolean = False
        For Each entry In gardenPlots
            If CType(entry, ItemStatSet).SecondValue = kind Then
                found = True
                Exit For
            End If
        Next
        Return found
    End Function
    ''' <summary>
    ''' Returns the live collection, so changes made through it alter the hotel's own plots.
    ''' </summary>
    Public Function GetGardenPlots() As Collection
        Dim result As Collection = gardenPlots
        Return result
    End Function
    ''' <summary>
    ''' Looks the plot up by key, so an unknown id makes the Collection indexer throw, unlike the
    ''' blank record FindGardenPlot returns.
    ''' </summary>
    Public Sub SetGardenPlotKind(ByVal plotId As Integer, ByVal kind As TextCatalog.BuildingWing)
        Dim plot As ItemStatSet = gardenPlots("ID" & plotId)
        plot.SecondValue = kind
    End Sub
    ''' <summary>
    ''' Raises the plot's level by one; an unknown id only changes a blank record.
    ''' </summary>
    Public Sub GrowGardenPlot(ByVal plotId As Integer)
        Try
            Dim plot As ItemStatSet = FindGardenPlot(plotId, True)
            plot.FifthValue += 1
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetActionTitle(ByVal action As TextCatalog.ActionType) As String
        Dim title As String = ""
        Select Case action
            Case TextCatalog.ActionType.ExpandGarden
            Case TextCatalog.ActionType.BuildRoom
            Case TextCatalog.ActionType.UpgradeRoom
            Case TextCatalog.ActionType.PlantCrop
        End Select
        GetActionTitle = title
    End Function
    ''' <summary>
    ''' Every blocking reason is added to message. If none was added, message becomes the
    ''' confirmation text with the mana and money costs and the result stays True.
    ''' </summary>
    Public Function CanExpandGarden(ByRef message As String) As Boolean
        CanExpandGarden = True
        message = ""
        If gardenPlots.Count = 15 Then
            GraphicsHelper.wb(message, "これ以上裏庭を拡張できません")
        End If
        Dim manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.ExpandGarden, gardenPlots.Count, 0, 0, 0)
        If manaCost > SceneRenderer.Finance.gcu Then
            GraphicsHelper.wb(message, "マナが足りません(必要マナ" & manaCost & ")")
        End If
        Dim moneyCost = GetGardenExpandCost()
        If moneyCost > SceneRenderer.Finance.gcs Then
            GraphicsHelper.wb(message, "お金が足りません(必要費用" & moneyCost & ")")
        End If
        If message = "" Then
            message = "裏庭を拡張しますか？" &
            vbCrLf & "消費マナ" & manaCost &
            vbCrLf & "費用" & moneyCost
        Else
            CanExpandGarden = False
        End If
    End Function
    ''' <summary>
    ''' (plots + 1)² × 500 plus city level² × 1000. Two plots at city level 3 cost 4,500 + 9,000 =
    ''' 13,500.
    ''' </summary>
    Private Function GetGardenExpandCost() As Integer
        Dim cost As Integer
        Dim cityCost As Integer = CInt(Math.Pow(SceneRenderer.GetCityLevel(), 2) * 1000)
        cost = CInt(Math.Pow(gardenPlots.Count + 1, 2) * 500 + cityCost)
        Return cost
    End Function
    ''' <summary>
    ''' A new ArrayList holding the same plot objects, regardless of action.
    ''' </summary>
    Public Function ListGardenPlots(ByVal action As TextCatalog.ActionType) As ArrayList
        Dim result As New ArrayList
        For Each plot As ItemStatSet In gardenPlots
            result.Add(plot)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Farms are offered whenever milestone 144 has been reached, with no limit on their number.
    ''' Any other kind is offered only if no plot already has it, and six kinds also need their own
    ''' milestone.
    ''' </summary>
    Public Function GetBuildableRooms(ByVal action As TextCatalog.ActionType) As Collection
        Dim definitions = SceneRenderer.Cities.DoorCollection()
        Dim result As New Collection
        For Each definition As FacilityInfo In definitions
            Dim info = definition
            Dim available As Boolean = False
            Dim kind As TextCatalog.BuildingWing = info.gjj
            Select Case kind
                Case TextCatalog.BuildingWing.Farm
                    If SceneRenderer.Finance.HasMilestone(144) Then
                        available = True
                    End If
                Case Else
                    available = Not HasRoomKind(kind)
                    If available Then
                        Select Case kind
                            Case TextCatalog.BuildingWing.Workshop
                                If SceneRenderer.Finance.HasMilestone(143) Then
                                Else
                                    available = False
                                End If
                            Case TextCatalog.BuildingWing.Chapel
                                If SceneRenderer.Finance.HasMilestone(146) Then
                                Else
                                    available = False
                                End If
                            Case TextCatalog.BuildingWing.Cellar
                                If SceneRenderer.Finance.HasMilestone(142) Then
                                Else
                                    available = False
                                End If
                            Case TextCatalog.BuildingWing.Stable
                                If SceneRenderer.Finance.HasMilestone(145) Then
                                Else
                                    available = False
                                End If
                            Case TextCatalog.BuildingWing.Restroom
                                If SceneRenderer.Finance.HasMilestone(147) Then
                                Else
                                    available = False
                                End If
                            Case TextCatalog.BuildingWing.TrainingHall
                                If SceneRenderer.Finance.HasMilestone(161) Then
                                Else
                                    available = False
                                End If
                        End Select
                    End If
            End Select
            If available Then
                result.Add(definition)
            End If
        Next
        GetBuildableRooms = result
    End Function
    ''' <summary>裏庭適用</summary>
    Public Sub BuildRoom(ByVal plotId As Integer, ByVal facilityId As Integer)
        Dim plot As ItemStatSet = FindGardenPlot(plotId, True)
        Dim info As FacilityInfo = SceneRenderer.Cities.FindDoor(facilityId)
        ' Money comes from the definition's gjl and mana from ComputeActionCost. If either is
        ' short, the call does nothing and reports nothing.
        Dim moneyCost As Integer = info.gjl
        Dim manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.BuildRoom, info.gjj, 0, 0, 0)
        If SceneRenderer.Finance.gcs >= moneyCost AndAlso SceneRenderer.Finance.gcu >= manaCost Then
            SceneRenderer.Finance.SpendGold(moneyCost)
            SceneRenderer.Finance.UseEnergy(manaCost)
            ' The plot is set to the facility id and starts at level 1.
            plot.SecondValue = facilityId
            plot.FifthValue = 1
        End If
    End Sub
    ''' <summary>裏庭適用</summary>
    Public Sub UpgradeGardenPlot(ByVal plotId As Integer)
        Dim plot As ItemStatSet = FindGardenPlot(plotId, True)
        Dim info As FacilityInfo = SceneRenderer.Cities.FindDoor(plot.SecondValue)
        ' The cost uses the current level, so upgrading a level-1 plot costs
        ' GetRoomUpgradeCost(kind, 1).
        Dim moneyCost = GetRoomUpgradeCost(plot.SecondValue, plot.FifthValue)
        Dim manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.UpgradeRoom, info.gjj, plot.FifthValue, 0, 0)
        If SceneRenderer.Finance.gcs >= moneyCost AndAlso SceneRenderer.Finance.gcu >= manaCost Then
            SceneRenderer.Finance.SpendGold(moneyCost)
            SceneRenderer.Finance.UseEnergy(manaCost)
            plot.FifthValue += 1
        End If
    End Sub
    ''' <summary>
    ''' Planting pays the crop's gjt from Reserve plus mana; money is not checked. FourthValue gets
    ''' the countdown that ProcessDailyEvents lowers each day.
    ''' </summary>
    Public Sub PlantCrop(ByVal plotId As Integer, ByVal cropId As Integer)
        Dim plot As ItemStatSet = FindGardenPlot(plotId, True)
        Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(cropId)
        Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.PlantCrop, crop.gjs, 0, 0, 0)
        If Reserve >= crop.gjt AndAlso SceneRenderer.Finance.gcu >= manaCost Then
            SceneRenderer.Finance.UseEnergy(manaCost)
            plot.ThirdValue = cropId
            plot.FourthValue = GetCropHarvestTime(cropId)
            SpendReserve(crop.gjt)
        End If
    End Sub

    ''' <summary>
    ''' Base gjm × (level + 1)^(2 + level / 5), rounded by RoundDigits with 3 below 100,000 and 4
    ''' from there up. Level 1 multiplies the base by 2^2.2 ≈ 4.59.
    ''' </summary>
    Public Function GetRoomUpgradeCost(ByVal kind As TextCatalog.BuildingWing, ByVal level As Integer) As Integer
        Dim cost As Integer = 0
        Dim rawCost As Integer = CInt(SceneRenderer.Cities.FindDoor(kind).gjm * Math.Pow(level + 1, 2 + level / 5))
        If rawCost < 100000 Then
            cost = GraphicsHelper.RoundDigits(rawCost, 3)
        ElseIf rawCost >= 100000 Then
            cost = GraphicsHelper.RoundDigits(rawCost, 4)
        End If
        Return cost
    End Function
    ''' <summary>
    ''' Three days plus three per crop tier gjs, so tier 1 gives 6.
    ''' </summary>
    Public Function GetCropHarvestTime(ByVal cropId As Integer) As Integer
        Dim days As Integer
        Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(cropId)
        days = 3 + crop.gjs * 3

        Return days
    End Function
    ''' <summary>
    ''' Level of the first plot whose facility's gjj kind equals kind, 0 if none. Empty plots are
    ''' skipped, so FindDoor is never asked for id 0.
    ''' </summary>
    Public Function GetRoomLevel(ByVal kind As TextCatalog.BuildingWing) As Integer
        Dim level As Integer = 0
        For Each plot As ItemStatSet In gardenPlots
            If plot.SecondValue > 0 AndAlso SceneRenderer.Cities.FindDoor(plot.SecondValue).gjj = kind Then
                level = plot.FifthValue
                Exit For
            End If
            plot = Nothing
        Next
        Return level
    End Function
    ''' <summary>
    ''' Base × level²; a stable at level 3 costs 200 × 9 = 1,800. Kinds not listed cost 0.
    ''' </summary>
    Public Function GetRoomBuildCost(ByVal kind As TextCatalog.BuildingWing, ByVal level As Integer) As Integer
        Dim cost As Integer = 0
        Dim baseCost As Integer = 0
        Select Case kind
            Case TextCatalog.BuildingWing.Cellar
                baseCost = 150
            Case TextCatalog.BuildingWing.Workshop
                baseCost = 250
            Case TextCatalog.BuildingWing.Farm
                baseCost = 80
            Case TextCatalog.BuildingWing.Stable
                baseCost = 200
            Case TextCatalog.BuildingWing.Chapel
                baseCost = 60
            Case TextCatalog.BuildingWing.Restroom
                baseCost = 100
        End Select
        cost = CInt(baseCost * (1 * level ^ 2))
        Return cost
    End Function
    ''' <summary>
    ''' False both for unknown facilities and for ones recorded as not installed.
    ''' </summary>
    Public Function IsInstalled(ByVal facilityId As Integer) As Boolean
        Dim installed As Boolean = False
        For Each installation As InventorySlots In installations
            If installation.First = facilityId Then
                installed = installation.IsUnlocked
                Exit For
            End If
            installation = Nothing
        Next
        Return installed
    End Function
    ''' <summary>
    ''' Updates every matching record, or adds one keyed by the facility id, so repeated calls never
    ''' add a duplicate key.
    ''' </summary>
    Public Sub SetInstalled(ByVal facilityId As Integer, ByVal installed As Boolean)
        Dim exists As Boolean = False
        For Each installation As InventorySlots In installations
            If installation.First = facilityId Then
                exists = True
                installation.IsUnlocked = installed
            End If
            installation = Nothing
        Next
        If exists = False Then
            Dim key As String = "体験版　王国裏街道の宿場街"
            Dim installation As New InventorySlots(key)
            installation.First = facilityId
            installation.IsUnlocked = installed
            installations.Add(installation, "ID" & installation.First)
        End If
    End Sub
    ''' <summary>
    ''' Pays without checking; only CanBuildFloor compares the costs with the money and mana
    ''' available. The new cells use FloorCount read after the counter call, so building the third
    ''' floor creates cells for floor 3.
    ''' </summary>
    Public Sub BuildFloor()
        Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.BuildFloor, FloorCount, 0, 0, 0)
        Dim moneyCost As Integer = GetFloorBuildCost()
        SceneRenderer.Finance.UseEnergy(manaCost)
        SceneRenderer.Finance.SpendGold(moneyCost)
        floorCounter.yp(1)
        AddFloorCells(FloorCount)
    End Sub
    ''' <summary>
    ''' The floor limit is three per gcy. Reaching it adds a line to message, which alone makes the
    ''' result False; mana and money shortfalls add their own lines.
    ''' </summary>
    Public Function CanBuildFloor(ByRef message As String) As Boolean
        CanBuildFloor = True
        message = ""

        If FloorCount >= SceneRenderer.Finance.gcy * 3 Then
            message = GraphicsHelper.AddLine(message, "")
        End If
        Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.BuildFloor, FloorCount, 0, 0, 0)
        If manaCost > SceneRenderer.Finance.gcu Then
            message = GraphicsHelper.AddLine(message, "マナが足りません(必要マナ" & manaCost & ")")
        End If
        Dim moneyCost As Integer = GetFloorBuildCost()
        If moneyCost > SceneRenderer.Finance.gcs Then
            GraphicsHelper.wb(message, "お金が足りません(必要費用" & moneyCost & ")")
        End If
        If message <> "" Then
            CanBuildFloor = False
        Else
            message = "階層を増やしますか？" &
            vbCrLf & "消費マナ" & manaCost &
            vbCrLf & "費用" & moneyCost
        End If
    End Function
    ''' <summary>
    ''' FloorCount² × 5000, so with three floors the next one costs 45,000.
    ''' </summary>
    Private Function GetFloorBuildCost() As Integer
        Dim cost As Integer = CInt(Math.Pow(FloorCount, 2) * 5000)
        Return cost
    End Function
    ''' <summary>
    ''' Matches the floor (Experience) and position (Health). A position off the grid returns a
    ''' blank profile, so writes to it are discarded.
    ''' </summary>
    Public Function FindCellAt(ByVal floor As Integer, ByVal position As Integer) As PlayerProfile
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New PlayerProfile(key)
        For Each cell As PlayerProfile In cells
            With cell
                If .Experience = floor AndAlso .Health = position Then
                    found = cell
                    Exit For
                End If
            End With
        Next
        Return found
    End Function
    ''' <summary>
    ''' First definition with this theme (Luck) and grade (Speed), or a blank record.
    ''' </summary>
    Public Function FindFacilityDef(ByVal theme As TextCatalog.RoomTheme, ByVal grade As Integer) As SummaryRecord
        Dim found As New SummaryRecord()
        Dim definitions As Collection = SceneRenderer.Cities.dwx()
        For Each definition As SummaryRecord In definitions
            With definition
                If .Luck = theme AndAlso .Speed = grade Then
                    found = definition
                    Exit For
                End If
            End With
        Next
        FindFacilityDef = found
    End Function
    ''' <summary>
    ''' That definition's Level, or 1 when no definition matches.
    ''' </summary>
    Public Function GetFacilityLimit(ByVal theme As TextCatalog.RoomTheme, ByVal grade As Integer) As Integer
        Dim limit As Integer = 1
        Dim definitions As Collection = SceneRenderer.Cities.dwx()
        For Each definition As SummaryRecord In definitions
            If definition.Luck = theme AndAlso definition.Speed = grade Then
                limit = definition.Level
                Exit For
            End If
            definition = Nothing
        Next
        GetFacilityLimit = limit
    End Function
    ''' <summary>階ごとに部屋を作る</summary>
    Private Sub AddFloorCells(ByVal floor As Integer)
        ' Ten cells per floor, with ids continuing from the current count, so floor 2's first cell
        ' is 11 after floor 1. Cells are added here without keys.
        For position = 1 To 10
            Dim key = "体験版　王国裏街道の宿場街"
            Dim cell As New PlayerProfile(key)
            cell.Experience = floor
            cell.Health = position
            cell.Level = cells.Count + 1
            cell.IsVisible = False
            cells.Add(cell)
        Next
    End Sub
    ''' <summary>
    ''' A facility wider than one cell takes the given cell and covers the next span − 1 cells to
    ''' its right. Those cells lose their facility and are marked IsVisible, so span 3 at position 4
    ''' covers 5 and 6. A span past position 10 reaches FindCellAt's blank record.
    ''' </summary>
    Public Sub SetCellRoom(ByVal floor As Integer, ByVal position As Integer, ByVal facilityId As Integer)
        FindCellAt(floor, position).Stamina = facilityId
        Dim span = SceneRenderer.Cities.GetItemValue1(facilityId)
        If span > 1 Then
            For offset = 1 To span - 1
                Dim cell As PlayerProfile = FindCellAt(floor, position + offset)
                cell.Stamina = 0
                cell.IsVisible = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Covered cells get an empty key. Positions 6–10 use the "w" variant and 1–5 the "d" one. A
    ''' facility with Luck 3 and Speed 2 at position 7 gives "room3_2_w".
    ''' </summary>
    Public Function GetRoomImageKey(ByVal floor As Integer, ByVal position As Integer) As String
        Dim imageKey As String = ""
        Dim cell = FindCellAt(floor, position)
        If cell.IsVisible Then
        Else
            If cell.Stamina = 0 Then
                If position > 5 Then
                    imageKey = "room0_w"
                Else
                    imageKey = "room0_d"
                End If
            Else
                Dim facility = SceneRenderer.Cities.dxx(cell.Stamina)
                imageKey = "room" & facility.Luck & "_" & facility.Speed & "_"
                If position > 5 Then
                    imageKey &= "w"
                Else
                    imageKey &= "d"
                End If
            End If
        End If
        GetRoomImageKey = imageKey
    End Function
    ''' <summary>
    ''' Returns the cell's Score, which SimulateDay sets to the day's dirty flag.
    ''' </summary>
    Public Function GetCellVisitors(ByVal floor As Integer, ByVal position As Integer) As Integer
        Dim visitors As Integer = 0
        visitors = FindCellAt(floor, position).Score
        Return visitors
    End Function
    ''' <summary>
    ''' For a cell with a guest, returns "gm" or "gw" by gender plus the two-digit occupation (a
    ''' woman of occupation 5 gives "gw05") and sets grade and tier. A dirty room gets offsets but
    ''' an empty name. tier is left as passed when there is no guest.
    ''' </summary>
    Public Function GetCellIconName(ByVal floor As Integer, ByVal position As Integer, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef grade As Integer, ByRef tier As Integer) As String
        Dim iconName As String = ""
        offsetX = 0
        offsetY = 0
        grade = -1
        Dim cell As PlayerProfile = FindCellAt(floor, position)
        Dim layout As RoomLayout = RoomLayout.Deep
        If position > 5 Then
            layout = RoomLayout.Wide
        End If
        If cell.Rank > 0 Then
            Dim guest As ResourceState = FindGuest(cell.Rank, True)
            GetIconOffset(cell.Stamina, offsetX, offsetY, layout)
            If guest.Height = 0 Then
                iconName = "gm" & guest.Width.ToString("00")
            Else
                iconName = "gw" & guest.Width.ToString("00")
            End If
            grade = guest.Reserve
            tier = guest.Bonus
        ElseIf cell.Score > 0 Then
            GetIconOffset(cell.Stamina, offsetX, offsetY, layout)
        End If
        Return iconName
    End Function
    ''' <summary>
    ''' Facility ids come in groups of three that share one offset pair per layout. Ids outside 1–33
    ''' leave the offsets as the caller set them.
    ''' </summary>
    Private Sub GetIconOffset(ByVal facilityId As Integer, ByRef offsetX As Integer, ByRef offsetY As Integer, ByVal layout As RoomLayout)
        Select Case facilityId
            Case 1, 2, 3
                If layout = RoomLayout.Wide Then
                    offsetX = 29
                    offsetY = 137
                    Return
                End If
                offsetX = 11
                offsetY = 117
            Case 4, 5, 6
                If layout = RoomLayout.Deep Then
                    offsetX = 10
                    offsetY = 115
                    Return
                End If
                offsetX = 26
                offsetY = 137
            Case 7, 8, 9
                If layout = RoomLayout.Deep Then
                    offsetX = 11
                    offsetY = 116
                    Return
                End If
                offsetX = 31
                offsetY = 137
            Case 10, 11, 12
                If layout = RoomLayout.Deep Then
                    offsetX = 58
                    offsetY = 99
                    Return
                End If
                offsetX = 78
                offsetY = 115
            Case 13, 14, 15
                If layout = RoomLayout.Deep Then
                    offsetX = 58
                    offsetY = 93
                    Return
                End If
                offsetX = 78
                offsetY = 115
            Case 16, 17, 18
                If layout = RoomLayout.Deep Then
                    offsetX = 10
                    offsetY = 115
                    Return
                End If
                offsetX = 24
                offsetY = 139
            Case 19, 20, 21
                If layout = RoomLayout.Deep Then
                    offsetX = 62
                    offsetY = 90
                    Return
                End If
                offsetX = 77
                offsetY = 118
            Case 22, 23, 24
                If layout = RoomLayout.Deep Then
                    offsetX = 62
                    offsetY = 90
                    Return
                End If
                offsetX = 76
                offsetY = 120
            Case 25, 26, 27
                If layout = RoomLayout.Deep Then
                    offsetX = 67
                    offsetY = 123
                    Return
                End If
                offsetX = 53
                offsetY = 105
            Case 28, 29, 30
                If layout = RoomLayout.Deep Then
                    offsetX = 25
                    offsetY = 106
                    Return
                End If
                offsetX = 25
                offsetY = 142
            Case 31, 32, 33
                If layout = RoomLayout.Deep Then
                    offsetX = 61
                    offsetY = 91
                    Return
                End If
                offsetX = 75
                offsetY = 120
        End Select
    End Sub
    ''' <summary>
    ''' Copies Stamina into Gold and IsVisible into IsMember on the stored cells themselves before
    ''' returning them.
    ''' </summary>
    Public Function GetCellsOnFloor(ByVal floor As Integer) As Collection
        Dim result As New Collection
        For Each cell As PlayerProfile In cells
            With cell
                If .Experience = floor Then
                    .Gold = .Stamina
                    .IsMember = .IsVisible
                    result.Add(cell)
                End If
            End With
        Next
        Return result
    End Function
    ''' <summary>
    ''' One entry per facility definition code, in definition order.
    ''' </summary>
    Public Function GetFacilityList() As ArrayList
        Dim result As New ArrayList
        Dim definitions As Collection = SceneRenderer.Cities.dwx()
        For Each definition As SummaryRecord In definitions
            Dim entry As New ListItem(10, False)
            entry.ftd = CStr(definition.Code)
            result.Add(entry)
            definition = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' Lists what a cell can hold: first a demolish entry with code 1000 if it already holds a
    ''' facility, then each unlocked facility allowed on this floor and not above maxLevel, with id,
    ''' title and Duration. Bath and Dining need floor 1 and their allow flag; Royal needs floor 10
    ''' or higher.
    ''' </summary>
    Public Function GetFacilityOptions(ByVal floor As Integer, ByVal maxLevel As Integer, ByVal currentFacility As Integer, ByVal allowDining As Boolean, ByVal allowBath As Boolean) As Collection
        Dim options As New Collection
        Dim definitions As Collection
        If currentFacility > 0 Then
            Dim demolish As New ListItem(10, False)
            demolish.ftd = CStr(1000)
            demolish.ftd = "解体"
            options.Add(demolish)
        End If
        definitions = SceneRenderer.Cities.dwx()
        For index = 1 To definitions.Count
            Dim definition As SummaryRecord = definitions(index)
            For Each installation As InventorySlots In installations
                If installation.First = definition.Code AndAlso installation.IsUnlocked Then
                    Dim allowed As Boolean = False
                    Dim detail As SummaryRecord = SceneRenderer.Cities.dxx(installation.First)
                    Dim theme As TextCatalog.RoomTheme = detail.Luck
                    Select Case theme
                        Case TextCatalog.RoomTheme.Bath
                            If floor = 1 Then
                                If allowBath Then
                                    allowed = True
                                End If
                            End If
                        Case TextCatalog.RoomTheme.Dining
                            If floor = 1 Then
                                If allowDining Then
                                    allowed = True
                                End If
                            End If
                        Case TextCatalog.RoomTheme.Royal
                            If floor >= 10 Then
                                allowed = True
                            End If
                        Case Else
                            allowed = True
                    End Select
                    ' Exit For leaves the installation scan for this definition, which skips it.
                    If Not allowed OrElse detail.Level > maxLevel Then
                        Exit For
                    End If
                    Dim choice As New ListItem(10, False)
                    choice.ftd = CStr(installation.First)
                    choice.ftd = detail.Title
                    choice.ftd = CStr(detail.Duration)
                    options.Add(choice)
                    Exit For
                End If
                installation = Nothing
            Next
        Next
        Return options
    End Function
    ''' <summary>
    ''' Sums Defense over occupied cells outside excludedFloor. The default 0 matches no floor, so
    ''' every floor is counted.
    ''' </summary>
    Public Function SumFacilityCost(Optional ByVal excludedFloor As Integer = 0) As Integer
        Dim total As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Experience <> excludedFloor AndAlso cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                total += facility.Defense
            End If
            cell = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Same loop, summing Cost instead of Defense.
    ''' </summary>
    Public Function SumFacilityValue(Optional ByVal excludedFloor As Integer = 0) As Integer
        Dim total As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Experience <> excludedFloor AndAlso cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                total += facility.Cost
            End If
            cell = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Adds one to the facility's tally for this grade; GetFacilityUse reads it back by grade
    ''' index.
    ''' </summary>
    Private Sub RecordFacilityRating(ByVal facilityId As Integer, ByVal grade As Integer)
        FindInstallation(facilityId, True).eok(grade, 1)
    End Sub
    Public Function GetFacilityUse(ByVal facilityId As Integer, ByVal grade As Integer) As Integer
        Dim uses As Integer = 0
        uses = FindInstallation(facilityId, False)(grade)
        Return uses
    End Function
    ''' <summary>
    ''' Counts guests housed per facility in Third; SimulateDay calls it once per checked-in guest.
    ''' </summary>
    Public Sub AddFacilityCount(ByVal facilityId As Integer, ByVal amount As Integer)
        Dim installation As InventorySlots = FindInstallation(facilityId, True)
        installation.Third += amount
    End Sub
    Public Function GetFacilityCount(ByVal facilityId As Integer) As Integer
        Dim count As Integer = FindInstallation(facilityId, False).Third
        Return count
    End Function
    Public Function SumFacilityCounts() As Integer
        Dim total As Integer = 0
        For Each installation As InventorySlots In installations
            total += installation.Third
            installation = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Defense of all occupied cells on every floor, the numerator of SimulateDay's cleaning load.
    ''' </summary>
    Public Function SumRoomCost() As Integer
        Dim total As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                total += facility.Defense
            End If
            cell = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Cell id holding the given guest today, 0 if none.
    ''' </summary>
    Public Function FindCellIdByGroup(ByVal guestId As Integer) As Integer
        Dim cellId As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Rank = guestId Then
                cellId = cell.Level
                Exit For
            End If
            cell = Nothing
        Next
        Return cellId
    End Function
    ''' <summary>
    ''' Adds a developed recipe keyed by its id. Adding an id already present makes Collection.Add
    ''' throw; UnlockRandomRecipe only offers dishes not yet unlocked.
    ''' </summary>
    Public Sub UnlockRecipe(ByVal recipeId As Integer)
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim recipe As New CounterRecord(key)
        recipe.Count = recipeId
        recipe.Flag = True
        recipes.Add(recipe, "ID" & recipe.Count)
    End Sub
    ''' <summary>
    ''' A missing recipe yields the blank record's Flag.
    ''' </summary>
    Public Function IsRecipeUnlocked(ByVal recipeId As Integer) As Boolean
        Dim unlocked As Boolean = False
        Try
            unlocked = FindRecipe(recipeId, False).Flag
        Catch ex As Exception

        End Try
        Return unlocked
    End Function
    Public Function CountUnlockedRecipes() As Integer
        Dim count As Integer = 0
        For Each recipe As CounterRecord In recipes
            If recipe.Flag Then
                count += 1
            End If
        Next
        Return count
    End Function
    ''' <summary>
    ''' Adds one to the amount held; an unknown ingredient only changes a blank record.
    ''' </summary>
    Public Sub IncrementDecoration(ByVal ingredient As TextCatalog.Ingredient)
        Try
            Dim decoration As TripleRecord = FindDecoration(ingredient, False)
            decoration.Secondary += 1
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetDecorationCount(ByVal ingredient As TextCatalog.Ingredient) As Integer
        Dim count As Integer = 0
        Try
            count = FindDecoration(ingredient, False).Secondary
        Catch ex As Exception

        End Try
        Return count
    End Function
    ''' <summary>
    ''' Spends the selected ingredients' value in money, plus mana, and if both can be paid unlocks
    ''' one random dish whose prerequisites are met. Payment comes before the candidates are known,
    ''' so it stands even when none qualifies and 0 is returned. The selection is cleared in every
    ''' case.
    ''' </summary>
    Public Function UnlockRandomRecipe() As Integer
        Dim unlocked As Integer = 0
        Dim manaCost As Integer = 0
        Dim moneyCost As Integer = 0
        Dim selectedCount As Integer = 0
        Dim selectedAmount As Integer = 0
        For Each decoration As TripleRecord In decorations
            If decoration.IsActive Then
                ' An ingredient's price is base × held²; grain held 3 costs 60 × 9 = 540.
                moneyCost += GetDecorationValue(decoration.Primary)
                selectedCount += 1
                selectedAmount += decoration.Secondary
            End If
            decoration = Nothing
        Next
        manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.ResearchRecipe, selectedCount, selectedAmount, 0, 0)
        If SceneRenderer.Finance.gcs >= moneyCost AndAlso SceneRenderer.Finance.gcu >= manaCost Then
            SceneRenderer.Finance.SpendGold(moneyCost)
            SceneRenderer.Finance.UseEnergy(manaCost)
            Dim dishes As Collection = SceneRenderer.Cities.SceneCollection()
            SceneRenderer.Cities.FlagCollection()
            Dim candidates As New Collection
            For Each dish As DishData In dishes
                If Not IsRecipeUnlocked(dish.giq) Then
                    ' A prerequisite dish gjb must have been served 100 times, and gjc and gje are
                    ' progress flags checked through Progress.dum. A value of 0 in any of them
                    ' means no requirement.
                    If dish.gjb = 0 OrElse GetRecipeStock(dish.gjb) >= 100 Then
                        If dish.gjc = 0 OrElse SceneRenderer.Progress.dum(dish.gjc) Then
                            If dish.gje = 0 OrElse SceneRenderer.Progress.dum(dish.gje) Then
                                If MeetsRecipeRequirements(dish.giq) Then
                                    candidates.Add(dish)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If candidates.Count > 0 Then
                Dim picked As DishData = candidates(GraphicsHelper.RandomRange(1, candidates.Count))
                unlocked = picked.giq
                UnlockRecipe(picked.giq)
            End If
        End If
        For Each decoration As TripleRecord In decorations
            decoration.IsActive = False
        Next
        Return unlocked
    End Function
    ''' <summary>
    ''' Every requirement row for the dish needs its ingredient selected and held at least gkg
    ''' times. A dish with no rows is never met, so research cannot produce it.
    ''' </summary>
    Private Function MeetsRecipeRequirements(ByVal dishId As Integer) As Boolean
        Dim met As Boolean = True
        Dim matchCount As Integer = 0
        Dim requirements As Collection = SceneRenderer.Cities.FlagCollection()
        For Each need As Requirement In requirements
            If need.gkd = dishId Then
                Dim decoration As TripleRecord = FindDecoration(need.gkf, True)
                If need.gkg > decoration.Secondary OrElse Not decoration.IsActive Then
                    met = False
                    Exit For
                End If
                matchCount += 1
            End If
            need = Nothing
        Next
        If met AndAlso matchCount = 0 Then
            met = False
        End If
        Return met
    End Function
    ''' <summary>
    ''' Deselects and returns only ingredients with some held; ones with none keep their flag and
    ''' are not listed.
    ''' </summary>
    Public Function ClearDecorationSelection() As ArrayList
        Dim result As New ArrayList
        For Each decoration As TripleRecord In decorations
            With decoration
                If .Secondary > 0 Then
                    .IsActive = False
                    result.Add(decoration)
                End If
            End With
        Next
        Return result
    End Function
    Public Function GetDecorationValue(ByVal ingredient As TextCatalog.Ingredient) As Integer
        Dim value As Integer = 0
        Dim decoration As TripleRecord = FindDecoration(ingredient, True)
        value = CInt(GetDecorationBaseValue(decoration.Primary) * Math.Pow(decoration.Secondary, 2))
        Return value
    End Function
    ''' <summary>
    ''' Unlisted ingredients have base value 0, so they cost nothing in GetDecorationValue.
    ''' </summary>
    Private Function GetDecorationBaseValue(ByVal ingredient As TextCatalog.Ingredient) As Integer
        Dim value As Integer
        Dim baseValue As Integer = 0
        Select Case ingredient
            Case TextCatalog.Ingredient.Grain
                baseValue = 60
            Case TextCatalog.Ingredient.Vegetable
                baseValue = 90
            Case TextCatalog.Ingredient.Herb
                baseValue = 40
            Case TextCatalog.Ingredient.Egg
                baseValue = 50
            Case TextCatalog.Ingredient.Milk
                baseValue = 70
            Case TextCatalog.Ingredient.Fish
                baseValue = 110
            Case TextCatalog.Ingredient.Meat
                baseValue = 160
            Case TextCatalog.Ingredient.Fruit
                baseValue = 130
            Case TextCatalog.Ingredient.Mushroom
                baseValue = 100
            Case TextCatalog.Ingredient.Spice
                baseValue = 180
            Case TextCatalog.Ingredient.Wine
                baseValue = 200
            Case TextCatalog.Ingredient.Bean
                baseValue = 80
            Case TextCatalog.Ingredient.Honey
                baseValue = 240
            Case TextCatalog.Ingredient.Nut
                baseValue = 150
            Case TextCatalog.Ingredient.Cheese
                baseValue = 170
            Case TextCatalog.Ingredient.Oil
                baseValue = 120
        End Select
        value = baseValue
        Return value
    End Function
    ''' <summary>
    ''' Raises the served count through SetLimitMin; an id without a recipe record only changes a
    ''' blank one.
    ''' </summary>
    Public Sub AddRecipeStock(ByVal recipeId As Integer, ByVal amount As Integer)
        FindRecipe(recipeId, True).SetLimitMin(amount)
    End Sub
    Public Function GetRecipeStock(ByVal recipeId As Integer) As Integer
        Dim stock As Integer = FindRecipe(recipeId, False).Limit
        Return stock
    End Function
    Public Function GetTotalRecipeStock() As Integer
        Dim total As Integer = 0
        For Each recipe As CounterRecord In recipes
            total += recipe.Limit
        Next
        Return total
    End Function
    ''' <summary>
    ''' One entry per dish definition, developed or not.
    ''' </summary>
    Public Function ListRecipes() As ArrayList
        Dim result As New ArrayList
        Dim dishes As Collection = SceneRenderer.Cities.SceneCollection()
        For Each dish As DishData In dishes
            Dim entry As New ListItem(10, False)
            entry.ftd = CStr(dish.giq)
            result.Add(entry)
            dish = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' Finds a menu slot by day and slot number; a pair not in the grid gives a blank StatSet.
    ''' </summary>
    Public Function FindLodging(ByVal day As Integer, ByVal slot As Integer) As StatSet
        Dim key As String = "体験版　王国裏街道の宿場街"
        Dim found As New StatSet(key)
        For Each lodging As StatSet In lodgings
            With lodging
                If .SecondValue = day AndAlso .ThirdValue = slot Then
                    found = lodging
                    Exit For
                End If
            End With
        Next
        Return found
    End Function
    ''' <summary>
    ''' Puts a dish id in a slot. Elsewhere a FourthValue of 0 counts as an empty slot.
    ''' </summary>
    Public Sub SetLodgingLevel(ByVal day As Integer, ByVal slot As Integer, ByVal dishId As Integer)
        FindLodging(day, slot).FourthValue = dishId
    End Sub
    ''' <summary>
    ''' Base 5, or 10 for a grade-2 and 20 for a grade-3 Dining facility. With several Dining cells
    ''' the last one scanned decides. The result divides the order chance in SimulateDay and is
    ''' never 0.
    ''' </summary>
    Public Function GetKitchenCapacity() As Integer
        Dim capacity As Integer = 5
        For Each cell As PlayerProfile In cells
            If cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                If facility.Luck = TextCatalog.RoomTheme.Dining Then
                    Select Case facility.Speed
                        Case 2
                            capacity = 10
                        Case 3
                            capacity = 20
                    End Select
                End If
            End If
            cell = Nothing
        Next
        Return capacity
    End Function
    ''' <summary>
    ''' Number of filled slots for one day index.
    ''' </summary>
    Public Function CountLodgingsOnFloor(ByVal day As Integer) As Integer
        Dim count As Integer = 0
        For Each lodging As StatSet In lodgings
            If lodging.SecondValue = day AndAlso lodging.FourthValue > 0 Then
                count += 1
            End If
            lodging = Nothing
        Next
        Return count
    End Function
    ''' <summary>
    ''' Speed of the first Bath-theme facility, 0 if none. SimulateDay uses it for popularity, bath
    ''' complaints and bath energy.
    ''' </summary>
    Public Function GetRestaurantRank() As Integer
        Dim rank As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                If facility.Luck = TextCatalog.RoomTheme.Bath Then
                    rank = facility.Speed
                    Exit For
                End If
            End If
            cell = Nothing
        Next
        Return rank
    End Function
    ''' <summary>
    ''' Speed of the first Dining-theme facility, 0 if none. SimulateDay uses it to pick the
    ''' order-chance formula.
    ''' </summary>
    Public Function GetBathRank() As Integer
        Dim rank As Integer = 0
        For Each cell As PlayerProfile In cells
            If cell.Stamina > 0 Then
                Dim facility As SummaryRecord = SceneRenderer.Cities.dxx(cell.Stamina)
                If facility.Luck = TextCatalog.RoomTheme.Dining Then
                    rank = facility.Speed
                    Exit For
                End If
            End If
            cell = Nothing
        Next
        Return rank
    End Function
    ''' <summary>
    ''' Copies each slot's dish (FourthValue) into FifthValue on the stored slots and returns that
    ''' day's slots.
    ''' </summary>
    Public Function GetLodgingsOnFloor(ByVal day As Integer) As ArrayList
        Dim result As New ArrayList
        For Each lodging As StatSet In lodgings
            With lodging
                If .SecondValue = day Then
                    .FifthValue = .FourthValue
                    result.Add(lodging)
                End If
            End With
        Next
        Return result
    End Function
    ''' <summary>
    ''' Lists developed recipes not in excluded, each with id, season trait and served count, sorted
    ''' through SortItems. excluded holds the day's current dishes. If the 1-based slot already has
    ''' one, a removal entry with code 1000 goes first; slot must lie within excluded's length.
    ''' </summary>
    Public Function GetAvailableDishes(ByVal excluded() As Integer, ByVal slot As Integer, ByVal season As Integer) As ArrayList
        Dim result As New ArrayList
        For Each recipe As CounterRecord In recipes
            If recipe.Flag Then
                Dim notListed As Boolean = True
                For index = 0 To excluded.Count - 1
                    If excluded(index) = recipe.Count Then
                        notListed = False
                        Exit For
                    End If
                Next
                If notListed Then
                    Dim dish As DishData = SceneRenderer.Cities.FindScene(recipe.Count)
                    Dim trait As Integer = 0
                    Select Case season
                        Case 0
                            trait = dish.gix
                        Case 1
                            trait = dish.giy
                        Case 2
                            trait = dish.giz
                        Case 3
                            trait = dish.gja
                    End Select
                    Dim entry As New ListItem(10, False)
                    entry.ftd = CStr(recipe.Count)
                    entry.ftd = CStr(trait)
                    entry.ftd = CStr(recipe.Limit)
                    result.Add(entry)
                End If
            End If
            recipe = Nothing
        Next
        If result.Count > 0 Then
            Dim request As New ActionRequest()
            request.yc(2)
            request.yc(1)
            request.yc(1)
            GraphicsHelper.SortItems(result, request)
        End If
        If excluded(slot - 1) > 0 Then
            Dim removeEntry As New ListItem(10, False)
            removeEntry.ftd = CStr(1000)
            result.Insert(0, removeEntry)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Adds to every record with this id, or creates one keyed by it. An amount of 0 just makes
    ''' sure a record exists, as the unlock methods need.
    ''' </summary>
    Public Sub AddItemStock(ByVal itemId As Integer, Optional ByVal amount As Integer = 1)
        Dim exists As Boolean = False
        For Each item As FlagRecord In items
            If item.Strength = itemId Then
                item.Agility += amount
                exists = True
            End If
            item = Nothing
        Next
        If Not exists Then
            Dim key As String = "体験版　王国裏街道の宿場街"
            Dim item As New FlagRecord(key)
            item.Strength = itemId
            item.Agility = amount
            items.Add(item, "ID" & item.Strength)
        End If
    End Sub
    ''' <summary>
    ''' Subtracts without checking the stock, so the count can go negative.
    ''' </summary>
    Public Sub UseItem(ByVal itemId As Integer, ByVal amount As Integer)
        Try
            Dim item As FlagRecord = FindItem(itemId, True)
            item.Agility -= amount
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds aging progress and marks the item ready once progress reaches crop.gjq, returning True
    ''' when ready. A missing item works on a blank record that is not stored.
    ''' </summary>
    Public Function TryUseItem(ByVal itemId As Integer, ByVal amount As Integer) As Boolean
        Dim ready As Boolean = False
        Try
            Dim item As FlagRecord = FindItem(itemId, False)
            item.Intellect += amount
            If SceneRenderer.Cities.FindDialog(itemId).gjq <= item.Intellect Then
                ready = True
                item.IsHidden = True
            End If
        Catch ex As Exception

        End Try
        Return ready
    End Function
    Public Function IsItemReady(ByVal itemId As Integer) As Boolean
        Dim ready As Boolean = False
        Try
            ready = FindItem(itemId, False).IsHidden
        Catch ex As Exception

        End Try
        Return ready
    End Function
    Public Function CountReadyItems() As Integer
        Dim count As Integer = 0
        For Each item As FlagRecord In items
            If item.IsHidden Then
                count += 1
            End If
        Next
        Return count
    End Function
    Public Function ListAllItemDefs() As ArrayList
        Dim result As New ArrayList
        Dim definitions As Collection = SceneRenderer.Cities.DialogCollection()
        For Each definition As CropInfo In definitions
            Dim entry As New ListItem(10, False)
            entry.ftd = CStr(definition.gjn)
            result.Add(entry)
            definition = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' Builds the list for one item screen. Each entry holds id, stock, aging progress, ready flag
    ''' and usable quantity, with maximum written through up(9, …).
    ''' </summary>
    Public Function ListItemActions(ByVal action As TextCatalog.ActionType) As ArrayList
        Dim result As New ArrayList
        Dim available As Integer = 0
        Dim maximum As Integer = 0
        For Each item As FlagRecord In items
            Dim listed As Boolean = False
            Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(item.Strength)
            Select Case action
                Case TextCatalog.ActionType.SellItem
                    If item.Agility > 0 Then
                        listed = True
                    End If
                Case TextCatalog.ActionType.CraftItem
                    available = 0
                    ' Crafting needs the item unlocked (IsLocked), enough materials and a tier gjs
                    ' no higher than twice the workshop level. maximum is the count the materials
                    ' allow, and available is then cut to what mana buys at one item's cost.
                    If item.IsLocked AndAlso CanCraftWithStock(item.Strength, available) AndAlso crop.gjs <= GetRoomLevel(TextCatalog.BuildingWing.Workshop) * 2 Then
                        Dim manaPerItem As Integer = SceneRenderer.Finance.ComputeActionCost(action, crop.gjs, 1, 0, 0)
                        listed = True
                        maximum = available
                        If available > SceneRenderer.Finance.gcu \ manaPerItem Then
                            available = SceneRenderer.Finance.gcu \ manaPerItem
                        End If
                    End If
                Case TextCatalog.ActionType.UsePantry
                    Dim pantryStock As Integer = GetPantryStock(item.Strength)
                    If GetPantryStock(item.Strength) > 0 Then
                        GraphicsHelper.Log(CStr(item.Strength), CStr(pantryStock), "", "", False, True)
                        listed = True
                        available = GetPantryStock(item.Strength)
                    End If
                Case TextCatalog.ActionType.AgeItem
                    ' Aging lists items not yet ready that are in stock and within twice the
                    ' cellar level. available is the smaller of the stock and the progress still
                    ' needed, then limited by mana.
                    If Not item.IsHidden AndAlso item.Agility > 0 AndAlso crop.gjs <= GetRoomLevel(TextCatalog.BuildingWing.Cellar) * 2 Then
                        listed = True
                        available = item.Agility
                        If crop.gjq - item.Intellect < available Then
                            available = crop.gjq - item.Intellect
                        End If
                        maximum = available
                        Dim manaPerItem As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.AgeItem, crop.gjs, 1, 0, 0)
                        If available > SceneRenderer.Finance.gcu \ manaPerItem Then
                            available = SceneRenderer.Finance.gcu \ manaPerItem
                        End If
                    End If
                Case TextCatalog.ActionType.UseEffect
                    If item.Agility > 0 AndAlso item.IsHidden AndAlso IsItemEffectActive(item.Strength, True) Then
                        If SceneRenderer.Finance(1) = 0 Then
                            listed = True
                        ElseIf crop.gjx = 1 AndAlso crop.gjz Then
                            listed = True
                        End If
                        If crop.gjz AndAlso SceneRenderer.Finance(crop.gjx) = 0 Then
                            listed = False
                        End If
                    End If
            End Select
            If listed Then
                Dim entry As New ListItem(10, False)
                entry.ftd = CStr(item.Strength)
                entry.ftd = CStr(item.Agility)
                entry.ftd = CStr(item.Intellect)
                entry.ftd = CStr(item.IsHidden)
                entry.ftd = CStr(available)
                entry.up(9, CStr(maximum))
                result.Add(entry)
            End If
            item = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' True when a held, ready item has gjx 1 and gjz set.
    ''' </summary>
    Public Function HasActiveSideEffectItem() As Boolean
        Dim found As Boolean = False
        For Each item As FlagRecord In items
            If item.Agility > 0 AndAlso item.IsHidden Then
                Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(item.Strength)
                If crop.gjx = 1 AndAlso crop.gjz Then
                    found = True
                    Exit For
                End If
            End If
            item = Nothing
        Next
        Return found
    End Function
    ''' <summary>
    ''' An item counts as craftable if any ingredient row names it as the product gki.
    ''' </summary>
    Public Function CanCraftItem(ByVal itemId As Integer) As Boolean
        Dim craftable As Boolean = False
        Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
        For Each part As RecipeIngredient In ingredients
            If part.gki = itemId Then
                craftable = True
                Exit For
            End If
        Next
        Return craftable
    End Function
    Public Function IsItemCrafted(ByVal itemId As Integer) As Boolean
        Dim crafted As Boolean = FindItem(itemId, True).IsLocked
        Return crafted
    End Function
    ''' <summary>
    ''' True when the item has ingredient rows and every one is covered by stock. maxCount becomes
    ''' the smallest stock \ amount needed over the rows: needing 2 of a material held 7 and 3 of
    ''' one held 10 gives 3.
    ''' </summary>
    Public Function CanCraftWithStock(ByVal itemId As Integer, ByRef maxCount As Integer) As Boolean
        Dim result As Boolean = False
        Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
        Dim enough As Boolean = True
        Dim matchCount As Integer = 0
        maxCount = 0
        SceneRenderer.Cities.FindDialog(itemId)
        For Each part As RecipeIngredient In ingredients
            If part.gki = itemId Then
                matchCount += 1
                If GetItemStock(part.gkj) < part.gkk Then
                    enough = False
                Else
                    Dim possible As Integer = GetItemStock(part.gkj) \ part.gkk
                    If maxCount = 0 OrElse maxCount > possible Then
                        maxCount = possible
                    End If
                End If
            End If
            ' The scan stops at the first short ingredient, leaving maxCount from the rows before
            ' it.
            If Not enough Then
                Exit For
            End If
            part = Nothing
        Next
        If matchCount > 0 Then
            result = enough
        End If
        Return result
    End Function
    Public Function GetItemStock(ByVal itemId As Integer) As Integer
        Dim stock As Integer = 0
        Try
            stock = FindItem(itemId, False).Agility
        Catch ex As Exception

        End Try
        Return stock
    End Function
    ''' <summary>
    ''' Sells the quantity in entry field 4 at crop.gjr each. The first pass totals income and count
    ''' only for rows with enough stock. Mana for the whole sale is checked before any stock moves,
    ''' and the second pass subtracts using the same per-row test.
    ''' </summary>
    Public Sub ApplyItemUsage(ByVal selection As ArrayList)
        Dim manaCost As Integer = 0
        Dim income As Integer = 0
        Dim soldCount As Integer = 0
        For Each entry As ListItem In selection
            If IsNumeric(entry.uo(4)) Then
                Dim quantity As Integer = CInt(entry.uo(4))
                Dim itemId As Integer = CInt(entry.uo(0))
                Dim item As FlagRecord = FindItem(itemId, True)
                If quantity > 0 AndAlso item.Agility >= quantity Then
                    Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
                    income += crop.gjr * quantity
                    soldCount += quantity
                End If
            End If
        Next
        manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.SellItem, soldCount, 0, 0, 0)
        If SceneRenderer.Finance.gcu >= manaCost Then
            SceneRenderer.Finance.UseEnergy(manaCost)
            SceneRenderer.Finance.AddGold(income)
            For Each entry As ListItem In selection
                If IsNumeric(entry.uo(4)) Then
                    Dim quantity As Integer = CInt(entry.uo(4))
                    Dim item As FlagRecord = FindItem(CInt(entry.uo(0)), True)
                    If quantity > 0 AndAlso item.Agility >= quantity Then
                        item.Agility -= quantity
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Mana for crafting count units, from the product's tier gjs.
    ''' </summary>
    Public Function GetCraftCost(ByVal itemId As Integer, ByVal count As Integer) As Integer
        Dim cost As Integer
        Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
        cost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.CraftItem, crop.gjs, count, 0, 0)
        Return cost
    End Function
    Public Function ListCraftableItems() As ArrayList
        Dim result As New ArrayList
        Dim definitions As Collection = SceneRenderer.Cities.DialogCollection()
        For Each definition As CropInfo In definitions
            If CanCraftItem(definition.gjn) Then
                Dim entry As New ListItem(10, False)
                entry.ftd = CStr(definition.gjn)
                result.Add(entry)
            End If
            definition = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' Returns three lines, one per ingredient row, each with the amount for count crafts and the
    ''' stock held. Unused lines stay Nothing, and a fourth ingredient row would index past the
    ''' array.
    ''' </summary>
    Public Function GetMaterialConsumptionText(ByVal itemId As Integer, ByVal count As Integer) As String()
        Dim result() As String
        Dim lineIndex As Integer = 0
        Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
        Dim lines(2) As String
        For Each part As RecipeIngredient In ingredients
            If part.gki = itemId Then
                Dim material As CropInfo = SceneRenderer.Cities.FindDialog(part.gkj)
                lines(lineIndex) = material.gjo & "を" & (part.gkk * count) & "個消費(所持" & GetItemStock(part.gkj) & "個)"
                lineIndex += 1
            End If
            part = Nothing
        Next
        result = lines
        Return result
    End Function
    ''' <summary>
    ''' Crafts only if the materials cover count and mana suffices. Each ingredient row's material
    ''' loses gkk × count, then the product's stock rises by count.
    ''' </summary>
    Public Sub CraftItem(ByVal itemId As Integer, ByVal count As Integer)
        Dim maxCount As Integer = 0
        If CanCraftWithStock(itemId, maxCount) Then
            Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
            Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.CraftItem, crop.gjs, count, 0, 0)
            If SceneRenderer.Finance.gcu >= manaCost AndAlso maxCount >= count Then
                Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
                For Each part As RecipeIngredient In ingredients
                    If part.gki = itemId Then
                        Dim material As FlagRecord = FindItem(part.gkj, True)
                        material.Agility -= part.gkk * count
                    End If
                    part = Nothing
                Next
                SceneRenderer.Finance.UseEnergy(manaCost * 1)
                AddItemStock(itemId, count)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the pantry offer from scratch each time.
    ''' </summary>
    Private Sub RefreshPantry()
        pantryItems.Clear()
        Dim maps As Collection = SceneRenderer.Cities.dwy()
        Dim postings As Collection = SceneRenderer.Cities.NpcCollection()
        Dim equipmentList As Collection = SceneRenderer.Cities.EventCollection()
        Dim found As New Collection
        ' With milestone 142, each equipment row with gkm 1 can add 1 to 4 of its item gko.
        If SceneRenderer.Finance.HasMilestone(142) Then
            For Each gear As Equipment In equipmentList
                If gear.gkm = 1 Then
                    Dim chance As Integer = CInt(Math.Ceiling(Math.Sqrt(SceneRenderer.Progress.GetFactionMembers(TextCatalog.WorkerKind.Forager))))
                    If chance > 100 Then
                        chance = 100
                    End If
                    chance -= gear.gkn * 10
                    chance = 100
                    If GraphicsHelper.RandomRange(1, 100) <= chance Then
                        GraphicsHelpers.AddOrIncrementCount(found, gear.gko, GraphicsHelper.RandomRange(1, 4))
                    End If
                End If
                gear = Nothing
            Next
        End If
        ' Each map whose friend flag is set contributes through its postings. A tool matching a
        ' posting's gkp gives 1–3 of its item when friendship reaches gkn × 10, plus level + 1
        ' extra rolls at (10 − 2 × gkn)% for one unit each; gkn 2 at friendship 5 gives six rolls
        ' at 6%.
        For Each map As MapRecord In maps
            If SceneRenderer.Finance.GetFriendFlag(map.Id) Then
                Dim level As Integer = SceneRenderer.Finance.GetFriendship(map.Id)
                For Each posting As Assignment In postings
                    If posting.gks = map.Id Then
                        For Each tool As Equipment In equipmentList
                            If tool.gkm = posting.gkp Then
                                If level >= tool.gkn * 10 Then
                                    GraphicsHelpers.AddOrIncrementCount(found, tool.gko, GraphicsHelper.RandomRange(1, 3))
                                End If
                                Dim dropChance As Integer = 10 - tool.gkn * 2
                                For attempt = 0 To level
                                    If GraphicsHelper.RandomRange(1, 100) <= dropChance Then
                                        GraphicsHelpers.AddOrIncrementCount(found, tool.gko, 1)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            map = Nothing
        Next
        ' Each found entry holds an item id and count and becomes a pantry record keyed by that
        ' id.
        If found.Count > 0 Then
            For Each entry As ListItem In found
                Dim key As String = "体験版　王国裏街道の宿場街"
                Dim pantryItem As New FlagRecord(key)
                pantryItem.Strength = CInt(entry.uo(0))
                pantryItem.Agility = CInt(entry.uo(1))
                pantryItems.Add(pantryItem, "ID" & pantryItem.Strength)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Each entry holds id, hotel stock, aging progress, ready flag, pantry units and a final 0,
    ''' the field UsePantryItems reads as the quantity to buy.
    ''' </summary>
    Public Function ListPantryItems() As ArrayList
        Dim result As New ArrayList
        For Each pantryItem As FlagRecord In pantryItems
            If pantryItem.Agility > 0 Then
                Dim item As FlagRecord = FindItem(pantryItem.Strength, True)
                Dim entry As New ListItem(10, False)
                entry.ftd = CStr(pantryItem.Strength)
                entry.ftd = CStr(item.Agility)
                entry.ftd = CStr(item.Intellect)
                entry.ftd = CStr(item.IsHidden)
                entry.ftd = CStr(pantryItem.Agility)
                entry.ftd = CStr(0)
                result.Add(entry)
            End If
            pantryItem = Nothing
        Next
        Return result
    End Function
    Public Function GetPantryStock(ByVal itemId As Integer) As Integer
        Dim stock As Integer = 0
        For Each pantryItem As FlagRecord In pantryItems
            If pantryItem.Strength = itemId Then
                stock = pantryItem.Agility
                Exit For
            End If
            pantryItem = Nothing
        Next
        Return stock
    End Function
    ''' <summary>
    ''' Buys the quantity in field 5 at 5 × crop.gjr per unit. The first pass totals count and price
    ''' for rows the pantry can cover. If mana and money suffice, the second pass moves every
    ''' positive quantity into the hotel stock and takes it off the pantry.
    ''' </summary>
    Public Sub UsePantryItems(ByVal selection As ArrayList)
        Dim totalCount As Integer = 0
        Dim manaCost As Integer = 0
        Dim moneyCost As Integer = 0
        Dim itemId As Integer
        Dim quantity As Integer
        Dim crop As CropInfo
        For Each entry As ListItem In selection
            itemId = CInt(entry.uo(0))
            quantity = CInt(entry.uo(5))
            If GetPantryStock(itemId) >= quantity Then
                totalCount += quantity
                crop = SceneRenderer.Cities.FindDialog(itemId)
                moneyCost += crop.gjr * 5 * quantity
            End If
        Next
        manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.UsePantry, totalCount, 0, 0, 0)
        If SceneRenderer.Finance.gcu >= manaCost AndAlso SceneRenderer.Finance.gcs >= moneyCost Then
            SceneRenderer.Finance.UseEnergy(manaCost)
            SceneRenderer.Finance.SpendGold(moneyCost)
            For Each entry As ListItem In selection
                Dim pantryId As Integer = CInt(entry.uo(0))
                Dim usedCount As Integer = CInt(entry.uo(5))
                If usedCount > 0 Then
                    AddItemStock(pantryId, usedCount)
                    Dim stock As FlagRecord = FindPantryItem(pantryId, True)
                    stock.Agility -= usedCount
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' An item has an effect when gju, gjv or gjx is positive. With checkSideEffect, an item with
    ''' no gju, no gjz and a gjw at most Finance.gcv counts as inactive.
    ''' </summary>
    Public Function IsItemEffectActive(ByVal itemId As Integer, Optional ByVal checkSideEffect As Boolean = False) As Boolean
        Dim active As Boolean = False
        Try
            Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
            If crop.gju > 0 OrElse crop.gjv > 0 OrElse crop.gjx > 0 Then
                active = True
                If checkSideEffect AndAlso crop.gju = 0 AndAlso crop.gjw <= SceneRenderer.Finance.gcv AndAlso Not crop.gjz Then
                    active = False
                End If
            End If
            crop = Nothing
        Catch ex As Exception

        End Try
        Return active
    End Function
    ''' <summary>
    ''' Builds the side-effect text from the ailment name, the day count and whether the days are
    ''' taken off or added.
    ''' </summary>
    Public Function FormatSideEffectText(ByVal ailment As TextCatalog.Ailment, ByVal days As Integer, ByVal reduce As Boolean) As String
        Dim text As String = SceneRenderer.Guilds.AilmentText(ailment)
        If reduce Then
            text = text & "の副作用を" & days & "日減少"
        Else
            text = text & "の副作用が" & days & "日追加"
        End If
        Return text
    End Function
    ''' <summary>
    ''' Uses one unit when stock is nonzero, then applies the effects. gjv raises maximum energy and
    ''' caps gcv at gjw. gju adds capped energy. gjx adds a condition, or reduces it when gjz is
    ''' set, by gjy.
    ''' </summary>
    Public Sub ApplyItemEffect(ByVal itemId As Integer)
        Dim item As FlagRecord = FindItem(itemId, True)
        If item.Agility <> 0 Then
            item.Agility -= 1
            item = Nothing
            SceneRenderer.Finance.gda = True
            Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
            If crop.gjv > 0 AndAlso crop.gjw > SceneRenderer.Finance.gcv AndAlso SceneRenderer.Finance(3) = 0 Then
                SceneRenderer.Finance.AddMaxEnergy(crop.gjv)
                If SceneRenderer.Finance.gcv > crop.gjw Then
                    SceneRenderer.Finance.gcv = crop.gjw
                End If
            End If
            If crop.gju > 0 AndAlso SceneRenderer.Finance(2) = 0 Then
                SceneRenderer.Finance.AddEnergyCapped(crop.gju)
            End If
            If crop.gjx > 0 Then
                If Not crop.gjz Then
                    SceneRenderer.Finance.AddCondition(crop.gjx, crop.gjy)
                Else
                    SceneRenderer.Finance.ReduceCondition(crop.gjx, crop.gjy)
                End If
            End If
            crop = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Ages count units: pays mana by tier and count, raises progress and lowers stock by count,
    ''' and marks the item ready at gjq. UnlockDerivedItems then returns the items this unlocked.
    ''' </summary>
    Public Function ActivateItem(ByVal itemId As Integer, ByVal count As Integer) As Collection
        Dim unlockedItems As New Collection
        Dim item As FlagRecord = FindItem(itemId, True)
        Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
        Dim manaCost As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.AgeItem, crop.gjs, count, 0, 0)
        If SceneRenderer.Finance.gcu >= manaCost AndAlso GetItemStock(itemId) >= count Then
            SceneRenderer.Finance.UseEnergy(manaCost)
            With item
                .Intellect += count
                .Agility -= count
                If crop.gjq <= .Intellect Then
                    .IsHidden = True
                End If
            End With
            unlockedItems = UnlockDerivedItems(itemId)
        End If
        Return unlockedItems
    End Function
    ''' <summary>
    ''' Unlocks by two routes. First, a product that uses this item as a material, is not yet
    ''' unlocked, has all materials ready and a prerequisite gka of 0 or ready. Second, any
    ''' definition whose prerequisite gka is this item and whose materials are ready. Each unlock
    ''' makes sure a record exists and sets IsLocked.
    ''' </summary>
    Private Function UnlockDerivedItems(ByVal itemId As Integer) As Collection
        Dim unlocked As New Collection
        Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
        Dim candidates As New Collection
        Dim cropDefs As Collection
        For Each part As RecipeIngredient In ingredients
            If part.gkj = itemId AndAlso Not IsItemCrafted(part.gki) Then
                GraphicsHelpers.AddOrIncrementCount(candidates, part.gki, 1)
            End If
        Next
        For Each entry As ListItem In candidates
            Dim candidateId As Integer = CInt(entry.uo(0))
            Dim ready As Boolean = AreMaterialsReady(candidateId)
            Dim candidateCrop As CropInfo = SceneRenderer.Cities.FindDialog(candidateId)
            If ready Then
                If candidateCrop.gka = 0 OrElse IsItemReady(candidateCrop.gka) Then
                    GraphicsHelpers.AddOrIncrementCount(unlocked, candidateId, 1)
                    AddItemStock(candidateId, 0)
                    FindItem(candidateId, True).IsLocked = True
                End If
            End If
        Next
        cropDefs = SceneRenderer.Cities.DialogCollection()
        For Each definition As CropInfo In cropDefs
            If definition.gka = itemId AndAlso AreMaterialsReady(definition.gjn) Then
                AddItemStock(definition.gjn, 0)
                Dim item As FlagRecord = FindItem(definition.gjn, True)
                If Not item.IsLocked Then
                    item.IsLocked = True
                    GraphicsHelpers.AddOrIncrementCount(unlocked, definition.gjn, 1)
                End If
            End If
            definition = Nothing
        Next
        Return unlocked
    End Function
    ''' <summary>
    ''' True when every material row for the product is ready; a product with no rows counts as
    ''' ready.
    ''' </summary>
    Private Function AreMaterialsReady(ByVal itemId As Integer) As Boolean
        Dim ready As Boolean = True
        Dim ingredients As Collection = SceneRenderer.Cities.TileCollection()
        For Each part As RecipeIngredient In ingredients
            If part.gki = itemId AndAlso Not IsItemReady(part.gkj) Then
                ready = False
                Exit For
            End If
            part = Nothing
        Next
        Return ready
    End Function
    Public Function GetItemName(ByVal itemId As Integer) As String
        Dim name As String = ""
        name = SceneRenderer.Cities.FindDialog(itemId).gjo
        Return name
    End Function
    ''' <summary>
    ''' Ready items flagged gjp whose tier is at most twice the plot's level.
    ''' </summary>
    Public Function ListItemsForPlot(ByVal plotId As Integer) As ArrayList
        Dim result As ArrayList
        Dim plot As ItemStatSet = FindGardenPlot(plotId, True)
        result = New ArrayList
        For Each item As FlagRecord In items
            Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(item.Strength)
            If item.IsHidden AndAlso crop.gjp AndAlso crop.gjs <= plot.FifthValue * 2 Then
                Dim entry As New ListItem(10, False)
                entry.ftd = CStr(item.Strength)
                result.Add(entry)
            End If
            item = Nothing
        Next
        Return result
    End Function
    ''' <summary>
    ''' Total units held across all items.
    ''' </summary>
    Public Function SumItemStock() As Integer
        Dim total As Integer = 0
        For Each item As FlagRecord In items
            total += item.Agility
            item = Nothing
        Next
        Return total
    End Function
    Public Function HasAnyItemStock() As Boolean
        Dim found As Boolean = False
        For Each item As FlagRecord In items
            If item.Agility > 0 Then
                found = True
                Exit For
            End If
        Next
        Return found
    End Function
    Public Function GetDefaultCount() As Integer
        Dim count As Integer = 0
        Return count
    End Function
    ''' <summary>
    ''' True when at least one held item record has ingredient rows as a product.
    ''' </summary>
    Public Function CanCraftAny() As Boolean
        Dim found As Boolean = False
        For Each item As FlagRecord In items
            If CanCraftItem(item.Strength) Then
                found = True
                Exit For
            End If
            item = Nothing
        Next
        Return found
    End Function
    ''' <summary>
    ''' Ready items flagged gjp; HasShownItem below only tests whether there is at least one.
    ''' </summary>
    Public Function CountShownItems() As Integer
        Dim count As Integer = 0
        For Each item As FlagRecord In items
            If item.IsHidden AndAlso SceneRenderer.Cities.FindDialog(item.Strength).gjp Then
                count += 1
            End If
            item = Nothing
        Next
        Return count
    End Function
    Public Function HasShownItem() As Boolean
        Dim found As Boolean = False
        For Each item As FlagRecord In items
            If item.IsHidden AndAlso SceneRenderer.Cities.FindDialog(item.Strength).gjp Then
                found = True
                Exit For
            End If
            item = Nothing
        Next
        Return found
    End Function
    ''' <summary>
    ''' Reads one tier count or the durability of a part's zone; an unknown part reads a blank zone.
    ''' </summary>
    Public Function GetZoneStat(ByVal part As TextCatalog.InnPart, ByVal tier As TextCatalog.ServiceTier) As Integer
        Dim value As Integer = 0
        Try
            Dim zone As CounterSet2 = FindZone(part, True)
            Select Case tier
                Case TextCatalog.ServiceTier.Durability
                    value = zone.Fifth
                Case TextCatalog.ServiceTier.Lower
                    value = zone.Fourth
                Case TextCatalog.ServiceTier.Middle
                    value = zone.Third
                Case TextCatalog.ServiceTier.Upper
                    value = zone.Second
            End Select
        Catch ex As Exception

        End Try
        Return value
    End Function
    ''' <summary>
    ''' Raises one tier or the durability of a zone, without checking costs; CanUpgradeZone does
    ''' that. The durability cost of a tier upgrade is computed only when pay is True, so an unpaid
    ''' upgrade takes no durability.
    ''' </summary>
    Public Sub UpgradeZone(ByVal part As TextCatalog.InnPart, ByVal tier As TextCatalog.ServiceTier, Optional ByVal pay As Boolean = True)
        Try
            Dim moneyCost As Integer = 0
            Dim manaCost As Integer = 0
            Dim durabilityCost As Integer = 0
            If pay Then
                GetUpgradeCost(part, tier, moneyCost, manaCost, durabilityCost, -1)
                SceneRenderer.Finance.SpendGold(moneyCost)
                SceneRenderer.Finance.UseEnergy(manaCost)
            End If
            Dim zone As CounterSet2 = FindZone(part, True)
            Select Case tier
                Case TextCatalog.ServiceTier.Durability
                    zone.eqj(1)
                Case TextCatalog.ServiceTier.Lower
                    zone.AddToFourth(1)
                    zone.SubtractFromFifth(durabilityCost)
                Case TextCatalog.ServiceTier.Middle
                    zone.AddToThird(1)
                    zone.SubtractFromFifth(durabilityCost)
                Case TextCatalog.ServiceTier.Upper
                    zone.AddToSecond(1)
                    zone.SubtractFromFifth(durabilityCost)
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the three costs and returns True when the stat, or level when given, is below 10. The
    ''' arrays are indexed by part 1–5 and tier 1–4. A value outside those ranges fails the index,
    ''' and the Catch turns that into False.
    ''' </summary>
    Public Function GetUpgradeCost(ByVal part As TextCatalog.InnPart, ByVal tier As TextCatalog.ServiceTier, ByRef moneyCost As Integer, ByRef manaCost As Integer, ByRef durabilityCost As Integer, Optional ByVal level As Integer = -1) As Boolean
        Dim possible As Boolean = False
        Try
            FindZone(part, True)
            Dim current As Integer = GetZoneStat(part, tier)
            If level <> -1 Then
                current = level
            End If
            If current < 10 Then
                Dim partBase() As Integer = {0, 10000, 5000, 2000, 1000, 200}
                Dim partScale() As Integer = {0, 400000, 200000, 50000, 10000, 1000}
                Dim tierBase() As Integer = {0, 50000, 10000, 1000, 1000}
                Dim tierDurability() As Integer = {0, 8, 5, 2, 0}
                Dim action As TextCatalog.ActionType = GetUpgradeFacilityKind(part)
                durabilityCost = tierDurability(tier)
                ' Durability cost is total × (part base + tier base), where total is the current
                ' durability plus the part's other tiers weighted 10, 5 and 2.
                If tier = TextCatalog.ServiceTier.Durability Then
                    Dim total As Integer = current
                    Dim tierWeights() As Integer = {0, 10, 5, 2}
                    For index = 1 To 3
                        total += GetZoneStat(part, index) * tierWeights(index)
                    Next
                    moneyCost = partBase(part) * total + tierBase(tier) * total
                    manaCost = SceneRenderer.Finance.ComputeActionCost(action, tier, total, 0, 0)
                Else
                    ' Tier cost is part base × (current + 1)^(3 − (6 − part)/10) × part / 3, plus
                    ' part scale × (4 − tier)², plus tier base, rounded by RoundDigits with −2
                    ' below 1,000,000 and −3 above. Part 5, tier 3, current 0 gives 333 + 1,000 +
                    ' 1,000 ≈ 2,333 before rounding.
                    Dim growth As Double = Math.Pow(current + 1, 3 - (6 - part) / 10) * part
                    growth /= 3
                    moneyCost = CInt(partBase(part) * growth + partScale(part) * Math.Pow(4 - tier, 2) + tierBase(tier))
                    If moneyCost < 1000000 Then
                        moneyCost = GraphicsHelper.RoundDigits(moneyCost, -2)
                    Else
                        moneyCost = GraphicsHelper.RoundDigits(moneyCost, -3)
                    End If
                    manaCost = SceneRenderer.Finance.ComputeActionCost(action, tier, current + 1, 0, 0)
                End If
                possible = True
            End If
        Catch ex As Exception

        End Try
        Return possible
    End Function
    ''' <summary>
    ''' Maps each inn part to its upgrade action for ComputeActionCost; other parts get None.
    ''' </summary>
    Public Function GetUpgradeFacilityKind(ByVal part As TextCatalog.InnPart) As TextCatalog.ActionType
        Dim action As TextCatalog.ActionType
        Select Case part
            Case TextCatalog.InnPart.Gate
                action = TextCatalog.ActionType.UpgradeGate
            Case TextCatalog.InnPart.Wall
                action = TextCatalog.ActionType.UpgradeWall
            Case TextCatalog.InnPart.Lobby
                action = TextCatalog.ActionType.UpgradeLobby
            Case TextCatalog.InnPart.Courtyard
                action = TextCatalog.ActionType.UpgradeCourtyard
            Case TextCatalog.InnPart.Backyard
                action = TextCatalog.ActionType.UpgradeBackyard
            Case Else
                action = TextCatalog.ActionType.None
        End Select
        Return action
    End Function
    ''' <summary>
    ''' On success, message previews the security requirement before and after the upgrade and warns
    ''' if it would exceed the staff's security skill. The warning is advisory and the result stays
    ''' True.
    ''' </summary>
    Public Function CanUpgradeZone(ByVal part As TextCatalog.InnPart, ByVal tier As TextCatalog.ServiceTier, ByRef message As String) As Boolean
        Dim canUpgrade As Boolean = False
        Dim moneyCost As Integer = 0
        Dim manaCost As Integer = 0
        Dim durabilityCost As Integer = 0
        GetUpgradeCost(part, tier, moneyCost, manaCost, durabilityCost, -1)
        message = ""
        If moneyCost > SceneRenderer.Finance.gcs Then
            GraphicsHelper.wb(message, "お金が足りません")
        End If
        If manaCost > SceneRenderer.Finance.gcu Then
            GraphicsHelper.wb(message, "マナが足りません")
        End If
        If durabilityCost > GetZoneStat(part, TextCatalog.ServiceTier.Durability) Then
            GraphicsHelper.wb(message, "耐久が足りません")
        End If
        If message = "" Then
            canUpgrade = True
            message = SceneRenderer.Guilds.InnPartText(part) & "の" & SceneRenderer.Guilds.ServiceTierText(tier) & "を強化しますか？"
            Dim securityValue As Integer = CalculateSecurityLevel()
            Dim upgradedValue As Integer = CalculateSecurityLevel(part, tier)
            message = message & vbCrLf & "必要警備" & securityValue & " → " & upgradedValue
            securityValue = SumStaffSkill(TextCatalog.DutyType.Security)
            message = message & vbCrLf & "現在の合計警備 " & securityValue
            If upgradedValue > securityValue Then
                message = message & vbCrLf & "実行すると、従業員の警備が足りなくなり、強化したものや耐久が減ることがあります"
            End If
        End If
        Return canUpgrade
    End Function
    ''' <summary>
    ''' 10, plus 10 × part factor per tier point with upper tiers counting 3, middle 2 and lower 1,
    ''' then scaled by rank and rounded up. part and tier add one hypothetical level to one zone for
    ''' previews, and the default part 0 matches no zone. A gate with one upper tier at Shabby gives
    ''' 10 + 36 = 46.
    ''' </summary>
    Public Function CalculateSecurityLevel(Optional ByVal part As TextCatalog.InnPart = 0, Optional ByVal tier As TextCatalog.ServiceTier = -1) As Integer
        Dim level As Integer = 10
        Dim rankFactor As Double
        For Each zone As CounterSet2 In zones
            Dim zonePart As TextCatalog.InnPart = zone.First
            Dim partFactor As Double = 1
            Dim baseValue As Integer = 10
            Dim count As Integer = 0
            Select Case zonePart
                Case TextCatalog.InnPart.Gate
                    partFactor = 1.2
                Case TextCatalog.InnPart.Wall
                    partFactor = 1
                Case TextCatalog.InnPart.Lobby
                    partFactor = 0.8
                Case TextCatalog.InnPart.Courtyard
                    partFactor = 0.7
                Case TextCatalog.InnPart.Backyard
                    partFactor = 0.6
            End Select
            count = zone.Second
            If part = zonePart AndAlso tier = TextCatalog.ServiceTier.Upper Then
                count += 1
            End If
            level += CInt(baseValue * partFactor * count * 3)
            count = zone.Third
            If part = zonePart AndAlso tier = TextCatalog.ServiceTier.Middle Then
                count += 1
            End If
            level += CInt(baseValue * partFactor * count * 2)
            count = zone.Fourth
            If part = zonePart AndAlso tier = TextCatalog.ServiceTier.Lower Then
                count += 1
            End If
            level += CInt(baseValue * partFactor * count * 1)
            zone = Nothing
        Next
        rankFactor = 1
        Select Case GetHotelRank()
            Case TextCatalog.InnReputation.Shabby
                rankFactor = 1
            Case TextCatalog.InnReputation.Humble
                rankFactor = 1.1
            Case TextCatalog.InnReputation.Modest
                rankFactor = 1.2
            Case TextCatalog.InnReputation.Decent
                rankFactor = 1.3
            Case TextCatalog.InnReputation.Respectable
                rankFactor = 1.4
            Case TextCatalog.InnReputation.Good
                rankFactor = 1.5
            Case TextCatalog.InnReputation.Fine
                rankFactor = 1.6
            Case TextCatalog.InnReputation.Excellent
                rankFactor = 1.8
            Case TextCatalog.InnReputation.Superior
                rankFactor = 2
            Case TextCatalog.InnReputation.Famous
                rankFactor = 2.3
            Case TextCatalog.InnReputation.Renowned
                rankFactor = 2.6
            Case TextCatalog.InnReputation.Legendary
                rankFactor = 3
            Case TextCatalog.InnReputation.Mythic
                rankFactor = 3.5
        End Select
        level = CInt(Math.Ceiling(level * rankFactor))
        Return level
    End Function
    ''' <summary>
    ''' Unlocked staff who are not yet assigned.
    ''' </summary>
    Public Function ListAvailableStaff() As ArrayList
        Dim result As New ArrayList
        For Each member As ExtendedInventory In staffMembers
            With member
                If .IsUnlocked AndAlso Not .IsHidden Then
                    result.Add(member)
                End If
            End With
        Next
        Return result
    End Function
    Public Sub HireStaff(ByVal staffId As Integer)
        FindStaff(staffId, True).IsUnlocked = True
    End Sub
    Public Function IsStaffAvailable(ByVal staffId As Integer) As Boolean
        Dim available As Boolean = False
        For Each member As ExtendedInventory In staffMembers
            If member.First = staffId Then
                available = member.IsUnlocked
                Exit For
            End If
            member = Nothing
        Next
        Return available
    End Function
    ''' <summary>
    ''' Mana cost grows with the number already assigned and is charged, without a check, before the
    ''' member is assigned.
    ''' </summary>
    Public Sub AssignStaff(ByVal staffId As Integer)
        Dim manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.AssignStaff, CountAssignedStaff(), 0, 0, 0)
        SceneRenderer.Finance.UseEnergy(manaCost)
        FindStaff(staffId, True).IsHidden = True
    End Sub
    Public Function IsAssigned(ByVal staffId As Integer) As Boolean
        Dim assigned As Boolean = FindStaff(staffId, True).IsHidden
        Return assigned
    End Function
    ''' <summary>
    ''' Clears IsDisabled on assigned staff and returns them. ApplyStaffTraining trains only members
    ''' whose IsDisabled is True.
    ''' </summary>
    Public Function ListStaffToReset() As ArrayList
        Dim result As New ArrayList
        For Each member As ExtendedInventory In staffMembers
            With member
                If .IsHidden Then
                    .IsDisabled = False
                    result.Add(member)
                End If
            End With
        Next
        Return result
    End Function
    Public Sub UnassignStaff(ByVal staffId As Integer)
        FindStaff(staffId, True).IsHidden = False
    End Sub
    ''' <summary>
    ''' Returns the leader's staff id for the duty, 0 if none.
    ''' </summary>
    Public Function GetStaffRoleLevel(ByVal duty As TextCatalog.DutyType) As Integer
        Dim staffId As Integer = Me.Leader(duty)
        Return staffId
    End Function
    ''' <summary>
    ''' Checks every duty. Empty slots read 0, so asking about id 0 returns True whenever some duty
    ''' has no leader.
    ''' </summary>
    Public Function IsStaffLeader(ByVal staffId As Integer) As Boolean
        Dim isLeader As Boolean = False
        For index = 0 To leaders.Count - 1
            If Me.Leader(index) = staffId Then
                isLeader = True
                Exit For
            End If
        Next
        Return isLeader
    End Function
    ''' <summary>
    ''' Title for the first duty this staff member leads, empty if none.
    ''' </summary>
    Public Function GetLeaderTitle(ByVal staffId As Integer) As String
        Dim title As String = ""
        For index = 0 To leaders.Count - 1
            If Me.Leader(index) = staffId Then
                title = SceneRenderer.Guilds.DutyTypeText(index) & "リーダー"
                Exit For
            End If
        Next
        Return title
    End Function

    ''' <summary>
    ''' Total level in one duty across assigned staff, with the leader counted twice: a leader at 30
    ''' plus another member at 20 gives 80.
    ''' </summary>
    Public Function SumStaffSkill(ByVal duty As TextCatalog.DutyType) As Integer
        Dim total As Integer = 0
        For Each member As ExtendedInventory In staffMembers
            If member.IsHidden Then
                total += member(duty)
                If member.First = Me.Leader(duty) Then
                    total += member(duty)
                End If
            End If
            member = Nothing
        Next
        Return total
    End Function
    ''' <summary>
    ''' Half of each duty level (integer), summed, times 1 + total level / 250 and rounded up. The
    ''' result is doubled for a leader of any duty when doubleLeader is set. Levels 20, 10, 30, 0
    ''' and 40 give 50 × 1.4 = 70, or 140 as leader.
    ''' </summary>
    Public Function CalculateStaffOutput(ByVal staffId As Integer, Optional ByVal doubleLeader As Boolean = True) As Integer
        Dim output As Integer
        Dim member As ExtendedInventory = FindStaff(staffId, True)
        Dim totalSkill As Integer = 0
        Dim baseOutput As Integer = 0
        Dim multiplier As Double = 1
        For duty = 0 To SceneRenderer.Guilds.DutyTypeMax()
            totalSkill += member(duty)
            Dim half As Integer = member(duty) \ 2
            baseOutput += half * 1
        Next
        output = CInt(Math.Ceiling(baseOutput * (1 + totalSkill / 250) * multiplier))
        If IsStaffLeader(staffId) Then
            If doubleLeader Then
                output *= 2
            End If
        End If
        Return output
    End Function
    ''' <summary>
    ''' Id 0 or below gives an empty name without a lookup.
    ''' </summary>
    Public Function GetStaffName(ByVal staffId As Integer) As String
        Dim name As String
        If staffId > 0 Then
            name = SceneRenderer.Cities.FindBgm(staffId).Name
        Else
            name = ""
        End If
        Return name
    End Function
    Public Function CountAssignedStaff() As Integer
        Dim count As Integer = 0
        For Each member As ExtendedInventory In staffMembers
            If member.IsHidden Then
                count += 1
            End If
        Next
        CountAssignedStaff = count
    End Function
    ''' <summary>
    ''' Two slots plus two per restroom level, plus one more from level 5, so level 5 gives 13.
    ''' </summary>
    Public Function GetMaxFoodSlots() As Integer
        Dim slots As Integer = 2
        Dim restroomLevel = GetRoomLevel(TextCatalog.BuildingWing.Restroom)
        slots += restroomLevel * 2
        If restroomLevel >= 5 Then
            slots += 1
        End If
        Return slots
    End Function
    ''' <summary>
    ''' Trains every member marked IsDisabled in one duty, clears the mark, and charges mana
    ''' afterwards without a check. Intensity is √sessions / 1.3 plus half the training hall level
    ''' plus two bonuses, and at least 1. Each member gains 60 + aptitude × sessions × 4 ×
    ''' intensity; four sessions, hall 2 and aptitude 2 give intensity ≈ 2.54 and experience ≈ 141.
    ''' </summary>
    Public Function ApplyStaffTraining(ByVal duty As TextCatalog.DutyType, ByVal sessions As Integer, ByRef totalGain As Integer) As String
        Dim summary As String = ""
        Dim trainedTotal As Integer = 0
        totalGain = 0
        Dim intensity As Double = Math.Sqrt(sessions) / 1.3 + GetRoomLevel(TextCatalog.BuildingWing.TrainingHall) / 2
        If SceneRenderer.Progress.HasLandmark(21) Then
            intensity += 0.5
        End If
        If SceneRenderer.Progress.HasFacility(15) Then
            intensity += 1
        End If
        If intensity < 1 Then
            intensity = 1
        End If
        Dim manaCost As Integer
        For Each member As ExtendedInventory In staffMembers
            If member.IsDisabled Then
                Dim profile As ProgressRecord2 = SceneRenderer.Cities.FindBgm(member.First)
                Dim aptitude As Integer = GetStaffAptitude(member.First, duty)
                Dim experience As Double = 60 + aptitude * sessions * 4 * intensity
                member.WriteSlot(duty, CInt(member.ReadSlot(duty) + experience))
                Dim currentLevel As Integer = member(duty)
                ' trainedTotal sums the levels before level-ups and feeds the mana cost.
                trainedTotal += currentLevel
                Dim gained As Integer = ApplyStaffLevelUps(member.First, duty)
                Dim line As String = profile.Name & " " & member(duty) & "(+" & gained & ")"
                GraphicsHelper.wb(summary, line)
                member.IsDisabled = False
                totalGain += gained
            End If
            member = Nothing
        Next
        manaCost = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.TrainStaff, sessions, trainedTotal, 0, 0)
        SceneRenderer.Finance.UseEnergy(manaCost)
        Return summary
    End Function
    ''' <summary>
    ''' Converts stored experience into levels until the next level costs more than remains. Each
    ''' level costs 100 up to level 10, then 150, rising to 200, 300, 400 and 500 above 25, 50, 100
    ''' and 150. Level 10 with 260 ends at 12 with 10 left and returns 2.
    ''' </summary>
    Private Function ApplyStaffLevelUps(ByVal staffId As Integer, ByVal duty As TextCatalog.DutyType) As Integer
        Dim gained As Integer = 0
        Dim member As ExtendedInventory = FindStaff(staffId, True)
        Dim finished As Boolean = False
        Dim experience As Integer = member.ReadSlot(duty)
        Do
            Dim needed As Integer = 100
            Dim level As Integer = member(duty)
            If level > 10 Then
                If level <= 25 Then
                    needed = 150
                ElseIf level <= 50 Then
                    needed = 200
                ElseIf level <= 100 Then
                    needed = 300
                ElseIf level <= 150 Then
                    needed = 400
                Else
                    needed = 500
                End If
            End If
            If experience >= needed Then
                experience -= needed
                member(duty) += 1
                gained += 1
            Else
                finished = True
            End If
        Loop While finished = False
        member.WriteSlot(duty, experience)
        ApplyStaffLevelUps = gained
    End Function
    ''' <summary>
    ''' Aptitude from the upgrade table for this staff member and duty, 1 when no row matches.
    ''' </summary>
    Private Function GetStaffAptitude(ByVal staffId As Integer, ByVal duty As Integer) As Integer
        Dim aptitude As Integer = 1
        Dim upgrades As Collection = SceneRenderer.Cities.TrapCollection()
        For Each entry As Upgrade In upgrades
            If entry.gku = staffId AndAlso entry.gkv = duty Then
                aptitude = entry.gkw
                Exit For
            End If
            entry = Nothing
        Next
        GetStaffAptitude = aptitude
    End Function
    ''' <summary>
    ''' Logs every tier cost for levels 0–9 through GetUpgradeCost's level override.
    ''' </summary>
    Public Sub PrintCostTable()
        For part = SceneRenderer.Guilds.InnPartMin() To SceneRenderer.Guilds.InnPartMax()
            For tier = SceneRenderer.Guilds.ServiceTierMin() To 3
                For level = 0 To 9
                    Dim moneyCost As Integer = 0
                    Dim manaCost As Integer = 0
                    Dim durabilityCost As Integer = 0
                    GetUpgradeCost(part, tier, moneyCost, manaCost, durabilityCost, level)
                    GraphicsHelper.Log(SceneRenderer.Guilds.InnPartText(part) & " " & SceneRenderer.Guilds.ServiceTierText(tier) & " " & level, CStr(moneyCost), CStr(manaCost), CStr(durabilityCost), False, True)
                Next
            Next
        Next
    End Sub
    Public Sub PrintZoneValueTable()
        For part = SceneRenderer.Guilds.InnPartMin() To SceneRenderer.Guilds.InnPartMax()
            For upper = 0 To 10
                For middle = 0 To 10
                    For lower = 0 To 10
                        GetRepairThreshold(part, lower, middle, upper)
                    Next
                Next
            Next
        Next
    End Sub
    Public Sub PrintRoomCostTable()
        For kind = 1 To 7
            SceneRenderer.Cities.FindDoor(kind)
            For level = 1 To 4
                GetRoomUpgradeCost(kind, level)
            Next
        Next
    End Sub
    ''' <summary>
    ''' A ready item whose progress has fallen below gjq loses its ready flag.
    ''' </summary>
    Public Sub ExpireItems()
        For Each item As FlagRecord In items
            If item.IsHidden Then
                Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(item.Strength)
                If item.Intellect < crop.gjq Then
                    item.IsHidden = False
                End If
            End If
        Next
    End Sub
    Private Function HasItem(ByVal itemId As Integer) As Boolean
        Dim exists As Boolean = False
        For Each item As FlagRecord In items
            If item.Strength = itemId Then
                exists = True
                Exit For
            End If
        Next
        Return exists
    End Function
    ''' <summary>錬金術すべて</summary>
    Public Sub RunAlchemyCheck()
        Dim definitions As Collection = SceneRenderer.Cities.DialogCollection()
        For Each definition As CropInfo In definitions
            ' Applies the first unlock rule of UnlockDerivedItems to every definition: a product
            ' not yet unlocked, with all materials ready and its prerequisite gka met.
            If CanCraftItem(definition.gjn) AndAlso Not IsItemCrafted(definition.gjn) Then
                Dim itemId As Integer = definition.gjn
                Dim ready As Boolean = AreMaterialsReady(itemId)
                Dim crop As CropInfo = SceneRenderer.Cities.FindDialog(itemId)
                If ready Then
                    If crop.gka = 0 OrElse IsItemReady(crop.gka) Then
                        GraphicsHelper.Log("CheckAlchemy " & GetItemName(definition.gjn), "", "", "", False, True)
                        AddItemStock(itemId, 0)
                        FindItem(itemId, True).IsLocked = True
                    End If
                End If
            End If
        Next
    End Sub
    Public Sub OnLoaded()
    End Sub
    ''' <summary>
    ''' Sets the level of the first plot whose SecondValue equals kind.
    ''' </summary>
    Public Sub SetRoomLevel(ByVal kind As TextCatalog.BuildingWing, ByVal level As Integer)
        For Each plot As ItemStatSet In gardenPlots
            If plot.SecondValue = kind Then
                plot.FifthValue = level
                Exit For
            End If
            plot = Nothing
        Next
    End Sub
    ''' <summary>
    ''' GetCellIconName uses Wide for positions 6–10 and Deep for 1–5.
    ''' </summary>
    Public Enum RoomLayout As Integer
        Wide = 0
        Deep = 1
    End Enum
    ' Names the callers use (short names in declaration order)
    Public Function dju(ByVal id As Integer, Optional ByVal required As Boolean = True) As FlagRecord
        Return FindItem(id, required)
    End Function
    Public Function dkz() As String
        Return Serialize()
    End Function
    Public Sub dla(ByVal data As String)
        Deserialize(data)
    End Sub
    Public Sub dlb()
        StartNewGame()
    End Sub
    Public Function dly(ByVal level As TextCatalog.PriceLevel) As Double
        Return GetScaleFactor(level)
    End Function
    Public Function dok(ByVal recipeId As Integer) As Integer
        Return GetRecipeStock(recipeId)
    End Function
    Public Function dok() As Integer
        Return GetTotalRecipeStock()
    End Function
    Public Function dor(ByVal day As Integer) As ArrayList
        Return GetLodgingsOnFloor(day)
    End Function
    Public Function dor(ByVal excluded() As Integer, ByVal slot As Integer, ByVal season As Integer) As ArrayList
        Return GetAvailableDishes(excluded, slot, season)
    End Function
    Public Function dps(ByVal itemId As Integer) As String
        Return GetItemName(itemId)
    End Function
    ' Names the cooking screen and Town use
    Public Sub AddFertilizer(ByVal amount As Integer)
        AddReserve(amount)
    End Sub
    Public Function DevelopDish() As Integer
        Return UnlockRandomRecipe()
    End Function
    Public Function DevelopedDishCount() As Integer
        Return CountUnlockedRecipes()
    End Function
    Public Function GetReputation() As TextCatalog.InnReputation
        Return GetHotelRank()
    End Function
    Public Function IngredientList() As ArrayList
        Return ClearDecorationSelection()
    End Function
    Public Function IngredientPrice(ByVal ingredient As TextCatalog.Ingredient) As Integer
        Return GetDecorationValue(ingredient)
    End Function
    ''' <summary>
    ''' Read-only views of the counters for callers that use the short names; gdq below also writes
    ''' Difficulty.
    ''' </summary>
    Public ReadOnly Property gdm As Integer
        Get
            Return FloorCount
        End Get
    End Property
    Public ReadOnly Property gdn As Integer
        Get
            Return Reserve
        End Get
    End Property
    Public ReadOnly Property gdp As Integer
        Get
            Return Rating
        End Get
    End Property
    Public Property gdq As Integer
        Get
            Return Difficulty
        End Get
        Set(value As Integer)
            Difficulty = value
        End Set
    End Property
    Public ReadOnly Property gdr As Integer
        Get
            Return Popularity
        End Get
    End Property
    Public ReadOnly Property gds As Integer
        Get
            Return Reputation
        End Get
    End Property
End Class
