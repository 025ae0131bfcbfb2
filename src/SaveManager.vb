''' <summary>
''' Holds the game records read from the encrypted data file, one Collection per section. Records
''' are stored under the key "ID" followed by one of their own properties. Every getter below falls
''' back to a default value instead of failing.
''' </summary>
Public Class SaveManager
    ''' <summary>
    ''' All 26 collections start empty and are never cleared. They only fill during LoadSaveData, so
    ''' until that succeeds every lookup returns its default.
    ''' </summary>
    Private items As New Collection
    ''' <summary>
    ''' LoadSaveData hands split part N to the Nth collection in this declaration order. For
    ''' example, monsters get part 1 and ranks get part 25. Each collection gets records from
    ''' exactly one loader sub. Reordering these declarations changes nothing, but reordering the
    ''' loader calls would mix up the sections.
    ''' </summary>
    Private monsters As New Collection
    Private skills As New Collection
    Private weapons As New Collection
    Private quests As New Collection
    Private shops As New Collection
    Private npcs As New Collection
    ''' <summary>
    ''' Backs the event section, part 7. LoadEvents fills it, and EventCollection, FindEvent and
    ''' GetEventValue1 to 3 read it.
    ''' </summary>
    Private gameEvents As New Collection
    Private enemies As New Collection
    Private areas As New Collection
    ''' <summary>
    ''' Holds StatusRecord entries from part 10. It is a different collection from the one GetMaps
    ''' returns, which is monsters.
    ''' </summary>
    Private maps As New Collection
    Private characters As New Collection
    ''' <summary>
    ''' Holds TripleCounter entries from part 12 and is what GetTripleCounters returns. GetParties
    ''' returns weapons instead.
    ''' </summary>
    Private parties As New Collection
    Private dialogs As New Collection
    Private tiles As New Collection
    Private spells As New Collection
    Private scenes As New Collection
    ''' <summary>
    ''' Holds Requirement entries from part 17. Its getters return Integer values, unlike the
    ''' Boolean flag getters on other sections.
    ''' </summary>
    Private flags As New Collection
    Private animations As New Collection
    Private sounds As New Collection
    Private bgms As New Collection
    Private traps As New Collection
    Private doors As New Collection
    Private chests As New Collection
    ''' <summary>
    ''' Holds CostRecord entries from part 24. Individual records are read only through FindCost and
    ''' GetCostValue1 to 3.
    ''' </summary>
    Private costs As New Collection
    ''' <summary>
    ''' Holds RankRecord entries from part 25. GetRankName is the only per-field getter for this
    ''' section.
    ''' </summary>
    Private ranks As New Collection
    ''' <summary>
    ''' Stays Nothing until LoadSaveData finds exactly 27 sections; GetProgress depends on it being
    ''' set.
    ''' </summary>
    Private progressCounter As Counter
    ''' <summary>
    ''' Returns False with nothing loaded and no message when the file is missing, and False with a
    ''' message when the section count is wrong. Call this once per instance. A second successful
    ''' call would add every key again, and Collection.Add throws ArgumentException on a duplicate
    ''' key.
    ''' </summary>
    Public Function LoadSaveData(password As String) As Boolean
        ' The data file is looked up next to the executable, not in the working directory, so a
        ' shortcut with a different start folder still finds it.
        Dim filePath As String = Application.StartupPath & "\psbktrialgamedata.yrt"
        ' The function result is first set from the file check, so a missing file skips decryption
        ' entirely and the method returns False.
        LoadSaveData = SceneRenderer.Players.FileExists(filePath)
        ' Entered only when the file check gave True. From here the result stays True unless the
        ' section count fails below or an exception leaves the method.
        If LoadSaveData Then
            ' The bytes come from the same path that was just checked, and the whole array goes to
            ' Decrypt in one call.
            Dim encrypted As Byte() = SceneRenderer.Players.ReadFileBytes(filePath)
            ' The password is passed through unchanged and is never inspected in this class.
            ' Within this method, a password that does not match shows up only as text that fails
            ' to split into 27 parts.
            Dim decrypted As Byte() = GraphicsHelper.Decrypt(encrypted, password)
            ' Encoding.Unicode is UTF-16 little-endian, so every two decrypted bytes become one
            ' character. The plain text must have been written with the same encoding.
            Dim text As String = System.Text.Encoding.Unicode.GetString(decrypted, 0, decrypted.Length)
            ' There is no escaping. A ";" inside any record's text adds an extra section and
            ' shifts every later section onto the wrong loader.
            Dim parts = text.Split(";"c)
            ' 26 separators give 27 parts: 26 record sections plus the progress value. This count
            ' is the only check made here on the decrypted text. A stray trailing ";" gives 28
            ' parts and is treated as a failed decryption.
            If parts.Length = 27 Then
                ' Part indexes are fixed per section, and each loader reads only its own part. An
                ' exception from any record's Load leaves earlier collections filled and later
                ' ones empty, and it propagates out of this method.
                LoadItems(parts(0))
                ' Each call must receive the part index that matches its record type. Handing
                ' parts(2) to LoadMonsters, for instance, would make MapRecord.Load parse skill
                ' lines.
                LoadMonsters(parts(1))
                LoadSkills(parts(2))
                LoadWeapons(parts(3))
                LoadQuests(parts(4))
                LoadShops(parts(5))
                LoadNpcs(parts(6))
                LoadEvents(parts(7))
                LoadEnemies(parts(8))
                LoadAreas(parts(9))
                LoadMaps(parts(10))
                LoadCharacters(parts(11))
                LoadParties(parts(12))
                LoadDialogs(parts(13))
                LoadTiles(parts(14))
                LoadSpells(parts(15))
                LoadScenes(parts(16))
                LoadFlags(parts(17))
                LoadAnimations(parts(18))
                LoadSounds(parts(19))
                LoadBgms(parts(20))
                LoadTraps(parts(21))
                LoadDoors(parts(22))
                LoadChests(parts(23))
                LoadCosts(parts(24))
                ' Ranks are the last record section. After this call, parts(26) goes through CInt,
                ' which rounds fractional text to even: "2.5" gives 2 and "3.5" gives 4. Text
                ' beyond the Integer range throws OverflowException.
                LoadRanks(parts(25))
                ' The counter is created only on this path. If the file is missing or the count is
                ' wrong, progressCounter stays Nothing.
                Me.progressCounter = New Counter("体験版　王国裏街道の宿場街", 0, "")
                ' The last section must be integer text; for example "3" gives 3. CInt throws
                ' InvalidCastException on non-numeric text, and by then all 26 collections are
                ' already filled and the counter exists with its initial value.
                progressCounter.SetValue(CInt(parts(26)))
            Else
                ' Reached whenever the split does not yield 27 parts, whatever the reason. No
                ' collection is touched on this path.
                MsgBox("ゲームデータを正常に復号できませんでした", , )
                ' The file check set the result to True, so it must be reset here. Without this
                ' assignment the method would report success while every collection is still
                ' empty.
                LoadSaveData = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Only valid after LoadSaveData has returned True. Before that progressCounter is Nothing and
    ''' this call throws NullReferenceException.
    ''' </summary>
    Public Function GetProgress() As Integer
        ' Whatever GetValue returns is converted with CInt, so callers always receive an Integer.
        ' With no successful load, the failure happens on the member access, before GetValue is
        ' ever reached.
        GetProgress = CInt(Me.progressCounter.GetValue)
    End Function
    ''' <summary>
    ''' Every loader below follows this pattern: one record per line, an empty line ignored, and the
    ''' record stored under "ID" plus its key property.
    ''' </summary>
    Private Sub LoadItems(data As String)
        ' CRLF is first folded to CR so both Windows and CR-only line ends split the same way. A
        ' lone LF is not a separator and stays inside the line. For example, "a" CRLF "b" CRLF
        ' becomes "a", "b", "".
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        ' Split always returns at least one element, so this loop body runs at least once even for
        ' an empty section. Indexes go from 0 upward, which keeps collection positions in line
        ' order.
        For index = 0 To lines.Count - 1
            ' Skips the empty piece left by a trailing line break. An entirely empty section
            ' yields a single empty piece, so its collection stays empty.
            If Not lines(index) = vbNullString Then
                ' The key is read only after Load has parsed the line, so it comes from the parsed
                ' record, not from the raw text.
                Dim record As New SummaryRecord() : record.Load(lines(index))
                ' Items are keyed by Code; a Code of 12 gives the key "ID12". FindItem(12) builds
                ' the same text, so the key property's string form must match the decimal id
                ' exactly. Two lines with the same Code make Add throw ArgumentException.
                items.Add(record, "ID" & record.Code) : record = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Receives part 1. Each non-empty line becomes a MapRecord, the same type that FindMonster and
    ''' the monster getters cast to, so changing the type here means changing them as well.
    ''' </summary>
    Private Sub LoadMonsters(data As String)
        ' Splits the same way as LoadItems, since every section shares one line convention. A
        ' record whose own text contained a CR would therefore be cut into two records.
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            ' A line of spaces only is not empty, so it still reaches Load. Only zero-length
            ' pieces are skipped.
            If Not lines(index) = vbNullString Then
                ' Load runs before the key is read. If Load throws, the exception leaves
                ' LoadSaveData with monsters partly filled and every later section empty.
                Dim record As New MapRecord() : record.Load(lines(index))
                ' Keyed by Id; the same duplicate-key rule applies to every loader.
                monsters.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadSkills(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Skill lines become SkillRecord objects keyed by Id. FindSkill and GetSkillValue1
                ' to 3 build the same "ID" key to read them back.
                Dim record As New SkillRecord() : record.Load(lines(index))
                ' Setting the local record to Nothing only clears the variable. The entry that Add
                ' just stored remains in skills, and every loader follows the same pattern.
                skills.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadWeapons(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Weapon lines parse as PartyRecord. The same collection is returned by
                ' GetParties, so code using that name is reading the weapon section.
                Dim record As New PartyRecord() : record.Load(lines(index))
                ' Weapons are keyed by FirstValue, not Id, so FindWeapon's id must match that
                ' property.
                weapons.Add(record, "ID" & record.FirstValue) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadQuests(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Quest lines parse as TaggedRecord. FindQuest, dyb, GetTool and GetTaggedRecord
                ' all look up entries added here.
                Dim record As New TaggedRecord() : record.Load(lines(index))
                ' Quests are keyed by First; FindQuest and the quest getters look up that value.
                quests.Add(record, "ID" & record.First) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadShops(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Shop lines parse as TitledCounter. GetLandmarkData reaches these records through
                ' FindShop.
                Dim record As New TitledCounter() : record.Load(lines(index))
                ' Shops are keyed by Count; FindShop and GetShopName expect that value as the id.
                shops.Add(record, "ID" & record.Count) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadNpcs(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' NPC lines parse as Assignment, keyed by Id. GetNpcName reads Name, and
                ' GetNpcValue1 and 2 read Value1 and Value2.
                Dim record As New Assignment() : record.Load(lines(index))
                npcs.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadEvents(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Event lines parse as Equipment. FindEvent returns that type, and GetEventValue1
                ' to 3 cast to it.
                Dim record As New Equipment() : record.Load(lines(index))
                gameEvents.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadEnemies(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Enemy lines parse as BattleRecord. GetBattleRecords hands out this whole
                ' collection.
                Dim record As New BattleRecord() : record.Load(lines(index))
                ' Enemies are keyed by FirstValue; the enemy getters then read from SecondValue
                ' onward.
                enemies.Add(record, "ID" & record.FirstValue) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadAreas(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Area lines parse as LabelledCounter. GetFacilityData reaches these records
                ' through FindArea, not through the doors section.
                Dim record As New LabelledCounter() : record.Load(lines(index))
                ' Areas are keyed by Count; FindArea and GetAreaName expect that value as the id.
                areas.Add(record, "ID" & record.Count) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadMaps(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Map lines parse as StatusRecord. GetStatusRecords returns this collection, while
                ' GetMaps returns monsters.
                Dim record As New StatusRecord() : record.Load(lines(index))
                ' Maps are keyed by FirstValue; the map getters then read from SecondValue onward.
                maps.Add(record, "ID" & record.FirstValue) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadCharacters(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Character lines parse as CharacterRecord, keyed by Id. GetCharacter and GetStore
                ' both look up here, and GetCharacters returns the whole collection.
                Dim record As New CharacterRecord() : record.Load(lines(index))
                characters.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadParties(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Party lines parse as TripleCounter, and GetTripleCounters returns this
                ' collection.
                Dim record As New TripleCounter() : record.Load(lines(index))
                ' Parties are keyed by First; the party getters read Second and Third.
                parties.Add(record, "ID" & record.First) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadDialogs(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Dialog lines parse as CropInfo, keyed by Id. The dialog getters read Text, Flag,
                ' SecondFlag and Value1 to Value11 from these records.
                Dim record As New CropInfo() : record.Load(lines(index))
                dialogs.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadTiles(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Tile lines parse as RecipeIngredient, keyed by Id, and GetTileValue1 to 3 read
                ' Value1 to Value3.
                Dim record As New RecipeIngredient() : record.Load(lines(index))
                tiles.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadSpells(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Spell lines parse as SpellRecord, keyed by Id. The three spell getters use the
                ' record's own numbering.
                Dim record As New SpellRecord() : record.Load(lines(index))
                spells.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadScenes(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Scene lines parse as DishData, keyed by Id. GetDish reaches them through
                ' FindScene, and the scene getters read Name and Value1 to Value14.
                Dim record As New DishData() : record.Load(lines(index))
                scenes.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadFlags(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Flag lines parse as Requirement, keyed by Id. GetFlagValue1 to 4 read Integer
                ' fields from them.
                Dim record As New Requirement() : record.Load(lines(index))
                flags.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadAnimations(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Animation lines parse as Material, keyed by Id, and only Value1 and Value2 have
                ' getters.
                Dim record As New Material() : record.Load(lines(index))
                animations.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadSounds(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Sound lines parse as SoundRecord, keyed by Id. The sound getters read Value1 to
                ' Value5, but not in matching order.
                Dim record As New SoundRecord() : record.Load(lines(index))
                sounds.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadBgms(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' BGM lines parse as ProgressRecord2, keyed by Id. The BGM getters read Name and
                ' then the five size and price fields.
                Dim record As New ProgressRecord2() : record.Load(lines(index))
                bgms.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadTraps(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Trap lines parse as Upgrade, keyed by Id, with getters for Value1 to Value3.
                Dim record As New Upgrade() : record.Load(lines(index))
                traps.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadDoors(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Door lines parse as FacilityInfo, keyed by Id. GetFacilityData does not read
                ' this collection; it reads areas.
                Dim record As New FacilityInfo() : record.Load(lines(index))
                doors.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadChests(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Chest lines parse as ProposalRecord, keyed by Id. The chest getters read Name,
                ' Value1, Flag and Value2 to Value5.
                Dim record As New ProposalRecord() : record.Load(lines(index))
                chests.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    Private Sub LoadCosts(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                ' Cost lines parse as CostRecord, keyed by Id, with getters for Value1 to Value3.
                Dim record As New CostRecord() : record.Load(lines(index))
                costs.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Receives part 25, the last record section. Part 26 holds the progress value and is converted
    ''' in LoadSaveData, not by any loader.
    ''' </summary>
    Private Sub LoadRanks(data As String)
        Dim lines As String() = data.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
        For index = 0 To lines.Count - 1
            If Not lines(index) = vbNullString Then
                Dim record As New RankRecord() : record.Load(lines(index))
                ranks.Add(record, "ID" & record.Id) : record = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' These accessors return the stored Collection itself. Adding or removing through the result
    ''' changes what the Find and Get methods see. Positional access on a Collection is 1-based and
    ''' follows file order.
    ''' </summary>
    Public Function ItemCollection() As Collection
        ' Because the field is set when the object is built, this returns an empty collection
        ' rather than Nothing before a successful load. dwx returns the same object.
        ItemCollection = items
    End Function
    Public Function MonsterCollection() As Collection
        ' MonsterCollection, dwy and GetMaps all return this same monsters object. Changes made
        ' through one name are visible through the others.
        MonsterCollection = monsters
    End Function
    Public Function SkillCollection() As Collection
        ' After a load, the Count of this collection equals the number of non-empty lines in part
        ' 2, provided no key was duplicated.
        SkillCollection = skills
    End Function
    Public Function WeaponCollection() As Collection
        ' GetParties returns this same weapons object, whose elements are PartyRecord.
        WeaponCollection = weapons
    End Function
    Public Function QuestCollection() As Collection
        ' Quest records here are the ones FindQuest, dyb, GetTool and GetTaggedRecord look up by
        ' First.
        QuestCollection = quests
    End Function
    Public Function ShopCollection() As Collection
        ShopCollection = shops
    End Function
    Public Function NpcCollection() As Collection
        NpcCollection = npcs
    End Function
    Public Function EventCollection() As Collection
        EventCollection = gameEvents
    End Function
    Public Function EnemyCollection() As Collection
        ' GetBattleRecords returns this same enemies object.
        EnemyCollection = enemies
    End Function
    Public Function AreaCollection() As Collection
        AreaCollection = areas
    End Function
    Public Function MapCollection() As Collection
        ' GetStatusRecords returns this maps object. It is not the one GetMaps returns.
        MapCollection = maps
    End Function
    Public Function CharacterCollection() As Collection
        ' GetCharacters returns this same characters object.
        CharacterCollection = characters
    End Function
    Public Function PartyCollection() As Collection
        ' GetTripleCounters returns this same parties object.
        PartyCollection = parties
    End Function
    Public Function DialogCollection() As Collection
        DialogCollection = dialogs
    End Function
    Public Function TileCollection() As Collection
        TileCollection = tiles
    End Function
    Public Function SpellCollection() As Collection
        SpellCollection = spells
    End Function
    Public Function SceneCollection() As Collection
        SceneCollection = scenes
    End Function
    Public Function FlagCollection() As Collection
        FlagCollection = flags
    End Function
    Public Function AnimationCollection() As Collection
        AnimationCollection = animations
    End Function
    Public Function SoundCollection() As Collection
        SoundCollection = sounds
    End Function
    Public Function BgmCollection() As Collection
        BgmCollection = bgms
    End Function
    Public Function TrapCollection() As Collection
        TrapCollection = traps
    End Function
    Public Function DoorCollection() As Collection
        DoorCollection = doors
    End Function
    Public Function ChestCollection() As Collection
        ChestCollection = chests
    End Function
    Public Function CostCollection() As Collection
        CostCollection = costs
    End Function
    Public Function RankCollection() As Collection
        RankCollection = ranks
    End Function
    ''' <summary>
    ''' The catch-all covers both a missing key and a stored object of another type. In either case
    ''' a new default record is returned, never Nothing. That default is not added to the
    ''' collection, so changes made to it are lost.
    ''' </summary>
    Public Function FindItem(id As Integer) As SummaryRecord
        Dim record As SummaryRecord
        ' FindItem(12) looks up "ID12". If no line had Code 12, a fresh SummaryRecord comes back,
        ' and a second call creates another one, so the two results are not the same object.
        Try : record = DirectCast(items.Item("ID" & id), SummaryRecord) : Catch : record = New SummaryRecord : End Try
        FindItem = record
    End Function
    Public Function FindMonster(id As Integer) As MapRecord
        Dim record As MapRecord
        ' LoadMonsters adds only MapRecord objects, so for loaded data the Catch fires on a
        ' missing key. An object of another type can arrive only through the collection accessors.
        Try : record = DirectCast(monsters.Item("ID" & id), MapRecord) : Catch : record = New MapRecord : End Try
        FindMonster = record
    End Function
    Public Function FindSkill(id As Integer) As SkillRecord
        Dim record As SkillRecord
        ' A negative id builds a key such as "ID-3". That key matches only a record whose Id
        ' turned into the text "-3" at load time.
        Try : record = DirectCast(skills.Item("ID" & id), SkillRecord) : Catch : record = New SkillRecord : End Try
        FindSkill = record
    End Function
    Public Function FindWeapon(id As Integer) As PartyRecord
        Dim record As PartyRecord
        ' The id here must equal the weapon's FirstValue, because that property formed the key in
        ' LoadWeapons.
        Try : record = DirectCast(weapons.Item("ID" & id), PartyRecord) : Catch : record = New PartyRecord : End Try
        FindWeapon = record
    End Function
    Public Function FindQuest(id As Integer) As TaggedRecord
        Dim record As TaggedRecord
        ' dyb, GetTool and GetTaggedRecord all forward here, so all four share this
        ' default-on-miss behaviour.
        Try : record = DirectCast(quests.Item("ID" & id), TaggedRecord) : Catch : record = New TaggedRecord : End Try
        FindQuest = record
    End Function
    Public Function FindShop(id As Integer) As TitledCounter
        Dim record As TitledCounter
        ' GetLandmarkData forwards here. A shop is found by the value its Count held when loaded.
        Try : record = DirectCast(shops.Item("ID" & id), TitledCounter) : Catch : record = New TitledCounter : End Try
        FindShop = record
    End Function
    Public Function FindNpc(id As Integer) As Assignment
        Dim record As Assignment
        Try : record = DirectCast(npcs.Item("ID" & id), Assignment) : Catch : record = New Assignment : End Try
        FindNpc = record
    End Function
    Public Function FindEvent(id As Integer) As Equipment
        Dim record As Equipment
        ' Returns Equipment, the type LoadEvents stores in the event section.
        Try : record = DirectCast(gameEvents.Item("ID" & id), Equipment) : Catch : record = New Equipment : End Try
        FindEvent = record
    End Function
    Public Function FindEnemy(id As Integer) As BattleRecord
        Dim record As BattleRecord
        Try : record = DirectCast(enemies.Item("ID" & id), BattleRecord) : Catch : record = New BattleRecord : End Try
        FindEnemy = record
    End Function
    Public Function FindArea(id As Integer) As LabelledCounter
        Dim record As LabelledCounter
        ' GetFacilityData forwards here. An area is found by the value its Count held when loaded.
        Try : record = DirectCast(areas.Item("ID" & id), LabelledCounter) : Catch : record = New LabelledCounter : End Try
        FindArea = record
    End Function
    Public Function FindMap(id As Integer) As StatusRecord
        Dim record As StatusRecord
        Try : record = DirectCast(maps.Item("ID" & id), StatusRecord) : Catch : record = New StatusRecord : End Try
        FindMap = record
    End Function
    Public Function FindCharacter(id As Integer) As CharacterRecord
        Dim record As CharacterRecord
        ' GetCharacter and GetStore both forward here. There is no separate store collection.
        Try : record = DirectCast(characters.Item("ID" & id), CharacterRecord) : Catch : record = New CharacterRecord : End Try
        FindCharacter = record
    End Function
    Public Function FindParty(id As Integer) As TripleCounter
        Dim record As TripleCounter
        ' The id must equal the party's First value, which was the key in LoadParties.
        Try : record = DirectCast(parties.Item("ID" & id), TripleCounter) : Catch : record = New TripleCounter : End Try
        FindParty = record
    End Function
    Public Function FindDialog(id As Integer) As CropInfo
        Dim record As CropInfo
        Try : record = DirectCast(dialogs.Item("ID" & id), CropInfo) : Catch : record = New CropInfo : End Try
        FindDialog = record
    End Function
    Public Function FindTile(id As Integer) As RecipeIngredient
        Dim record As RecipeIngredient
        Try : record = DirectCast(tiles.Item("ID" & id), RecipeIngredient) : Catch : record = New RecipeIngredient : End Try
        FindTile = record
    End Function
    Public Function FindSpell(id As Integer) As SpellRecord
        Dim record As SpellRecord
        Try : record = DirectCast(spells.Item("ID" & id), SpellRecord) : Catch : record = New SpellRecord : End Try
        FindSpell = record
    End Function
    Public Function FindScene(id As Integer) As DishData
        Dim record As DishData
        ' GetDish forwards here, so dish lookups and scene lookups are the same operation.
        Try : record = DirectCast(scenes.Item("ID" & id), DishData) : Catch : record = New DishData : End Try
        FindScene = record
    End Function
    Public Function FindFlag(id As Integer) As Requirement
        Dim record As Requirement
        Try : record = DirectCast(flags.Item("ID" & id), Requirement) : Catch : record = New Requirement : End Try
        FindFlag = record
    End Function
    Public Function FindAnimation(id As Integer) As Material
        Dim record As Material
        Try : record = DirectCast(animations.Item("ID" & id), Material) : Catch : record = New Material : End Try
        FindAnimation = record
    End Function
    Public Function FindSound(id As Integer) As SoundRecord
        Dim record As SoundRecord
        Try : record = DirectCast(sounds.Item("ID" & id), SoundRecord) : Catch : record = New SoundRecord : End Try
        FindSound = record
    End Function
    Public Function FindBgm(id As Integer) As ProgressRecord2
        Dim record As ProgressRecord2
        Try : record = DirectCast(bgms.Item("ID" & id), ProgressRecord2) : Catch : record = New ProgressRecord2 : End Try
        FindBgm = record
    End Function
    Public Function FindTrap(id As Integer) As Upgrade
        Dim record As Upgrade
        Try : record = DirectCast(traps.Item("ID" & id), Upgrade) : Catch : record = New Upgrade : End Try
        FindTrap = record
    End Function
    Public Function FindDoor(id As Integer) As FacilityInfo
        Dim record As FacilityInfo
        ' Unlike several other sections, doors have no alias method. Callers reach them only
        ' through FindDoor, DoorCollection and the door getters.
        Try : record = DirectCast(doors.Item("ID" & id), FacilityInfo) : Catch : record = New FacilityInfo : End Try
        FindDoor = record
    End Function
    Public Function FindChest(id As Integer) As ProposalRecord
        Dim record As ProposalRecord
        Try : record = DirectCast(chests.Item("ID" & id), ProposalRecord) : Catch : record = New ProposalRecord : End Try
        FindChest = record
    End Function
    Public Function FindCost(id As Integer) As CostRecord
        Dim record As CostRecord
        Try : record = DirectCast(costs.Item("ID" & id), CostRecord) : Catch : record = New CostRecord : End Try
        FindCost = record
    End Function
    Public Function FindRank(id As Integer) As RankRecord
        Dim record As RankRecord
        ' A rank record comes back either from the ranks collection or as a new default. The
        ' default is never stored, so a later call does not find it.
        Try : record = DirectCast(ranks.Item("ID" & id), RankRecord) : Catch : record = New RankRecord : End Try
        FindRank = record
    End Function
    ''' <summary>
    ''' Every Get method returns "", 0 or False when the id is missing. A missing record therefore
    ''' looks the same as one whose field really holds that default.
    ''' </summary>
    Public Function GetItemName(id As Integer) As String
        Dim value As String = ""
        ' Each getter repeats the full key lookup, so reading a name plus nine values costs ten
        ' lookups. FindItem once costs a single lookup, but on a miss its fields hold the record
        ' type's own defaults, not the "" and 0 used here.
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Title : Catch : End Try
        GetItemName = value
    End Function
    ''' <summary>
    ''' Item value getters 1 to 9 read Level, Power, Defense, Speed, Luck, Cost, Range, Cooldown and
    ''' Duration, in that order.
    ''' </summary>
    Public Function GetItemValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' If the item with Code 12 has Level 5, GetItemValue1(12) returns 5. GetItemValue1(99)
        ' with no such item returns 0.
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Level : Catch : End Try
        GetItemValue1 = value
    End Function
    Public Function GetItemValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Power : Catch : End Try
        GetItemValue2 = value
    End Function
    Public Function GetItemValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Defense : Catch : End Try
        GetItemValue3 = value
    End Function
    Public Function GetItemValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Speed : Catch : End Try
        GetItemValue4 = value
    End Function
    Public Function GetItemValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Luck : Catch : End Try
        GetItemValue5 = value
    End Function
    Public Function GetItemValue6(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Cost : Catch : End Try
        GetItemValue6 = value
    End Function
    Public Function GetItemValue7(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Range : Catch : End Try
        GetItemValue7 = value
    End Function
    Public Function GetItemValue8(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Cooldown : Catch : End Try
        GetItemValue8 = value
    End Function
    Public Function GetItemValue9(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(items.Item("ID" & id), SummaryRecord).Duration : Catch : End Try
        GetItemValue9 = value
    End Function
    Public Function GetMonsterName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the MapRecord stored under the monster's Id. A missing monster gives "".
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).Name : Catch : End Try
        GetMonsterName = value
    End Function
    ''' <summary>
    ''' Monster numbering is offset by one: Value1 reads SecondAttribute, and so on up to Value5,
    ''' which reads SixthAttribute.
    ''' </summary>
    Public Function GetMonsterValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' The Catch also absorbs an exception thrown inside the property getter itself, so any
        ' failure in MapRecord also reads as 0.
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).SecondAttribute : Catch : End Try
        GetMonsterValue1 = value
    End Function
    Public Function GetMonsterValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).ThirdAttribute : Catch : End Try
        GetMonsterValue2 = value
    End Function
    Public Function GetMonsterValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).FourthAttribute : Catch : End Try
        GetMonsterValue3 = value
    End Function
    Public Function GetMonsterValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).FifthAttribute : Catch : End Try
        GetMonsterValue4 = value
    End Function
    Public Function GetMonsterValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(monsters.Item("ID" & id), MapRecord).SixthAttribute : Catch : End Try
        GetMonsterValue5 = value
    End Function
    Public Function GetSkillValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Skill getters use the record's own numbering: Value1 reads Value1.
        Try : value = DirectCast(skills.Item("ID" & id), SkillRecord).Value1 : Catch : End Try
        GetSkillValue1 = value
    End Function
    Public Function GetSkillValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(skills.Item("ID" & id), SkillRecord).Value2 : Catch : End Try
        GetSkillValue2 = value
    End Function
    Public Function GetSkillValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(skills.Item("ID" & id), SkillRecord).Value3 : Catch : End Try
        GetSkillValue3 = value
    End Function
    ''' <summary>
    ''' Weapon ValueN reads the property one place later: 1 reads SecondValue, 2 reads ThirdValue, 3
    ''' reads FourthValue.
    ''' </summary>
    Public Function GetWeaponValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' For a weapon loaded with FirstValue 4 and SecondValue 30, GetWeaponValue1(4) returns 30.
        Try : value = DirectCast(weapons.Item("ID" & id), PartyRecord).SecondValue : Catch : End Try
        GetWeaponValue1 = value
    End Function
    Public Function GetWeaponValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(weapons.Item("ID" & id), PartyRecord).ThirdValue : Catch : End Try
        GetWeaponValue2 = value
    End Function
    Public Function GetWeaponValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(weapons.Item("ID" & id), PartyRecord).FourthValue : Catch : End Try
        GetWeaponValue3 = value
    End Function
    Public Function GetQuestName(id As Integer) As String
        Dim value As String = ""
        ' Reads Label from the quest stored under its First value. A missing quest gives "".
        Try : value = DirectCast(quests.Item("ID" & id), TaggedRecord).Label : Catch : End Try
        GetQuestName = value
    End Function
    ''' <summary>
    ''' Returns False both for a missing quest and for one whose IsActive is False.
    ''' </summary>
    Public Function GetQuestFlag(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(quests.Item("ID" & id), TaggedRecord).IsActive : Catch : End Try
        GetQuestFlag = value
    End Function
    Public Function GetShopName(id As Integer) As String
        Dim value As String = ""
        ' Reads Label of the TitledCounter. A shop whose Count was 2 is found by GetShopName(2).
        Try : value = DirectCast(shops.Item("ID" & id), TitledCounter).Label : Catch : End Try
        GetShopName = value
    End Function
    Public Function GetNpcName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name of the Assignment stored under the NPC's Id.
        Try : value = DirectCast(npcs.Item("ID" & id), Assignment).Name : Catch : End Try
        GetNpcName = value
    End Function
    Public Function GetNpcValue1(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(npcs.Item("ID" & id), Assignment).Value1 : Catch : End Try
        GetNpcValue1 = value
    End Function
    Public Function GetNpcValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(npcs.Item("ID" & id), Assignment).Value2 : Catch : End Try
        GetNpcValue2 = value
    End Function
    Public Function GetEventValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Event getters use the record's numbering directly: Value1 to Value3.
        Try : value = DirectCast(gameEvents.Item("ID" & id), Equipment).Value1 : Catch : End Try
        GetEventValue1 = value
    End Function
    Public Function GetEventValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(gameEvents.Item("ID" & id), Equipment).Value2 : Catch : End Try
        GetEventValue2 = value
    End Function
    Public Function GetEventValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(gameEvents.Item("ID" & id), Equipment).Value3 : Catch : End Try
        GetEventValue3 = value
    End Function
    ''' <summary>
    ''' Enemy ValueN reads the property one place later, from SecondValue to FourthValue.
    ''' </summary>
    Public Function GetEnemyValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' For an enemy loaded with FirstValue 8 and SecondValue 50, GetEnemyValue1(8) returns 50.
        ' An unknown id gives 0.
        Try : value = DirectCast(enemies.Item("ID" & id), BattleRecord).SecondValue : Catch : End Try
        GetEnemyValue1 = value
    End Function
    Public Function GetEnemyValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(enemies.Item("ID" & id), BattleRecord).ThirdValue : Catch : End Try
        GetEnemyValue2 = value
    End Function
    Public Function GetEnemyValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(enemies.Item("ID" & id), BattleRecord).FourthValue : Catch : End Try
        GetEnemyValue3 = value
    End Function
    ''' <summary>
    ''' Returns False both for a missing enemy and for one whose FlagValue is False.
    ''' </summary>
    Public Function GetEnemyFlag(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(enemies.Item("ID" & id), BattleRecord).FlagValue : Catch : End Try
        GetEnemyFlag = value
    End Function
    Public Function GetAreaName(id As Integer) As String
        Dim value As String = ""
        ' Reads Title, not Label, from the area's LabelledCounter, which is keyed by Count.
        Try : value = DirectCast(areas.Item("ID" & id), LabelledCounter).Title : Catch : End Try
        GetAreaName = value
    End Function
    ''' <summary>
    ''' Map ValueN reads the property one place later, from SecondValue to FourthValue.
    ''' </summary>
    Public Function GetMapValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' For a map loaded with FirstValue 3 and SecondValue 16, GetMapValue1(3) returns 16.
        Try : value = DirectCast(maps.Item("ID" & id), StatusRecord).SecondValue : Catch : End Try
        GetMapValue1 = value
    End Function
    Public Function GetMapValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(maps.Item("ID" & id), StatusRecord).ThirdValue : Catch : End Try
        GetMapValue2 = value
    End Function
    Public Function GetMapValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(maps.Item("ID" & id), StatusRecord).FourthValue : Catch : End Try
        GetMapValue3 = value
    End Function
    ''' <summary>
    ''' Returns False both for a missing map and for one whose IsEnabled is False.
    ''' </summary>
    Public Function GetMapFlag(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(maps.Item("ID" & id), StatusRecord).IsEnabled : Catch : End Try
        GetMapFlag = value
    End Function
    Public Function GetCharacterName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the character stored under its Id. A missing character gives "".
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).Name : Catch : End Try
        GetCharacterName = value
    End Function
    ''' <summary>
    ''' Character ValueN reads attribute N+1, so Value1 reads SecondAttribute and Value13 reads
    ''' FourteenthAttribute.
    ''' </summary>
    Public Function GetCharacterValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' GetCharacterValue1(7) returns the SecondAttribute of the character with Id 7, or 0 if
        ' none was loaded.
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).SecondAttribute : Catch : End Try
        GetCharacterValue1 = value
    End Function
    Public Function GetCharacterValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).ThirdAttribute : Catch : End Try
        GetCharacterValue2 = value
    End Function
    Public Function GetCharacterValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).FourthAttribute : Catch : End Try
        GetCharacterValue3 = value
    End Function
    Public Function GetCharacterValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).FifthAttribute : Catch : End Try
        GetCharacterValue4 = value
    End Function
    Public Function GetCharacterValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).SixthAttribute : Catch : End Try
        GetCharacterValue5 = value
    End Function
    Public Function GetCharacterValue6(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).SeventhAttribute : Catch : End Try
        GetCharacterValue6 = value
    End Function
    Public Function GetCharacterValue7(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).EighthAttribute : Catch : End Try
        GetCharacterValue7 = value
    End Function
    Public Function GetCharacterValue8(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).NinthAttribute : Catch : End Try
        GetCharacterValue8 = value
    End Function
    Public Function GetCharacterValue9(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).TenthAttribute : Catch : End Try
        GetCharacterValue9 = value
    End Function
    Public Function GetCharacterValue10(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).EleventhAttribute : Catch : End Try
        GetCharacterValue10 = value
    End Function
    Public Function GetCharacterValue11(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).TwelfthAttribute : Catch : End Try
        GetCharacterValue11 = value
    End Function
    Public Function GetCharacterValue12(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).ThirteenthAttribute : Catch : End Try
        GetCharacterValue12 = value
    End Function
    Public Function GetCharacterValue13(id As Integer) As Integer
        Dim value As Integer = 0
        ' GetCharacterValue13 is the last numbered character getter. FourteenthAttribute is the
        ' highest attribute read from a CharacterRecord here.
        Try : value = DirectCast(characters.Item("ID" & id), CharacterRecord).FourteenthAttribute : Catch : End Try
        GetCharacterValue13 = value
    End Function
    ''' <summary>
    ''' Party Value1 reads Second and Value2 reads Third. First is the key used at load time.
    ''' </summary>
    Public Function GetPartyValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' For a party loaded with First 1, Second 10 and Third 20, GetPartyValue1(1) returns 10
        ' and GetPartyValue2(1) returns 20.
        Try : value = DirectCast(parties.Item("ID" & id), TripleCounter).Second : Catch : End Try
        GetPartyValue1 = value
    End Function
    Public Function GetPartyValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(parties.Item("ID" & id), TripleCounter).Third : Catch : End Try
        GetPartyValue2 = value
    End Function
    Public Function GetDialogText(id As Integer) As String
        Dim value As String = ""
        ' Reads Text from the CropInfo stored under the dialog's Id. A missing dialog gives "".
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Text : Catch : End Try
        GetDialogText = value
    End Function
    ''' <summary>
    ''' Reads Flag; the second Boolean, SecondFlag, is exposed through GetDialogValue10.
    ''' </summary>
    Public Function GetDialogFlag(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Flag : Catch : End Try
        GetDialogFlag = value
    End Function
    Public Function GetDialogValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Dialog Value1 to Value9 match the record's numbering. The offset starts only after
        ' GetDialogValue10.
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value1 : Catch : End Try
        GetDialogValue1 = value
    End Function
    Public Function GetDialogValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value2 : Catch : End Try
        GetDialogValue2 = value
    End Function
    Public Function GetDialogValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value3 : Catch : End Try
        GetDialogValue3 = value
    End Function
    Public Function GetDialogValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value4 : Catch : End Try
        GetDialogValue4 = value
    End Function
    Public Function GetDialogValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value5 : Catch : End Try
        GetDialogValue5 = value
    End Function
    Public Function GetDialogValue6(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value6 : Catch : End Try
        GetDialogValue6 = value
    End Function
    Public Function GetDialogValue7(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value7 : Catch : End Try
        GetDialogValue7 = value
    End Function
    Public Function GetDialogValue8(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value8 : Catch : End Try
        GetDialogValue8 = value
    End Function
    Public Function GetDialogValue9(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value9 : Catch : End Try
        GetDialogValue9 = value
    End Function
    ''' <summary>
    ''' Unlike its neighbours, this getter returns a Boolean, SecondFlag, with False as the default.
    ''' As a result, GetDialogValue11 and GetDialogValue12 read Value10 and Value11.
    ''' </summary>
    Public Function GetDialogValue10(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).SecondFlag : Catch : End Try
        GetDialogValue10 = value
    End Function
    ''' <summary>
    ''' Numbering is one ahead of the record from here on: DialogValue11 reads Value10.
    ''' </summary>
    Public Function GetDialogValue11(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value10 : Catch : End Try
        GetDialogValue11 = value
    End Function
    Public Function GetDialogValue12(id As Integer) As Integer
        Dim value As Integer = 0
        ' Value11 is the highest dialog field read, and GetDialogValue12 is the last dialog
        ' getter.
        Try : value = DirectCast(dialogs.Item("ID" & id), CropInfo).Value11 : Catch : End Try
        GetDialogValue12 = value
    End Function
    Public Function GetTileValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Tile getters use the record's numbering directly: Value1 to Value3.
        Try : value = DirectCast(tiles.Item("ID" & id), RecipeIngredient).Value1 : Catch : End Try
        GetTileValue1 = value
    End Function
    Public Function GetTileValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(tiles.Item("ID" & id), RecipeIngredient).Value2 : Catch : End Try
        GetTileValue2 = value
    End Function
    Public Function GetTileValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(tiles.Item("ID" & id), RecipeIngredient).Value3 : Catch : End Try
        GetTileValue3 = value
    End Function
    Public Function GetSpellValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Spell getters use the record's numbering directly: Value1 to Value3.
        Try : value = DirectCast(spells.Item("ID" & id), SpellRecord).Value1 : Catch : End Try
        GetSpellValue1 = value
    End Function
    Public Function GetSpellValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(spells.Item("ID" & id), SpellRecord).Value2 : Catch : End Try
        GetSpellValue2 = value
    End Function
    Public Function GetSpellValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(spells.Item("ID" & id), SpellRecord).Value3 : Catch : End Try
        GetSpellValue3 = value
    End Function
    Public Function GetSceneName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the DishData stored under the scene's Id, the same record GetDish
        ' returns.
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Name : Catch : End Try
        GetSceneName = value
    End Function
    Public Function GetSceneValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' All fourteen scene getters match the record's numbering, from Value1 to Value14.
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value1 : Catch : End Try
        GetSceneValue1 = value
    End Function
    Public Function GetSceneValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value2 : Catch : End Try
        GetSceneValue2 = value
    End Function
    Public Function GetSceneValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value3 : Catch : End Try
        GetSceneValue3 = value
    End Function
    Public Function GetSceneValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value4 : Catch : End Try
        GetSceneValue4 = value
    End Function
    Public Function GetSceneValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value5 : Catch : End Try
        GetSceneValue5 = value
    End Function
    Public Function GetSceneValue6(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value6 : Catch : End Try
        GetSceneValue6 = value
    End Function
    Public Function GetSceneValue7(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value7 : Catch : End Try
        GetSceneValue7 = value
    End Function
    Public Function GetSceneValue8(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value8 : Catch : End Try
        GetSceneValue8 = value
    End Function
    Public Function GetSceneValue9(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value9 : Catch : End Try
        GetSceneValue9 = value
    End Function
    Public Function GetSceneValue10(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value10 : Catch : End Try
        GetSceneValue10 = value
    End Function
    Public Function GetSceneValue11(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value11 : Catch : End Try
        GetSceneValue11 = value
    End Function
    Public Function GetSceneValue12(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value12 : Catch : End Try
        GetSceneValue12 = value
    End Function
    Public Function GetSceneValue13(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value13 : Catch : End Try
        GetSceneValue13 = value
    End Function
    Public Function GetSceneValue14(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(scenes.Item("ID" & id), DishData).Value14 : Catch : End Try
        GetSceneValue14 = value
    End Function
    Public Function GetFlagValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Flag getters return Integer values from Requirement, with 0 when the id is missing.
        Try : value = DirectCast(flags.Item("ID" & id), Requirement).Value1 : Catch : End Try
        GetFlagValue1 = value
    End Function
    Public Function GetFlagValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(flags.Item("ID" & id), Requirement).Value2 : Catch : End Try
        GetFlagValue2 = value
    End Function
    Public Function GetFlagValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(flags.Item("ID" & id), Requirement).Value3 : Catch : End Try
        GetFlagValue3 = value
    End Function
    Public Function GetFlagValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(flags.Item("ID" & id), Requirement).Value4 : Catch : End Try
        GetFlagValue4 = value
    End Function
    Public Function GetAnimationValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Animation getters use the record's numbering directly: Value1 and Value2.
        Try : value = DirectCast(animations.Item("ID" & id), Material).Value1 : Catch : End Try
        GetAnimationValue1 = value
    End Function
    Public Function GetAnimationValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(animations.Item("ID" & id), Material).Value2 : Catch : End Try
        GetAnimationValue2 = value
    End Function
    Public Function GetSoundValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Among the sound getters, this is the only one whose number matches the property it
        ' reads.
        Try : value = DirectCast(sounds.Item("ID" & id), SoundRecord).Value1 : Catch : End Try
        GetSoundValue1 = value
    End Function
    ''' <summary>
    ''' The sound getters do not follow the record's numbering: Value2 reads Value3, Value3 reads
    ''' Value4, Value4 reads Value5, and Value5 reads Value2.
    ''' </summary>
    Public Function GetSoundValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(sounds.Item("ID" & id), SoundRecord).Value3 : Catch : End Try
        GetSoundValue2 = value
    End Function
    Public Function GetSoundValue3(id As Integer) As Integer
        Dim value As Integer = 0
        ' For a sound with Value2 8, Value3 9, Value4 10 and Value5 11, getters 2 to 5 return 9,
        ' 10, 11 and 8.
        Try : value = DirectCast(sounds.Item("ID" & id), SoundRecord).Value4 : Catch : End Try
        GetSoundValue3 = value
    End Function
    Public Function GetSoundValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(sounds.Item("ID" & id), SoundRecord).Value5 : Catch : End Try
        GetSoundValue4 = value
    End Function
    ''' <summary>
    ''' Reads Value2, not Value5. See the mapping noted on GetSoundValue2.
    ''' </summary>
    Public Function GetSoundValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(sounds.Item("ID" & id), SoundRecord).Value2 : Catch : End Try
        GetSoundValue5 = value
    End Function
    Public Function GetBgmName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the ProgressRecord2 stored under the BGM's Id. A missing BGM gives "".
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Name : Catch : End Try
        GetBgmName = value
    End Function
    ''' <summary>
    ''' The BGM getters 1 to 5 read Width, Height, Depth, Weight and Price, in that order.
    ''' </summary>
    Public Function GetBgmValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' For a BGM with Width 640, GetBgmValue1 returns 640. An unknown id gives 0.
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Width : Catch : End Try
        GetBgmValue1 = value
    End Function
    Public Function GetBgmValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Height : Catch : End Try
        GetBgmValue2 = value
    End Function
    Public Function GetBgmValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Depth : Catch : End Try
        GetBgmValue3 = value
    End Function
    Public Function GetBgmValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Weight : Catch : End Try
        GetBgmValue4 = value
    End Function
    Public Function GetBgmValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(bgms.Item("ID" & id), ProgressRecord2).Price : Catch : End Try
        GetBgmValue5 = value
    End Function
    Public Function GetTrapValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Trap getters use the record's numbering directly: Value1 to Value3.
        Try : value = DirectCast(traps.Item("ID" & id), Upgrade).Value1 : Catch : End Try
        GetTrapValue1 = value
    End Function
    Public Function GetTrapValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(traps.Item("ID" & id), Upgrade).Value2 : Catch : End Try
        GetTrapValue2 = value
    End Function
    Public Function GetTrapValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(traps.Item("ID" & id), Upgrade).Value3 : Catch : End Try
        GetTrapValue3 = value
    End Function
    Public Function GetDoorName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the FacilityInfo stored under the door's Id.
        Try : value = DirectCast(doors.Item("ID" & id), FacilityInfo).Name : Catch : End Try
        GetDoorName = value
    End Function
    Public Function GetDoorValue1(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(doors.Item("ID" & id), FacilityInfo).Value1 : Catch : End Try
        GetDoorValue1 = value
    End Function
    Public Function GetDoorValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(doors.Item("ID" & id), FacilityInfo).Value2 : Catch : End Try
        GetDoorValue2 = value
    End Function
    Public Function GetChestName(id As Integer) As String
        Dim value As String = ""
        ' Reads Name from the ProposalRecord stored under the chest's Id.
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Name : Catch : End Try
        GetChestName = value
    End Function
    Public Function GetChestValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Reads Value1. In the accessor order, the chest's Flag getter comes next, before Value2.
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Value1 : Catch : End Try
        GetChestValue1 = value
    End Function
    ''' <summary>
    ''' Returns False both for a missing chest and for one whose Flag is False. The numbered chest
    ''' getters continue with Value2 after it.
    ''' </summary>
    Public Function GetChestFlag(id As Integer) As Boolean
        Dim value As Boolean = False
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Flag : Catch : End Try
        GetChestFlag = value
    End Function
    Public Function GetChestValue2(id As Integer) As Integer
        Dim value As Integer = 0
        ' Reads Value2. From here the chest numbering again matches the record.
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Value2 : Catch : End Try
        GetChestValue2 = value
    End Function
    Public Function GetChestValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Value3 : Catch : End Try
        GetChestValue3 = value
    End Function
    Public Function GetChestValue4(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Value4 : Catch : End Try
        GetChestValue4 = value
    End Function
    Public Function GetChestValue5(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(chests.Item("ID" & id), ProposalRecord).Value5 : Catch : End Try
        GetChestValue5 = value
    End Function
    Public Function GetCostValue1(id As Integer) As Integer
        Dim value As Integer = 0
        ' Cost getters use the record's numbering directly: Value1 to Value3.
        Try : value = DirectCast(costs.Item("ID" & id), CostRecord).Value1 : Catch : End Try
        GetCostValue1 = value
    End Function
    Public Function GetCostValue2(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(costs.Item("ID" & id), CostRecord).Value2 : Catch : End Try
        GetCostValue2 = value
    End Function
    Public Function GetCostValue3(id As Integer) As Integer
        Dim value As Integer = 0
        Try : value = DirectCast(costs.Item("ID" & id), CostRecord).Value3 : Catch : End Try
        GetCostValue3 = value
    End Function
    Public Function GetRankName(id As Integer) As String
        Dim value As String = ""
        ' The only rank getter; it reads Name and gives "" when the id is missing.
        Try : value = DirectCast(ranks.Item("ID" & id), RankRecord).Name : Catch : End Try
        GetRankName = value
    End Function
    ' Names the callers use, in declaration order.
    Public Function dvv(password As String) As Boolean
        ' Forwards to LoadSaveData. Calling both dvv and LoadSaveData on one instance counts as
        ' two loads, and the second successful load throws on duplicate keys.
        Return LoadSaveData(password)
    End Function
    Public Function dvw() As Integer
        ' Forwards to GetProgress, so it throws the same way when no load has succeeded.
        Return GetProgress()
    End Function
    Public Function dwx() As Collection
        ' Returns the same items object as ItemCollection.
        Return ItemCollection()
    End Function
    Public Function dwy() As Collection
        ' Returns the same monsters object as MonsterCollection and GetMaps.
        Return MonsterCollection()
    End Function
    Public Function dxx(id As Integer) As SummaryRecord
        ' Forwards to FindItem, so a missing id gives a new default SummaryRecord.
        Return FindItem(id)
    End Function
    Public Function dyb(id As Integer) As TaggedRecord
        ' Forwards to FindQuest, the same lookup as GetTool and GetTaggedRecord.
        Return FindQuest(id)
    End Function
    ' The other callers' words: cities are the monster section, landmarks the shop section (Label),
    ' town facilities the area section (Title), stores the characters, cookware and research the
    ' quest section, dishes the scene section.
    Public Function GetMaps() As Collection
        ' Returns monsters, whose elements are MapRecord, not the maps field of StatusRecord
        ' entries.
        Return MonsterCollection()
    End Function
    Public Function GetParties() As Collection
        ' Returns weapons, whose elements are PartyRecord, not the parties field of TripleCounter
        ' entries.
        Return WeaponCollection()
    End Function
    Public Function GetBattleRecords() As Collection
        ' Returns the enemies collection of BattleRecord entries.
        Return EnemyCollection()
    End Function
    Public Function GetStatusRecords() As Collection
        ' Returns the maps field, whose elements are StatusRecord.
        Return MapCollection()
    End Function
    Public Function GetCharacters() As Collection
        ' Returns the characters collection, the same object as CharacterCollection.
        Return CharacterCollection()
    End Function
    Public Function GetTripleCounters() As Collection
        ' Returns the parties field, whose elements are TripleCounter.
        Return PartyCollection()
    End Function
    Public Function GetTool(id As Integer) As TaggedRecord
        ' Same lookup as GetTaggedRecord and dyb. All three return a TaggedRecord from quests.
        Return FindQuest(id)
    End Function
    Public Function GetTaggedRecord(id As Integer) As TaggedRecord
        Return FindQuest(id)
    End Function
    Public Function GetLandmarkData(id As Integer) As TitledCounter
        ' Forwards to FindShop and returns a TitledCounter, or a new default on a miss.
        Return FindShop(id)
    End Function
    Public Function GetFacilityData(id As Integer) As LabelledCounter
        ' Forwards to FindArea and returns a LabelledCounter, or a new default on a miss.
        Return FindArea(id)
    End Function
    Public Function GetCharacter(id As Integer) As CharacterRecord
        ' Same lookup as GetStore. Both return a CharacterRecord from characters.
        Return FindCharacter(id)
    End Function
    Public Function GetStore(id As Integer) As CharacterRecord
        ' Forwards to FindCharacter, so a store id is a character Id.
        Return FindCharacter(id)
    End Function
    Public Function GetDish(id As Integer) As DishData
        ' Forwards to FindScene, so a dish id is a scene Id and the result is a DishData.
        Return FindScene(id)
    End Function
End Class
