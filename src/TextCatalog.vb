''' <summary>
''' Maps the game's enumerations to Japanese display labels and back, with all the enums nested
''' inside this class, so outside code names them as TextCatalog.RoomTheme and so on. For each enum
''' there is an ...Text function that picks a label with Select Case, a Parse... function that turns
''' a label back into the base member, and a ...Min/...Max pair that returns the lowest and highest
''' labelled integer as a fixed number. Alias members only add names to numbers that already exist,
''' so an alias shows its base member's label. Nothing is stored between calls. Unknown input falls
''' through: Text gives an empty string and Parse gives the enum cast from -1.
''' </summary>
Public Class TextCatalog

    ''' <summary>
    ''' Each ...Text function below works the same way: Select Case compares the enum's integer with
    ''' each labelled member and returns that member's label. An alias is only another name for the
    ''' same integer, so ItemQualityText(ItemQuality.Fine) takes the Standard case (2) and returns
    ''' "普通の". A value with no case, such as CType(4, ItemQuality) or the -1 that ParseItemQuality
    ''' returns for an unknown string, gives the empty string.
    ''' </summary>
    Public Function ItemQualityText(ByVal value As ItemQuality) As String
        ' None of these Select blocks has a Case Else. Starting from the empty string is what
        ' makes an unlabelled value come back as "" rather than Nothing, and no input makes these
        ' functions throw.
        Dim label As String = ""
        Select Case value
            Case ItemQuality.Cheap
                label = "チープな"
            Case ItemQuality.Standard
                label = "普通の"
            Case ItemQuality.Premium
                label = "上質な"
        End Select
        ' This Return after End Select is the only exit, so the result is always one of the three
        ' labels or "". ParseItemQuality holds its own copies of the same strings, so a label
        ' changed here must be changed there too.
        Return label
    End Function

    ''' <summary>
    ''' Covers all thirteen values from 1 to 13, the range RoomThemeMin and RoomThemeMax return.
    ''' Aliases resolve through their numbers: Kitchen and fzj equal Bath (12), so both show "風呂",
    ''' and Dining and fzk equal DiningHall (13). The labels for 1 to 11 end in で, while those for
    ''' 12 and 13 do not, so text built around a theme label sees two different shapes.
    ''' </summary>
    Public Function RoomThemeText(ByVal value As RoomTheme) As String
        Dim label As String = ""
        Select Case value
            Case RoomTheme.Plain
                label = "特徴のない"
            Case RoomTheme.Chic
                label = "シックで"
            Case RoomTheme.Sturdy
                label = "頑丈で"
            Case RoomTheme.Fancy
                label = "ファンシーで"
            Case RoomTheme.Stylish
                label = "おしゃれで"
            Case RoomTheme.Wild
                label = "ワイルドで"
            Case RoomTheme.Jungle
                label = "ジャングルで"
            Case RoomTheme.Resort
                label = "避暑地風で"
            Case RoomTheme.Fantasy
                label = "異世界風で"
            Case RoomTheme.Gorgeous
                label = "ゴージャスで"
            Case RoomTheme.Pop
                label = "ポップで"
            Case RoomTheme.Bath
                ' Four member names share this value 12 (Bath, Kitchen, fzj and the Bath label's
                ' parse result). Changing this string changes what all of them display, and
                ' ParseRoomTheme's "風呂" case must change with it for the round trip to keep
                ' working.
                label = "風呂"
            Case RoomTheme.DiningHall
                label = "食堂"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Nine labels for 1 to 9. The aliases take the label of the member they equal, so
    ''' OccupationText(Occupation.Hunter) returns the Noble label "貴族" (4). The strings 商人, 職人 and
    ''' 冒険者 also appear in WorkerKindText, but the numbers differ: CType(Occupation.Merchant,
    ''' WorkerKind) is 2, which is WorkerKind.Adventurer, not WorkerKind.Merchant.
    ''' </summary>
    Public Function OccupationText(ByVal value As Occupation) As String
        Dim label As String = ""
        Select Case value
            Case Occupation.Traveler
                label = "旅人"
            Case Occupation.Merchant
                label = "商人"
            Case Occupation.Adventurer
                label = "冒険者"
            Case Occupation.Noble
                label = "貴族"
            Case Occupation.Knight
                label = "騎士"
            Case Occupation.Craftsman
                label = "職人"
            Case Occupation.Farmer
                label = "農民"
            Case Occupation.Official
                label = "役人"
            Case Occupation.Priest
                label = "神官"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Four labels, 1 to 4, with no aliases. 0, which is what an AgeGroup variable holds before it
    ''' is assigned, has no case and shows as the empty string.
    ''' </summary>
    Public Function AgeGroupText(ByVal value As AgeGroup) As String
        Dim label As String = ""
        Select Case value
            Case AgeGroup.Child
                label = "子供"
            Case AgeGroup.Youth
                label = "若者"
            Case AgeGroup.MiddleAged
                label = "中年"
            Case AgeGroup.Elder
                label = "老人"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, unlike most enums here: Male is 0, so a Gender variable that was never assigned
    ''' already reads as Male and shows "男性" instead of "". GenderMin and GenderMax return 0 and 1
    ''' to match.
    ''' </summary>
    Public Function GenderText(ByVal value As Gender) As String
        Dim label As String = ""
        Select Case value
            Case Gender.Male
                label = "男性"
            Case Gender.Female
                label = "女性"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Twenty-seven labels, 1 to 27, and DishTrait has no aliases. "野菜" is also the label of
    ''' Ingredient.Vegetable, but that member is 4 while DishTrait.Vegetable is 23, so the same word
    ''' does not mean the same number in the two enums.
    ''' </summary>
    Public Function DishTraitText(ByVal value As DishTrait) As String
        Dim label As String = ""
        Select Case value
            Case DishTrait.Sweet
                label = "甘い"
            Case DishTrait.Spicy
                label = "辛い"
            Case DishTrait.Sour
                label = "酸っぱい"
            Case DishTrait.Cold
                label = "冷たい"
            Case DishTrait.Healthy
                label = "ヘルシー"
            Case DishTrait.Meat
                label = "肉"
            Case DishTrait.Offal
                label = "内臓"
            Case DishTrait.Snack
                label = "おつまみ"
            Case DishTrait.Colorful
                label = "カラフル"
            Case DishTrait.Tender
                label = "柔らかい"
            Case DishTrait.Firm
                label = "固い"
            Case DishTrait.Bitter
                label = "苦い"
            Case DishTrait.Hotpot
                label = "鍋"
            Case DishTrait.Dry
                label = "ぱさぱさ"
            Case DishTrait.Moist
                label = "しっとり"
            Case DishTrait.Seafood
                label = "魚介"
            Case DishTrait.RiceBowl
                label = "丼物"
            Case DishTrait.Oily
                label = "油"
            Case DishTrait.FlourBased
                label = "粉もの"
            Case DishTrait.Noodles
                label = "麺類"
            Case DishTrait.SetMeal
                label = "定食"
            Case DishTrait.Salty
                label = "しょっぱい"
            Case DishTrait.Vegetable
                label = "野菜"
            Case DishTrait.Alcohol
                label = "酒"
            Case DishTrait.SoftDrink
                label = "清涼飲料"
            Case DishTrait.EggDish
                label = "卵料理"
            Case DishTrait.Staple
                label = "主食"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Sixteen labels, 1 to 16. Many aliases stand on these values, and each shows its base
    ''' member's label, whatever its own name: Meat equals Pork (6) and shows "豚肉", Wine equals
    ''' Water (9) and shows "水", Mushroom equals Chicken (5) and shows "鶏肉".
    ''' </summary>
    Public Function IngredientText(ByVal value As Ingredient) As String
        Dim label As String = ""
        Select Case value
            Case Ingredient.Wheat
                label = "小麦"
            Case Ingredient.Rice
                label = "米"
            Case Ingredient.Fish
                label = "魚"
            Case Ingredient.Vegetable
                label = "野菜"
            Case Ingredient.Chicken
                label = "鶏肉"
            Case Ingredient.Pork
                label = "豚肉"
            Case Ingredient.Beef
                label = "牛肉"
            Case Ingredient.Fruit
                label = "果物"
            Case Ingredient.Water
                label = "水"
            Case Ingredient.Seasoning
                label = "調味料"
            Case Ingredient.Spice
                label = "香辛料"
            Case Ingredient.Egg
                label = "卵"
            Case Ingredient.Sugar
                label = "砂糖"
            Case Ingredient.Milk
                label = "ミルク"
            Case Ingredient.Seafood
                label = "海産物"
            Case Ingredient.MountainVegetable
                label = "山菜"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Nine labels, 1 to 9, and ProjectKind has no aliases. 0 and anything above 9 give the empty
    ''' string.
    ''' </summary>
    Public Function ProjectKindText(ByVal value As ProjectKind) As String
        Dim label As String = ""
        Select Case value
            Case ProjectKind.BuildingConstruction
                label = "建物建設"
            Case ProjectKind.BuildingUpgrade
                label = "建物レベルアップ"
            Case ProjectKind.IngredientAddOrUpgrade
                label = "食材追加またはレベルアップ"
            Case ProjectKind.StaffDispatch
                label = "人材派遣"
            Case ProjectKind.FriendlyCity
                label = "友好都市"
            Case ProjectKind.ItemCrafting
                label = "道具の作成"
            Case ProjectKind.RoomPattern
                label = "部屋の模様"
            Case ProjectKind.CityExpansion
                label = "都市拡張"
            Case ProjectKind.ExplorationArea
                label = "探索エリア"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Two labels, at 1 and 2. An AreaZone that was never assigned is 0 and shows as blank text.
    ''' </summary>
    Public Function AreaZoneText(ByVal value As AreaZone) As String
        Dim label As String = ""
        Select Case value
            Case AreaZone.InCity
                label = "都市内"
            Case AreaZone.Suburb
                label = "郊外"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' The City label "都市" is shared with CensusItem.City (6) and ContentKind.City (1).
    ''' SettlementType.City is 1, so the same word stands for different integers depending on which
    ''' enum it belongs to.
    ''' </summary>
    Public Function SettlementTypeText(ByVal value As SettlementType) As String
        Dim label As String = ""
        Select Case value
            Case SettlementType.City
                label = "都市"
            Case SettlementType.Town
                label = "街"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' SpaceSize, Quantity, Scale and BuildingAge share one layout: three labels at 1, 2 and 3,
    ''' with "普通" in the middle. Rating, PriceLevel and Evaluation also use "普通", at 4, 3 and 3. A
    ''' stored "普通" therefore has to go through the parser of the enum it came from to get the right
    ''' number.
    ''' </summary>
    Public Function SpaceSizeText(ByVal value As SpaceSize) As String
        Dim label As String = ""
        Select Case value
            Case SpaceSize.Narrow
                label = "狭い"
            Case SpaceSize.Average
                label = "普通"
            Case SpaceSize.Wide
                label = "広い"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Same shape as SpaceSizeText: Few 1, Average 2, Many 3. Nothing else in Quantity is labelled.
    ''' </summary>
    Public Function QuantityText(ByVal value As Quantity) As String
        Dim label As String = ""
        Select Case value
            Case Quantity.Few
                label = "少ない"
            Case Quantity.Average
                label = "普通"
            Case Quantity.Many
                label = "多い"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Same shape again: Small 1, Average 2, Large 3, and 0 shows as "".
    ''' </summary>
    Public Function ScaleText(ByVal value As Scale) As String
        Dim label As String = ""
        Select Case value
            Case Scale.Small
                label = "小さい"
            Case Scale.Average
                label = "普通"
            Case Scale.Large
                label = "大きい"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Old 1, Average 2, New 3. The order runs from oldest to newest, so a higher number means a
    ''' newer building.
    ''' </summary>
    Public Function BuildingAgeText(ByVal value As BuildingAge) As String
        Dim label As String = ""
        Select Case value
            Case BuildingAge.Old
                label = "古い"
            Case BuildingAge.Average
                label = "普通"
            ' New is a Visual Basic keyword, so it is written in brackets here and in the enum.
            ' The member is still named New and holds 3.
            Case BuildingAge.[New]
                label = "新しい"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, Merchant 0 to Producer 3. This order (Merchant, Craftsman, Adventurer, Producer)
    ''' is the one CensusItem 2 to 5 and Festival 3 to 6 use, so adding 2 or 3 gives the matching
    ''' count or festival. GameStat 28 to 31, TownStat 6 to 9 and TownEffect 13 to 16 list the same
    ''' four groups in other orders, so no fixed offset works for those.
    ''' </summary>
    Public Function WorkerKindText(ByVal value As WorkerKind) As String
        Dim label As String = ""
        Select Case value
            Case WorkerKind.Merchant
                label = "商人"
            Case WorkerKind.Craftsman
                label = "職人"
            Case WorkerKind.Adventurer
                label = "冒険者"
            Case WorkerKind.Producer
                label = "生産者"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Sixteen labels. Five effects come in pairs, with the increase first and the decrease one
    ''' higher: SecurityUp 1 and 2, ExplorationUp 5 and 6, EconomyUp 7 and 8, BattleUp 9 and 10,
    ''' MigrationUp 11 and 12. MeetingUp 3, Fertilizer 4 and the group increases 13 to 16 have no
    ''' partner, so "Up plus 1" only works inside those pairs.
    ''' </summary>
    Public Function TownEffectText(ByVal value As TownEffect) As String
        Dim label As String = ""
        Select Case value
            Case TownEffect.SecurityUp
                label = "治安アップ"
            Case TownEffect.SecurityDown
                label = "治安ダウン"
            Case TownEffect.MeetingUp
                label = "会合アップ"
            Case TownEffect.Fertilizer
                label = "肥料"
            Case TownEffect.ExplorationUp
                label = "探索アップ"
            Case TownEffect.ExplorationDown
                label = "探索ダウン"
            Case TownEffect.EconomyUp
                label = "景気アップ"
            Case TownEffect.EconomyDown
                label = "景気ダウン"
            Case TownEffect.BattleUp
                label = "戦闘アップ"
            Case TownEffect.BattleDown
                label = "戦闘ダウン"
            Case TownEffect.MigrationUp
                label = "移住アップ"
            Case TownEffect.MigrationDown
                label = "移住ダウン"
            Case TownEffect.AdventurerUp
                label = "冒険者アップ"
            Case TownEffect.CraftsmanUp
                label = "職人アップ"
            Case TownEffect.MerchantUp
                label = "商人アップ"
            Case TownEffect.ProducerUp
                label = "生産者アップ"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 8, so a MenuCategory that was never assigned is Rebuild and shows "改築".
    ''' Each Japanese alias shows the label of the value it equals; 学校, for instance, equals Items
    ''' (5) and shows "アイテム".
    ''' </summary>
    Public Function MenuCategoryText(ByVal value As MenuCategory) As String
        Dim label As String = ""
        Select Case value
            Case MenuCategory.Rebuild
                label = "改築"
            Case MenuCategory.Refurbish
                label = "改装"
            Case MenuCategory.Backyard
                label = "裏庭"
            Case MenuCategory.Guidance
                label = "指南"
            Case MenuCategory.Cooking
                label = "料理"
            Case MenuCategory.Items
                label = "アイテム"
            Case MenuCategory.Work
                label = "仕事"
            Case MenuCategory.Rest
                label = "休息"
            Case MenuCategory.SystemMenu
                label = "システム"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Directions are numbered North 1, East 2, West 3, South 4. This is not a turning order:
    ''' adding 1 to East gives West. Opposite directions do sum to 5, so 5 minus a direction gives
    ''' the opposite one (North 1 gives South 4, East 2 gives West 3).
    ''' </summary>
    Public Function DirectionText(ByVal value As Direction) As String
        Dim label As String = ""
        Select Case value
            Case Direction.North
                label = "北"
            Case Direction.East
                label = "東"
            Case Direction.West
                label = "西"
            Case Direction.South
                label = "南"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Nine labels. The four worker counts, MerchantCount 2 to ProducerCount 5, follow WorkerKind's
    ''' order two higher, so WorkerKind.Adventurer (2) matches AdventurerCount (4). The labels 都市,
    ''' 道具, 料理 and 店舗 appear again in ContentKind at other values (City 1, Tool 2, Dish 6, Shop 12).
    ''' </summary>
    Public Function CensusItemText(ByVal value As CensusItem) As String
        Dim label As String = ""
        Select Case value
            Case CensusItem.TotalPopulation
                label = "総人口"
            Case CensusItem.MerchantCount
                label = "商人人数"
            Case CensusItem.CraftsmanCount
                label = "職人人数"
            Case CensusItem.AdventurerCount
                label = "冒険者人数"
            Case CensusItem.ProducerCount
                label = "生産者人数"
            Case CensusItem.City
                label = "都市"
            Case CensusItem.Tool
                label = "道具"
            Case CensusItem.Dish
                label = "料理"
            Case CensusItem.Shop
                label = "店舗"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Ten labels. Fame and Vanity both equal Tourism (1) and show "観光値". Economy here is 3, while
    ''' GameStat.Economy, with the same label "景気", is 6. TownStat.Security is 2, while
    ''' DutyType.Security is 4. These shared names only mean the right number when they are
    ''' qualified with their enum.
    ''' </summary>
    Public Function TownStatText(ByVal value As TownStat) As String
        Dim label As String = ""
        Select Case value
            Case TownStat.Tourism
                label = "観光値"
            Case TownStat.Security
                label = "治安"
            Case TownStat.Economy
                label = "景気"
            Case TownStat.Exploration
                label = "探索"
            Case TownStat.Battle
                label = "戦闘"
            Case TownStat.ProducerMigration
                label = "生産者移住"
            Case TownStat.MerchantMigration
                label = "商人移住"
            Case TownStat.AdventurerMigration
                label = "冒険者移住"
            Case TownStat.CraftsmanMigration
                label = "職人移住"
            Case TownStat.KingdomContribution
                label = "王国貢献度"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Eighteen labels, 1 to 18. Every labelled value except Shop (12) also has a sekkyoku_ alias,
    ''' and each alias shows its base label. ContentKind.sekkyoku_pc is Room (14), while
    ''' GameStat.sekkyoku_pc is Floors (18), so the same alias name gives different numbers in the
    ''' two enums.
    ''' </summary>
    Public Function ContentKindText(ByVal value As ContentKind) As String
        Dim label As String = ""
        Select Case value
            Case ContentKind.City
                label = "都市"
            Case ContentKind.Tool
                label = "道具"
            Case ContentKind.Ingredient
                label = "食材"
            Case ContentKind.Population
                label = "人口"
            Case ContentKind.TotalPopulation
                label = "総人口"
            Case ContentKind.Dish
                label = "料理"
            Case ContentKind.Building
                label = "建物"
            Case ContentKind.Item
                label = "アイテム"
            Case ContentKind.Area
                label = "エリア"
            Case ContentKind.Quest
                label = "クエスト"
            Case ContentKind.Facility
                label = "施設"
            Case ContentKind.Shop
                label = "店舗"
            Case ContentKind.SystemData
                label = "システム"
            Case ContentKind.Room
                label = "部屋"
            Case ContentKind.Backyard
                label = "裏庭"
            Case ContentKind.Fame
                label = "知名度"
            Case ContentKind.CityPartnership
                label = "都市提携"
            Case ContentKind.Staff
                label = "従業員"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Eleven labels. Some Japanese member names match their label and some do not. TownPlan.開発 is
    ''' Develop and shows "開発". TownPlan.提案 is CrossRoad (10) and shows "横断道路", so
    ''' ParseTownPlan("提案") finds no case and returns -1.
    ''' </summary>
    Public Function TownPlanText(ByVal value As TownPlan) As String
        Dim label As String = ""
        Select Case value
            Case TownPlan.Explore
                label = "探索"
            Case TownPlan.Develop
                label = "開発"
            Case TownPlan.Invest
                label = "投資"
            Case TownPlan.Cultivate
                label = "耕す"
            Case TownPlan.Expand
                label = "拡張"
            Case TownPlan.Construct
                label = "建設"
            Case TownPlan.Partner
                label = "提携"
            Case TownPlan.Install
                label = "設置"
            Case TownPlan.TownExpansion
                label = "街拡大"
            Case TownPlan.CrossRoad
                label = "横断道路"
            Case TownPlan.BuildingLimit
                label = "建物制限"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Seven labels, 1 to 7, and Ailment has no aliases. 0 is the value of an Ailment that was
    ''' never assigned and shows as empty text.
    ''' </summary>
    Public Function AilmentText(ByVal value As Ailment) As String
        Dim label As String = ""
        Select Case value
            Case Ailment.ManaSickness
                label = "マナ酔い"
            Case Ailment.Poison
                label = "中毒"
            Case Ailment.Curse
                label = "呪い"
            Case Ailment.Apathy
                label = "無気力"
            Case Ailment.Headache
                label = "頭痛"
            Case Ailment.Silence
                label = "沈黙"
            Case Ailment.TasteBlind
                label = "味音痴"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Seven labels. Several aliases share each of the first values: Cellar, Research and 西棟 equal
    ''' ResearchHall (1), and Workshop, Renkin and 別館 equal AlchemyHall (2). TrainingHall (7) has
    ''' only 離れ besides its own name. All of them show their base label.
    ''' </summary>
    Public Function BuildingWingText(ByVal value As BuildingWing) As String
        Dim label As String = ""
        Select Case value
            Case BuildingWing.ResearchHall
                label = "研究棟"
            Case BuildingWing.AlchemyHall
                label = "錬金棟"
            Case BuildingWing.Field
                label = "畑"
            Case BuildingWing.Stable
                label = "厩舎"
            Case BuildingWing.CarriageYard
                label = "馬車置き場"
            Case BuildingWing.StaffDorm
                label = "従業員寮"
            Case BuildingWing.TrainingHall
                label = "指導棟"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 4, so a DutyType that was never assigned is Cleaning and shows "清掃".
    ''' Hospitality and 給料 both equal Service (1) and show its label. ServiceTier also has a member
    ''' named 給料, and there it is -1, so the name alone does not fix the number.
    ''' </summary>
    Public Function DutyTypeText(ByVal value As DutyType) As String
        Dim label As String = ""
        Select Case value
            Case DutyType.Cleaning
                label = "清掃"
            Case DutyType.Service
                label = "接客"
            Case DutyType.Maintenance
                label = "保守"
            Case DutyType.Cooking
                label = "調理"
            Case DutyType.Guard
                label = "警備"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Thirty-one labels, 1 to 31, and each value has exactly one sekkyoku_ alias. The four
    ''' influence maxima at 28 to 31 run Merchant, Adventurer, Craftsman, Producer, which is not
    ''' WorkerKind's order. Adding 28 to a WorkerKind lines up only for Merchant (0 to 28) and
    ''' Producer (3 to 31). Craftsman (1) would give 29, which is the adventurer stat.
    ''' </summary>
    Public Function GameStatText(ByVal value As GameStat) As String
        Dim label As String = ""
        Select Case value
            Case GameStat.Turn
                label = "ターン"
            Case GameStat.Money
                label = "お金"
            Case GameStat.Fertilizer
                label = "肥料"
            Case GameStat.Mana
                label = "マナ"
            Case GameStat.MaxMana
                label = "最大マナ"
            Case GameStat.Economy
                label = "景気"
            Case GameStat.KingdomPoints
                label = "王国ポイント"
            Case GameStat.DailyLodgingFee
                label = "一日の宿泊費"
            Case GameStat.DailyDishSales
                label = "一日の料理売上"
            Case GameStat.DailyProfit
                label = "一日の利益"
            Case GameStat.StaffCount
                label = "従業員数"
            Case GameStat.AreaCount
                label = "エリア数"
            Case GameStat.PartnerCityCount
                label = "提携都市数"
            Case GameStat.RecipeCount
                label = "レシピ数"
            Case GameStat.DishSalesCount
                label = "料理販売数"
            Case GameStat.GuestCount
                label = "宿泊客数"
            Case GameStat.ItemResearchCount
                label = "アイテム研究数"
            Case GameStat.Floors
                label = "階層"
            Case GameStat.CultivableItemCount
                label = "栽培可能アイテム数"
            Case GameStat.ItemCount
                label = "アイテム数"
            Case GameStat.AlchemyItemCount
                label = "錬金可能アイテム数"
            Case GameStat.EndingFlag
                label = "エンディング用"
            Case GameStat.BathCount
                label = "風呂用カウント"
            Case GameStat.BackyardCount
                label = "裏庭数"
            Case GameStat.ContractCount
                label = "契約数"
            Case GameStat.ShopLevel
                label = "店のレベル"
            Case GameStat.ShopIndependence
                label = "店の独立"
            Case GameStat.MaxMerchantInfluence
                label = "最大商人影響力"
            Case GameStat.MaxAdventurerInfluence
                label = "最大冒険者影響力"
            Case GameStat.MaxCraftsmanInfluence
                label = "最大職人影響力"
            Case GameStat.MaxProducerInfluence
                label = "最大生産者影響力"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Five labels, 1 to 5. Each alias shows the label of the value it equals, and 0 shows as "".
    ''' </summary>
    Public Function HelpTopicText(ByVal value As HelpTopic) As String
        Dim label As String = ""
        Select Case value
            Case HelpTopic.Quest
                label = "クエスト"
            Case HelpTopic.Shop
                label = "店舗"
            Case HelpTopic.Room
                label = "部屋"
            Case HelpTopic.Staff
                label = "従業員"
            Case HelpTopic.Scenario
                label = "シナリオ"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Thirty-eight labels, 1 to 38. ActionType.None is 0 and has no case, so it comes back as the
    ''' empty string. Because many aliases sit on each value, ActionTypeText(ActionType.BuyLot) and
    ''' ActionTypeText(ActionType.店舗屋台購入) both return the ShopPurchase label (11). Values 4 to 8 use
    ''' the same words as InnPart 1 to 5.
    ''' </summary>
    Public Function ActionTypeText(ByVal value As ActionType) As String
        Dim label As String = ""
        Select Case value
            Case ActionType.Extension
                label = "増築"
            Case ActionType.Expansion
                label = "拡張"
            Case ActionType.Room
                label = "部屋"
            Case ActionType.Exterior
                label = "外観"
            Case ActionType.Entrance
                label = "玄関"
            Case ActionType.Front
                label = "フロント"
            Case ActionType.Corridor
                label = "廊下"
            Case ActionType.Amenity
                label = "アメニティ"
            Case ActionType.Guidance
                label = "指南"
            Case ActionType.StaffAdjust
                label = "店員調整"
            Case ActionType.ShopPurchase
                label = "店舗購入"
            Case ActionType.Development
                label = "開発"
            Case ActionType.Menu
                label = "メニュ"
            Case ActionType.Register
                label = "登録"
            Case ActionType.Summon
                label = "呼び出し"
            Case ActionType.ItemPurchase
                label = "道具購入"
            Case ActionType.Sell
                label = "売却"
            Case ActionType.Research
                label = "研究"
            Case ActionType.Alchemy
                label = "錬金"
            Case ActionType.Buy
                label = "購入"
            Case ActionType.Appoint
                label = "任命"
            Case ActionType.Training
                label = "指導"
            Case ActionType.StaffHire
                label = "従業員雇用"
            Case ActionType.Meeting
                label = "会合"
            Case ActionType.Rest
                label = "休息"
            Case ActionType.Info
                label = "情報"
            Case ActionType.Save
                label = "セーブ"
            Case ActionType.Load
                label = "ロード"
            Case ActionType.Settings
                label = "設定"
            Case ActionType.TakeMedicine
                label = "服用"
            Case ActionType.Contract
                label = "契約"
            Case ActionType.Proposal
                label = "提案"
            Case ActionType.Install
                label = "設置"
            Case ActionType.Upgrade
                label = "強化"
            Case ActionType.Cultivate
                label = "栽培"
            Case ActionType.Demolish
                label = "解体"
            Case ActionType.ShopSale
                label = "店舗売却"
            Case ActionType.PriceChange
                label = "料金変更"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' The labels are the same strings as ActionType 4 to 8, three higher there: InnPart.Front is 3
    ''' and ActionType.Front is 6, and both show "フロント". The member 易リーダー is 0 and falls through to
    ''' the empty string.
    ''' </summary>
    Public Function InnPartText(ByVal value As InnPart) As String
        Dim label As String = ""
        Select Case value
            Case InnPart.Exterior
                label = "外観"
            Case InnPart.Entrance
                label = "玄関"
            Case InnPart.Front
                label = "フロント"
            Case InnPart.Corridor
                label = "廊下"
            Case InnPart.Amenity
                label = "アメニティ"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Four labels, 1 to 4. ServiceTier.給料 is -1, which has no case, so it returns the empty
    ''' string, the same as any other unlabelled value.
    ''' </summary>
    Public Function ServiceTierText(ByVal value As ServiceTier) As String
        Dim label As String = ""
        Select Case value
            Case ServiceTier.Upper
                label = "上流"
            Case ServiceTier.Middle
                label = "中流"
            Case ServiceTier.Lower
                label = "下流"
            Case ServiceTier.Durability
                label = "耐久"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 5, so an Ability that was never assigned is Fame and shows "知名度". The same
    ''' word is ContentKind.Fame's label, at 16.
    ''' </summary>
    Public Function AbilityText(ByVal value As Ability) As String
        Dim label As String = ""
        Select Case value
            Case Ability.Fame
                label = "知名度"
            Case Ability.Influence
                label = "影響力"
            Case Ability.Growth
                label = "成長力"
            Case Ability.GoodsPower
                label = "商品力"
            Case Ability.ProductionPower
                label = "生産力"
            Case Ability.ServicePower
                label = "接客力"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based. Clear shares Sunny's 0 and Storm shares Thunderstorm's 4, so a Weather that was
    ''' never assigned reads as Sunny.
    ''' </summary>
    Public Function WeatherText(ByVal value As Weather) As String
        Dim label As String = ""
        Select Case value
            Case Weather.Sunny
                label = "晴れ"
            Case Weather.Cloudy
                label = "曇り"
            Case Weather.Rain
                label = "雨"
            Case Weather.Snow
                label = "雪"
            Case Weather.Thunderstorm
                label = "雷雨"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Seven steps, from Worst at 1 to Best at 7, so a higher number is better. Evaluation runs the
    ''' other way (Excellent 1 to Worst 5): the shared word "最悪" is Rating 1 but Evaluation 5, and
    ''' "良い" is Rating 5 but Evaluation 2.
    ''' </summary>
    Public Function RatingText(ByVal value As Rating) As String
        Dim label As String = ""
        Select Case value
            Case Rating.Worst
                label = "最悪"
            Case Rating.QuiteBad
                label = "かなり悪い"
            Case Rating.Bad
                label = "悪い"
            Case Rating.Average
                label = "普通"
            Case Rating.Good
                label = "良い"
            Case Rating.QuiteGood
                label = "かなり良い"
            Case Rating.Best
                label = "最高"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Three tiers, Lower 1 to Upper 3. Gentry is Middle, and Aristocrat and 鉄のペン are Upper, so
    ''' they show "中級" and "上級".
    ''' </summary>
    Public Function RankTierText(ByVal value As RankTier) As String
        Dim label As String = ""
        Select Case value
            Case RankTier.Lower
                label = "下級"
            Case RankTier.Middle
                label = "中級"
            Case RankTier.Upper
                label = "上級"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Six levels, from VeryCheap 1 to TopLuxury 6. The aliases VeryLow to VeryHigh cover 1 to 5
    ''' only, so 6 is reachable by its base name alone.
    ''' </summary>
    Public Function PriceLevelText(ByVal value As PriceLevel) As String
        Dim label As String = ""
        Select Case value
            Case PriceLevel.VeryCheap
                label = "激安"
            Case PriceLevel.Cheap
                label = "安い"
            Case PriceLevel.Average
                label = "普通"
            Case PriceLevel.Expensive
                label = "高い"
            Case PriceLevel.Luxury
                label = "高級"
            Case PriceLevel.TopLuxury
                label = "最高級"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 12, thirteen labels. The lowest reputation is 0, so an InnReputation that
    ''' was never assigned is Unknown and shows that label rather than "". Values 0 to 11 carry
    ''' three names each; 5, for example, is TownFamous, Good and Fame700, and all three show the
    ''' TownFamous text.
    ''' </summary>
    Public Function InnReputationText(ByVal value As InnReputation) As String
        Dim label As String = ""
        Select Case value
            Case InnReputation.Unknown
                label = "誰も知らない宿屋"
            Case InnReputation.Obscure
                label = "ほぼ無名の宿屋"
            Case InnReputation.SlightlyKnown
                label = "少し知られた宿屋"
            Case InnReputation.CultKnown
                label = "知る人ぞ知る宿屋"
            Case InnReputation.TownKnown
                label = "街で知られた宿屋"
            Case InnReputation.TownFamous
                label = "街で有名な宿屋"
            Case InnReputation.TownBest
                label = "街一番の宿屋"
            Case InnReputation.TravelerFavorite
                label = "旅行者御用達宿屋"
            Case InnReputation.NeighborFamous
                label = "近隣で有名な宿屋"
            Case InnReputation.NeighborBest
                label = "近隣一番の宿屋"
            Case InnReputation.CapitalKnown
                label = "王都で知られる宿屋"
            Case InnReputation.KingdomFamous
                label = "王国で有名な宿屋"
            Case InnReputation.KingdomBest
                label = "王国一の宿屋"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 5. The aliases frs to fsa and the Japanese names each stand on one of these
    ''' six values in order, so fsa and 年記録 are both SeasonLog (5) and show "季節ログ".
    ''' </summary>
    Public Function RecordPeriodText(ByVal value As RecordPeriod) As String
        Dim label As String = ""
        Select Case value
            Case RecordPeriod.TurnBest
                label = "ターンベスト"
            Case RecordPeriod.Season
                label = "季節"
            Case RecordPeriod.Total
                label = "合計"
            Case RecordPeriod.TurnLog
                label = "ターンログ"
            Case RecordPeriod.YearLog
                label = "年ログ"
            Case RecordPeriod.SeasonLog
                label = "季節ログ"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Zero-based, 0 to 7. Several aliases share one value: ShopRevenue (4) is also Sales and 商品,
    ''' and Rent (5) is also Investment and 軽食. Each shows its base label, so
    ''' ReportItemText(ReportItem.Investment) returns "家賃".
    ''' </summary>
    Public Function ReportItemText(ByVal value As ReportItem) As String
        Dim label As String = ""
        Select Case value
            Case ReportItem.Guests
                label = "宿泊客"
            Case ReportItem.LodgingFee
                label = "宿泊費"
            Case ReportItem.DishSalesCount
                label = "料理販売数"
            Case ReportItem.DishRevenue
                label = "料理売上"
            Case ReportItem.ShopRevenue
                label = "店舗売上"
            Case ReportItem.Rent
                label = "家賃"
            Case ReportItem.Profit
                label = "利益"
            Case ReportItem.Satisfaction
                label = "満足度"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Five steps with the best first: Excellent 1 down to Worst 5. Poor and Terrible equal Bad (4)
    ''' and Worst (5). A smaller Evaluation is better, the reverse of Rating.
    ''' </summary>
    Public Function EvaluationText(ByVal value As Evaluation) As String
        Dim label As String = ""
        Select Case value
            Case Evaluation.Excellent
                label = "優良"
            Case Evaluation.Good
                label = "良い"
            Case Evaluation.Average
                label = "普通"
            Case Evaluation.Bad
                label = "悪い"
            Case Evaluation.Worst
                label = "最悪"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Twelve labels. Merchant 3 to Producer 6 follow WorkerKind's order three higher, so
    ''' WorkerKind.Craftsman (1) matches Festival.Craftsman (4). Every value also has one English
    ''' and one Japanese alias, and both show this base label.
    ''' </summary>
    Public Function FestivalText(ByVal value As Festival) As String
        Dim label As String = ""
        Select Case value
            Case Festival.KingdomThanks
                label = "王国感謝祭"
            Case Festival.GuildThanks
                label = "ギルド感謝祭"
            Case Festival.Merchant
                label = "商人祭り"
            Case Festival.Craftsman
                label = "職人祭り"
            Case Festival.Adventurer
                label = "冒険者祭り"
            Case Festival.Producer
                label = "生産者祭り"
            Case Festival.SmallShop
                label = "小型店祭り"
            Case Festival.MediumShop
                label = "中型店祭り"
            Case Festival.LargeShop
                label = "大型店祭り"
            Case Festival.NewShop
                label = "新規店祭り"
            Case Festival.EstablishedShop
                label = "中堅店祭り"
            Case Festival.OldShop
                label = "老舗店祭り"
        End Select
        Return label
    End Function

    ''' <summary>
    ''' Each ...Min and ...Max pair below returns, as a fixed number, the lowest and highest integer
    ''' that has a case in the matching Text and Parse functions. Every integer between them is
    ''' labelled, so For i = ItemQualityMin() To ItemQualityMax() with CType(i, ItemQuality) visits
    ''' 1, 2 and 3 and gets three non-empty labels. The numbers are not read from the enum, so
    ''' adding a member means raising Max by hand along with the new Case lines.
    ''' </summary>
    Public Function ItemQualityMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    ''' <summary>
    ''' 3 is Premium. Fine is an alias of Standard and adds nothing to the range.
    ''' </summary>
    Public Function ItemQualityMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' Reverses ItemQualityText. The whole input must equal one of the three labels; nothing is
    ''' trimmed, and the base member is returned. Any other input, including Nothing and the empty
    ''' string, reaches Return still holding -1. ParseItemQuality("上質な") returns Premium (3), while
    ''' ParseItemQuality(" 上質な") returns -1.
    ''' </summary>
    Public Function ParseItemQuality(ByVal value As String) As ItemQuality
        ' CType(-1, ItemQuality) does not throw even though no member has that value, because a
        ' .NET enum can hold any integer of its base type. The caller receives -1 and has to test
        ' for it; passed to ItemQualityText, it shows as "".
        Dim result As ItemQuality = CType(-1, ItemQuality)
        Select Case value
            Case "チープな"
                result = ItemQuality.Cheap
            Case "普通の"
                result = ItemQuality.Standard
            Case "上質な"
                result = ItemQuality.Premium
        End Select
        Return result
    End Function

    Public Function RoomThemeMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    ''' <summary>
    ''' 13 is DiningHall. Every alias in RoomTheme sits on 1 to 13, so none of them widens the
    ''' range.
    ''' </summary>
    Public Function RoomThemeMax() As Integer
        Dim result As Integer = 13
        Return result
    End Function

    ''' <summary>
    ''' Returns the base member for each label. "風呂" gives Bath (12), which compares equal to
    ''' Kitchen and fzj because they hold the same number, so the result cannot tell those names
    ''' apart.
    ''' </summary>
    Public Function ParseRoomTheme(ByVal value As String) As RoomTheme
        Dim result As RoomTheme = CType(-1, RoomTheme)
        Select Case value
            Case "特徴のない"
                result = RoomTheme.Plain
            Case "シックで"
                result = RoomTheme.Chic
            Case "頑丈で"
                result = RoomTheme.Sturdy
            Case "ファンシーで"
                result = RoomTheme.Fancy
            Case "おしゃれで"
                result = RoomTheme.Stylish
            Case "ワイルドで"
                result = RoomTheme.Wild
            Case "ジャングルで"
                result = RoomTheme.Jungle
            Case "避暑地風で"
                result = RoomTheme.Resort
            Case "異世界風で"
                result = RoomTheme.Fantasy
            Case "ゴージャスで"
                result = RoomTheme.Gorgeous
            Case "ポップで"
                result = RoomTheme.Pop
            Case "風呂"
                result = RoomTheme.Bath
            Case "食堂"
                result = RoomTheme.DiningHall
        End Select
        Return result
    End Function

    Public Function OccupationMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function OccupationMax() As Integer
        Dim result As Integer = 9
        Return result
    End Function

    ''' <summary>
    ''' The nine labels map back to 1 to 9. Given "商人" this returns Occupation.Merchant (2), while
    ''' ParseWorkerKind given the same string returns WorkerKind.Merchant (0), so the parser chosen
    ''' decides the number.
    ''' </summary>
    Public Function ParseOccupation(ByVal value As String) As Occupation
        Dim result As Occupation = CType(-1, Occupation)
        Select Case value
            Case "旅人"
                result = Occupation.Traveler
            Case "商人"
                result = Occupation.Merchant
            Case "冒険者"
                result = Occupation.Adventurer
            Case "貴族"
                result = Occupation.Noble
            Case "騎士"
                result = Occupation.Knight
            Case "職人"
                result = Occupation.Craftsman
            Case "農民"
                result = Occupation.Farmer
            Case "役人"
                result = Occupation.Official
            Case "神官"
                result = Occupation.Priest
        End Select
        Return result
    End Function

    Public Function AgeGroupMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function AgeGroupMax() As Integer
        Dim result As Integer = 4
        Return result
    End Function

    ''' <summary>
    ''' Four cases back to 1 to 4. The -1 returned for anything else cannot be confused with a
    ''' group, since 0 is not labelled either.
    ''' </summary>
    Public Function ParseAgeGroup(ByVal value As String) As AgeGroup
        Dim result As AgeGroup = CType(-1, AgeGroup)
        Select Case value
            Case "子供"
                result = AgeGroup.Child
            Case "若者"
                result = AgeGroup.Youth
            Case "中年"
                result = AgeGroup.MiddleAged
            Case "老人"
                result = AgeGroup.Elder
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Returns 0 because Male is 0. Nine Min functions return 0 (Gender, WorkerKind, MenuCategory,
    ''' DutyType, Ability, Weather, InnReputation, RecordPeriod, ReportItem), and all the rest
    ''' return 1.
    ''' </summary>
    Public Function GenderMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function GenderMax() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    ''' <summary>
    ''' The failure value -1 sits just below Male (0), so testing result &gt;= GenderMin() separates
    ''' a match from a miss. Testing result &gt; 0 would reject "男性".
    ''' </summary>
    Public Function ParseGender(ByVal value As String) As Gender
        Dim result As Gender = CType(-1, Gender)
        Select Case value
            Case "男性"
                result = Gender.Male
            Case "女性"
                result = Gender.Female
        End Select
        Return result
    End Function

    Public Function DishTraitMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function DishTraitMax() As Integer
        Dim result As Integer = 27
        Return result
    End Function

    ''' <summary>
    ''' Twenty-seven exact-match cases. Short labels such as "肉", "鍋", "油" and "酒" must match the
    ''' whole string, so a longer string that merely contains one of them returns -1.
    ''' </summary>
    Public Function ParseDishTrait(ByVal value As String) As DishTrait
        Dim result As DishTrait = CType(-1, DishTrait)
        Select Case value
            Case "甘い"
                result = DishTrait.Sweet
            Case "辛い"
                result = DishTrait.Spicy
            Case "酸っぱい"
                result = DishTrait.Sour
            Case "冷たい"
                result = DishTrait.Cold
            Case "ヘルシー"
                result = DishTrait.Healthy
            Case "肉"
                result = DishTrait.Meat
            Case "内臓"
                result = DishTrait.Offal
            Case "おつまみ"
                result = DishTrait.Snack
            Case "カラフル"
                result = DishTrait.Colorful
            Case "柔らかい"
                result = DishTrait.Tender
            Case "固い"
                result = DishTrait.Firm
            Case "苦い"
                result = DishTrait.Bitter
            Case "鍋"
                result = DishTrait.Hotpot
            Case "ぱさぱさ"
                result = DishTrait.Dry
            Case "しっとり"
                result = DishTrait.Moist
            Case "魚介"
                result = DishTrait.Seafood
            Case "丼物"
                result = DishTrait.RiceBowl
            Case "油"
                result = DishTrait.Oily
            Case "粉もの"
                result = DishTrait.FlourBased
            Case "麺類"
                result = DishTrait.Noodles
            Case "定食"
                result = DishTrait.SetMeal
            Case "しょっぱい"
                result = DishTrait.Salty
            Case "野菜"
                result = DishTrait.Vegetable
            Case "酒"
                result = DishTrait.Alcohol
            Case "清涼飲料"
                result = DishTrait.SoftDrink
            Case "卵料理"
                result = DishTrait.EggDish
            Case "主食"
                result = DishTrait.Staple
        End Select
        Return result
    End Function

    Public Function IngredientMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    ''' <summary>
    ''' 16 is MountainVegetable. Ingredient's many aliases all sit inside 1 to 16.
    ''' </summary>
    Public Function IngredientMax() As Integer
        Dim result As Integer = 16
        Return result
    End Function

    ''' <summary>
    ''' Returns the base member, which compares equal to every alias on the same number.
    ''' ParseIngredient("小麦") = Ingredient.Grain is True, because Grain is Wheat (1).
    ''' </summary>
    Public Function ParseIngredient(ByVal value As String) As Ingredient
        Dim result As Ingredient = CType(-1, Ingredient)
        Select Case value
            Case "小麦"
                result = Ingredient.Wheat
            Case "米"
                result = Ingredient.Rice
            Case "魚"
                result = Ingredient.Fish
            Case "野菜"
                result = Ingredient.Vegetable
            Case "鶏肉"
                result = Ingredient.Chicken
            Case "豚肉"
                result = Ingredient.Pork
            Case "牛肉"
                result = Ingredient.Beef
            Case "果物"
                result = Ingredient.Fruit
            Case "水"
                result = Ingredient.Water
            Case "調味料"
                result = Ingredient.Seasoning
            Case "香辛料"
                result = Ingredient.Spice
            Case "卵"
                result = Ingredient.Egg
            Case "砂糖"
                result = Ingredient.Sugar
            Case "ミルク"
                result = Ingredient.Milk
            Case "海産物"
                result = Ingredient.Seafood
            Case "山菜"
                result = Ingredient.MountainVegetable
        End Select
        Return result
    End Function

    Public Function ProjectKindMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function ProjectKindMax() As Integer
        Dim result As Integer = 9
        Return result
    End Function

    ''' <summary>
    ''' Even the longest label, "食材追加またはレベルアップ", needs an exact full match to give
    ''' IngredientAddOrUpgrade (3). A shortened form returns -1.
    ''' </summary>
    Public Function ParseProjectKind(ByVal value As String) As ProjectKind
        Dim result As ProjectKind = CType(-1, ProjectKind)
        Select Case value
            Case "建物建設"
                result = ProjectKind.BuildingConstruction
            Case "建物レベルアップ"
                result = ProjectKind.BuildingUpgrade
            Case "食材追加またはレベルアップ"
                result = ProjectKind.IngredientAddOrUpgrade
            Case "人材派遣"
                result = ProjectKind.StaffDispatch
            Case "友好都市"
                result = ProjectKind.FriendlyCity
            Case "道具の作成"
                result = ProjectKind.ItemCrafting
            Case "部屋の模様"
                result = ProjectKind.RoomPattern
            Case "都市拡張"
                result = ProjectKind.CityExpansion
            Case "探索エリア"
                result = ProjectKind.ExplorationArea
        End Select
        Return result
    End Function

    Public Function AreaZoneMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function AreaZoneMax() As Integer
        Dim result As Integer = 2
        Return result
    End Function

    ''' <summary>
    ''' Two cases. Anything else gives -1, not 0, so an AreaZone that was never assigned (0) and a
    ''' failed parse (-1) are different values.
    ''' </summary>
    Public Function ParseAreaZone(ByVal value As String) As AreaZone
        Dim result As AreaZone = CType(-1, AreaZone)
        Select Case value
            Case "都市内"
                result = AreaZone.InCity
            Case "郊外"
                result = AreaZone.Suburb
        End Select
        Return result
    End Function

    Public Function SettlementTypeMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function SettlementTypeMax() As Integer
        Dim result As Integer = 2
        Return result
    End Function

    ''' <summary>
    ''' "都市" returns SettlementType.City (1). The same string gives 6 in ParseCensusItem and 1 in
    ''' ParseContentKind.
    ''' </summary>
    Public Function ParseSettlementType(ByVal value As String) As SettlementType
        Dim result As SettlementType = CType(-1, SettlementType)
        Select Case value
            Case "都市"
                result = SettlementType.City
            Case "街"
                result = SettlementType.Town
        End Select
        Return result
    End Function

    Public Function SpaceSizeMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function SpaceSizeMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' "普通" gives Average (2) here. ParseQuantity, ParseScale and ParseBuildingAge also give 2 for
    ''' it, but as members of their own enums.
    ''' </summary>
    Public Function ParseSpaceSize(ByVal value As String) As SpaceSize
        Dim result As SpaceSize = CType(-1, SpaceSize)
        Select Case value
            Case "狭い"
                result = SpaceSize.Narrow
            Case "普通"
                result = SpaceSize.Average
            Case "広い"
                result = SpaceSize.Wide
        End Select
        Return result
    End Function

    Public Function QuantityMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function QuantityMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' Same three-way parse as ParseSpaceSize, for Quantity's own members.
    ''' </summary>
    Public Function ParseQuantity(ByVal value As String) As Quantity
        Dim result As Quantity = CType(-1, Quantity)
        Select Case value
            Case "少ない"
                result = Quantity.Few
            Case "普通"
                result = Quantity.Average
            Case "多い"
                result = Quantity.Many
        End Select
        Return result
    End Function

    Public Function ScaleMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function ScaleMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' Same three-way parse, returning Scale members.
    ''' </summary>
    Public Function ParseScale(ByVal value As String) As Scale
        Dim result As Scale = CType(-1, Scale)
        Select Case value
            Case "小さい"
                result = Scale.Small
            Case "普通"
                result = Scale.Average
            Case "大きい"
                result = Scale.Large
        End Select
        Return result
    End Function

    Public Function BuildingAgeMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function BuildingAgeMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' Same three-way parse. "新しい" returns the bracketed member New (3).
    ''' </summary>
    Public Function ParseBuildingAge(ByVal value As String) As BuildingAge
        Dim result As BuildingAge = CType(-1, BuildingAge)
        Select Case value
            Case "古い"
                result = BuildingAge.Old
            Case "普通"
                result = BuildingAge.Average
            Case "新しい"
                result = BuildingAge.[New]
        End Select
        Return result
    End Function

    Public Function WorkerKindMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function WorkerKindMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' On failure returns -1, one below Merchant (0). WorkerKindMin is 0, so the range test still
    ''' separates a match from a miss.
    ''' </summary>
    Public Function ParseWorkerKind(ByVal value As String) As WorkerKind
        Dim result As WorkerKind = CType(-1, WorkerKind)
        Select Case value
            Case "商人"
                result = WorkerKind.Merchant
            Case "職人"
                result = WorkerKind.Craftsman
            Case "冒険者"
                result = WorkerKind.Adventurer
            Case "生産者"
                result = WorkerKind.Producer
        End Select
        Return result
    End Function

    Public Function TownEffectMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function TownEffectMax() As Integer
        Dim result As Integer = 16
        Return result
    End Function

    ''' <summary>
    ''' Returns the base Up or Down member. Strength and Speed equal EconomyUp (7) and EconomyDown
    ''' (8), so parsing "景気アップ" gives a value equal to TownEffect.Strength.
    ''' </summary>
    Public Function ParseTownEffect(ByVal value As String) As TownEffect
        Dim result As TownEffect = CType(-1, TownEffect)
        Select Case value
            Case "治安アップ"
                result = TownEffect.SecurityUp
            Case "治安ダウン"
                result = TownEffect.SecurityDown
            Case "会合アップ"
                result = TownEffect.MeetingUp
            Case "肥料"
                result = TownEffect.Fertilizer
            Case "探索アップ"
                result = TownEffect.ExplorationUp
            Case "探索ダウン"
                result = TownEffect.ExplorationDown
            Case "景気アップ"
                result = TownEffect.EconomyUp
            Case "景気ダウン"
                result = TownEffect.EconomyDown
            Case "戦闘アップ"
                result = TownEffect.BattleUp
            Case "戦闘ダウン"
                result = TownEffect.BattleDown
            Case "移住アップ"
                result = TownEffect.MigrationUp
            Case "移住ダウン"
                result = TownEffect.MigrationDown
            Case "冒険者アップ"
                result = TownEffect.AdventurerUp
            Case "職人アップ"
                result = TownEffect.CraftsmanUp
            Case "商人アップ"
                result = TownEffect.MerchantUp
            Case "生産者アップ"
                result = TownEffect.ProducerUp
        End Select
        Return result
    End Function

    Public Function MenuCategoryMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function MenuCategoryMax() As Integer
        Dim result As Integer = 8
        Return result
    End Function

    ''' <summary>
    ''' Rebuild is 0, so a match on "改築" gives 0, and only -1 means that no label matched.
    ''' </summary>
    Public Function ParseMenuCategory(ByVal value As String) As MenuCategory
        Dim result As MenuCategory = CType(-1, MenuCategory)
        Select Case value
            Case "改築"
                result = MenuCategory.Rebuild
            Case "改装"
                result = MenuCategory.Refurbish
            Case "裏庭"
                result = MenuCategory.Backyard
            Case "指南"
                result = MenuCategory.Guidance
            Case "料理"
                result = MenuCategory.Cooking
            Case "アイテム"
                result = MenuCategory.Items
            Case "仕事"
                result = MenuCategory.Work
            Case "休息"
                result = MenuCategory.Rest
            Case "システム"
                result = MenuCategory.SystemMenu
        End Select
        Return result
    End Function

    Public Function DirectionMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function DirectionMax() As Integer
        Dim result As Integer = 4
        Return result
    End Function

    ''' <summary>
    ''' Four single-character cases back to 1 to 4. Combined with the sum-to-5 rule in
    ''' DirectionText, ParseDirection("北") gives 1, whose opposite is 5 - 1 = 4, South.
    ''' </summary>
    Public Function ParseDirection(ByVal value As String) As Direction
        Dim result As Direction = CType(-1, Direction)
        Select Case value
            Case "北"
                result = Direction.North
            Case "東"
                result = Direction.East
            Case "西"
                result = Direction.West
            Case "南"
                result = Direction.South
        End Select
        Return result
    End Function

    Public Function CensusItemMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function CensusItemMax() As Integer
        Dim result As Integer = 9
        Return result
    End Function

    ''' <summary>
    ''' Nine cases. "都市", "道具", "料理" and "店舗" give 6, 7, 8 and 9 here but different numbers in
    ''' ParseContentKind.
    ''' </summary>
    Public Function ParseCensusItem(ByVal value As String) As CensusItem
        Dim result As CensusItem = CType(-1, CensusItem)
        Select Case value
            Case "総人口"
                result = CensusItem.TotalPopulation
            Case "商人人数"
                result = CensusItem.MerchantCount
            Case "職人人数"
                result = CensusItem.CraftsmanCount
            Case "冒険者人数"
                result = CensusItem.AdventurerCount
            Case "生産者人数"
                result = CensusItem.ProducerCount
            Case "都市"
                result = CensusItem.City
            Case "道具"
                result = CensusItem.Tool
            Case "料理"
                result = CensusItem.Dish
            Case "店舗"
                result = CensusItem.Shop
        End Select
        Return result
    End Function

    Public Function TownStatMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function TownStatMax() As Integer
        Dim result As Integer = 10
        Return result
    End Function

    ''' <summary>
    ''' "景気" gives TownStat.Economy (3). ParseGameStat gives 6 for the same string.
    ''' </summary>
    Public Function ParseTownStat(ByVal value As String) As TownStat
        Dim result As TownStat = CType(-1, TownStat)
        Select Case value
            Case "観光値"
                result = TownStat.Tourism
            Case "治安"
                result = TownStat.Security
            Case "景気"
                result = TownStat.Economy
            Case "探索"
                result = TownStat.Exploration
            Case "戦闘"
                result = TownStat.Battle
            Case "生産者移住"
                result = TownStat.ProducerMigration
            Case "商人移住"
                result = TownStat.MerchantMigration
            Case "冒険者移住"
                result = TownStat.AdventurerMigration
            Case "職人移住"
                result = TownStat.CraftsmanMigration
            Case "王国貢献度"
                result = TownStat.KingdomContribution
        End Select
        Return result
    End Function

    Public Function ContentKindMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function ContentKindMax() As Integer
        Dim result As Integer = 18
        Return result
    End Function

    ''' <summary>
    ''' Eighteen cases back to 1 to 18. The result compares equal to the sekkyoku_ alias on the same
    ''' number, except for Shop (12), which has none.
    ''' </summary>
    Public Function ParseContentKind(ByVal value As String) As ContentKind
        Dim result As ContentKind = CType(-1, ContentKind)
        Select Case value
            Case "都市"
                result = ContentKind.City
            Case "道具"
                result = ContentKind.Tool
            Case "食材"
                result = ContentKind.Ingredient
            Case "人口"
                result = ContentKind.Population
            Case "総人口"
                result = ContentKind.TotalPopulation
            Case "料理"
                result = ContentKind.Dish
            Case "建物"
                result = ContentKind.Building
            Case "アイテム"
                result = ContentKind.Item
            Case "エリア"
                result = ContentKind.Area
            Case "クエスト"
                result = ContentKind.Quest
            Case "施設"
                result = ContentKind.Facility
            Case "店舗"
                result = ContentKind.Shop
            Case "システム"
                result = ContentKind.SystemData
            Case "部屋"
                result = ContentKind.Room
            Case "裏庭"
                result = ContentKind.Backyard
            Case "知名度"
                result = ContentKind.Fame
            Case "都市提携"
                result = ContentKind.CityPartnership
            Case "従業員"
                result = ContentKind.Staff
        End Select
        Return result
    End Function

    Public Function TownPlanMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function TownPlanMax() As Integer
        Dim result As Integer = 11
        Return result
    End Function

    ''' <summary>
    ''' Only the eleven labels parse. Japanese member names that are not labels, such as 提案 or 認可,
    ''' return -1 when passed in as strings.
    ''' </summary>
    Public Function ParseTownPlan(ByVal value As String) As TownPlan
        Dim result As TownPlan = CType(-1, TownPlan)
        Select Case value
            Case "探索"
                result = TownPlan.Explore
            Case "開発"
                result = TownPlan.Develop
            Case "投資"
                result = TownPlan.Invest
            Case "耕す"
                result = TownPlan.Cultivate
            Case "拡張"
                result = TownPlan.Expand
            Case "建設"
                result = TownPlan.Construct
            Case "提携"
                result = TownPlan.Partner
            Case "設置"
                result = TownPlan.Install
            Case "街拡大"
                result = TownPlan.TownExpansion
            Case "横断道路"
                result = TownPlan.CrossRoad
            Case "建物制限"
                result = TownPlan.BuildingLimit
        End Select
        Return result
    End Function

    Public Function AilmentMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function AilmentMax() As Integer
        Dim result As Integer = 7
        Return result
    End Function

    ''' <summary>
    ''' Seven cases. An unknown name gives -1, and 0 is not labelled, so neither maps to an ailment.
    ''' </summary>
    Public Function ParseAilment(ByVal value As String) As Ailment
        Dim result As Ailment = CType(-1, Ailment)
        Select Case value
            Case "マナ酔い"
                result = Ailment.ManaSickness
            Case "中毒"
                result = Ailment.Poison
            Case "呪い"
                result = Ailment.Curse
            Case "無気力"
                result = Ailment.Apathy
            Case "頭痛"
                result = Ailment.Headache
            Case "沈黙"
                result = Ailment.Silence
            Case "味音痴"
                result = Ailment.TasteBlind
        End Select
        Return result
    End Function

    Public Function BuildingWingMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function BuildingWingMax() As Integer
        Dim result As Integer = 7
        Return result
    End Function

    ''' <summary>
    ''' Returns the base member. "研究棟" gives 1, which equals Cellar, Research and 西棟.
    ''' </summary>
    Public Function ParseBuildingWing(ByVal value As String) As BuildingWing
        Dim result As BuildingWing = CType(-1, BuildingWing)
        Select Case value
            Case "研究棟"
                result = BuildingWing.ResearchHall
            Case "錬金棟"
                result = BuildingWing.AlchemyHall
            Case "畑"
                result = BuildingWing.Field
            Case "厩舎"
                result = BuildingWing.Stable
            Case "馬車置き場"
                result = BuildingWing.CarriageYard
            Case "従業員寮"
                result = BuildingWing.StaffDorm
            Case "指導棟"
                result = BuildingWing.TrainingHall
        End Select
        Return result
    End Function

    Public Function DutyTypeMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function DutyTypeMax() As Integer
        Dim result As Integer = 4
        Return result
    End Function

    ''' <summary>
    ''' Zero-based like DutyTypeText: "清掃" gives Cleaning (0), and only -1 marks a miss.
    ''' </summary>
    Public Function ParseDutyType(ByVal value As String) As DutyType
        Dim result As DutyType = CType(-1, DutyType)
        Select Case value
            Case "清掃"
                result = DutyType.Cleaning
            Case "接客"
                result = DutyType.Service
            Case "保守"
                result = DutyType.Maintenance
            Case "調理"
                result = DutyType.Cooking
            Case "警備"
                result = DutyType.Guard
        End Select
        Return result
    End Function

    Public Function GameStatMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function GameStatMax() As Integer
        Dim result As Integer = 31
        Return result
    End Function

    ''' <summary>
    ''' Thirty-one cases. "肥料" gives GameStat.Fertilizer (3) here and TownEffect.Fertilizer (4) in
    ''' ParseTownEffect.
    ''' </summary>
    Public Function ParseGameStat(ByVal value As String) As GameStat
        Dim result As GameStat = CType(-1, GameStat)
        Select Case value
            Case "ターン"
                result = GameStat.Turn
            Case "お金"
                result = GameStat.Money
            Case "肥料"
                result = GameStat.Fertilizer
            Case "マナ"
                result = GameStat.Mana
            Case "最大マナ"
                result = GameStat.MaxMana
            Case "景気"
                result = GameStat.Economy
            Case "王国ポイント"
                result = GameStat.KingdomPoints
            Case "一日の宿泊費"
                result = GameStat.DailyLodgingFee
            Case "一日の料理売上"
                result = GameStat.DailyDishSales
            Case "一日の利益"
                result = GameStat.DailyProfit
            Case "従業員数"
                result = GameStat.StaffCount
            Case "エリア数"
                result = GameStat.AreaCount
            Case "提携都市数"
                result = GameStat.PartnerCityCount
            Case "レシピ数"
                result = GameStat.RecipeCount
            Case "料理販売数"
                result = GameStat.DishSalesCount
            Case "宿泊客数"
                result = GameStat.GuestCount
            Case "アイテム研究数"
                result = GameStat.ItemResearchCount
            Case "階層"
                result = GameStat.Floors
            Case "栽培可能アイテム数"
                result = GameStat.CultivableItemCount
            Case "アイテム数"
                result = GameStat.ItemCount
            Case "錬金可能アイテム数"
                result = GameStat.AlchemyItemCount
            Case "エンディング用"
                result = GameStat.EndingFlag
            Case "風呂用カウント"
                result = GameStat.BathCount
            Case "裏庭数"
                result = GameStat.BackyardCount
            Case "契約数"
                result = GameStat.ContractCount
            Case "店のレベル"
                result = GameStat.ShopLevel
            Case "店の独立"
                result = GameStat.ShopIndependence
            Case "最大商人影響力"
                result = GameStat.MaxMerchantInfluence
            Case "最大冒険者影響力"
                result = GameStat.MaxAdventurerInfluence
            Case "最大職人影響力"
                result = GameStat.MaxCraftsmanInfluence
            Case "最大生産者影響力"
                result = GameStat.MaxProducerInfluence
        End Select
        Return result
    End Function

    Public Function HelpTopicMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function HelpTopicMax() As Integer
        Dim result As Integer = 5
        Return result
    End Function

    ''' <summary>
    ''' Five cases back to 1 to 5.
    ''' </summary>
    Public Function ParseHelpTopic(ByVal value As String) As HelpTopic
        Dim result As HelpTopic = CType(-1, HelpTopic)
        Select Case value
            Case "クエスト"
                result = HelpTopic.Quest
            Case "店舗"
                result = HelpTopic.Shop
            Case "部屋"
                result = HelpTopic.Room
            Case "従業員"
                result = HelpTopic.Staff
            Case "シナリオ"
                result = HelpTopic.Scenario
        End Select
        Return result
    End Function

    Public Function ActionTypeMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function ActionTypeMax() As Integer
        Dim result As Integer = 38
        Return result
    End Function

    ''' <summary>
    ''' Thirty-eight cases. None (0) has no label, so no string parses to it, and an unknown string
    ''' gives -1 rather than None.
    ''' </summary>
    Public Function ParseActionType(ByVal value As String) As ActionType
        Dim result As ActionType = CType(-1, ActionType)
        Select Case value
            Case "増築"
                result = ActionType.Extension
            Case "拡張"
                result = ActionType.Expansion
            Case "部屋"
                result = ActionType.Room
            Case "外観"
                result = ActionType.Exterior
            Case "玄関"
                result = ActionType.Entrance
            Case "フロント"
                result = ActionType.Front
            Case "廊下"
                result = ActionType.Corridor
            Case "アメニティ"
                result = ActionType.Amenity
            Case "指南"
                result = ActionType.Guidance
            Case "店員調整"
                result = ActionType.StaffAdjust
            Case "店舗購入"
                result = ActionType.ShopPurchase
            Case "開発"
                result = ActionType.Development
            Case "メニュ"
                result = ActionType.Menu
            Case "登録"
                result = ActionType.Register
            Case "呼び出し"
                result = ActionType.Summon
            Case "道具購入"
                result = ActionType.ItemPurchase
            Case "売却"
                result = ActionType.Sell
            Case "研究"
                result = ActionType.Research
            Case "錬金"
                result = ActionType.Alchemy
            Case "購入"
                result = ActionType.Buy
            Case "任命"
                result = ActionType.Appoint
            Case "指導"
                result = ActionType.Training
            Case "従業員雇用"
                result = ActionType.StaffHire
            Case "会合"
                result = ActionType.Meeting
            Case "休息"
                result = ActionType.Rest
            Case "情報"
                result = ActionType.Info
            Case "セーブ"
                result = ActionType.Save
            Case "ロード"
                result = ActionType.Load
            Case "設定"
                result = ActionType.Settings
            Case "服用"
                result = ActionType.TakeMedicine
            Case "契約"
                result = ActionType.Contract
            Case "提案"
                result = ActionType.Proposal
            Case "設置"
                result = ActionType.Install
            Case "強化"
                result = ActionType.Upgrade
            Case "栽培"
                result = ActionType.Cultivate
            Case "解体"
                result = ActionType.Demolish
            Case "店舗売却"
                result = ActionType.ShopSale
            Case "料金変更"
                result = ActionType.PriceChange
        End Select
        Return result
    End Function

    Public Function InnPartMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function InnPartMax() As Integer
        Dim result As Integer = 5
        Return result
    End Function

    ''' <summary>
    ''' The same five strings as ParseActionType's cases for 4 to 8. "フロント" gives 3 here and 6
    ''' there.
    ''' </summary>
    Public Function ParseInnPart(ByVal value As String) As InnPart
        Dim result As InnPart = CType(-1, InnPart)
        Select Case value
            Case "外観"
                result = InnPart.Exterior
            Case "玄関"
                result = InnPart.Entrance
            Case "フロント"
                result = InnPart.Front
            Case "廊下"
                result = InnPart.Corridor
            Case "アメニティ"
                result = InnPart.Amenity
        End Select
        Return result
    End Function

    Public Function ServiceTierMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function ServiceTierMax() As Integer
        Dim result As Integer = 4
        Return result
    End Function

    ''' <summary>
    ''' Four cases back to 1 to 4.
    ''' </summary>
    Public Function ParseServiceTier(ByVal value As String) As ServiceTier
        ' This starting -1 is also the value of ServiceTier.給料, so an unmatched string comes back
        ' equal to ServiceTier.給料.
        Dim result As ServiceTier = CType(-1, ServiceTier)
        Select Case value
            Case "上流"
                result = ServiceTier.Upper
            Case "中流"
                result = ServiceTier.Middle
            Case "下流"
                result = ServiceTier.Lower
            Case "耐久"
                result = ServiceTier.Durability
        End Select
        Return result
    End Function

    Public Function AbilityMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function AbilityMax() As Integer
        Dim result As Integer = 5
        Return result
    End Function

    ''' <summary>
    ''' Zero-based: "知名度" gives Fame (0), and only -1 marks a miss.
    ''' </summary>
    Public Function ParseAbility(ByVal value As String) As Ability
        Dim result As Ability = CType(-1, Ability)
        Select Case value
            Case "知名度"
                result = Ability.Fame
            Case "影響力"
                result = Ability.Influence
            Case "成長力"
                result = Ability.Growth
            Case "商品力"
                result = Ability.GoodsPower
            Case "生産力"
                result = Ability.ProductionPower
            Case "接客力"
                result = Ability.ServicePower
        End Select
        Return result
    End Function

    Public Function WeatherMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function WeatherMax() As Integer
        Dim result As Integer = 4
        Return result
    End Function

    ''' <summary>
    ''' Zero-based: "晴れ" gives Sunny (0), which also equals Clear.
    ''' </summary>
    Public Function ParseWeather(ByVal value As String) As Weather
        Dim result As Weather = CType(-1, Weather)
        Select Case value
            Case "晴れ"
                result = Weather.Sunny
            Case "曇り"
                result = Weather.Cloudy
            Case "雨"
                result = Weather.Rain
            Case "雪"
                result = Weather.Snow
            Case "雷雨"
                result = Weather.Thunderstorm
        End Select
        Return result
    End Function

    Public Function RatingMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function RatingMax() As Integer
        Dim result As Integer = 7
        Return result
    End Function

    ''' <summary>
    ''' Seven cases back to 1 to 7. The result is larger for a better rating.
    ''' </summary>
    Public Function ParseRating(ByVal value As String) As Rating
        Dim result As Rating = CType(-1, Rating)
        Select Case value
            Case "最悪"
                result = Rating.Worst
            Case "かなり悪い"
                result = Rating.QuiteBad
            Case "悪い"
                result = Rating.Bad
            Case "普通"
                result = Rating.Average
            Case "良い"
                result = Rating.Good
            Case "かなり良い"
                result = Rating.QuiteGood
            Case "最高"
                result = Rating.Best
        End Select
        Return result
    End Function

    Public Function RankTierMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function RankTierMax() As Integer
        Dim result As Integer = 3
        Return result
    End Function

    ''' <summary>
    ''' Three cases. "上級" gives Upper (3), which compares equal to Aristocrat and 鉄のペン.
    ''' </summary>
    Public Function ParseRankTier(ByVal value As String) As RankTier
        Dim result As RankTier = CType(-1, RankTier)
        Select Case value
            Case "下級"
                result = RankTier.Lower
            Case "中級"
                result = RankTier.Middle
            Case "上級"
                result = RankTier.Upper
        End Select
        Return result
    End Function

    Public Function PriceLevelMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function PriceLevelMax() As Integer
        Dim result As Integer = 6
        Return result
    End Function

    ''' <summary>
    ''' Six cases. "最高級" gives TopLuxury (6), the only level without an alias.
    ''' </summary>
    Public Function ParsePriceLevel(ByVal value As String) As PriceLevel
        Dim result As PriceLevel = CType(-1, PriceLevel)
        Select Case value
            Case "激安"
                result = PriceLevel.VeryCheap
            Case "安い"
                result = PriceLevel.Cheap
            Case "普通"
                result = PriceLevel.Average
            Case "高い"
                result = PriceLevel.Expensive
            Case "高級"
                result = PriceLevel.Luxury
            Case "最高級"
                result = PriceLevel.TopLuxury
        End Select
        Return result
    End Function

    Public Function InnReputationMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function InnReputationMax() As Integer
        Dim result As Integer = 12
        Return result
    End Function

    ''' <summary>
    ''' Thirteen labels return 0 to 12. "誰も知らない宿屋" gives Unknown (0), so here, as in the other
    ''' zero-based parsers, only -1 marks a miss.
    ''' </summary>
    Public Function ParseInnReputation(ByVal value As String) As InnReputation
        Dim result As InnReputation = CType(-1, InnReputation)
        Select Case value
            Case "誰も知らない宿屋"
                result = InnReputation.Unknown
            Case "ほぼ無名の宿屋"
                result = InnReputation.Obscure
            Case "少し知られた宿屋"
                result = InnReputation.SlightlyKnown
            Case "知る人ぞ知る宿屋"
                result = InnReputation.CultKnown
            Case "街で知られた宿屋"
                result = InnReputation.TownKnown
            Case "街で有名な宿屋"
                result = InnReputation.TownFamous
            Case "街一番の宿屋"
                result = InnReputation.TownBest
            Case "旅行者御用達宿屋"
                result = InnReputation.TravelerFavorite
            Case "近隣で有名な宿屋"
                result = InnReputation.NeighborFamous
            Case "近隣一番の宿屋"
                result = InnReputation.NeighborBest
            Case "王都で知られる宿屋"
                result = InnReputation.CapitalKnown
            Case "王国で有名な宿屋"
                result = InnReputation.KingdomFamous
            Case "王国一の宿屋"
                result = InnReputation.KingdomBest
        End Select
        Return result
    End Function

    Public Function RecordPeriodMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function RecordPeriodMax() As Integer
        Dim result As Integer = 5
        Return result
    End Function

    ''' <summary>
    ''' Six cases back to 0 to 5.
    ''' </summary>
    Public Function ParseRecordPeriod(ByVal value As String) As RecordPeriod
        Dim result As RecordPeriod = CType(-1, RecordPeriod)
        Select Case value
            Case "ターンベスト"
                result = RecordPeriod.TurnBest
            Case "季節"
                result = RecordPeriod.Season
            Case "合計"
                result = RecordPeriod.Total
            Case "ターンログ"
                result = RecordPeriod.TurnLog
            Case "年ログ"
                result = RecordPeriod.YearLog
            Case "季節ログ"
                result = RecordPeriod.SeasonLog
        End Select
        Return result
    End Function

    Public Function ReportItemMin() As Integer
        Dim result As Integer = 0
        Return result
    End Function

    Public Function ReportItemMax() As Integer
        Dim result As Integer = 7
        Return result
    End Function

    ''' <summary>
    ''' Eight cases back to 0 to 7. "利益" gives Profit (6), which is also the value of 宿泊以外.
    ''' </summary>
    Public Function ParseReportItem(ByVal value As String) As ReportItem
        Dim result As ReportItem = CType(-1, ReportItem)
        Select Case value
            Case "宿泊客"
                result = ReportItem.Guests
            Case "宿泊費"
                result = ReportItem.LodgingFee
            Case "料理販売数"
                result = ReportItem.DishSalesCount
            Case "料理売上"
                result = ReportItem.DishRevenue
            Case "店舗売上"
                result = ReportItem.ShopRevenue
            Case "家賃"
                result = ReportItem.Rent
            Case "利益"
                result = ReportItem.Profit
            Case "満足度"
                result = ReportItem.Satisfaction
        End Select
        Return result
    End Function

    Public Function EvaluationMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function EvaluationMax() As Integer
        Dim result As Integer = 5
        Return result
    End Function

    ''' <summary>
    ''' Five cases. A smaller result is a better evaluation.
    ''' </summary>
    Public Function ParseEvaluation(ByVal value As String) As Evaluation
        Dim result As Evaluation = CType(-1, Evaluation)
        Select Case value
            Case "優良"
                result = Evaluation.Excellent
            Case "良い"
                result = Evaluation.Good
            Case "普通"
                result = Evaluation.Average
            Case "悪い"
                result = Evaluation.Bad
            Case "最悪"
                result = Evaluation.Worst
        End Select
        Return result
    End Function

    Public Function FestivalMin() As Integer
        Dim result As Integer = 1
        Return result
    End Function

    Public Function FestivalMax() As Integer
        Dim result As Integer = 12
        Return result
    End Function

    ''' <summary>
    ''' Twelve cases back to 1 to 12.
    ''' </summary>
    Public Function ParseFestival(ByVal value As String) As Festival
        Dim result As Festival = CType(-1, Festival)
        Select Case value
            Case "王国感謝祭"
                result = Festival.KingdomThanks
            Case "ギルド感謝祭"
                result = Festival.GuildThanks
            Case "商人祭り"
                result = Festival.Merchant
            Case "職人祭り"
                result = Festival.Craftsman
            Case "冒険者祭り"
                result = Festival.Adventurer
            Case "生産者祭り"
                result = Festival.Producer
            Case "小型店祭り"
                result = Festival.SmallShop
            Case "中型店祭り"
                result = Festival.MediumShop
            Case "大型店祭り"
                result = Festival.LargeShop
            Case "新規店祭り"
                result = Festival.NewShop
            Case "中堅店祭り"
                result = Festival.EstablishedShop
            Case "老舗店祭り"
                result = Festival.OldShop
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Values 1 to 3 are the ones ItemQualityText labels. Fine is a second name for Standard (2),
    ''' not a fourth level.
    ''' </summary>
    Public Enum ItemQuality
        Cheap = 1
        Standard = 2
        Premium = 3
        ' Names the callers use
        Fine = Standard
    End Enum

    ''' <summary>
    ''' Only 1 to 13 are real values. Every line after DiningHall adds a name to one of them, so
    ''' several names can share one number, and ToString on such a number may print any of those
    ''' names.
    ''' </summary>
    Public Enum RoomTheme
        Plain = 1
        Chic = 2
        Sturdy = 3
        Fancy = 4
        Stylish = 5
        Wild = 6
        Jungle = 7
        Resort = 8
        Fantasy = 9
        Gorgeous = 10
        Pop = 11
        Bath = 12
        DiningHall = 13
        ' Names the callers use. Hotel's style names go to the nearest label.
        Basic = Plain
        Refined = Chic
        Artisan = Sturdy
        Cozy = Fancy
        Noble = Stylish
        Rustic = Wild
        Exotic = Jungle
        Tranquil = Resort
        Oriental = Fantasy
        Royal = Gorgeous
        Scholarly = Pop
        ' RoomRebuildPanel passes CanPlaceTheme(Kitchen) as GetFacilityOptions' allowBath.
        Kitchen = Bath
        Dining = DiningHall
        ''' <summary>
        ''' fzj and fzk sit on the same numbers as Kitchen and Dining, so four names share the two
        ''' values 12 and 13.
        ''' </summary>
        fzj = Bath
        fzk = DiningHall
    End Enum

    ''' <summary>
    ''' Noble here is 4, but RoomTheme also has a member named Noble, equal to Stylish (5). The
    ''' unqualified name gives different numbers in the two enums.
    ''' </summary>
    Public Enum Occupation
        Traveler = 1
        Merchant = 2
        Adventurer = 3
        Noble = 4
        Knight = 5
        Craftsman = 6
        Farmer = 7
        Official = 8
        Priest = 9
        ' Names the callers use. Hotel's names carry no label; these are the nearest.
        Sailor = Traveler
        Hunter = Noble
        Soldier = Knight
        Laborer = Official
        Scholar = Priest
        ' CheckGameStat's ending count: upper-tier noble guests.
        幸福回復 = Noble
    End Enum

    ''' <summary>
    ''' Male 0 and Female 1; this is one of the enums whose range starts at 0.
    ''' </summary>
    Public Enum Gender
        Male = 0
        Female = 1
    End Enum

    Public Enum AreaZone
        InCity = 1
        Suburb = 2
    End Enum

    ''' <summary>
    ''' Zero-based: Rebuild is 0, matching MenuCategoryMin.
    ''' </summary>
    Public Enum MenuCategory
        Rebuild = 0
        Refurbish = 1
        Backyard = 2
        Guidance = 3
        Cooking = 4
        Items = 5
        Work = 6
        Rest = 7
        SystemMenu = 8
        ' Names the callers use (CityState.BuildActions). 城 is the 休息 menu, which
        ' TavernScreen opens without a submenu, so 観測所 (save, load...) is SystemMenu.
        魔導研究所 = Rebuild
        酒場 = Refurbish
        スポンサー探し = Backyard
        最重寮 = Guidance
        国民投票 = Cooking
        学校 = Items
        教祖への目標 = Work
        観測所 = SystemMenu
        城 = Rest
    End Enum

    ''' <summary>
    ''' Ordered so that comparisons work: a Rating greater than another is the better one.
    ''' </summary>
    Public Enum Rating
        Worst = 1
        QuiteBad = 2
        Bad = 3
        Average = 4
        Good = 5
        QuiteGood = 6
        Best = 7
        ' Names the callers use (Town's visit bonus rises in this order, Worst to Best)
        Prosperous = Worst
        Developing = QuiteBad
        Undeveloped = Bad
        Declining = Average
        ShadowProsperous = Good
        Fallen = QuiteGood
        Capital = Best
    End Enum

    ''' <summary>
    ''' Lower 1, Middle 2, Upper 3; every alias sits on Middle or Upper.
    ''' </summary>
    Public Enum RankTier
        Lower = 1
        Middle = 2
        Upper = 3
        ' Names the callers use
        Gentry = Middle
        Aristocrat = Upper
        鉄のペン = Upper
    End Enum

    ''' <summary>
    ''' The numbering gives opposite directions a sum of 5.
    ''' </summary>
    Public Enum Direction
        North = 1
        East = 2
        West = 3
        South = 4
    End Enum

    ''' <summary>
    ''' The aliases stop at 5; TopLuxury (6) has none.
    ''' </summary>
    Public Enum PriceLevel
        VeryCheap = 1
        Cheap = 2
        Average = 3
        Expensive = 4
        Luxury = 5
        TopLuxury = 6
        ' Names the callers use (Hotel.GetScaleFactor's six steps)
        VeryLow = VeryCheap
        Low = Cheap
        Normal = Average
        High = Expensive
        VeryHigh = Luxury
    End Enum

    ''' <summary>
    ''' The base names run from 0 to 12 in rising reputation. The two alias groups below follow the
    ''' same order, so comparing any two members compares their reputation.
    ''' </summary>
    Public Enum InnReputation
        Unknown = 0
        Obscure = 1
        SlightlyKnown = 2
        CultKnown = 3
        TownKnown = 4
        TownFamous = 5
        TownBest = 6
        TravelerFavorite = 7
        NeighborFamous = 8
        NeighborBest = 9
        CapitalKnown = 10
        KingdomFamous = 11
        KingdomBest = 12
        ' Names the callers use: Hotel.GetHotelRank's bands
        Shabby = Unknown
        Humble = Obscure
        Modest = SlightlyKnown
        Decent = CultKnown
        Respectable = TownKnown
        Good = TownFamous
        Fine = TownBest
        Excellent = TravelerFavorite
        Superior = NeighborFamous
        Famous = NeighborBest
        Renowned = CapitalKnown
        Legendary = KingdomFamous
        Mythic = KingdomBest
        ' Town.GetTargetByStage's influence ceilings; KingdomBest has none.
        Fame50 = Unknown
        Fame100 = Obscure
        Fame200 = SlightlyKnown
        Fame300 = CultKnown
        Fame500 = TownKnown
        Fame700 = TownFamous
        Fame1000 = TownBest
        Fame1500 = TravelerFavorite
        Fame3000 = NeighborFamous
        Fame5000 = NeighborBest
        Fame10000 = CapitalKnown
        Fame30000 = KingdomFamous
    End Enum

    Public Enum SettlementType
        City = 1
        Town = 2
    End Enum

    ''' <summary>
    ''' MerchantCount to ProducerCount (2 to 5) are WorkerKind plus 2.
    ''' </summary>
    Public Enum CensusItem
        TotalPopulation = 1
        MerchantCount = 2
        CraftsmanCount = 3
        AdventurerCount = 4
        ProducerCount = 5
        City = 6
        Tool = 7
        Dish = 8
        Shop = 9
    End Enum

    ''' <summary>
    ''' Six values, 0 to 5. Both alias groups restate them in the same order.
    ''' </summary>
    Public Enum RecordPeriod
        TurnBest = 0
        Season = 1
        Total = 2
        TurnLog = 3
        YearLog = 4
        SeasonLog = 5
        ' Names the callers use (TownPanel's headings: 一日のベスト, 季節のベスト, 総合計, 日前, 年前, 季節前)
        frs = TurnBest
        frt = Season
        frx = Total
        fry = TurnLog
        frz = YearLog
        fsa = SeasonLog
        最高消費額 = TurnBest
        最高記録 = Season
        宿泊記録 = Total
        記録集計 = TurnLog
        最終記録 = YearLog
        ' 年記録 is rotated at each season start (CityState.RotateSeasonRecords).
        年記録 = SeasonLog
    End Enum

    ''' <summary>
    ''' Zero-based, Guests 0 to Satisfaction 7.
    ''' </summary>
    Public Enum ReportItem
        Guests = 0
        LodgingFee = 1
        DishSalesCount = 2
        DishRevenue = 3
        ShopRevenue = 4
        Rent = 5
        Profit = 6
        Satisfaction = 7
        ' Names the callers use
        RoomRevenue = LodgingFee
        DishesServed = DishSalesCount
        FoodRevenue = DishRevenue
        Sales = ShopRevenue
        Investment = Rent
        RatingGain = Satisfaction
        商品 = ShopRevenue
        ' 宿, 食事 and 軽食 are the three incomes summed for 宿泊以外 (entry 6).
        宿 = LodgingFee
        食事 = DishRevenue
        軽食 = Rent
        宿泊以外 = Profit
    End Enum

    ''' <summary>
    ''' Tourism 1 to KingdomContribution 10. The migration values 6 to 9 list the groups as
    ''' Producer, Merchant, Adventurer, Craftsman.
    ''' </summary>
    Public Enum TownStat
        Tourism = 1
        Security = 2
        Economy = 3
        Exploration = 4
        Battle = 5
        ProducerMigration = 6
        MerchantMigration = 7
        AdventurerMigration = 8
        CraftsmanMigration = 9
        KingdomContribution = 10
        ' Names the callers use. Town's weekly gains: Technology feeds Economy, Trade Security.
        Fame = Tourism
        Vanity = Tourism
        Trade = Security
        Technology = Economy
        ' Mission strength: あざみ gives gln (exploration), 爽やか glm (battle).
        あざみ = Exploration
        爽やか = Battle
        獲得ポイント = KingdomContribution
    End Enum

    ''' <summary>
    ''' The best value is 1, the reverse of Rating.
    ''' </summary>
    Public Enum Evaluation
        Excellent = 1
        Good = 2
        Average = 3
        Bad = 4
        Worst = 5
        ' Names the callers use
        Poor = Bad
        Terrible = Worst
    End Enum

    ''' <summary>
    ''' Merchant 3 to Producer 6 are WorkerKind plus 3.
    ''' </summary>
    Public Enum Festival
        KingdomThanks = 1
        GuildThanks = 2
        Merchant = 3
        Craftsman = 4
        Adventurer = 5
        Producer = 6
        SmallShop = 7
        MediumShop = 8
        LargeShop = 9
        NewShop = 10
        EstablishedShop = 11
        OldShop = 12
        ' Names the callers use (Town's festival effects)
        InfluenceFestival = KingdomThanks
        ExperienceFestival = GuildThanks
        FirstGuildFestival = Merchant
        SecondGuildFestival = Craftsman
        ThirdGuildFestival = Adventurer
        FourthGuildFestival = Producer
        FirstClassFestival = SmallShop
        SecondClassFestival = MediumShop
        ThirdClassFestival = LargeShop
        NoviceFestival = NewShop
        VeteranFestival = EstablishedShop
        MasterFestival = OldShop
        ' CityState's names, by group: the two 30-day festivals are the kingdom-wide ones,
        ' year 2 adds four (one per guild), year 3 three (shop sizes), year 4 three (shop ages).
        武闘大会 = KingdomThanks
        料理大会 = GuildThanks
        市場祭 = Merchant
        花祭り = Craftsman
        音楽祭 = Adventurer
        収穫祭 = Producer
        競馬大会 = SmallShop
        魔法大会 = MediumShop
        狩猟大会 = LargeShop
        舞踏会 = NewShop
        仮装祭 = EstablishedShop
        星祭り = OldShop
    End Enum

    ''' <summary>
    ''' No aliases: each name has its own number from 1 to 27.
    ''' </summary>
    Public Enum DishTrait
        Sweet = 1
        Spicy = 2
        Sour = 3
        Cold = 4
        Healthy = 5
        Meat = 6
        Offal = 7
        Snack = 8
        Colorful = 9
        Tender = 10
        Firm = 11
        Bitter = 12
        Hotpot = 13
        Dry = 14
        Moist = 15
        Seafood = 16
        RiceBowl = 17
        Oily = 18
        FlourBased = 19
        Noodles = 20
        SetMeal = 21
        Salty = 22
        Vegetable = 23
        Alcohol = 24
        SoftDrink = 25
        EggDish = 26
        Staple = 27
    End Enum

    Public Enum SpaceSize
        Narrow = 1
        Average = 2
        Wide = 3
    End Enum

    ''' <summary>
    ''' City 1 to Staff 18. Of the labelled values, only Shop (12) has no sekkyoku_ alias below.
    ''' </summary>
    Public Enum ContentKind
        City = 1
        Tool = 2
        Ingredient = 3
        Population = 4
        TotalPopulation = 5
        Dish = 6
        Building = 7
        Item = 8
        Area = 9
        Quest = 10
        Facility = 11
        Shop = 12
        SystemData = 13
        Room = 14
        Backyard = 15
        Fame = 16
        CityPartnership = 17
        Staff = 18
        ' Names the callers use (CityState.CheckRequirement)
        sekkyoku_certain = City
        sekkyoku_kaihatsu_heisoku = Tool
        sekkyoku_kinyouhouku = Ingredient
        sekkyoku_potion = Population
        sekkyoku_bukky = TotalPopulation
        sekkyoku_heisoku = Dish
        sekkyoku_killing_bee = Building
        sekkyoku_kouchi_shindo = Item
        sekkyoku_rankai = Area
        sekkyoku_fear = Quest
        sekkyoku_offer = Facility
        sekkyoku_date = SystemData
        sekkyoku_pc = Room
        sekkyoku_kitei = Backyard
        sekkyoku_money = Fame
        ' The friend flag (GetFriendFlag) of a city.
        sekkyoku_certain_prospects = CityPartnership
        sekkyoku_key = Staff
    End Enum

    ''' <summary>
    ''' guilds equals Explore (1) and other equals Partner (7). ActionType also has a member named
    ''' other, and there it is Proposal (32).
    ''' </summary>
    Public Enum TownPlan
        Explore = 1
        Develop = 2
        Invest = 3
        Cultivate = 4
        Expand = 5
        Construct = 6
        Partner = 7
        Install = 8
        TownExpansion = 9
        CrossRoad = 10
        BuildingLimit = 11
        ' Names the callers use
        冒険者探索 = Explore
        開発 = Develop
        幸せのスキル = Cultivate
        ダンジョン拡張 = Expand
        建設 = Construct
        冒険者登録 = Partner
        ' 認可 raises Rank, and Rank * 3 is the floor limit.
        認可 = BuildingLimit
        ' No label fits these four; they take the free values in CompleteQuest's order.
        工房許可 = Invest
        大会祭種 = Install
        水花の伝承 = TownExpansion
        提案 = CrossRoad
        ' meetingroom: guilds shows the project (FindProject), other the city's friendship.
        guilds = Explore
        other = Partner
    End Enum

    Public Enum Quantity
        Few = 1
        Average = 2
        Many = 3
    End Enum

    Public Enum Ailment
        ManaSickness = 1
        Poison = 2
        Curse = 3
        Apathy = 4
        Headache = 5
        Silence = 6
        TasteBlind = 7
    End Enum

    ''' <summary>
    ''' ResearchHall 1 to TrainingHall 7, with up to three aliases on each value.
    ''' </summary>
    Public Enum BuildingWing
        ResearchHall = 1
        AlchemyHall = 2
        Field = 3
        Stable = 4
        CarriageYard = 5
        StaffDorm = 6
        TrainingHall = 7
        ' Names the callers use. The unlock milestones are 141 + value (Stable 145).
        Cellar = ResearchHall
        Research = ResearchHall
        Workshop = AlchemyHall
        Renkin = AlchemyHall
        Farm = Field
        Chapel = CarriageYard
        Restroom = StaffDorm
        宿_従業員寮 = StaffDorm
        ' ComputeActionCost's wing costs, listed in this order.
        西棟 = ResearchHall
        別館 = AlchemyHall
        南棟 = Field
        本館 = Stable
        東棟 = CarriageYard
        北棟 = StaffDorm
        離れ = TrainingHall
    End Enum

    ''' <summary>
    ''' Child 1 to Elder 4, in rising age.
    ''' </summary>
    Public Enum AgeGroup
        Child = 1
        Youth = 2
        MiddleAged = 3
        Elder = 4
    End Enum

    ''' <summary>
    ''' Several aliases sit on a value whose label names something else. Bean equals Rice (2) and
    ''' shows "米", so the text shown always follows the number, not the alias name.
    ''' </summary>
    Public Enum Ingredient
        Wheat = 1
        Rice = 2
        Fish = 3
        Vegetable = 4
        Chicken = 5
        Pork = 6
        Beef = 7
        Fruit = 8
        Water = 9
        Seasoning = 10
        Spice = 11
        Egg = 12
        Sugar = 13
        Milk = 14
        Seafood = 15
        MountainVegetable = 16
        ' Names the callers use
        米 = Rice
        豚肉 = Pork
        魚 = Fish
        Grain = Wheat
        Bean = Rice
        Meat = Pork
        Wine = Water
        Oil = Seasoning
        Honey = Sugar
        Herb = MountainVegetable
        ' No label fits these three; placed by Hotel.GetDecorationBaseValue's prices.
        Mushroom = Chicken
        Nut = Seafood
        Cheese = Beef
    End Enum

    Public Enum Scale
        Small = 1
        Average = 2
        Large = 3
    End Enum

    ''' <summary>
    ''' Zero-based, Cleaning 0 to Guard 4. Security equals Guard (4), unlike TownStat.Security,
    ''' which is 2.
    ''' </summary>
    Public Enum DutyType
        Cleaning = 0
        Service = 1
        Maintenance = 2
        Cooking = 3
        Guard = 4
        ' Names the callers use. StaffPanel's needed values: 生産 0, 給料 1, 雑務 2, 訓練 3, 戦力 4.
        生産 = Cleaning
        給料 = Service
        Hospitality = Service
        雑務 = Maintenance
        訓練 = Cooking
        従業員 = Cooking
        戦力 = Guard
        Security = Guard
    End Enum

    ''' <summary>
    ''' Turn 1 to MaxProducerInfluence 31, with exactly one sekkyoku_ alias for each.
    ''' </summary>
    Public Enum GameStat
        Turn = 1
        Money = 2
        Fertilizer = 3
        Mana = 4
        MaxMana = 5
        Economy = 6
        KingdomPoints = 7
        DailyLodgingFee = 8
        DailyDishSales = 9
        DailyProfit = 10
        StaffCount = 11
        AreaCount = 12
        PartnerCityCount = 13
        RecipeCount = 14
        DishSalesCount = 15
        GuestCount = 16
        ItemResearchCount = 17
        Floors = 18
        CultivableItemCount = 19
        ItemCount = 20
        AlchemyItemCount = 21
        EndingFlag = 22
        BathCount = 23
        BackyardCount = 24
        ContractCount = 25
        ShopLevel = 26
        ShopIndependence = 27
        MaxMerchantInfluence = 28
        MaxAdventurerInfluence = 29
        MaxCraftsmanInfluence = 30
        MaxProducerInfluence = 31
        ' Names the callers use (CityState.CheckGameStat, in this order)
        sekkyoku_date_hini = Turn
        sekkyoku_date_tsukihi = Money
        sekkyoku_date_playmin = Fertilizer
        sekkyoku_date_sa1 = Mana
        sekkyoku_date_sa2 = MaxMana
        sekkyoku_shoki = Economy
        sekkyoku_get_point = KingdomPoints
        sekkyoku_kaihuku_shokuji = DailyLodgingFee
        sekkyoku_shoppingwork = DailyDishSales
        sekkyoku_shopping = DailyProfit
        sekkyoku_kaitaku = StaffCount
        sekkyoku_project = AreaCount
        sekkyoku_yuukou = PartnerCityCount
        sekkyoku_mage = RecipeCount
        sekkyoku_shisetsu = DishSalesCount
        sekkyoku_zenmetu = GuestCount
        sekkyoku_buki = ItemResearchCount
        ''' <summary>
        ''' This sekkyoku_pc is 18; ContentKind.sekkyoku_pc is 14.
        ''' </summary>
        sekkyoku_pc = Floors
        sekkyoku_kinyu = CultivableItemCount
        sekkyoku_eat = ItemCount
        sekkyoku_lv1 = AlchemyItemCount
        sekkyoku_kiroku = EndingFlag
        sekkyoku_pcmoney = BathCount
        sekkyoku_toge_sentei = BackyardCount
        sekkyoku_Rukred = ContractCount
        sekkyoku_Rukred_seal_white2 = ShopLevel
        sekkyoku_Rukred_seal_red = ShopIndependence
        sekkyoku_murabushi = MaxMerchantInfluence
        sekkyoku_cancel = MaxAdventurerInfluence
        sekkyoku_bug = MaxCraftsmanInfluence
        sekkyoku_vibration = MaxProducerInfluence
    End Enum

    ''' <summary>
    ''' Rises with newness: Old 1, Average 2, New 3.
    ''' </summary>
    Public Enum BuildingAge
        Old = 1
        Average = 2
        [New] = 3
    End Enum

    ''' <summary>
    ''' Quest 1 to Scenario 5.
    ''' </summary>
    Public Enum HelpTopic
        Quest = 1
        Shop = 2
        Room = 3
        Staff = 4
        Scenario = 5
        ' Names the callers use (AreRequirementsMet topics)
        ピルエット取得 = Quest
        GuildFounding = Shop
        FacilityUnlock = Room
        StaffUnlock = Staff
        ' GetAvailableHires lists milestones that play as scenes.
        雇用取得 = Scenario
    End Enum

    ''' <summary>
    ''' Extension 1 to PriceChange 38 are the labelled values. Every alias below repeats one of
    ''' them, apart from None (0), which has no label.
    ''' </summary>
    Public Enum ActionType
        Extension = 1
        Expansion = 2
        Room = 3
        Exterior = 4
        Entrance = 5
        Front = 6
        Corridor = 7
        Amenity = 8
        Guidance = 9
        StaffAdjust = 10
        ShopPurchase = 11
        Development = 12
        Menu = 13
        Register = 14
        Summon = 15
        ItemPurchase = 16
        Sell = 17
        Research = 18
        Alchemy = 19
        Buy = 20
        Appoint = 21
        Training = 22
        StaffHire = 23
        Meeting = 24
        Rest = 25
        Info = 26
        Save = 27
        Load = 28
        Settings = 29
        TakeMedicine = 30
        Contract = 31
        Proposal = 32
        Install = 33
        Upgrade = 34
        Cultivate = 35
        Demolish = 36
        ShopSale = 37
        PriceChange = 38
        ' Names the callers use. kate_do_* are the names of ComputeActionCost, GetBlockReason
        ' and BuildActions; the others name panel modes and the costs the panels ask for.
        kate_do_kinu_taiatari = Extension
        BuildFloor = Extension
        kate_do_kinu_kihon = Expansion
        ExpandGarden = Expansion
        ' The floor entries (100 + n) open RoomRebuildPanel and are checked as kinu_koutai.
        kate_do_kinu_koutai = Room
        Rebuild = Room
        kate_do_fine_kyushu = Exterior
        UpgradeGate = Exterior
        kate_do_fine_yasai = Entrance
        UpgradeWall = Entrance
        kate_do_fine_hikigane = Front
        UpgradeLobby = Front
        kate_do_fine_simin = Corridor
        UpgradeCourtyard = Corridor
        kate_do_fine_komugi = Amenity
        UpgradeBackyard = Amenity
        ' ContractPanel's mode for contracted stores, which opens GuildPanel (指南).
        kate_do_iroha_kino = Guidance
        eSTOREGET_BUY = Guidance
        kate_do_iroha_kidoku = StaffAdjust
        kate_do_iroha_hitei = ShopPurchase
        店舗屋台購入 = ShopPurchase
        BuyLot = ShopPurchase
        kate_do_siz1_mage_shueki = Development
        DishDevelopment = Development
        ResearchRecipe = Development
        kate_do_siz1_system = Menu
        kate_do_siz1_kitei = Register
        kate_do_siz1_shimin = Summon
        kate_do_ale_group = ItemPurchase
        CookwarePurchase = ItemPurchase
        kate_do_kingdom_tasuke_system = Sell
        SellItem = Sell
        kate_do_kingdom_kaihatsu = Research
        AgeItem = Research
        kate_do_kingdom_kaizen = Alchemy
        ''' <summary>
        ''' ActionType.Renkin is 19, while BuildingWing.Renkin is AlchemyHall (2).
        ''' </summary>
        Renkin = Alchemy
        CraftItem = Alchemy
        ' ItemShopPanel's 購入 lists the pantry (Hotel.ListPantryItems).
        kate_do_kume_group = Buy
        UsePantry = Buy
        kate_do_sade_drrn = Appoint
        リーダー任命 = Appoint
        kate_do_sade_kuitome = Training
        仲間指導 = Training
        TrainStaff = Training
        kate_do_tyuukyou_sekkei = StaffHire
        仲間雇用 = StaffHire
        AssignStaff = StaffHire
        kate_do_sade_kinniku = Meeting
        会合 = Meeting
        kate_do_twit_reco = Rest
        kate_do_mana_ideal = Info
        kate_do_mugen = Save
        kate_do_futsukayoi_watch = Load
        kate_do_yokasaicompany_watch = Settings
        kate_do_mana_kaifuku = TakeMedicine
        Drug = TakeMedicine
        UseEffect = TakeMedicine
        kate_do_iroha_kiroku = Contract
        eSTOREGET_HIRE = Contract
        AssignGuild = Contract
        ' Proposals are priced like missions: reward total and GetMissionDuration.
        kate_do_taikai = Proposal
        ''' <summary>
        ''' ActionType.other is 32, while TownPlan.other is Partner (7).
        ''' </summary>
        other = Proposal
        kate_do_ale_koukoku = Install
        Build = Install
        BuildRoom = Install
        kate_do_ale_kakuchou = Upgrade
        UpgradeRoom = Upgrade
        kate_do_ale_miryou = Cultivate
        PlantCrop = Cultivate
        ' yobi (spare) is priced 0 and offered nowhere, like 解体.
        kate_do_yobi = Demolish
        kate_do_alps_system = ShopSale
        店舗売却 = ShopSale
        SellLot = ShopSale
        ' sade_kaihou has no cost and no block, like 料金変更.
        kate_do_sade_kaihou = PriceChange
        ' Hotel.GetUpgradeFacilityKind for a part with no action.
        None = 0
    End Enum

    ''' <summary>
    ''' No aliases: BuildingConstruction 1 to ExplorationArea 9.
    ''' </summary>
    Public Enum ProjectKind
        BuildingConstruction = 1
        BuildingUpgrade = 2
        IngredientAddOrUpgrade = 3
        StaffDispatch = 4
        FriendlyCity = 5
        ItemCrafting = 6
        RoomPattern = 7
        CityExpansion = 8
        ExplorationArea = 9
    End Enum

    ''' <summary>
    ''' Zero-based, Merchant 0 to Producer 3. This order is the base for the +2 (CensusItem) and +3
    ''' (Festival) offsets.
    ''' </summary>
    Public Enum WorkerKind
        Merchant = 0
        Craftsman = 1
        Adventurer = 2
        Producer = 3
        ' Names the callers use. GameStat 28 to 31 (merchant, adventurer, craftsman, producer)
        ' read あたし, あざみ, バグ and 振動隊長 in that order.
        あたし = Merchant
        バグ = Craftsman
        ''' <summary>
        ''' WorkerKind.Artisan is 1, while RoomTheme.Artisan is Sturdy (3).
        ''' </summary>
        Artisan = Craftsman
        あざみ = Adventurer
        振動隊長 = Producer
        ''' <summary>
        ''' WorkerKind.Scholar is 3, while Occupation.Scholar is Priest (9).
        ''' </summary>
        Scholar = Producer
        Forager = Producer
    End Enum

    ''' <summary>
    ''' Exterior 1 to Amenity 5, the same words as ActionType 4 to 8.
    ''' </summary>
    Public Enum InnPart
        Exterior = 1
        Entrance = 2
        Front = 3
        Corridor = 4
        Amenity = 5
        ' Names the callers use. Hotel weights them Gate 5 down to Backyard 1, as part 1 is the
        ' costliest.
        Gate = Exterior
        Wall = Entrance
        Lobby = Front
        Courtyard = Corridor
        Backyard = Amenity
        ' No part: CalculateSecurityLevel's default, for the guard needed as things stand.
        易リーダー = 0
    End Enum

    ''' <summary>
    ''' Upper 1 to Durability 4. The one alias sits outside that range.
    ''' </summary>
    Public Enum ServiceTier
        Upper = 1
        Middle = 2
        Lower = 3
        Durability = 4
        ' Names the callers use. No tier: CalculateSecurityLevel's default.
        給料 = -1
    End Enum

    ''' <summary>
    ''' Paired effects put Up on the lower number and Down one above it.
    ''' </summary>
    Public Enum TownEffect
        SecurityUp = 1
        SecurityDown = 2
        MeetingUp = 3
        Fertilizer = 4
        ExplorationUp = 5
        ExplorationDown = 6
        EconomyUp = 7
        EconomyDown = 8
        BattleUp = 9
        BattleDown = 10
        MigrationUp = 11
        MigrationDown = 12
        AdventurerUp = 13
        CraftsmanUp = 14
        MerchantUp = 15
        ProducerUp = 16
        ' Names the callers use. Town's four weekly gains go to Economy up/down, Security up/down.
        Strength = EconomyUp
        Speed = EconomyDown
        Skill = SecurityUp
        Defense = SecurityDown
        Meeting = MeetingUp
        Attraction = MigrationUp
        ' Mission strength: exploration (gln) and battle (glm).
        献身死亡比率 = ExplorationUp
        自暴自棄 = ExplorationDown
        食事の友 = BattleUp
        怠惰 = BattleDown
    End Enum

    ''' <summary>
    ''' Zero-based, Fame 0 to ServicePower 5.
    ''' </summary>
    Public Enum Ability
        Fame = 0
        Influence = 1
        Growth = 2
        GoodsPower = 3
        ProductionPower = 4
        ServicePower = 5
    End Enum

    ''' <summary>
    ''' Zero-based, Sunny 0 to Thunderstorm 4, with two aliases on the ends.
    ''' </summary>
    Public Enum Weather
        Sunny = 0
        Cloudy = 1
        Rain = 2
        Snow = 3
        Thunderstorm = 4
        ' Names the callers use
        Clear = Sunny
        Storm = Thunderstorm
    End Enum
End Class
