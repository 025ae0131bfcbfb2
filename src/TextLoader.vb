''' <summary>
''' Holds the fixed story data: scene titles, the cast, and every dialogue and narration line.
''' Nothing here reads input or branches, so the calls below can only go wrong through their ids.
''' </summary>
Module TextLoader
    ''' <summary>
    ''' Registers all data in one pass with literal arguments. Calling it a second time passes every
    ''' scene id, character id and line order again. Scene ids given to AddLevel must match an id
    ''' given to AddText in this method. Speaker ids must be 0 or an id given to AddCharacter.
    ''' </summary>
    Public Sub LoadTexts()
        ' The With expression is evaluated once, when the block starts. Every AddText,
        ' AddCharacter and AddLevel call below therefore goes to the same object, even if
        ' SceneRenderer.Calendar is reassigned while the block runs.
        With SceneRenderer.Calendar
            ' Scene titles use ids 1 to 161, and each id appears exactly once. They are not called
            ' in id order: 1, 2 and 40 to 147 come first, then 3 to 39, then 148 to 161. Any code
            ' that expects titles in ascending id order has to sort them itself. Every call passes
            ' the same third argument, "front".
            .AddText(1, "オープニング", "front")
            ' Id 2 is the ending scene. Its dialogue is registered near the end of the method
            ' under the same id and runs orders 1 to 20. Orders 2 to 14 are the closing talk
            ' between speakers 1, 7 and 8, and orders 15 to 20 are credit rows spoken by id 0. The
            ' id is the only thing that joins this title to those lines, so moving either one
            ' alone leaves the other unmatched.
            .AddText(2, "エンディング", "front")
            ' Each city title pairs the city name with the unlock word, but the opening line of
            ' that city's dialogue, spoken by id 0, carries the bare name. Scene 43 is the only
            ' city scene whose opening line differs in prefix from its title. A renamed city has
            ' to be changed here, in its opening line and in its closing notice, which are three
            ' separate literals.
            .AddText(40, "都市ブラニッジ解放", "front")
            ' Scene 41's closing notice joins the city to the verb with 「に」, where every other
            ' city notice in this method uses 「へ」, so an exact-text match on city notices will not
            ' find this one. Its dialogue also says the flat-bottomed boat of id 70 is what lets
            ' this city's milk and vegetables reach the town.
            .AddText(41, "都市メリルフェア解放", "front")
            ' Scene 42 is the first city dialogue registered in the method. It opens by noting the
            ' forest crossing road, which is the proposal announced at the end of scene 19, so in
            ' the story it follows the survey chain 15, 18 and 19. Scene 68's dialogue also
            ' mentions the town being connected to this city.
            .AddText(42, "都市ソームルコ解放", "front")
            ' Scene 43's dialogue says investing here brings seasonings, spices and sugar that are
            ' hard to get elsewhere. Scene 52's closing dialogue names this city as the next stop
            ' after that one. Scene 43 is registered after scenes 45 and 46 even though its id is
            ' lower.
            .AddText(43, "都市ロンデリア解放", "front")
            ' Scene 44 uses speakers 18 and 7 and is registered near the end of the method. Scene
            ' 68 describes a large ship being built to sail from its city to this one, so the two
            ' city scenes share a route, but only in their text.
            .AddText(44, "都市シップパーク解放", "front")
            ' Development scenes 76 and 82 both name this city as a river target. Scene 76 says
            ' the flat-bottomed boat cannot reach it, and scene 82 says the propulsion boat got
            ' there but its paddles broke on rocks beyond it. Scene 45's own dialogue adds that
            ' better water would later allow brewing. That is story text with no value attached.
            .AddText(45, "都市ロクイドン解放", "front")
            ' Scene 46 is registered straight after scene 45, the other northern city. Scene 70
            ' describes the river as running from this city to the sea, and scene 124 says boats
            ' now reach it. The boat ids 70, 76 and 82 and the dock ids 123 and 124 therefore all
            ' point at this city in their text.
            .AddText(46, "都市レンテイン解放", "front")
            ' Scene 47 is registered directly after scene 68, whose dialogue has a rival merchant
            ' house racing to reach this city by ship; scene 47 then says the town arrived first.
            ' Scene 15 names this city as the end point of both trade routes it describes, and
            ' scene 48 calls it the largest city apart from the capital.
            .AddText(47, "都市ラグズ解放", "front")
            ' Scene 48's dialogue credits the chainsaw of development id 90 with cutting the
            ' forest road that scene 34 says could not be crossed. Scene 90 is registered just
            ' before scene 34, so the three ids that make up this story step sit next to each
            ' other in call order.
            .AddText(48, "都市エシロン解放", "front")
            ' Scene 49's dialogue places this city between the cities of ids 47 and 48, with 47 to
            ' the north and 48 to the south, and names sugar and beef as its goods. Speaker 17,
            ' hired in scene 139, is the only staff member who speaks in it.
            .AddText(49, "都市ローエタ解放", "front")
            ' This city is unlocked differently from the others. Scene 150 says it accepts
            ' investment only once its lord is satisfied with an unknown dish, scene 160 shows the
            ' sauce being prepared, and scene 50 opens with the dish already accepted. Call order
            ' is 150, then 50, then 160, while 160's dialogue describes preparing what 50 says has
            ' already succeeded.
            .AddText(50, "都市ソールズ解放", "front")
            .AddText(51, "都市ロクミオ解放", "front")
            ' Scene 52 is the first city scene in call order to use speaker 2, the character
            ' introduced in scene 5. Its dialogue names chicken, eggs and water as this city's
            ' goods and says merchants now pass it by on the way to the city of id 47.
            .AddText(52, "都市リュリール解放", "front")
            ' Scene 53 uses only speakers 19 and 8. Speaker 19 says the city reminds her of her
            ' island homeland, the kingdom named in hiring scene 141. She introduces a strong
            ' fish-based seasoning, with fish and seafood as the other goods.
            .AddText(53, "都市タンデン解放", "front")
            ' Scene 54 is the last city scene registered in the method. It pairs speaker 19 with
            ' speaker 1 and describes this city as the kingdom's sea gateway, strong in spices,
            ' fruit and seafood. Its closing notice keeps the usual two-row city form.
            .AddText(54, "都市コンマイン解放", "front")
            .AddText(55, "都市ナハムルト解放", "front")
            ' Scene 56 has no line from speaker 17, although hiring scene 139 has that speaker
            ' walking to the town from this city. The only link between the two scenes is the city
            ' name in their text. Scene 56 gives the goods, wheat, chicken and eggs, only at order
            ' 9.
            .AddText(56, "都市ペイスリー解放", "front")
            ' Scene 57 is mostly speaker 1 explaining how this city grows wheat and then wild
            ' greens on the same fields. The rotation and its yields are story text. The scene
            ' closes its dialogue by naming eggs as a further good before the notice at order 13.
            .AddText(57, "都市テールン解放", "front")
            ' Scene 58 uses only speakers 1 and 8. It names spices as the city's long-standing
            ' product and says rice was first grown here twenty years earlier, with the grain
            ' itself credited to the island kingdom that speaker 19 comes from.
            .AddText(58, "都市レディクス解放", "front")
            ' Scene 59 uses speaker 15, the guard hired in scene 137. It ends with that speaker
            ' mentioning the city of id 66 for weapon repairs, and scene 66 also uses speaker 15.
            ' Rice, vegetables and sugar are given as this city's goods at order 5.
            .AddText(59, "都市ダンプリー解放", "front")
            ' Scene 60 uses speaker 13, whose lines describe travelling there as a peddler, which
            ' matches her father's trade in hiring scene 135. It names wild greens and spices as
            ' the goods and mentions a royal subsidy for hard routes. That subsidy is dialogue
            ' only.
            .AddText(60, "都市チェラーラ解放", "front")
            ' Scene 61 uses speakers 13 and 7. Room scene 23 later names a wall pattern after this
            ' city, and its speaker 13 recalls staying here, so both scenes use the same city name
            ' as literal text.
            .AddText(61, "都市メロミス解放", "front")
            ' This is the kind of city that scene 11 describes in general terms, one that cannot
            ' be partnered without connections. Scene 62 supplies the connection through speaker
            ' 12, hired in scene 134. At 17 orders it is the longest city dialogue in the method.
            .AddText(62, "都市ゴフリー解放", "front")
            ' Scene 63 alternates speakers 12 and 8 on every dialogue order from 2 to 8, as a
            ' short question and answer that lists water, chickens and cold. It closes at order 9
            ' with the standard two-row city notice.
            .AddText(63, "都市ビルス解放", "front")
            ' Scene 64 uses speakers 1 and 2 and describes a city that only licensed peddlers may
            ' visit. The licences are said to be held by merchants of the cities of ids 45 and 46.
            ' Pork and vegetables are named as its goods at order 2.
            .AddText(64, "都市ブルケイ解放", "front")
            ' Scene 65 again uses speaker 12, whose lines say her father took her there. That
            ' matches the family tie revealed in scene 62. Beef and water are the only goods
            ' named.
            .AddText(65, "都市アガメク解放", "front")
            ' Scene 66 opens with speaker 15 naming a tower rather than goods. Room scene 28 later
            ' says its design copies books found in that tower, and rice and sugar are given here
            ' as the city's goods at order 6.
            .AddText(66, "都市ノルブ解放", "front")
            ' Scene 67 uses speakers 17 and 2. It names pork and sugar as the goods, and the
            ' dialogue mentions a forest whose materials draw adventurers.
            .AddText(67, "都市ユーバル解放", "front")
            ' Scene 68 is registered immediately before scene 47 and sets up its outcome. A
            ' merchant house builds a ship from this city toward the id 44 city and on north to
            ' the id 47 city. Room scene 27 says its design copies houses in this city.
            .AddText(68, "都市リエンタル解放", "front")
            ' Id 69 is the highest city id and the last city title in this block. Scene 69 uses
            ' speakers 1 and 18, describes a city of nine islands and names chicken and spices as
            ' its goods.
            .AddText(69, "都市トーガイ解放", "front")
            ' Ids 70 to 93 are tool and ship unlocks. Their dialogue scenes further down close
            ' with a notice that the development is unlocked and runs through the work → proposal
            ' command.
            .AddText(70, "平底船作成可能", "front")
            ' Scene 71 is the first development dialogue registered, placed after the first run of
            ' city scenes. It has only speakers 7, 8 and 1 and closes at order 7 with the two-row
            ' development notice.
            .AddText(71, "蒸し器作成可能", "front")
            ' Scene 72 introduces the rotator. Scene 78's last dialogue line has speaker 1 say
            ' that speaker 9 built the cooler from the rotator's design, so 78's text depends on
            ' 72 even though 72 is registered much later in the method.
            .AddText(72, "魔導回転器作成可能", "front")
            ' Scene 73 shows the ordinary oven. Scene 80 compares the magic oven with it, saying
            ' the ordinary oven loses heat whenever its door is opened to add wood, so 80's
            ' dialogue assumes 73.
            .AddText(73, "オーブン作成可能", "front")
            ' Later dialogue relies on the heater from id 74. Scene 113 cites it as what makes a
            ' public bath possible, and scene 31 says the inn's bath uses it instead of fuel.
            ' Scene 74 itself has speaker 8 suggest pairing it with a fan device for cold days.
            .AddText(74, "魔導発熱機作成可能", "front")
            ' Scene 75 brings in speaker 10, whose father is said to help make the chain. Scene 77
            ' later links the engine to a screw through a chain, and scene 90's chainsaw runs on a
            ' chain, so both texts build on this unlock.
            .AddText(75, "チェーン作成可能", "front")
            ' Scene 76 places a speaker-0 time skip at order 4, between the problem and the
            ' finished boat. Scene 82 builds on it by saying this boat's paddles hit rocks past
            ' the city of id 45.
            .AddText(76, "魔導推進船作成可能", "front")
            ' Scene 83 opens by calling the engine boat from this id very popular before improving
            ' it. Scene 77's speaker 10 also says the craftsmen's guild can make the engine
            ' quieter, which is story text only.
            .AddText(77, "魔導エンジン船作成可能", "front")
            ' Scene 78 has speaker 9 try to build a cooler from speaker 1's rotator design, tying
            ' it to id 72. Scene 92 refers back to this when speaker 10 builds a noodle machine,
            ' and scene 84 has speaker 9 extend the cooler to freezing.
            .AddText(78, "魔導冷却器作成可能", "front")
            .AddText(79, "魔導ハンドミキサー作成可能", "front")
            ' Scene 80 contrasts the magic oven with the ordinary oven of id 73. It holds a high
            ' temperature because it runs on mana instead of wood. Scene 86 later names this oven
            ' as one half of the air conditioner's technology.
            .AddText(80, "魔導オーブン作成可能", "front")
            ' Scene 81 defines fermentation in dialogue as change that benefits people, against
            ' rot that harms them, and names alcohol as the example. It uses only speakers 7 and
            ' 1.
            .AddText(81, "発酵促進箱作成可能", "front")
            ' Scene 82 uses speakers 1 and 13 and replaces paddles with a boat that draws air in
            ' at the front and blows it out at the back. Scene 89 later combines this boat with
            ' the one from id 83.
            .AddText(82, "魔導推力船作成可能", "front")
            ' Scene 83 uses speakers 10 and 1 and describes a flat engine layout for better
            ' balance. Scene 89 names this boat's weakness, poor turning, as the reason for
            ' combining it with id 82.
            .AddText(83, "魔導水平エンジン船作成可能", "front")
            ' Scene 84 has speaker 9 ask to move from cooling to freezing. It extends the device
            ' from id 78, and speaker 1 allows it as long as work does not suffer.
            .AddText(84, "魔導凍結機作成可能", "front")
            .AddText(85, "フードプロセッサ作成可能", "front")
            ' Scene 86 has no speaker 1. Speakers 7 and 8 alternate across orders 2 to 7 and
            ' credit speaker 1 only in reported speech. Scene 26 later lists this air conditioner
            ' as one of the jungle room's parts.
            .AddText(86, "魔導空調機作成可能", "front")
            ' Scene 87 contrasts about 15 days of sun drying with two days in the dryer. Both
            ' figures, like the price joke, are dialogue only, and the scene closes at order 14
            ' with the development notice.
            .AddText(87, "魔導乾燥機作成可能", "front")
            ' Scene 88 pairs speaker 1 with speaker 10, who speaks in most of the later machine
            ' scenes. It closes at order 9 with the standard development notice.
            .AddText(88, "自転車作成可能", "front")
            ' Scene 89 is built from the two boat scenes before it. Speaker 9 states the limit of
            ' the id 82 boat, speaker 10 the limit of the id 83 boat, and speaker 1 combines them.
            ' Scene 91 later cites this engine together with the id 90 chainsaw.
            .AddText(89, "魔導推力エンジン船作成可能", "front")
            ' Scene 90 has speaker 1 hand the finished design to the craftsmen, which is the
            ' division of work that scene 20 describes for all of the tools. Speaker 10 answers
            ' for the craftsmen, citing her father.
            .AddText(90, "魔導チェーンソー作成可能", "front")
            ' Scene 91 is the elevator that speaker 1 mentions in scene 156 as just developed. Its
            ' dialogue speaks of climbing to the ninth floor, which matches the 9-floor limit in
            ' scene 155.
            .AddText(91, "魔導エレベータ作成可能", "front")
            .AddText(92, "製麺機作成可能", "front")
            ' The title calls this a shaved-ice machine, but both the opening line and the closing
            ' notice of scene 93 name only shaved ice. Only the id ties them together.
            .AddText(93, "かき氷機作成可能", "front")
            ' Ids 94 to 130 are building unlocks. Most of their dialogue scenes close with a
            ' two-row notice that the building can be built through the work → proposal command.
            .AddText(94, "訓練場解放", "front")
            ' Scene 95's dialogue depends on several other buildings. It cites the arena of id
            ' 126, the amusement park of id 127 and a loan from the bank of id 105. Scene 125 in
            ' turn opens by talking about this casino.
            .AddText(95, "カジノ解放", "front")
            ' Scene 96's dialogue says the gate marks fifteen explored areas and is built in a
            ' style unlike the obelisk and tower of ids 97 and 98.
            .AddText(96, "勝利の門解放", "front")
            ' Scene 97 presents the obelisk as a monument to clearing areas. Scene 98 refers to
            ' its polished surface being climbed, so 98's text assumes 97 is already built.
            .AddText(97, "オベリスク解放", "front")
            ' Scene 98 has no speaker 1. Speakers 8 and 7 report the owner's view that a tower
            ' overlooking the dock would become a landmark, which ties its text to the landing of
            ' id 115 as well as to id 97.
            .AddText(98, "塔解放", "front")
            .AddText(99, "病院解放", "front")
            ' Scene 100 says partnerships with cities have crowded the town gate. The carriage
            ' stop is described as checking travellers where they board, so they skip the gate
            ' check.
            .AddText(100, "馬車停解放", "front")
            ' Scene 101 says the ballroom raises fame but hurts the economy. Scene 102 then has
            ' the craftsmen want a building of their own after the merchants led this one, so
            ' 102's text assumes 101.
            .AddText(101, "舞踏場解放", "front")
            .AddText(102, "迎賓館解放", "front")
            .AddText(103, "温室解放", "front")
            ' Scene 104 is the church. Scene 106 opens with adventurers performing in front of it,
            ' so 106's text assumes 104. The church is justified in dialogue as serving both
            ' public order and landmark value.
            .AddText(104, "教会解放", "front")
            .AddText(105, "銀行解放", "front")
            ' Scene 106 has no speaker 1. Speakers 11 and 7 alternate across orders 2 to 6 and end
            ' by planning to consult the owner before the notice at order 7.
            .AddText(106, "サーカス解放", "front")
            ' Scene 107 names a legendary kingdom as the source of the castle design. Speaker 1
            ' says the castle hurts the economy but raises combat strength, an effect stated only
            ' in dialogue.
            .AddText(107, "城解放", "front")
            .AddText(108, "武道場解放", "front")
            ' Scene 109 lays out a ladder of punishments: fine, exile, forced labour, then mine
            ' labour. A prison replaces everything above a fine, and speaker 1 at order 12 gives
            ' upkeep as its cost to the economy.
            .AddText(109, "刑務所解放", "front")
            .AddText(110, "憲兵所解放", "front")
            ' Scene 111 says the park raises exploration. Building scenes tie each building to
            ' effects on exploration, combat, order, economy or fame in words only. No AddLevel
            ' call passes a value for any of them.
            .AddText(111, "公園解放", "front")
            ' Scene 112 describes a school for those past basic lessons. Hiring scene 138's
            ' candidate has a father who enrols there, and scene 118's dialogue mentions a teacher
            ' hired for this school.
            .AddText(112, "学校解放", "front")
            ' Scene 113 has no speaker 1. Its last dialogue line, from speaker 8, proposes using
            ' the heater of id 74 for a large bath.
            .AddText(113, "公衆浴場解放", "front")
            .AddText(114, "図書館解放", "front")
            ' Scene 115 opens the river chain of 115, 121, 116, 120, 117 and 130. Its dialogue
            ' hints at later boat use, which scene 70 picks up when speaker 7 asks whether the
            ' landing stage was built for boats.
            .AddText(115, "船着き場解放", "front")
            ' Scene 116's speaker 8 proposes putting the ranch across the river once the bridge is
            ' built, so its text assumes id 121. Speaker 1 names pork as what it would supply.
            .AddText(116, "牧場解放", "front")
            ' Scene 117's speaker 1 says the farm will be expanded at intervals to hold down the
            ' wheat price. No schedule or amount is passed for this.
            .AddText(117, "農場解放", "front")
            .AddText(118, "水田解放", "front")
            .AddText(119, "市場解放", "front")
            ' Scene 120 uses speaker 14, whose father works at the ranch of id 116. The pond is
            ' justified by flooding near that ranch and by boats needing a place to wait, and
            ' scene 130 then uses this pond for fish.
            .AddText(120, "人工池解放", "front")
            ' Scene 121's speaker 1 justifies the bridge by clashes between boats and swimmers on
            ' the river, which presumes the landing of id 115 is already in use.
            .AddText(121, "橋解放", "front")
            ' Scene 122 is the longest building scene at 24 orders. Its dialogue reveals that
            ' speaker 1 sold the dungeon core in exchange for explored items. That answers the
            ' secret left open in scene 17, where speaker 1 says he takes half of the materials
            ' the guild buys.
            .AddText(122, "人工ダンジョン解放", "front")
            ' Ids 123 and 124 are two successive dock expansions. Their dialogue titles use 第一次
            ' and 第二次 forms instead of the numbered titles here, and their notices use a
            ' 「ができるようになりました」 form rather than a building or placing verb.
            .AddText(123, "船着き場拡張1解放", "front")
            .AddText(124, "船着き場拡張2解放", "front")
            ' Scene 125 opens on the casino of id 95 and describes a theatre that improves both
            ' order and the economy. It closes with the two-row notice that uses the placing verb.
            .AddText(125, "円形劇場解放", "front")
            .AddText(126, "闘技場解放", "front")
            .AddText(127, "遊園地解放", "front")
            ' Scene 128 has speakers 16 and 11 blame the dungeon of id 122 and the arena of id 126
            ' for worsening order. Its text therefore assumes both are already built.
            .AddText(128, "庭園解放", "front")
            .AddText(129, "天文台解放", "front")
            ' Scene 130 uses speaker 14 and relies on the pond of id 120 for fish farming. Speaker
            ' 1 presents a book he jokingly calls otherworldly as its source.
            .AddText(130, "生け簀解放", "front")
            ' Ids 131 to 141 are the hiring scenes. Their dialogue uses the same ids, and each
            ' closes with the fixed three-row hiring notice.
            .AddText(131, "メル出現", "front")
            .AddText(132, "イリーナ出現", "front")
            .AddText(133, "エルミナ出現", "front")
            .AddText(134, "スミア出現", "front")
            .AddText(135, "ミュア出現", "front")
            .AddText(136, "アリシア出現", "front")
            .AddText(137, "フレイヤ出現", "front")
            .AddText(138, "キュリア出現", "front")
            .AddText(139, "ライラ出現", "front")
            .AddText(140, "ノーマ出現", "front")
            .AddText(141, "シェリー出現", "front")
            ' Ids 142 to 147 are back-yard facilities. Their dialogue closes with a single-row
            ' notice rather than a command path, except scene 144, which adds two rows about
            ' fertiliser and upgrades.
            .AddText(142, "研究棟解放", "front")
            .AddText(143, "錬金棟解放", "front")
            .AddText(144, "畑解放", "front")
            .AddText(145, "厩舎解放", "front")
            .AddText(146, "馬車置き場解放", "front")
            ' Hiring scenes 131, 132 and 138 all have candidates asking for a staff dormitory, and
            ' scene 147 says applicants were turned away without one. The story links these ids,
            ' but this method registers no dependency between them.
            .AddText(147, "従業員寮解放", "front")
            ' Ids 3 to 39 come after 147 in call order. Ids are what tie a title to its dialogue,
            ' not the position of the call.
            .AddText(3, "値段設定", "front")
            .AddText(4, "ゲームオーバー", "front")
            ' Id 5 is where speaker 2 is introduced. Its dialogue is registered in the middle of
            ' the method, after the ending scene, so call position is no guide to when a scene
            ' appears in play.
            .AddText(5, "メティス先輩出現", "front")
            .AddText(6, "街の歴史", "front")
            .AddText(7, "従業員の能力", "front")
            .AddText(8, "ギルドの役割", "front")
            .AddText(9, "マナ欠乏症", "front")
            .AddText(10, "貸店舗を作る理由", "front")
            ' Scene 10 is where rental shops begin. Speaker 2 secures the premises, and scenes 35
            ' and 152 continue with shops signed and then founded, so the three ids form one
            ' thread in the dialogue.
            .AddText(11, "投資するメリット", "front")
            .AddText(12, "知名度の上限", "front")
            .AddText(13, "人口の上限", "front")
            ' Scene 14 explains room grades, guest classes and sizes. Scenes 21 to 30 are the
            ' room-style unlocks it promises when it says more room types come with conditions.
            .AddText(14, "部屋のランク", "front")
            .AddText(15, "森を抜ける道", "front")
            ' The dialogue title of scene 16 drops the purchase word that this title has. Its
            ' closing notice names the back-yard command, which every back-yard facility scene
            ' relies on.
            .AddText(16, "裏庭購入", "front")
            .AddText(17, "探索依頼", "front")
            .AddText(18, "続、森を抜ける道", "front")
            .AddText(19, "続続、森を抜ける道", "front")
            ' Scene 20 has no closing notice. It explains that speaker 1 designs only the core of
            ' each tool and leaves the product to the craftsmen's guild, which is the story
            ' background for development ids 70 to 93.
            .AddText(20, "道具開発", "front")
            .AddText(21, "シックな部屋", "front")
            .AddText(22, "頑丈な部屋", "front")
            .AddText(23, "ファンシーな部屋", "front")
            .AddText(24, "おしゃれな部屋", "front")
            .AddText(25, "ワイルドな部屋", "front")
            .AddText(26, "ジャングルな部屋", "front")
            .AddText(27, "避暑地風な部屋", "front")
            .AddText(28, "異世界風な部屋", "front")
            .AddText(29, "ゴージャスな部屋", "front")
            .AddText(30, "ポップな部屋", "front")
            ' Id 31 is the bath. Scene 33 states the first-floor rule in dialogue, and scene 31's
            ' notice repeats it for baths.
            .AddText(31, "風呂", "front")
            ' Id 32 is the dining hall. Scene 33's dialogue says a dining hall is required by law,
            ' so the inn cannot drop it.
            .AddText(32, "食堂", "front")
            .AddText(33, "改築", "front")
            .AddText(34, "大回り", "front")
            ' Scene 35 has two speaker-0 notices in a row at orders 11 and 12. The first sets the
            ' fame-based cap on guild influence, and the second unlocks the meeting command.
            .AddText(35, "ギルド影響力", "front")
            ' Festival scenes are registered in the order 36, 37, 39 and then 38 much later. That
            ' follows the festival numbering in their dialogue titles (1, 2, 3), not the ids.
            .AddText(36, "感謝祭", "front")
            ' Id 38 is titled festival 3 and id 39 festival 2. The dialogue registered under those
            ' ids matches: scene 39 adds the shop-size festivals and scene 38 the shop-level
            ' festivals. Keep each title and its dialogue on the same id if either one moves.
            .AddText(37, "地域の祭り１", "front")
            .AddText(38, "地域の祭り3", "front")
            .AddText(39, "地域の祭り2", "front")
            ' Ids 148 to 161 continue after the block of 3 to 39 and finish the 1 to 161 range
            ' with no gaps.
            .AddText(148, "踏破", "front")
            .AddText(149, "都市提携", "front")
            ' Scene 150 has no closing notice. Its text only sets up the condition that scene 50
            ' later reports as met.
            .AddText(150, "ソールズの美食家", "front")
            ' Id 151 is the second shop level-up scene and id 159 the first by their titles, yet
            ' 151 is registered before 159. Scene 151 has no closing notice.
            .AddText(151, "店のレベルアップ２", "front")
            .AddText(152, "店の設立", "front")
            .AddText(153, "店の独立", "front")
            ' Ids 154, 155 and 156 form a sequence in their dialogue. Scene 155 says the 6-floor
            ' limit has been in place for a while, and scene 156 introduces the elevator from id
            ' 91.
            .AddText(154, "建物の６階まで増築許可", "front")
            .AddText(155, "建物の９階まで増築許可", "front")
            .AddText(156, "建物の１２階まで増築許可", "front")
            ' Scene 157 opens by saying the 6-floor limit briefly solved the housing shortage, so
            ' it follows scene 154 in the story.
            .AddText(157, "第一次街拡張", "front")
            .AddText(158, "第二次街拡張", "front")
            ' Scene 159 has two speaker-0 notices at orders 11 and 12. The first names the command
            ' that uses level-up experience, and the second gives the effect of levels on
            ' contracts.
            .AddText(159, "店のレベルアップ", "front")
            .AddText(160, "ソールズの美食家２", "front")
            ' Id 161 is a back-yard facility even though it lies outside 142 to 147. Its closing
            ' notice uses the same single-row back-yard form as those scenes.
            .AddText(161, "指導棟解放", "front")

            ' The cast uses ids 1 to 19, each once, and is also not called in id order: 3, 2, 1,
            ' then 4 to 19. Speaker id 0 has no character. AddLevel uses 0 for scene titles, time
            ' skips, sound effects, off-stage voices and system notices. No AddLevel call in this
            ' method uses speakers 3 to 6.
            .AddCharacter(3, "商人ギルド長", "gm0")
            ' Speaker 2 speaks in more scene families than any character except 1, 7 and 8. Scene
            ' 5 gives her introduction, scenes 132 and 137 have her bring in candidates, and scene
            ' 138's candidate is also sent by her.
            .AddCharacter(2, "メティス", "fr00")
            ' Speaker 1 speaks in the great majority of scenes and is the one who explains rules
            ' in dialogue. Several scenes (63, 85, 86, 98, 99, 106, 113) have no line from speaker
            ' 1.
            .AddCharacter(1, "シャルム", "st00")
            .AddCharacter(4, "職人ギルド長", "gm1")
            .AddCharacter(5, "冒険者ギルド長", "gm2")
            .AddCharacter(6, "生産者ギルド長", "gn3")
            ' Speakers 7 and 8 appear from the opening scene onward. Scene 1 introduces them as
            ' the first two staff, and they appear in far more scenes than any other staff
            ' speaker.
            .AddCharacter(7, "ターニャ", "st01")
            .AddCharacter(8, "ティア", "st02")
            ' Ids 9 to 19 are the staff hired in scenes 131 to 141. Each id equals its hiring
            ' scene id minus 122, so this block and the hiring block must be renumbered together.
            .AddCharacter(9, "メル", "st03")
            .AddCharacter(10, "イリーナ", "st04")
            .AddCharacter(11, "エルミナ", "st05")
            .AddCharacter(12, "スミア", "st06")
            .AddCharacter(13, "ミュア", "st07")
            .AddCharacter(14, "アリシア", "st08")
            .AddCharacter(15, "フレイア", "st09")
            .AddCharacter(16, "キュリア", "st10")
            .AddCharacter(17, "ライラ", "st11")
            .AddCharacter(18, "ノーマ", "st12")
            .AddCharacter(19, "シェリー", "st13")

            ' Scene 3's line orders run 1 to 9 with no gap. Like every scene in this method, it
            ' opens at order 1 with speaker 0 repeating a title. Adding a line in the middle means
            ' renumbering the orders after it to keep the sequence unbroken.
            .AddLevel(3, 0, "値段設定", 1)
            ' Speakers here are 7 and 8, the two staff who appear from the opening scene. Most of
            ' the plain dialogue scenes use them together with speaker 1.
            .AddLevel(3, 7, "宿屋の知名度が『誰も知らない宿屋』から『ほぼ無名の宿屋』になりました", 2)
            .AddLevel(3, 8, "知名度がアップしたのはいいけど、まだまだね", 3)
            ' Text rows are joined with vbCrLf. No single line in this method has more than three
            ' rows, so a longer passage is split across several line-order numbers instead.
            .AddLevel(3, 1, "知名度もアップしたことだし、宿屋の宿泊料金を少し値上げしてもいいかもな", 4)
            .AddLevel(3, 7, "値上げするとお客さんが減るかもしれませんよね？", 5)
            .AddLevel(3, 8, "それに要求される満足度も上がるから、知名度も上がりにくくなるかもしれないわ", 6)
            ' Order 7 has two rows. The rows are separate literals joined with vbCrLf and passed
            ' as a single text argument, so a row break is part of the string, not a separate
            ' line.
            .AddLevel(3, 1, "そういうリスクもあるけど、宿屋をより良くするためにもお金が必要だからね" & vbCrLf &
                "もしお客が少なくなったら料金設定を戻せばいいんだし", 7)
            .AddLevel(3, 8, "気軽に値段変更できるのね", 8)
            ' The notice states two rules for the price-change command: it uses no mana and does
            ' not advance the game. If either rule changes, this text must change with it.
            .AddLevel(3, 0, "コマンド仕事→料金変更で設定を変更できます" & vbCrLf &
                "このコマンドはマナを消費せず、進行しません", 9)

            ' Scene 4 already gives lines to speaker 2, although scene 5 is where that character
            ' is introduced. Call order happens to put 4 before 5, but nothing in this method
            ' checks that an introduction comes before the scenes that use the speaker.
            .AddLevel(4, 0, "ゲームオーバー", 1)
            .AddLevel(4, 2, "宿屋は税金を払わないからいいわよね", 2)
            .AddLevel(4, 1, "いきなり来て愚痴を言うのはやめてください", 3)
            .AddLevel(4, 7, "えっ、税金払わなくていいのですか？", 4)
            .AddLevel(4, 2, "そうよ。宿屋は街にとって必要不可欠なものだからね" & vbCrLf &
                "王国法で決まっているのよ", 5)
            .AddLevel(4, 1, "その代わり、宿屋はギルドに所属できないから街の運営に参加できないというデメリットもあるんです", 6)
            ' Speaker 2 states here that an inn cannot borrow. Scene 155's dialogue repeats this
            ' rule to explain why inns extend their buildings late, and only the text ties the two
            ' together.
            .AddLevel(4, 2, "あと借金もできないわね" & vbCrLf &
                "お金が無くなったら、即営業停止で、物件は希望する人に売却されるわ", 7)
            .AddLevel(4, 7, "もし希望者がいなかったら？", 8)
            .AddLevel(4, 1, "基本宿屋はもうかるので、そういうことはないと思うけど、その場合はギルドが運営するのかな？", 9)
            .AddLevel(4, 2, "そうなるでしょうね" & vbCrLf &
                "だけど誰も手を出さない宿屋がある街なんて、存在している価値なんてないわ", 10)
            ' This notice and scene 1's closing notice both say that running out of funds ends the
            ' game. A change to that rule has two texts to update, in ids 4 and 1.
            .AddLevel(4, 0, "資金が足りなくなると、即ゲームオーバーになるので資金には余裕を持たせておきましょう", 11)

            ' Scene 8 is background dialogue only. It closes with no system notice, so it unlocks
            ' nothing visible in its text.
            .AddLevel(8, 0, "ギルドの役割", 1)
            .AddLevel(8, 1, "不思議だなぁ" & vbCrLf &
                "なんだかなぁ" & vbCrLf &
                "おかしいなぁ", 2)
            .AddLevel(8, 7, "どうしたんですか？", 3)
            .AddLevel(8, 8, "ぶつぶつ独り言言いながら歩いていて、気持ち悪いわよ" & vbCrLf &
                "お客さんが逃げるじゃない", 4)
            ' Speaker 1 names the inn inside 『』 brackets. The same bracketed name recurs as plain
            ' literal text in many scenes, including hiring scenes, scene 1 and scene 2, with no
            ' shared constant, so renaming the inn means editing every occurrence.
            .AddLevel(8, 1, "近所の酒場に挨拶と、宿屋を聞かれたら、『夕暮れの満月亭』を紹介するよう依頼してきたんだ" & vbCrLf &
                "そしたら、うちは冒険者ギルド所属だから、冒険者ばかりだけどいいのかって聞かれたんだよ" & vbCrLf &
                "ほかの酒場にも行ったら、所属が商人ギルドだったり、生産者ギルドだったりして不思議だなぁと思ってね", 5)
            .AddLevel(8, 7, "それの何が不思議なんですか？", 6)
            .AddLevel(8, 8, "好きなギルドに所属するのなんてあたりまえじゃない", 7)
            .AddLevel(8, 1, "えっ、どのギルドに所属してもいいの？" & vbCrLf &
                "たしかにギルドの所属に関する法律はなかったけど、酒場は商人ギルドに所属するのが常識なんだよ" & vbCrLf &
                "なんでこの街は自由なの？", 8)
            .AddLevel(8, 7, "えっと、昔は関係するギルドに所属していたんですけど、" & vbCrLf &
                "冒険者が酒場で無銭飲食したり、武器屋で商品を盗んだりして問題になったんです", 9)
            .AddLevel(8, 8, "被害に遭った店が所属ギルドを通して抗議したんだけど、" & vbCrLf &
                "冒険者ギルドは冒険者を守らないといけないから、なかなか解決できなくて他のギルドと揉めたのよ", 10)
            .AddLevel(8, 7, "冒険者は街でたくさんお金を使うし、何でも屋として依頼する人も多いから影響力が強いんです" & vbCrLf &
                "それをいいことに冒険者もわがまま放題するようになって、それが理由で街を出る人が増えたんです", 11)
            .AddLevel(8, 8, "人がどんどん減っていって、どのギルドもこのままだと街が維持できなくなると危機感を持って、" & vbCrLf &
                "それで出た解決策が所属ギルドの自由化なのよ", 12)
            .AddLevel(8, 7, "これで冒険者がお客の店は冒険者ギルドに所属して、" & vbCrLf &
                "問題が発生しても『冒険者ギルド内の問題』として解決できるようになったんです" & vbCrLf &
                "問題を起こす冒険者も処罰して、街の治安も回復しました", 13)
            .AddLevel(8, 8, "出ていった人はほとんど戻らなかったけどね", 14)
            .AddLevel(8, 1, "そんな過去があったのか" & vbCrLf &
                "それは王都で調べてもわからなかったな", 15)

            ' Scene 131 runs 13 orders. The candidate speaks at orders 2, 4, 7, 9 and 11, speaker
            ' 7 fetches the owner, and speaker 1 asks the questions. Motive, strengths and then
            ' the decision recur in later hiring scenes as dialogue only.
            .AddLevel(131, 0, "メル登場", 1)
            .AddLevel(131, 9, "すいませーん", 2)
            .AddLevel(131, 7, "お泊りですか？", 3)
            .AddLevel(131, 9, "いえ、ギルドで従業員募集していたので応募したいのですが", 4)
            .AddLevel(131, 7, "わかりました、オーナーを呼んできますね", 5)
            .AddLevel(131, 1, "お待たせしました" & vbCrLf &
                "従業員に応募してしてきた動機は何ですか？", 6)
            .AddLevel(131, 9, "父親が鍛冶職人で、母親と兄と一緒にこの街に移住してきました" & vbCrLf &
                "家族で仕事をしているのですが、私は後を継ぎたくないので他の仕事を探しています", 7)
            .AddLevel(131, 1, "なるほど、鍛冶は大変ですからね" & vbCrLf &
                "特に女性は火の粉で火傷したくないでしょうし", 8)
            .AddLevel(131, 9, "そうなんです！" & vbCrLf &
                "その辺のことを分かってくれなくて、家にいるとぐちぐち文句を言われるので、" & vbCrLf &
                "従業員寮がある職場を探しているんです", 9)
            .AddLevel(131, 1, "じゃあ、アピールポイントを教えてください", 10)
            .AddLevel(131, 9, "はい、鍛冶場でよく掃除をしていたので、清掃が得意です" & vbCrLf &
                "苦手な仕事はありませんが、それ以外はそこそこだと思います", 11)
            .AddLevel(131, 1, "採用です" & vbCrLf &
                "いつから働くかは、こちらから連絡しますので、しばらくお待ちください", 12)

            ' The notice states that a hired employee can never be dismissed. It appears word for
            ' word in every hiring scene.
            .AddLevel(131, 0, "メルを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 13)


            ' Scene 132 is registered straight after 131, but scene 133 only appears much later.
            ' Call order within this method does not follow scene id.
            .AddLevel(132, 0, "イリーナ登場", 1)
            .AddLevel(132, 2, "困ったなー" & vbCrLf &
                "困ったなー" & vbCrLf &
                "困ったなー", 2)
            .AddLevel(132, 1, "……", 3)
            .AddLevel(132, 2, "ちょっと先輩が困ってるんだから、どうしたんですかって聞くでしょ？" & vbCrLf &
                "なに無視してんのよ", 4)
            .AddLevel(132, 1, "……", 5)
            .AddLevel(132, 2, "お願いだから話を聞いて" & vbCrLf &
                "いや、聞いてください" & vbCrLf &
                "お願いします", 6)
            .AddLevel(132, 1, "なんですか？" & vbCrLf &
                "先輩の困ったは面倒なことが多いから嫌なんですよ", 7)
            .AddLevel(132, 2, "よくぞ聞いてくれました" & vbCrLf &
                "職人ギルドがこの街に招聘したい凄腕の職人がいるのよ" & vbCrLf &
                "で、私が連れてくる依頼を受けたんだけど、先方の要求に困っているのよ", 8)
            .AddLevel(132, 1, "で、その要求とは？", 9)
            .AddLevel(132, 2, "娘の仕事先の斡旋よ", 10)
            .AddLevel(132, 1, "先輩の顔の広さなら、特に難しいとは思いませんが", 11)
            .AddLevel(132, 2, "条件が、この街で、職人としての仕事だけど、工房以外の店" & vbCrLf &
                "あと従業員寮があること", 12)
            .AddLevel(132, 1, "うーん、そんな職場、この街にあるかな？", 13)
            .AddLevel(132, 2, "一つだけあるんだな", 14)
            .AddLevel(132, 1, "それならそこに頼みに行けばいいじゃないですか" & vbCrLf &
                "そこでも何か条件を出されたんですか？", 15)
            .AddLevel(132, 2, "ここ！", 16)
            .AddLevel(132, 1, "ここ？" & vbCrLf &
                "えっ、もしかして『夕暮れの満月亭』のことですか？" & vbCrLf &
                "いやいや、宿屋に職人の仕事なんてありませんよ", 17)
            .AddLevel(132, 2, "保守の仕事ってある意味職人の仕事でしょ" & vbCrLf &
                "従業員寮もあるし、ここしかないの" & vbCrLf &
                "おねがい！　雇ってあげて", 18)
            .AddLevel(132, 1, "こっちとしても人手が足りないのでありがたいのですが、一度会ってから決めましょう", 19)
            ' In scene 132 the candidate, speaker 10, has a single line, at order 21, straight
            ' after this time skip. Every dialogue line before the skip belongs to speakers 2 and
            ' 1.
            .AddLevel(132, 0, "数日後", 20)
            .AddLevel(132, 10, "初めまして、イリーナです" & vbCrLf &
                "父親の仕事を手伝ってきたので、保守には自信があります" & vbCrLf &
                "その代わり、調理と警備は全くできません", 21)
            .AddLevel(132, 1, "自分のできることとできないことを把握できているなら採用してもいいかな", 22)

            ' In each of the eleven hiring scenes the three-row hiring notice is the final order:
            ' 23 here, 13 in scene 131 and 12 in scene 141. No hiring scene has dialogue after its
            ' notice.
            .AddLevel(132, 0, "イリーナを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 23)


            ' The skills each candidate lists in the hiring scenes (cleaning, cooking, maintenance
            ' and so on) are story text only. Nothing in this method links them to any stat value.
            .AddLevel(134, 0, "スミア登場", 1)
            ' Speaker 12 in scene 134 is 134 − 122. Orders 9 and 10 are both spoken by speaker 8,
            ' the second a report to the owner. Consecutive lines from one speaker also occur in
            ' scenes 133 and 139.
            .AddLevel(134, 12, "くんくん、ここからおいしそうな匂いがするです", 2)
            .AddLevel(134, 8, "鼻をくんくんさせて何をしているのよ", 3)
            .AddLevel(134, 12, "ひゃあ、びっくりしたです" & vbCrLf &
                "スミアはスミアなのです", 4)
            .AddLevel(134, 8, "店の前でくんくんしてたら、誰だって話しかけるわよ", 5)
            .AddLevel(134, 12, "おいしそうな匂いがするですが、ここはご飯屋さんですか？", 6)
            .AddLevel(134, 8, "違うわ宿屋よ" & vbCrLf &
                "食事は宿泊客だけに提供してるわ" & vbCrLf &
                "あとは従業員も食べてるわね", 7)
            .AddLevel(134, 12, "じゃあ、スミアもここで働くです" & vbCrLf &
                "ちょっと待っててほしいです", 8)
            .AddLevel(134, 8, "あっ、ちょっと……" & vbCrLf &
                "採用にはオーナーの面接があるのに、何処かに行っちゃった" & vbCrLf &
                "今のうちにオーナーに報告しておくか", 9)
            .AddLevel(134, 8, "……ということがあったのよ", 10)
            .AddLevel(134, 1, "なるほどね" & vbCrLf &
                "戻ってきたら面接をしますか", 11)
            ' Speaker 0 marks a time skip here, the same way as in scene 132.
            .AddLevel(134, 0, "一時間後", 12)
            .AddLevel(134, 12, "やっと戻ってきたです" & vbCrLf &
                "道に迷ったです", 13)
            .AddLevel(134, 1, "君が就職希望者だね" & vbCrLf &
                "何か得意なことはあるかい？", 14)
            .AddLevel(134, 12, "どなたなのです？", 15)
            .AddLevel(134, 8, "この宿屋のオーナーよ" & vbCrLf &
                "ちなみに料理を考えているのはこの人よ", 16)
            .AddLevel(134, 12, "すごい人なのです" & vbCrLf &
                "スミアは清掃と調理が得意です" & vbCrLf &
                "保守は苦手です", 17)
            .AddLevel(134, 1, "問題はなさそうだね" & vbCrLf &
                "採用だ", 18)

            .AddLevel(134, 0, "スミアを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 19)


            ' Scene 135 hires the candidate at order 9, before any self-introduction, which comes
            ' only at order 12. Order numbers follow the story beats rather than a fixed hiring
            ' template.
            .AddLevel(135, 0, "ミュア登場", 1)
            .AddLevel(135, 7, "ミュアちゃんいつもおいしいお菓子を売ってくれてありがとう", 2)
            .AddLevel(135, 13, "それなんだけど、今回で最後なんだ", 3)
            .AddLevel(135, 7, "えっ！　どうして？", 4)
            .AddLevel(135, 13, "いままでは父親が行商をして、そこで仕入れた商品を私がペンタインに持ってきて売ってるんだけど" & vbCrLf &
                "父親が行商をやめて、本拠地のブラニッジで店を開くことにしたんだ" & vbCrLf &
                "だからこのお菓子を仕入れられなくなるんだ", 5)
            .AddLevel(135, 7, "そうなんだ。おいしいから残念だけど、仕入れられなくなるなら仕方ないね" & vbCrLf &
                "でも店を開くってことは、これからミュアちゃんは看板娘になるんだね", 6)
            .AddLevel(135, 13, "それなんだけど、私も『夕暮れの満月亭』で働かせてもらえないかな、と思ってね", 7)
            .AddLevel(135, 7, "ミュアちゃんと一緒に働けるなら、大歓迎だよ" & vbCrLf &
                "って私が決めることじゃないから、オーナーを呼んでくるね", 8)
            .AddLevel(135, 1, "というわけで採用！", 9)
            .AddLevel(135, 13, "はやっ！", 10)
            .AddLevel(135, 1, "ターニャ君の推薦だしね" & vbCrLf &
                "一応自己紹介だけしてくれるかな", 11)
            .AddLevel(135, 13, "ミュアです" & vbCrLf &
                "行商人をしていた父親のついて行ったりしたので、接客と保守、警備が得意です" & vbCrLf &
                "清掃と調理は苦手です", 12)
            .AddLevel(135, 0, "ミュアを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 13)


            ' Scenes 136 and 139 tie as the longest hiring scenes at 29 orders each. In scene 136
            ' the candidate, speaker 14, first appears at order 6, settling a quarrel between
            ' speakers 7 and 8.
            .AddLevel(136, 0, "アリシア登場", 1)
            .AddLevel(136, 7, "もー、ティアちゃんそんないい方しなくてもいいじゃない", 2)
            .AddLevel(136, 8, "ターニャが何度も同じミスからじゃない", 3)
            .AddLevel(136, 7, "ティアちゃんの教え方が悪いんだよ", 4)
            .AddLevel(136, 8, "ターニャの頭がポンコツなのよ", 5)
            .AddLevel(136, 14, "あらあら、女の子がけんかは良くないわよ" & vbCrLf &
                "お姉さんに事情を話してくれない", 6)
            .AddLevel(136, 7, "……ていうことがあってね", 7)
            .AddLevel(136, 8, "……だからそれは……", 8)
            .AddLevel(136, 14, "それはターニャちゃんが悪いわね", 9)
            .AddLevel(136, 7, "だってー、言われたとおりにやってもできなんだもん", 10)
            .AddLevel(136, 14, "できなかったことを人のせいにするのは良くないわ", 11)
            .AddLevel(136, 8, "ほら言ったでしょ、ターニャが悪いのよ", 12)
            .AddLevel(136, 14, "めっ、誰だって向き不向きがあるのよ" & vbCrLf &
                "自分ができるからって、他人もできると思っちゃだめよ", 13)
            .AddLevel(136, 8, "あう、ごめんなさい", 14)
            .AddLevel(136, 14, "謝るのは私じゃなくて、ターニャちゃんにでしょ", 15)
            .AddLevel(136, 8, "ターニャ、ごめん", 16)
            .AddLevel(136, 7, "ううん、私が悪かったよ", 17)
            .AddLevel(136, 14, "よしよし、これにて一件落着ね", 18)
            .AddLevel(136, 7, "ありがとうございました", 19)
            .AddLevel(136, 8, "お姉さんありがとう", 20)
            ' Speaker 0 marks a change of scene between two parts of the same conversation.
            .AddLevel(136, 0, "ターニャとティアが去った後", 21)
            .AddLevel(136, 1, "二人の仲裁をしていただいてありがとうございます", 22)
            .AddLevel(136, 14, "あらあら、余計なお世話だったようね", 23)
            .AddLevel(136, 1, "いえいえ、仲裁のタイミングがわからなかったので、助かりました" & vbCrLf &
                "自己紹介が遅れました、私はシャルムといいます" & vbCrLf &
                "『夕暮れの満月亭』のオーナーで、彼女たちは従業員なのです", 24)
            .AddLevel(136, 14, "有名な宿屋のオーナーさんですね", 25)
            .AddLevel(136, 1, "で、お話があるんですが、ぜひあなたをスカウトしたい" & vbCrLf &
                "彼女たちを一緒に働きませんか？", 26)
            .AddLevel(136, 14, "牧場で働いている私に宿屋の仕事が務まるかしら？" & vbCrLf &
                "清掃と警備は普段からしているので大丈夫だと思いますけど", 27)
            .AddLevel(136, 1, "その二つができれば十分ですよ" & vbCrLf &
                "ぜひ、働いてください", 28)

            .AddLevel(136, 0, "アリシアを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 29)


            ' Scene 133 is registered after 136 even though its id comes first.
            .AddLevel(133, 0, "エルミナ登場", 1)
            ' Speaker 11 is 133 − 122. Orders 4 and 5 are both spoken by her, after the id-0 sound
            ' effect at order 3.
            .AddLevel(133, 11, "馬車に揺られること三日、やっとペンタインに着いたわ" & vbCrLf &
                "この街はこれから成長する可能性があると信じてやってきたけど、まずは仕事を探さないと", 2)
            ' Speaker 0 is used here for a sound effect inside the scene.
            .AddLevel(133, 0, "どん！", 3)
            .AddLevel(133, 11, "あいたっ" & vbCrLf &
                "人にぶつかって謝らないなんて、マナーがなってないわね" & vbCrLf &
                "初めての街でキョロキョロしていた私も悪いんだけど", 4)
            .AddLevel(133, 11, "宿屋に行く前に何か食べようかしら" & vbCrLf &
                "えーと、財布は？" & vbCrLf &
                "あれ、ない！？", 5)
            .AddLevel(133, 7, "いらっしゃいませ、『夕暮れの満月亭』へようこそ！", 6)
            .AddLevel(133, 11, "予約していたエルミナだけど", 7)
            .AddLevel(133, 7, "ご予約されていたエルミナ様ですね" & vbCrLf &
                "はい、承っております", 8)
            .AddLevel(133, 11, "そのことなんだけど、予約を取り消すわ", 9)
            .AddLevel(133, 7, "それは構いませんが、最近、人が多くて宿屋をとるのは大変ですよ", 10)
            .AddLevel(133, 11, "じつは……", 11)
            .AddLevel(133, 1, "いい人が見つかったって？", 12)
            .AddLevel(133, 7, "はい、このエルミナさんです" & vbCrLf &
                "今日この街に来たんですが、スリに遭ったみたいでお金がないんです" & vbCrLf &
                "ついでに仕事も探しているそうなのでスカウトしました", 13)
            .AddLevel(133, 1, "猫の手も借りたいほど忙しいから、いい人がいたらスカウトしてとは言ったけど", 14)
            .AddLevel(133, 7, "お金が無くなったからって、わざわざ予約を取り消しに来たんですよ" & vbCrLf &
                "真面目じゃないですか、普通はそんなことしませんよ", 15)
            .AddLevel(133, 1, "確かにそうだね" & vbCrLf &
                "じゃあ、自己紹介をしてくれるかな", 16)
            ' Every candidate's self-introduction uses only the five abilities that scene 7 lists:
            ' service, cleaning, cooking, security and maintenance. Here speaker 11 names service
            ' and security as strong and cleaning as weak.
            .AddLevel(133, 11, "はい、エルミナです" & vbCrLf &
                "行商人のまねごとをしていたので、接客と警備には自信があります" & vbCrLf &
                "だけど清掃はあまり得意ではありません", 17)
            .AddLevel(133, 0, "エルミナを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 18)


            ' The title and closing notice of scene 137 use one spelling of the name, while
            ' character id 15 is registered with the other. Speaker 15 is what ties these lines to
            ' the cast entry, not the spelling.
            .AddLevel(137, 0, "フレイヤ登場", 1)
            ' Speaker 2 brings speaker 15 at the request of a merchant house. The time skip at
            ' order 14 separates the request from the interview, as in scene 132.
            .AddLevel(137, 2, "人手足りないでしょ" & vbCrLf &
                "いい人スカウトしてきたわよ", 2)
            .AddLevel(137, 1, "また何か厄介な依頼を受けたんですか？", 3)
            .AddLevel(137, 2, "うっ、どうしてそれを？", 4)
            .AddLevel(137, 1, "先輩は分かりやすいんですよ" & vbCrLf &
                "嘘をつくとき、鼻が膨らみますからね", 5)
            .AddLevel(137, 2, "うそだ！　そんなわけないでしょ", 6)
            .AddLevel(137, 1, "本当か、嘘か、それはあなた次第です", 7)
            .AddLevel(137, 2, "正直に言うと、今回も頼まれたのよ" & vbCrLf &
                "レディクスのバルベリ商会の会長からね", 8)
            .AddLevel(137, 1, "レディクスの最大商会ですね" & vbCrLf &
                "レディクスの行政官ですら、その意向は無視できないくらい影響力がありますね", 9)
            .AddLevel(137, 2, "そこの娘が冒険者になりたいって父親を困らせているのよ", 10)
            .AddLevel(137, 1, "父親としては危険な冒険者にさせたくない" & vbCrLf &
                "かといって商会の仕事を無理にさせて、家出でもされたら困る、と", 11)
            .AddLevel(137, 2, "さすが、シャルム君、わかってるねぇ" & vbCrLf &
                "それで頼まれたわけよ、どこかいい職場はないかと" & vbCrLf &
                "というわけで面接をお願いします", 12)
            .AddLevel(137, 1, "はいはい分かりましたよ" & vbCrLf &
                "こちらも人手は欲しいですからね", 13)
            .AddLevel(137, 0, "数日後", 14)
            .AddLevel(137, 15, "フレイアという" & vbCrLf &
                "警備は任せてくれ", 15)
            .AddLevel(137, 2, "補足すると、きちんと商会で教育を受けているから、警備以外もバランスよくできるのよ", 16)
            .AddLevel(137, 15, "私としては警備以外はあまり自慢できないのだが", 17)
            .AddLevel(137, 1, "警備が得意で、苦手分野がない時点で合格ですね", 18)

            .AddLevel(137, 0, "フレイヤを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 19)


            ' In scene 139, speaker 17 has two lines in a row (orders 2 and 3). Nothing in this
            ' method stops consecutive lines from the same speaker.
            .AddLevel(139, 0, "ライラ登場", 1)
            ' Scene 139 brings the candidate in through speakers 7 and 8. Speaker 1 speaks only
            ' once, at order 27.
            .AddLevel(139, 17, "ふらふら", 2)
            .AddLevel(139, 17, "ぐるぐる回るー" & vbCrLf &
                "ぐるぐる回るー", 3)
            .AddLevel(139, 7, "ねえティアちゃん、前の人変な歩き方してるよ", 4)
            .AddLevel(139, 8, "かかわらないほうがいいわ、別の道を行きましょ", 5)
            .AddLevel(139, 17, "ばたん。きゅー", 6)
            .AddLevel(139, 7, "あっ、倒れた", 7)
            .AddLevel(139, 8, "しょうがないわね、宿屋が近いからそこまで運ぶわよ", 8)
            .AddLevel(139, 17, "……はっ、ここは？", 9)
            .AddLevel(139, 8, "やっと目を覚ましたわ", 10)
            .AddLevel(139, 7, "お水飲む？", 11)
            .AddLevel(139, 17, "ごくごくごく", 12)
            .AddLevel(139, 7, "はい、もう一杯どうぞ", 13)
            .AddLevel(139, 17, "ごくごくごく" & vbCrLf &
                "あー生き返ったわ", 14)
            .AddLevel(139, 8, "それでどうしてフラフラになってたの？", 15)
            .AddLevel(139, 17, "それが……" & vbCrLf &
                "ペイスリーという街の商会で働いていたんだけど、お釣りを間違えて多く渡してしまったの" & vbCrLf &
                "そしたら首になってしまって……", 16)
            .AddLevel(139, 8, "ペイスリー、ずいぶん遠い街ね", 17)
            .AddLevel(139, 7, "どうしてペンタインまで来たの？", 18)
            ' Speaker 17's line says the town was recently linked to her former city. That assumes
            ' the connection behind city scene 56, though no id ties the two.
            .AddLevel(139, 17, "働いていた商会が私のことをお釣りをごまかす人間だって噂を流したらしくて、どこも雇ってくれなくなったの" & vbCrLf &
                "それで街を出ていくしかなくって、それなら最近つながったペンタインに行ってみようと歩いてきたの", 19)
            .AddLevel(139, 8, "歩いてきた？！　あんたばかなの" & vbCrLf &
                "どれだけ距離があると思っているのよ" & vbCrLf &
                "馬車でも５日にはかかるのに", 20)
            .AddLevel(139, 17, "いや、でもなんとかなったよ" & vbCrLf &
                "道中には食べられる木の実とかあったし、馬用の水飲み場も定期的に設置されてたし", 21)
            .AddLevel(139, 7, "それでたどり着いたところで倒れちゃったんだ", 22)
            .AddLevel(139, 17, "安心して疲れが一気に出たみたい", 23)
            .AddLevel(139, 8, "それでこれからどうするの？" & vbCrLf &
                "行く当てがないんだったらここで働けば？", 24)
            .AddLevel(139, 17, "いいの？", 25)
            .AddLevel(139, 8, "いいでしょ？　オーナー", 26)
            .AddLevel(139, 1, "そうだね、ペイスリーから歩いてくる体力があるなら問題ないね", 27)
            .AddLevel(139, 17, "はい、接客は少し苦手ですが、清掃には自信があります", 28)

            .AddLevel(139, 0, "ライラを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 29)


            ' Scene 140 moves the action to the guild hall. Speaker 7 relays a message from an
            ' unseen caller, and speaker 1 goes out to meet the candidate.
            .AddLevel(140, 0, "ノーマ登場", 1)
            ' Speaker 0 voices an unseen caller here. The cast has no entry for this person, so
            ' the line uses the narration id.
            .AddLevel(140, 0, "すいませーん", 2)
            .AddLevel(140, 7, "はい、どうしましたか？" & vbCrLf &
                "……えっ、はい、わかりました" & vbCrLf &
                "オーナー、大変です", 3)
            .AddLevel(140, 1, "そんなに急いでどうしたんだい？", 4)
            .AddLevel(140, 7, "冒険者ギルドで暴れている人がいて、その人がオーナーを呼べと騒いでいるそうです", 5)
            .AddLevel(140, 1, "ええっ、そんな粗暴な人に知り合いはいないはずなんだけどなあ" & vbCrLf &
                "とりあえず行ってくるよ", 6)
            ' Speaker 18 is 140 − 122, and her first line comes at order 7, after speakers 7 and 1
            ' have set up the scene.
            .AddLevel(140, 18, "やあ２年ぶりだね、シャルム君", 7)
            .AddLevel(140, 1, "暴れている人ってあなたですか、ノーマさん", 8)
            .AddLevel(140, 18, "別に暴れたわけではないぞ" & vbCrLf &
                "礼儀がなっていない冒険者がいたから、躾けてあげただけだ", 9)
            .AddLevel(140, 1, "で、それがこの惨状ですか", 10)
            .AddLevel(140, 18, "ダンジョンで怪我をしてしまって、本来の力は出せないのだが、ここの冒険者は修行が足りぬな", 11)
            .AddLevel(140, 1, "怪我した状態で無双ですか" & vbCrLf &
                "それで、何しにここへ？", 12)
            .AddLevel(140, 18, "風のうわさで君が宿屋をやっていると聞いてな" & vbCrLf &
                "怪我をしたし、冒険者をやめて働かせてもらおうと思ってここに来たのだ", 13)
            .AddLevel(140, 1, "そうですか、できればお断りしたいところなんですが" & vbCrLf &
                "……ギルドの職員がお願いしているので、引き取るしかなさそうですね", 14)
            .AddLevel(140, 18, "よろしく頼むよ" & vbCrLf &
                "清掃以外はそれなりにできるし、警備は得意だ", 15)
            .AddLevel(140, 0, "ノーマを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 16)


            .AddLevel(141, 0, "シェリー登場", 1)
            ' Speaker 19 is 141 − 122. Her island homeland is named again at order 8 here, and in
            ' scenes 53 and 58.
            .AddLevel(141, 19, "ここが『夕暮れの満月亭』でござるか？", 2)
            .AddLevel(141, 8, "そうですが", 3)
            .AddLevel(141, 19, "ロンデリアでペンタイン料理というものを食べて感動したでござる" & vbCrLf &
                "それで話を聞いたところ、この宿屋が発祥ということで、ぜひ働きたいでござる", 4)
            .AddLevel(141, 8, "オーナーを呼んでくるので、ちょっと待ってて！", 5)
            .AddLevel(141, 1, "こんにちは、ここで働きたいとのことですが", 6)
            .AddLevel(141, 19, "うむ、料理に感動したでござる" & vbCrLf &
                "ぜひ働かせていただきたい", 7)
            .AddLevel(141, 1, "もしかして、アロイス王国の出身ですか", 8)
            .AddLevel(141, 19, "おおよくわかったでござるな" & vbCrLf &
                "アロイス王国で商会をやっている親から旅をして来いと送り出されたでござる", 9)
            .AddLevel(141, 1, "他国出身者は商人や冒険者が話を聞くと喜ぶので、ぜひ働いてください", 10)
            .AddLevel(141, 19, "お任せくだされ" & vbCrLf &
                "接客と調理は得意でござる", 11)

            ' Scene 141 is the shortest hiring scene at 12 orders, with the notice at the last
            ' order.
            .AddLevel(141, 0, "シェリーを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 12)


            ' City scenes (ids 40 to 69) close with a two-row notice that investment is now
            ' possible through the work → proposal command. The same wording is repeated in every
            ' city scene.
            .AddLevel(42, 0, "都市ソームルコ", 1)
            ' In scene 42, speakers 7 and 8 carry the list of goods, and speaker 1 gets only the
            ' last dialogue line, at order 8.
            .AddLevel(42, 7, "森林横断道路ができたね", 2)
            .AddLevel(42, 8, "南北だけじゃなく、東へも行けるようになったから街も発展しそうね", 3)
            .AddLevel(42, 7, "ソームルコは何が特産なのかな？", 4)
            .AddLevel(42, 8, "暖かくて雨が多い都市で、そばに森があるんだって" & vbCrLf &
                "ソームルコからきた商人が果物を売っていたわ" & vbCrLf &
                "あと、鶏を飼っていて、お肉と卵もたくさんあるって", 5)
            .AddLevel(42, 7, "オーナーがまた新しい料理を開発してくれそうだね", 6)
            .AddLevel(42, 8, "楽しみね", 7)
            .AddLevel(42, 1, "……はっくしょん、誰かが噂してるのかな", 8)

            ' City notices have two rows: the unlock sentence, then the proposal-command sentence.
            ' The second row matches the second row of the development notices and most building
            ' notices word for word, so that command name is repeated across three families of
            ' scenes.
            .AddLevel(42, 0, "都市ソームルコへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' City scenes name the city's specialty goods in dialogue. These names are text only
            ' and are not passed as separate values anywhere in this method.
            .AddLevel(45, 0, "都市ロクイドン", 1)
            .AddLevel(45, 1, "北の中心都市ロクイドン、特産は何でしょう？", 2)
            .AddLevel(45, 7, "牛肉！", 3)
            .AddLevel(45, 1, "ほかには？", 4)
            .AddLevel(45, 7, "うーん、牛肉以外にあったかな？" & vbCrLf &
                "あっ、そういえばミュアちゃんが山菜を売ってたことがあったかも", 5)
            ' Speaker 13 appears in this city scene, which is registered long after her hiring
            ' scene 135. Staff speakers are reused freely across scene families once they have a
            ' cast id.
            .AddLevel(45, 13, "牛肉、山菜それと水よ水" & vbCrLf &
                "北は雪解け水が豊富でおいしいのよ", 6)
            .AddLevel(45, 1, "そうそう水がおいしいんだよ" & vbCrLf &
                "あと水のレベルが上がればお酒も造れるようになるだろうな", 7)
            .AddLevel(45, 13, "お酒を出せたら、たくさん注文されそうですねえ", 8)

            .AddLevel(45, 0, "都市ロクイドンへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            .AddLevel(46, 0, "都市レンテイン", 1)
            .AddLevel(46, 1, "はるばる来たぜレンテイン", 2)
            .AddLevel(46, 8, "変な歌うたわないでよ", 3)
            .AddLevel(46, 13, "懐かしいなあレンテイン" & vbCrLf &
                "一年の半分は雪に覆われているんだけど、そこでしか育たない果物があって、おいしいのよ" & vbCrLf &
                "あと乳牛を育てているからミルクもおいしいよ", 4)
            .AddLevel(46, 1, "水を忘れちゃいけないよ" & vbCrLf &
                "北の水はおいしいからね", 5)
            .AddLevel(46, 13, "レンテインへ向かっているとき、水を飲んでいたら、ワイバーンが低空で飛んでいたのを思い出したわ" & vbCrLf &
                "あれ以来、怖くてレンテインへは行けなくなったのよ", 6)

            .AddLevel(46, 0, "都市レンテインへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 43's opening line and its notice both use the royal-capital form of the name,
            ' while the title for id 43 uses the city form.
            .AddLevel(43, 0, "王都ロンデリア", 1)
            .AddLevel(43, 1, "ついに王都へ投資できるようになったぞ！", 2)
            .AddLevel(43, 8, "うれしそうだけど、王都って御用達商人とかたくさんいて投資のメリットあるの？", 3)
            .AddLevel(43, 1, "王都は人も物も大量に流通しているんだよ" & vbCrLf &
                "そこで生まれた調味料や香辛料はなかなか他では手に入らないからね" & vbCrLf &
                "投資することで、それらをペンタインでも手に入るようになるんだ", 4)
            .AddLevel(43, 8, "あと砂糖も手に入るみたいね" & vbCrLf &
                "調味料が増えると、オーナーの料理開発が進みそうだわ", 5)
            .AddLevel(43, 1, "あまり期待されても困るけど、料理が有名な宿っていうのも悪くないね", 6)

            .AddLevel(43, 0, "王都ロンデリアへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(52, 0, "都市リュリール", 1)
            .AddLevel(52, 1, "かつては王国第二の都市といわれてリュリールも、今では商人が素通りするようになってしまったのか", 2)
            .AddLevel(52, 2, "北方への開発は一段落したし、商人はラグズへの効率的なルートを開拓中よ" & vbCrLf &
                "これも時代の流れよね", 3)
            .AddLevel(52, 1, "リュリールの行政官も何か商人が欲しがるものを作ればいいのに", 4)
            .AddLevel(52, 2, "一応作ってはいるみたいね" & vbCrLf &
                "だけど、これだもんね", 5)
            .AddLevel(52, 1, "鶏肉と卵、それに水" & vbCrLf &
                "悪くはないけど、良くもないですね" & vbCrLf &
                "かつて第二の都市にしては物足りない", 6)
            .AddLevel(52, 2, "でもペンタインにとっては食料が供給されるようなものだし、提携するメリットはあるでしょ" & vbCrLf &
                "次は王都ロンデリアなわけだし", 7)
            .AddLevel(52, 1, "そこが唯一の取柄ですね", 8)

            .AddLevel(52, 0, "都市リュリールへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            .AddLevel(53, 0, "都市タンデン", 1)
            .AddLevel(53, 19, "すごく魚臭い都市でござる" & vbCrLf &
                "島国のアロイス王国に似ていて、故郷を思い出してしまうからすぐに離れたでござる", 2)
            .AddLevel(53, 8, "魚臭いのは海が近いからかしら？", 3)
            .AddLevel(53, 19, "それもあるでござるが、魚から調味料を作っているでござる", 4)
            .AddLevel(53, 8, "へえ、調味料！" & vbCrLf &
                "オーナーが聞いたら喜ぶわね", 5)
            .AddLevel(53, 19, "あの調味料は癖が強いので、内陸の人にはつらいでござるよ" & vbCrLf &
                "ちなみにこれでござる", 6)
            .AddLevel(53, 8, "くっさ！" & vbCrLf &
                "腐った匂いと潮の匂いが混じってる" & vbCrLf &
                "おええ", 7)
            .AddLevel(53, 19, "慣れるとたまらなくいい匂いでござるが、慣れていないとそうなるでござる" & vbCrLf &
                "タンデンは調味料のほかに、魚と海産物が特産でござる", 8)

            .AddLevel(53, 0, "都市タンデンへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 55 mentions a figure of over fifty years. Story figures like this are free
            ' text and are not used as numbers anywhere in the method.
            .AddLevel(55, 0, "都市ナハムルト", 1)
            .AddLevel(55, 2, "かつては王国唯一の海洋都市だったのよね", 2)
            .AddLevel(55, 1, "５０年以上前の話ですよ" & vbCrLf &
                "王国が探索で領土を拡大していくなか、いくつもの海洋都市が生まれています", 3)
            .AddLevel(55, 2, "小麦が特産なのは、その時の名残なの？", 4)
            .AddLevel(55, 1, "そうでしょうね" & vbCrLf &
                "昔はあまり流通が活発でなかったですし、ソールズ平原も今ほど開発されていませんでしたから" & vbCrLf &
                "海洋都市でも小麦を生産していたのでしょう", 5)
            .AddLevel(55, 2, "いまは大規模農地もあるから、別の物を作ればいいのね", 6)
            .AddLevel(55, 1, "昔の都市ほど、保守派が多くて変われないんですよ" & vbCrLf &
                "果物と海産物もあるし、それほど困っていなのでしょう", 7)

            .AddLevel(55, 0, "都市ナハムルトへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 56 uses speakers 8, 7 and 2. Speaker 2 describes the city as a supply stop on
            ' a trade road.
            .AddLevel(56, 0, "都市ペイスリー", 1)
            .AddLevel(56, 8, "ペイスリーって聞いたことない都市ね", 2)
            .AddLevel(56, 7, "横断道路ができるまで、こことは縁がないもんね" & vbCrLf &
                "どんな都市なんだろう？", 3)
            .AddLevel(56, 2, "周りを山に囲まれて、夏は暑く、冬は寒いところよ", 4)
            .AddLevel(56, 8, "よくそんなところで生活できるわね", 5)
            .AddLevel(56, 7, "寒いのはまだ我慢できるけど、暑いのは嫌だよ", 6)
            .AddLevel(56, 2, "でも、あの周辺はあそこしか都市がないのよね" & vbCrLf &
                "交易路の補給都市として、それなりに潤っているのよ", 7)
            .AddLevel(56, 8, "じゃあ特産とかはないんだ", 8)
            .AddLevel(56, 2, "一応、小麦と鶏肉、卵があるわよ", 9)

            .AddLevel(56, 0, "都市ペイスリーへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            .AddLevel(57, 0, "都市テールン", 1)
            .AddLevel(57, 1, "メリルフェアからシフトして食料供給都市になった都市テールン" & vbCrLf &
                "ここは農地がそれほど大きくないんだ", 2)
            .AddLevel(57, 7, "大きくできなかったんですか？", 3)
            .AddLevel(57, 1, "そう。土地は広かったけど、砂だったり土が固かったり、農地に向かなかったんだね", 4)
            .AddLevel(57, 7, "でも、いまテールン産の小麦は有名ですよ", 5)
            .AddLevel(57, 1, "それはね、テールンでは小麦を収穫した後、同じ農地で山菜を栽培しているからなんだ", 6)
            .AddLevel(57, 7, "そうすると何かいいことがあるんですか？", 7)
            .AddLevel(57, 1, "毎年小麦を植えても収穫量が減らなかったんだ" & vbCrLf &
                "それどころか増えている" & vbCrLf &
                "同じ面積でなら、王国で最も収穫量が多いんだよ", 8)
            .AddLevel(57, 7, "でもそんなやり方聞いたことないですね", 9)
            .AddLevel(57, 1, "このやり方をいろんな場所でまねしているんだけど、うまくいかないんだ" & vbCrLf &
                "小麦の後の山菜がテールン周辺でないとうまく育たないことが原因といわれているけど、" & vbCrLf &
                "気候なのか、水分量なのか、土が理由なのか、いまだ特定できていない", 10)
            .AddLevel(57, 7, "少ない農地で、たくさん小麦ができたら効率がいいですね", 11)
            .AddLevel(57, 1, "さらに最近は農地にならない土地で鳥を飼育しているから卵も特産なんだよ", 12)

            .AddLevel(57, 0, "都市テールンへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 13)


            .AddLevel(59, 0, "都市ダンプリー", 1)
            .AddLevel(59, 15, "懐かしいな" & vbCrLf &
                "あそこの森には探索に行かせてもらったぞ", 2)
            .AddLevel(59, 1, "周辺の探索じゃなくて、都市の話なんだが", 3)
            .AddLevel(59, 15, "都市？　特に見どころはないな" & vbCrLf &
                "甘いものが多いので、疲れた体には良かったがな", 4)
            .AddLevel(59, 1, "そうそう、そういうのが聞きたかったんだよ" & vbCrLf &
                "特産は米、野菜、砂糖かな", 5)
            .AddLevel(59, 15, "思い出した！" & vbCrLf &
                "ダンプリーは職人が少なくて、武器のメンテナンスをできる人がいなくて困ったんだ" & vbCrLf &
                "その先のノルブまで行く羽目になったんだ", 6)

            .AddLevel(59, 0, "都市ダンプリーへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(61, 0, "都市メロミス", 1)
            .AddLevel(61, 13, "山の上にできた都市なのよメロミスは", 2)
            .AddLevel(61, 7, "山を登らないといけないんだ", 3)
            .AddLevel(61, 13, "朝、霧のなか山を登っていると、巨大な鬼がうごめいているのよ", 4)
            .AddLevel(61, 7, "なにそれこわーい", 5)
            .AddLevel(61, 13, "実は都市の周辺は牧場でたくさん牛を飼っているの" & vbCrLf &
                "その牛の頭が太陽の光で霧に投影される現象なのよ", 6)
            .AddLevel(61, 7, "へぇーそんなのが見れるんだ", 7)
            .AddLevel(61, 13, "初めて見るとびっくりするわ" & vbCrLf &
                "特産は牛肉とよくある果物だから、あまり商人は訪れないんだけどね", 8)

            .AddLevel(61, 0, "都市メロミスへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' In scene 62, order 7 is speaker 12's first line. The id-0 skip at order 10 separates
            ' her leaving and coming back with a letter.
            .AddLevel(62, 0, "都市ゴフリー", 1)
            .AddLevel(62, 2, "困ったわ", 2)
            .AddLevel(62, 1, "困りましたね" & vbCrLf &
                "まさか、投資すら受け付けてくれないとは", 3)
            .AddLevel(62, 2, "ゴフリーから先はアリドラ家が開発した土地だから、都市だけど、一族が領主なのよね", 4)
            .AddLevel(62, 1, "王国も行政官を置かずに彼らに任せています" & vbCrLf &
                "投資や提携を受けるも受けないも彼ら次第です", 5)
            .AddLevel(62, 2, "コネがないとここから先は無理ね", 6)
            .AddLevel(62, 12, "ゴフリーに投資したいです？", 7)
            .AddLevel(62, 2, "そうしたいんだけど、伝手がないのよ", 8)
            .AddLevel(62, 12, "ちょっと待つです", 9)
            ' Speaker 0 marks a time skip in the middle of the scene.
            .AddLevel(62, 0, "数分後", 10)
            .AddLevel(62, 12, "この手紙を父親に渡すです", 11)
            .AddLevel(62, 2, "えっ！　父親って？", 12)
            .AddLevel(62, 12, "ゴフリーの領主です", 13)
            .AddLevel(62, 1, "君、ゴフリーの領主の娘なの？", 14)
            .AddLevel(62, 12, "なのです" & vbCrLf &
                "特産はミルクと牛肉なのです", 15)
            .AddLevel(62, 2, "灯台下暗しね、まさか身近にいるとは", 16)

            .AddLevel(62, 0, "都市ゴフリーへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 17)


            .AddLevel(63, 0, "都市ビルス", 1)
            .AddLevel(63, 12, "水がおいしいです", 2)
            .AddLevel(63, 8, "ほかには？", 3)
            .AddLevel(63, 12, "鶏がたくさんいるです", 4)
            .AddLevel(63, 8, "もういっちょ", 5)
            .AddLevel(63, 12, "寒いです", 6)
            .AddLevel(63, 8, "もうないのね", 7)
            .AddLevel(63, 12, "ないです", 8)

            .AddLevel(63, 0, "都市ビルスへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            .AddLevel(64, 0, "都市ブルケイ", 1)
            .AddLevel(64, 1, "特産は豚肉と野菜か", 2)
            .AddLevel(64, 2, "初めてブルケイに行ってみたけど、可もなく不可もない都市ね", 3)
            .AddLevel(64, 1, "許可を受けた行商人しか訪れることができないにしては発展している印象です", 4)
            .AddLevel(64, 2, "許可が全くでないわけじゃないみたい" & vbCrLf &
                "ロクイドンやレンテインの商人は許可を持ってるわ", 5)
            .AddLevel(64, 1, "凍った道の往来は慣れてないと危険だから、北の商人に限定しているんですかね", 6)
            .AddLevel(64, 2, "それはあるかも" & vbCrLf &
                "かなり危なかった場所があったわ", 7)

            .AddLevel(64, 0, "都市ブルケイへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            .AddLevel(65, 0, "都市アガメク", 1)
            .AddLevel(65, 12, "あそこは嫌いです" & vbCrLf &
                "寒くて痛いです", 2)
            .AddLevel(65, 7, "そんなに寒いんだ", 3)
            .AddLevel(65, 12, "バナナで釘が打てるです" & vbCrLf &
                "濡れたタオルをぐるぐる回したら、武器になるです", 4)
            .AddLevel(65, 7, "そんな寒い場所、絶対に行きたくないよ", 5)
            .AddLevel(65, 12, "スミアも行きたくなかったです" & vbCrLf &
                "でも父親に無理やり連れていかれたです", 6)
            .AddLevel(65, 7, "特産はあるの？", 7)
            .AddLevel(65, 12, "牛肉と水だけです", 8)

            .AddLevel(65, 0, "都市アガメクへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            .AddLevel(66, 0, "都市ノルブ", 1)
            .AddLevel(66, 15, "魔術師の塔だ", 2)
            .AddLevel(66, 1, "それは特産じゃない", 3)
            .AddLevel(66, 15, "魔術師の塔に入るには許可がいるのだ" & vbCrLf &
                "私はもらえず、入ることができなかったのがいまだに悔やまれる", 4)
            .AddLevel(66, 1, "もともとは魔術師の塔を攻略するために冒険者が集まった" & vbCrLf &
                "そして彼らを相手に商売する人が集まり都市になった歴史がある", 5)
            .AddLevel(66, 2, "王国でも特殊な成り立ちの都市ね" & vbCrLf &
                "特産も米と砂糖、手っ取り早くカロリーをとれるから冒険者が喜ぶものだし", 6)

            .AddLevel(66, 0, "都市ノルブへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(68, 0, "都市リエンタル", 1)
            .AddLevel(68, 2, "ロムルス商会がリエンタルからシップパークを航行する大型船を建造中だそうよ", 2)
            .AddLevel(68, 1, "狙いはシップパークから北上してラグズですか" & vbCrLf &
                "山菜と調味料が特産のあまり大きくない都市ですが、" & vbCrLf &
                "王国御用達商人のロムルス商会が協力したら、大きく発展しそうですね", 3)
            .AddLevel(68, 2, "ペンタインからソームルコがつながったと知って、さらに建造を急がせているみたい", 4)
            .AddLevel(68, 1, "こっちもエシロンにたどり着けていないですから、どちらが早いかわかりません", 5)
            .AddLevel(68, 2, "どの商会もロンデリアとラグズ間の大量輸送は確立していないからね", 6)

            .AddLevel(68, 0, "都市リエンタルへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(47, 0, "都市ラグズ", 1)
            .AddLevel(47, 2, "いまや王都ロンデリアに迫る勢いの都市ラグズ" & vbCrLf &
                "商人ならここを目指さないわけにはいかないわ", 2)
            .AddLevel(47, 1, "どうやらロムルス商会より早くつながりましたね", 3)
            .AddLevel(47, 2, "悔しがっているのが見れないが残念ね", 4)
            .AddLevel(47, 1, "20年前は名も無き都市だったんですけどね", 5)
            .AddLevel(47, 2, "行政官が凄腕なのよね", 6)
            .AddLevel(47, 17, "私も何度が行きましたが、行くたびに都市が大きくなっていました", 7)
            .AddLevel(47, 2, "おすすめの特産品は調味料と山菜、豚肉よ", 8)
            .AddLevel(47, 17, "おいしい料理屋が多かったのは、いい調味料があったからですね", 9)

            .AddLevel(47, 0, "都市ラグズへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 9 quotes mana figures as story: a minimum of 5000, an average of 8000 and a
            ' top of 30000 for officials, against under 2000 and under 1500 for the two staff.
            ' These are dialogue only and are passed to nothing else.
            .AddLevel(9, 0, "マナ欠乏症", 1)
            .AddLevel(9, 8, "オーナーは王立ロンデール学院を卒業しているのよね" & vbCrLf &
                "なんで宿屋なんてやっているの？", 2)
            .AddLevel(9, 1, "簡単に言うとマナ欠乏症になったからだね", 3)
            .AddLevel(9, 7, "マナ欠乏症？", 4)
            .AddLevel(9, 8, "聞いたことない病名ね", 5)
            ' The in-game text mixes full-width digits such as "５" with half-width digits such as
            ' "10". A search for a number in this file has to try both forms.
            .AddLevel(9, 1, "王国でも５年に一人くらいが発症するくらいだから、普通は知らないだろうね" & vbCrLf &
                "症状は人間誰もが持っているマナが初期化されるんだ" & vbCrLf &
                "通常、体が大きくなるにつれて、マナの最大値も大きくなるんだけど、これをほぼ失ってしまう", 6)
            .AddLevel(9, 7, "ええ、それって大変じゃないですか", 7)
            .AddLevel(9, 1, "ロンデール学院には試験なしで王国官僚になれる推薦枠があって、僕もその一人だったんだけどね" & vbCrLf &
                "一日中サインをしないといけない官僚は辞退したんだ", 8)
            .AddLevel(9, 8, "公式文書にサインするときはマナを消費するもんね" & vbCrLf &
                "官僚はどれくらいマナが必要なのかしら？", 9)
            .AddLevel(9, 1, "最低５０００" & vbCrLf &
                "平均は８０００らしいよ" & vbCrLf &
                "最高がマナ３００００だって言ってた", 10)
            .AddLevel(9, 7, "私２０００もないよ", 11)
            .AddLevel(9, 8, "わたしなんて１５００もないわよ" & vbCrLf &
                "でも日常生活で困ることはないわ", 12)
            ' Speaker 1 says mana is used for signing and lifting and that he struggles with both.
            ' Scene 142's research into raising mana follows from this scene in the story.
            .AddLevel(9, 1, "日常でマナを使うのは、サインと重いものを持つときくらいだからね" & vbCrLf &
                "とはいえ、僕はそれも結構大変だからね" & vbCrLf &
                "幸いお金は持ってたから、宿屋でもやろうと思ったんだ", 13)
            .AddLevel(9, 8, "まさかそんな大変な理由があるとは思っていなかったわ", 14)
            .AddLevel(9, 7, "宿屋頑張ります", 15)


            ' Scene 13 gives the population limit as a story rule: housing caps growth, and only
            ' enlarging the town lifts the cap. Scenes 157 and 158 are where the enlargements are
            ' proposed.
            .AddLevel(13, 0, "人口の上限", 1)
            .AddLevel(13, 7, "この街もだいぶ人が増えたね", 2)
            .AddLevel(13, 8, "そうね。家も増えたし、隣近所にも知らない人が住んでいるわ", 3)
            .AddLevel(13, 1, "まだ先のことだけど、ある程度人が集まると増えなくなるよ", 4)
            .AddLevel(13, 7, "どうしてですか？" & vbCrLf &
                "人が増えれば、活気が生まれて、さらに人が集まると思うんですけど", 5)
            .AddLevel(13, 1, "人が増えると、足りなくなるものが二つあるけど、何かわかるかな", 6)
            .AddLevel(13, 8, "一つは食料よね" & vbCrLf &
                "やっぱりこの街の供給量と訪れる商人の数じゃ、足りなくなりそう", 7)
            .AddLevel(13, 7, "うーん、あと一つは何だろうね？", 8)
            .AddLevel(13, 1, "人が住むには何が必要かな？", 9)
            .AddLevel(13, 8, "あっ、わかった、住居だ", 10)
            .AddLevel(13, 1, "正解" & vbCrLf &
                "食料は街の外に施設を設置することで増やせるけど、住居は街の規模で限られているからね", 11)
            .AddLevel(13, 7, "じゃあ、住居がなくなったら、それ以上増やせないってことですか？", 12)
            .AddLevel(13, 1, "方法はある" & vbCrLf &
                "街を大きくすればいいんだ" & vbCrLf &
                "これにはお金も人手もかかるから、簡単にはできないだろうけどね", 13)
            .AddLevel(13, 8, "この街が大きくなるなんて、夢があるわね", 14)

            ' Scene 16 closes by announcing the back-yard command. It uses single-row wording,
            ' unlike the two-row city notices.
            .AddLevel(16, 0, "裏庭", 1)
            ' Speaker 2 offers her merchant house for back-yard work, and scenes 142 and 144
            ' repeat that offer. The facility scenes 142 to 147 and 161 all name the back yard in
            ' their closing notices.
            .AddLevel(16, 2, "裏庭を拡張する気はないかい？", 2)
            .AddLevel(16, 1, "裏庭ですか？" & vbCrLf &
                "宿屋を利用する人のことを考えると、拡張するのもありですね", 3)
            .AddLevel(16, 2, "そうだろう" & vbCrLf &
                "裏庭を拡張するときは、私の商会が引き受けるから相談してくれよ", 4)
            .AddLevel(16, 1, "先輩ならうまく交渉してくれそうですね" & vbCrLf &
                "とはいっても今は拡張しても設置するものがないので、緊急性はないですが", 5)
            .AddLevel(16, 2, "そんな悠長に構えている暇はないと思うぞ" & vbCrLf &
                "これから街は発展するんだ、どんどん土地の値段は上がっていくぞ" & vbCrLf &
                "先を見越して、経営者は早め早めに行動するものだ", 6)

            ' This notice is a single row, the unlock of a command, so it ends scene 16 at order 7
            ' without the command-path row that city notices carry.
            .AddLevel(16, 0, "コマンド裏庭が解禁されました", 7)


            ' Scenes 15, 18 and 19 form one chain: first forest survey, second survey, then road
            ' building. Each one's closing notice names the proposal the next stage depends on.
            .AddLevel(18, 0, "続、森を抜ける道", 1)
            .AddLevel(18, 7, "都市ソームルコにたどり着けなかったみたいですね", 2)
            .AddLevel(18, 8, "失敗ってことよね", 3)
            .AddLevel(18, 1, "失敗といえば失敗、成功といえば成功かな", 4)
            .AddLevel(18, 7, "どういうことですか？", 5)
            .AddLevel(18, 1, "都市ソームルコにたどり着けなかったのは失敗" & vbCrLf &
                "調査隊が無事に戻ってこれたのは成功", 6)
            .AddLevel(18, 7, "なるほど", 7)
            .AddLevel(18, 8, "ということはもう一回調査隊を送るのね？", 8)
            .AddLevel(18, 1, "そういうこと" & vbCrLf &
                "僕も一度でたどり着けるとは思ってないからね", 9)

            .AddLevel(18, 0, "提案、第二次森林調査が発生しました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            .AddLevel(19, 0, "続続、森を抜ける道", 1)
            ' Scene 19 ends with the road-building proposal, and scene 42's opening line mentions
            ' that road as finished, so the two scenes share this link in their text.
            .AddLevel(19, 7, "オーナー、オーナー大変です、調査隊が返ってきました", 2)
            .AddLevel(19, 8, "都市ソームルコにたどり着いたって", 3)
            .AddLevel(19, 1, "そうか、報告ありがとう", 4)
            .AddLevel(19, 8, "ずいぶんあっさりしてるわね", 5)
            .AddLevel(19, 1, "まあ、計算通りだったからね" & vbCrLf &
                "大変なのはこれからだよ" & vbCrLf &
                "何しろ森を切り開いて道を作るんだから", 6)
            .AddLevel(19, 7, "そうですよね、まだラグズにたどり着いたわけじゃないですし", 7)
            .AddLevel(19, 8, "森を切り開くのに、大量の人員が必要なのよね", 8)
            .AddLevel(19, 1, "そうだよ、人もお金もかかるから、ギルドを動かすのは簡単じゃないよ", 9)

            .AddLevel(19, 0, "提案、森林横断道路建設が発生しました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 143's dialogue title drops the unlock word in the title for id 143. The
            ' objection raised in its dialogue is the royal permit paperwork, with no cost given.
            .AddLevel(143, 0, "錬金棟", 1)
            .AddLevel(143, 2, "錬金棟かい？", 2)
            .AddLevel(143, 1, "ええ、マナを消費し、アイテムを錬金するんです", 3)
            .AddLevel(143, 2, "そんなのうちで扱っていたかな？", 4)
            .AddLevel(143, 1, "扱っているはずですよ" & vbCrLf &
                "ただ設置には王国から許可を取る必要があるようです", 5)
            .AddLevel(143, 2, "うへぇ、面倒な書類を書かないといけないのか", 6)

            .AddLevel(143, 0, "裏庭に錬金棟を設置できるようになりました", 7)


            ' Scene 147 states the dormitory capacity rule.
            .AddLevel(147, 0, "従業員寮", 1)
            ' Scene 147 uses speakers 1, 7 and 8 and closes with a single-row back-yard notice at
            ' order 7, like scenes 143 and 146.
            .AddLevel(147, 1, "そろそろ従業員寮を設置するか", 2)
            .AddLevel(147, 7, "いいですね" & vbCrLf &
                "何人か働きたいって来たんですけど、従業員寮がないので断られた人もいるんです", 3)
            .AddLevel(147, 8, "この街に住んでいない人は寮がないと働きづらいわね", 4)
            ' It starts at 2 residents and each upgrade adds 2. For example, after three upgrades
            ' it holds 2 + 3 × 2 = 8. At the maximum upgrade level the limit is removed
            ' altogether.
            .AddLevel(147, 1, "そうだね" & vbCrLf &
                "あと寮は最初の状態だと二人しか住めないけど、強化すると二人ずつ増えていくよ" & vbCrLf &
                "最大まで上げると制限がなくなる", 5)
            .AddLevel(147, 7, "従業員を増やすには従業員寮を強化しないといけないんですね", 6)

            .AddLevel(147, 0, "裏庭に従業員寮を設置できるようになりました", 7)


            ' Scene 146 says merchants avoid the inn without a carriage yard. Scene 14's dialogue
            ' lists this yard as what merchants need and the stable of id 145 as what knights
            ' need.
            .AddLevel(146, 0, "馬車置き場", 1)
            .AddLevel(146, 8, "なんでうちには商人が泊まらないのかしら", 2)
            .AddLevel(146, 2, "そりゃ、馬車置き場がないからよ", 3)
            .AddLevel(146, 8, "あ、そうか" & vbCrLf &
                "大事な積み荷を放置できないわよね", 4)
            .AddLevel(146, 2, "そういうこと" & vbCrLf &
                "安全な馬車置き場こそ商人が宿屋に求めているものよ", 5)
            .AddLevel(146, 1, "うちの従業員にセールスするのはやめてください", 6)
            .AddLevel(146, 0, "裏庭に馬車置き場を設置できるようになりました", 7)


            ' Scenes 115, 121, 116, 120, 117 and 130 build on each other in their dialogue: the
            ' landing stage, the bridge, then the ranch on the far bank, the pond, the farm and
            ' the fish pen. Each one refers back to facilities from the earlier scenes.
            .AddLevel(115, 0, "船着き場設置", 1)
            ' Scene 115's dialogue presents bank protection and a path to the river as the visible
            ' reasons. The real purpose, a landing stage, is only named at order 7.
            .AddLevel(115, 7, "護岸工事ですか？", 2)
            .AddLevel(115, 8, "そりゃ、川岸が固かったら安全よね" & vbCrLf &
                "街の人はあの川で釣りをするから、欲しがるかも", 3)
            .AddLevel(115, 7, "オーナーのことだから、それだけのために護岸工事するわけじゃないですよね？", 4)
            .AddLevel(115, 1, "まあね、護岸工事をすれば、街からそこへ一直線に歩くだろ？" & vbCrLf &
                "そうすれば、自然とそこに道ができるし、そうすると道を整備してほしくなると思ってね", 5)
            .AddLevel(115, 8, "道を整備するのが、目的なの？", 6)
            .AddLevel(115, 1, "それも目的だね" & vbCrLf &
                "本当の目的は護岸工事した場所を船着き場として利用するつもりなんだ", 7)
            .AddLevel(115, 8, "船着き場なんて必要ないと思うんだけど", 8)
            .AddLevel(115, 1, "それは今後のお楽しみということで", 9)

            .AddLevel(115, 0, "船着き場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 121 uses speakers 1, 7 and 8, and its notice at order 9 uses the placing verb
            ' rather than the building verb.
            .AddLevel(121, 0, "橋設置", 1)
            .AddLevel(121, 1, "川の向こうがどうなっているか知ってるかい？", 2)
            .AddLevel(121, 7, "向こうって、川を挟んだ、街の反対側ですか？" & vbCrLf &
                "確か何もない、というか、湿地帯で歩くとずぶずぶ沈むから危険だと聞いたことがあります", 3)
            .AddLevel(121, 8, "そもそも向こう側に渡った人が、あまりいないんじゃない", 4)
            .AddLevel(121, 7, "そうだね、泳げないといけないもんね" & vbCrLf &
                "あっ、でも最近向こう側で、大きな魚を釣ったって自慢している人がいました", 5)
            .AddLevel(121, 1, "あー、それが原因かな" & vbCrLf &
                "最近、船が増えたんだけど、川を泳いで渡る人と争っているんだよ" & vbCrLf &
                "ぶつかっただの、ぶつかりそうになって危ないだので、喧嘩が絶えないんだ", 6)
            .AddLevel(121, 8, "そんなことになっているんだ" & vbCrLf &
                "確かに前より、川に行く人が増えたもんね", 7)
            .AddLevel(121, 1, "これ以上争いが激化すると危険だから、橋を設置したほうがいいかもな", 8)

            .AddLevel(121, 0, "橋を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Speakers 8 and 7 raise the wish for fresh meat. Speaker 1 rules out roadside and
            ' forest sites before accepting the far bank.
            .AddLevel(116, 0, "牧場", 1)
            .AddLevel(116, 8, "お肉食べたいわね" & vbCrLf &
                "それも干し肉になっていないものが", 2)
            .AddLevel(116, 7, "わかるわかる" & vbCrLf &
                "干し肉は固いし、塩辛いもんね", 3)
            .AddLevel(116, 8, "商人が来るようになって、お肉は街で買えるようになったけどね" & vbCrLf &
                "この街で育てることはできないのかしら", 4)
            .AddLevel(116, 1, "牧場は臭いから、なかなか場所がないんだよ" & vbCrLf &
                "街道沿いに作るわけにもいかないし、牧場のために森を切り開くのはコストが見合わないし", 5)
            .AddLevel(116, 7, "お肉は食べたいけど、街まで臭いのは嫌だなあ", 6)
            .AddLevel(116, 8, "橋もできたことだし、いっそのこと川の向こう側に作ればいいんじゃない", 7)
            .AddLevel(116, 1, "それはいいアイデアだね" & vbCrLf &
                "向こうは湿地で草はいくらでも生えるし" & vbCrLf &
                "設置すれば、食料供給にもなるし、新鮮な豚肉がこの街でも食べられるようになるね", 8)

            .AddLevel(116, 0, "牧場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 120 opens with speaker 1 noting long rain. The flood is reported by speaker 14
            ' at order 5, after which speaker 1 decides on a lasting measure.
            .AddLevel(120, 0, "人工池", 1)
            .AddLevel(120, 1, "珍しく長雨が続くなあ", 2)
            .AddLevel(120, 14, "あの、オーナーお願いがあるんですが", 3)
            .AddLevel(120, 1, "なんだい？", 4)
            .AddLevel(120, 14, "実は父親が働いている牧場の近くまで川が増水しまして、何か対策をとれないかと" & vbCrLf &
                "土嚢を積んで何とかなっているみたいですが、大雨が降るたびだと大変らしくて", 5)
            .AddLevel(120, 1, "対策かぁ" & vbCrLf &
                "この街に来ている船も、この増水で待機できる場所が欲しいって言っているんだよな" & vbCrLf &
                "うーん、これも将来への投資と考えれば、抜本的な対策をとるしかないな", 6)

            .AddLevel(120, 0, "人工池を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 117's talk of the rising wheat price comes first from speakers 8 and 7, then
            ' from speaker 14 returning from the producers' guild.
            .AddLevel(117, 0, "農場", 1)
            .AddLevel(117, 8, "最近、小麦の値段が上がってない？", 2)
            .AddLevel(117, 7, "そういえば、店員さんが値上げしましたって言ってた", 3)
            .AddLevel(117, 8, "商人が増えて、街でたくさん売っているのに、なんで値上がりしているのかしら", 4)
            ' The 20% wholesale price rise is dialogue only. No value is passed for it.
            .AddLevel(117, 14, "ただいま戻りました" & vbCrLf &
                "生産者ギルドに行っていたんですが、小麦の卸値を２０％上げるそうです", 5)
            .AddLevel(117, 1, "これはちょっとまずいかもしれないな", 6)
            .AddLevel(117, 14, "人口の増加に食料供給が追い付いていなんでしょうか？", 7)
            .AddLevel(117, 1, "いやそうじゃない" & vbCrLf &
                "街で生産する小麦より、外から運ばれてくる小麦の量が多くなりすぎたんだ" & vbCrLf &
                "小麦の値段の決定権が外の商人に握られてしまった", 8)
            .AddLevel(117, 8, "何か対策はあるの？", 9)
            ' Speaker 1 says farms will be expanded at intervals to hold the price down. No
            ' interval or amount is passed, and the notice at order 11 only unlocks the farm.
            .AddLevel(117, 1, "方法は一つしかない" & vbCrLf &
                "この街で大規模な農場を作って、小麦の供給を増やすんだ" & vbCrLf &
                "そして今後、定期的に農場を拡張することで、値段を抑える", 10)

            .AddLevel(117, 0, "農場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 11)


            ' Scene 130 uses only speakers 14 and 1. Speaker 14 mentions her ranch work, which
            ' matches her background in hiring scene 136.
            .AddLevel(130, 0, "生け簀", 1)
            .AddLevel(130, 14, "お茶です", 2)
            .AddLevel(130, 1, "ありがとう", 3)
            .AddLevel(130, 14, "見たことない本ですね" & vbCrLf &
                "こんな真っ白な紙見たことないですし、それに全く見たことない文字と綺麗な絵ですね", 4)
            .AddLevel(130, 1, "異世界の本って言ったら驚くかい？", 5)
            .AddLevel(130, 14, "ふふふ、またまた私を驚かそうとして", 6)
            .AddLevel(130, 1, "これは魚を増やす方法が書かれた本なんだ", 7)
            .AddLevel(130, 14, "魚を増やすですか？" & vbCrLf &
                "牧場で働いていたので、動物の増やし方は知っていますが、魚を増やすんですか", 8)
            .AddLevel(130, 1, "人工池を作ったからね" & vbCrLf &
                "あそこで魚を養殖して、安定供給できるようにするんだ", 9)
            .AddLevel(130, 14, "親が魚好きなので食べられるようになったら嬉しいですね", 10)

            .AddLevel(130, 0, "生け簀を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 11)


            ' Scene 138 is the last hiring scene in call order but not the highest id. The hiring
            ' scenes use ids 131 to 141 in mixed call order.
            .AddLevel(138, 0, "キュリア登場", 1)
            ' Speaker 16 is 138 − 122. The candidate is sent by speaker 2 without having met her
            ' before, which speaker 1 treats as a point in her favour.
            .AddLevel(138, 16, "すいません、『夕暮れの満月亭』はここですか？", 2)
            .AddLevel(138, 7, "そうですよ。お泊りですか？", 3)
            .AddLevel(138, 16, "ギルドで困っていたら、メティスという方からここを紹介されまして", 4)
            .AddLevel(138, 7, "なるほど、オーナーを呼んできますので、少々お待ちください", 5)
            .AddLevel(138, 1, "こんにちは、メティス先輩から紹介されたそうですが", 6)
            .AddLevel(138, 16, "はい、従業員寮がある仕事を探していたら、話しかけられまして、いいところがあるよ、と", 7)
            .AddLevel(138, 1, "ということは、それまでメティス先輩と面識はない？", 8)
            .AddLevel(138, 16, "はい、たまたまギルドで隣に居ました", 9)
            .AddLevel(138, 1, "はい、採用", 10)
            .AddLevel(138, 7, "メティスさんと関係がなかったら採用っておかしいですよ" & vbCrLf &
                "もっと彼女の事情とか聞かないと！", 11)
            .AddLevel(138, 1, "ごめんごめん、メティス先輩と関係がないとわかったら、つい安心してね" & vbCrLf &
                "それでどういう事情でこの街に？", 12)
            .AddLevel(138, 16, "近くの村で父親と住んでいたのですが、この街に学校ができたと聞いた父親が、" & vbCrLf &
                "突然、仕事を辞めて学校に通いたいと言い出したんです", 13)
            .AddLevel(138, 1, "父親は試験に合格して、学校の寮に入ったから、従業員寮がある仕事を探している、と", 14)
            .AddLevel(138, 16, "はい、そうです" & vbCrLf &
                "保守は得意ですし、警備以外ならそれなりにできます", 15)
            .AddLevel(138, 1, "では改めて採用です", 16)

            .AddLevel(138, 0, "キュリアを雇用できるようになりました" & vbCrLf &
                "コマンド仕事→従業員雇用で雇用できます" & vbCrLf &
                "注意　一度雇用した従業員は解雇できません", 17)


            ' Scene 128 closes its dialogue with speaker 1 at order 7 taking the suggestion. The
            ' notice at order 8 uses the placing verb.
            .AddLevel(128, 0, "庭園", 1)
            .AddLevel(128, 16, "ダンジョンと闘技場ができてから、治安が悪化していますね", 2)
            .AddLevel(128, 11, "わかるわ" & vbCrLf &
                "私も酔っぱらってた冒険者に絡まれたことあるもの", 3)
            .AddLevel(128, 16, "景気は良くなったかもしれませんが、このままだと街を出ていく人も増えそうです", 4)
            .AddLevel(128, 11, "心を穏やかにするものが欲しいわね", 5)
            .AddLevel(128, 16, "植物とか自然を愛でると落ち着きますね", 6)
            .AddLevel(128, 1, "……なるほど参考にしよう", 7)

            .AddLevel(128, 0, "庭園を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 127 cites the circus of id 106 and the arena of id 126 as earlier
            ' entertainment. Speaker 1 says the park may raise exploration strength.
            .AddLevel(127, 0, "遊園地", 1)
            .AddLevel(127, 11, "サーカス、闘技場とこの街の住民も娯楽ができて生活が充実してきたわね", 2)
            .AddLevel(127, 1, "人間の欲はとどまるところを知らないからねえ", 3)
            .AddLevel(127, 11, "急にどうしたんですか？", 4)
            .AddLevel(127, 1, "また何か新しい娯楽が欲しいそうだよ" & vbCrLf &
                "今までは見るだけだったけど、自分たちも体感できるものがいいんだって" & vbCrLf &
                "もちろん安全性は確保したうえでね", 5)
            .AddLevel(127, 11, "それでこの設計図ですか", 6)
            .AddLevel(127, 1, "遊園地っていうんだ" & vbCrLf &
                "ぐるぐる回ったりするから、冒険者には探索力アップにつながるかもね", 7)

            .AddLevel(127, 0, "遊園地を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 129 says the observatory hurts the economy and that its timing is hard, and
            ' also calls it the kingdom's first, which would raise the town's fame. None of these
            ' effects is passed as a value.
            .AddLevel(129, 0, "天文台", 1)
            .AddLevel(129, 16, "川の向こうの山を登っている人を見ましたけど、何をしているのでしょうね", 2)
            .AddLevel(129, 8, "山の中腹に建物を設置するらしいわよ", 3)
            .AddLevel(129, 16, "あんな誰も登らないようなところにですか", 4)
            .AddLevel(129, 8, "ああいう街から離れた高いところがいいんだって" & vbCrLf &
                "なんでも星を観測するための施設らしいわ", 5)
            .AddLevel(129, 16, "ロマンティックですねえ", 6)
            .AddLevel(129, 8, "オーナーが主導してるんだからそんな甘いものなわけないじゃない" & vbCrLf &
                "王国で初めての天文台だから、街の知名度を上げるのが目的よ" & vbCrLf &
                "景気に悪影響があるから、設置するタイミングが難しいって言ってたわ", 7)

            .AddLevel(129, 0, "天文台を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 111 uses speakers 7 and 1 only and gives crowding and tension as the reason
            ' for a park. Its notice uses the building verb.
            .AddLevel(111, 0, "公園", 1)
            .AddLevel(111, 7, "公園ですか", 2)
            .AddLevel(111, 1, "そう、この街にはないからね", 3)
            .AddLevel(111, 7, "いくらでも空き地がありますから、欲しいと思ったことはないですね", 4)
            .AddLevel(111, 1, "でもこれからは人も増えるからね" & vbCrLf &
                "都市では大きい公園がいくつかあるんだ", 5)
            .AddLevel(111, 7, "なぜ公園を作るんですか？", 6)
            .AddLevel(111, 1, "人が増えるとギスギスして喧嘩が絶えないんだよ" & vbCrLf &
                "だから広い公園を作って、心休める場所が必要なんだ" & vbCrLf &
                "あと、冒険者の探索力アップにもなる", 7)

            .AddLevel(111, 0, "公園を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 94 sets a gain in combat strength and public order against a cost to the
            ' economy. Most of the later building scenes weigh gains against costs in the same way
            ' in their dialogue.
            .AddLevel(94, 0, "訓練場", 1)
            .AddLevel(94, 8, "また冒険者が喧嘩をしていたわ", 2)
            .AddLevel(94, 1, "最近、街が喧噪としているね", 3)
            .AddLevel(94, 8, "宿で暴れられたら困るわよ", 4)
            .AddLevel(94, 1, "そうだな、戦闘力アップにもなるし、冒険者を発散させる場所を作るか" & vbCrLf &
                "治安はすこし良くなると思うけど、景気がちょっと悪くなるのが悩みどころだな", 5)
            .AddLevel(94, 8, "訓練で疲れて、お酒飲まなくなるのね", 6)

            .AddLevel(94, 0, "訓練場を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 100 runs 10 orders with speakers 8, 7 and 1. Speaker 1 adds that merchants
            ' might move in, which is story text only.
            .AddLevel(100, 0, "馬車停", 1)
            .AddLevel(100, 8, "都市と提携してから、街の入り口が混雑しているみたいね", 2)
            .AddLevel(100, 7, "この街の住民専用の入り口を減らすかもっていってたよ", 3)
            .AddLevel(100, 8, "まあ、あの混雑じゃあ仕方ないわね", 4)
            .AddLevel(100, 1, "もう少ししたら、馬車停を作るから、だいぶ緩和されるはずだよ", 5)
            .AddLevel(100, 7, "馬車停ですか", 6)
            .AddLevel(100, 1, "旅人を運ぶ馬車専用の駅のことだよ" & vbCrLf &
                "乗った場所で、事前にチェックするから、この街の入り口で審査を受ける必要がないんだ", 7)
            .AddLevel(100, 8, "入り口がだいぶスムースになるわね" & vbCrLf &
                "人が多く来れば景気も良くなるのかしら", 8)
            .AddLevel(100, 1, "そうだね" & vbCrLf &
                "あと、商人が移住してくるかもね", 9)

            .AddLevel(100, 0, "馬車停を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 113 has no speaker 1. Speakers 8 and 7 alternate across orders 2 to 6.
            .AddLevel(113, 0, "公衆浴場", 1)
            .AddLevel(113, 8, "人が多くなるにつれて、臭い人が増えた気がする", 2)
            .AddLevel(113, 7, "汗臭い人とかいるよね", 3)
            .AddLevel(113, 8, "この街の住民なら家に風呂があるけど、宿屋だと風呂があるところは少ないのよね", 4)
            .AddLevel(113, 7, "風呂屋さんとかあるといいんだけど、薪をいっぱい使うみたいだし", 5)
            .AddLevel(113, 8, "この前、魔導発熱機が完成したじゃない、あれを使って大きな風呂とか作れないのかしら", 6)

            .AddLevel(113, 0, "公衆浴場を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(97, 0, "オベリスク", 1)
            .AddLevel(97, 1, "記念碑か", 2)
            .AddLevel(97, 7, "どうしたんですか？", 3)
            .AddLevel(97, 1, "冒険者がエリアを踏破した記念碑のようなものが欲しいらしいんだ", 4)
            .AddLevel(97, 7, "建設したら、街の名所になりそうですけど", 5)
            .AddLevel(97, 1, "冒険者が集まって、その周辺の治安が悪化しそうなんだよ" & vbCrLf &
                "戦闘力がアップするメリットもあるけど", 6)

            .AddLevel(97, 0, "オベリスクを建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 103 has speaker 11 recognise a southern flower from her home town. Speaker 1
            ' explains the double-glass case as a trial for a large greenhouse that would raise
            ' exploration.
            .AddLevel(103, 0, "温室", 1)
            .AddLevel(103, 11, "懐かしい、タツノコ花だ！", 2)
            .AddLevel(103, 1, "おや、知っているのかい？" & vbCrLf &
                "南のほうでしか咲かない花なんだけど" & vbCrLf &
                "知り合いに頼んで種を送ってもらったんだ", 3)
            .AddLevel(103, 11, "私の住んでいた街ではよく見る花です" & vbCrLf &
                "でも一年中温かいところでないと咲かないはずですが", 4)
            .AddLevel(103, 1, "その秘密はこれさ", 5)
            .AddLevel(103, 11, "二重になったガラスの容器ですか", 6)
            .AddLevel(103, 1, "これで暖かい空気を閉じ込めることで、この街でも育てられたんだ", 7)
            .AddLevel(103, 11, "なるほど" & vbCrLf &
                "でもなぜこんなことをしているんですか", 8)
            .AddLevel(103, 1, "大規模な温室を作るための実験だよ" & vbCrLf &
                "いろいろな植物を見られる場所を作れば、冒険者の探索力がアップするし、" & vbCrLf &
                "生産者も興味を持つからね", 9)

            .AddLevel(103, 0, "温室を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 101 has speaker 1 admit he suggested the ballroom himself and warned about its
            ' cost. The merchants chose fame over the economy, according to speaker 8.
            .AddLevel(101, 0, "舞踏場", 1)
            .AddLevel(101, 8, "舞踏場？", 2)
            .AddLevel(101, 7, "商人ギルドで舞踏場建設を要求してたよ", 3)
            .AddLevel(101, 1, "ついに商人が動き出したか", 4)
            .AddLevel(101, 7, "どういうことですか？", 5)
            .AddLevel(101, 1, "王都にしかない舞踏場を建設したら、この街も有名になるってつい言ってしまったんだよ" & vbCrLf &
                "知名度は上がるけど、建設費用が高くて景気が悪化するからやめたほうがいいって言ったんだけど", 6)
            .AddLevel(101, 8, "商人たちは景気より知名度をとったのね", 7)

            .AddLevel(101, 0, "舞踏場を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Speaker 8 explains that the craftsmen want to lead a building of their own after the
            ' merchants' ballroom. The scale model in the dialogue stands for a building many
            ' times larger.
            .AddLevel(102, 0, "迎賓館", 1)
            .AddLevel(102, 11, "うわっ、何ですか、この小さな建物は？", 2)
            .AddLevel(102, 8, "今度建設する、なんて言ったかな、ええと、たしか迎賓館とかいうものよ", 3)
            .AddLevel(102, 11, "小人用ですか", 4)
            .AddLevel(102, 8, "違うわよ、これは見本なんだって" & vbCrLf &
                "実際はこれの何十倍も大きなものを建てるのよ", 5)
            .AddLevel(102, 11, "なるほど、これを参考に大きなものを作ると" & vbCrLf &
                "少し舞踏場に似ている気もしますが、同じようなものを作るんですかね？", 6)
            .AddLevel(102, 8, "舞踏場は商人ギルドが主導で作ったでしょ" & vbCrLf &
                "だから職人たちが今度は自分たち主導で作りたいんだって", 7)
            .AddLevel(102, 11, "これ建設したら、名所になるでしょうけど、景気が悪くなりそうですね", 8)
            .AddLevel(102, 8, "間違いなくなるでしょうね" & vbCrLf &
                "でも職人が増える効果があるみたいよ", 9)

            .AddLevel(102, 0, "迎賓館を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 112 says the guilds build the school together. Speaker 1 names both
            ' exploration and combat as expected gains.
            .AddLevel(112, 0, "学校", 1)
            .AddLevel(112, 1, "人口も増えてきたし、そろそろ学校を作らないといけないな", 2)
            .AddLevel(112, 7, "子供が通う学校はありますけど、それとは違うんですか", 3)
            .AddLevel(112, 1, "最低限の算数や文字を学んだら通える、いうなら高等学校だね" & vbCrLf &
                "今までは基礎だけでよかったんだけど、人が増えていろんな職が必要になる" & vbCrLf &
                "それを学ぶための学校を建設するんだ", 4)
            .AddLevel(112, 7, "学校ができたら、周辺の村や街からも学びに来そうですね", 5)
            .AddLevel(112, 1, "ギルドが協力して建設するから話題になるよ" & vbCrLf &
                "特に冒険者ギルドは学校での冒険者育成に力を入れるそうだから、" & vbCrLf &
                "探索と戦闘、両方のアップが期待できる", 6)

            .AddLevel(112, 0, "学校を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 104 ties rising adventurer deaths to competition for work. Speaker 1 combines
            ' public order and landmark value as the reasons for a church.
            .AddLevel(104, 0, "教会", 1)
            .AddLevel(104, 11, "亡くなった冒険者を埋葬する場所が欲しいそうですね", 2)
            .AddLevel(104, 1, "そういう要望が出てきてるね", 3)
            .AddLevel(104, 11, "冒険者の仕事が危険なのはわかっていますが、最近亡くなる方が多いような", 4)
            .AddLevel(104, 1, "仕事が増えたけど、それ以上に冒険者も増えて、仕事の取り合いが起きているんだ" & vbCrLf &
                "それで実力以上の仕事を受けて怪我をしたり、亡くなっているみたい", 5)
            .AddLevel(104, 11, "ギルドの前で喧嘩している冒険者も多いですね", 6)
            .AddLevel(104, 1, "治安と名所を兼ねて、教会でも建設したほうがよさそうだ", 7)

            .AddLevel(104, 0, "教会を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 108's speaker 11 counts fifty figures in the model. Speaker 8 says the hall
            ' raises combat strength and public order.
            .AddLevel(108, 0, "武道場", 1)
            .AddLevel(108, 11, "また、見本ですか？", 2)
            .AddLevel(108, 8, "ミニチュアっていうみたい" & vbCrLf &
                "ほら、屋根をとれるのよ", 3)
            .AddLevel(108, 11, "建物の中に、一、二、三、……四十八、四十九，五十" & vbCrLf &
                "五十人も人形が置いてありますけど、こんなに人が入れるものを作るんですか", 4)
            .AddLevel(108, 8, "そうみたいね" & vbCrLf &
                "今度は冒険者が大勢で訓練できる場所が欲しいそうよ", 5)
            .AddLevel(108, 11, "大人数で訓練できたら、戦闘力アップにつながりそうですね", 6)
            .AddLevel(108, 8, "あと、治安もよくなるってオーナーが言っていたわ", 7)

            .AddLevel(108, 0, "武道場を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 114 uses speakers 16 and 1. It names self-study for working people and picture
            ' books for exploration as reasons for the library.
            .AddLevel(114, 0, "図書館", 1)
            .AddLevel(114, 16, "こんなにたくさんの本をどうするんですか", 2)
            .AddLevel(114, 1, "これは今度建設する図書館に寄贈するために置いているんだ", 3)
            .AddLevel(114, 16, "図書館ができるんですか", 4)
            .AddLevel(114, 1, "働いている人は学校に通うわけにはなかなかいかないからね" & vbCrLf &
                "独学で勉強したい人に向けて、図書館を作るんだ", 5)
            .AddLevel(114, 16, "街の外に働きに行っている生産者の方は特に喜びますね", 6)
            .AddLevel(114, 1, "そうだね" & vbCrLf &
                "あと、いくつか図鑑があるから、冒険者の探索力アップにもなると思うよ", 7)

            .AddLevel(114, 0, "図書館を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Speakers 11 and 7 describe adventurers performing in front of the church of id 104,
            ' which the circus would move into a larger square.
            .AddLevel(106, 0, "サーカス", 1)
            .AddLevel(106, 11, "冒険者が教会の前で、パフォーマンスをしているの何とかならないのかしら", 2)
            .AddLevel(106, 7, "ああ、わかる" & vbCrLf &
                "通行の邪魔になるよね", 3)
            .AddLevel(106, 11, "最初は亡くなった冒険者へのパフォーマンスだったらしいけど、最近はそれでお金を稼いでいるみたいです", 4)
            .AddLevel(106, 7, "そうなんだ" & vbCrLf &
                "大きい広場でやったら、お客さんもたくさん見れるのにね", 5)
            .AddLevel(106, 11, "オーナーに相談してみましょう", 6)

            .AddLevel(106, 0, "サーカスを建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 110 explains military police as salaried former adventurers treated as
            ' residents. The contrast with pay per commission is dialogue only.
            .AddLevel(110, 0, "憲兵所", 1)
            .AddLevel(110, 8, "最近、同じ服を着た冒険者らしき人が数人で歩いているけど、なんのかしら？", 2)
            .AddLevel(110, 1, "それは憲兵だね", 3)
            .AddLevel(110, 8, "憲兵？", 4)
            .AddLevel(110, 1, "この街が登用した、治安維持専門の元冒険者だよ", 5)
            .AddLevel(110, 8, "今までの冒険者とどう違うの？", 6)
            .AddLevel(110, 1, "いままでは冒険者が依頼を受けたときだけ、報酬がもらえたけど" & vbCrLf &
                "憲兵は毎月決まった額が支払われる" & vbCrLf &
                "あと、この街の住民として扱われるから、家を買ったり、借りやすくなる", 7)
            .AddLevel(110, 8, "なるほど、住民だから、まじめに仕事をするのね", 8)
            .AddLevel(110, 1, "そうだね" & vbCrLf &
                "今は少数だけど、憲兵所を建設したら、治安が良くなるよ", 9)

            .AddLevel(110, 0, "憲兵所を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 109 opens with speaker 1 listing the existing punishments in rising severity.
            ' The rest of the scene explains how a prison changes that list.
            .AddLevel(109, 0, "刑務所", 1)
            .AddLevel(109, 1, "今まで法を犯した場合、罰金、街から追放、強制労働、鉱山労働と重くなる", 2)
            .AddLevel(109, 11, "この街に鉱山はありませんが", 3)
            .AddLevel(109, 1, "北のレンテインあたりの鉱山に売られるんだ" & vbCrLf &
                "ほぼ生きて解放されることはないけどね", 4)
            .AddLevel(109, 11, "それで刑務所を建設すると、どうなるのでしょう", 5)
            .AddLevel(109, 1, "罰金以上の罪は、刑務所に行くことになる" & vbCrLf &
                "そこで一定期間過ごすと釈放される", 6)
            .AddLevel(109, 11, "ただ過ごすだけでいいんですか？", 7)
            .AddLevel(109, 1, "手に職がないものは職業訓練を受けられる" & vbCrLf &
                "あとは真面目に罪と向き合い、更生したと判断されたら釈放する", 8)
            .AddLevel(109, 11, "もし真面目に過ごさなかったら？", 9)
            .AddLevel(109, 1, "更生の余地なしと判断して、街から追放、強制労働、鉱山労働のどれかに処される", 10)
            .AddLevel(109, 11, "治安は良くなりそうですね" & vbCrLf &
                "あとこのような施設がある街も珍しいので、街の知名度も上がりそうです", 11)
            .AddLevel(109, 1, "問題は維持費がかかって、景気に悪影響が出ることかな", 12)

            .AddLevel(109, 0, "刑務所を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 13)


            ' Scene 99 has no speaker 1. Speaker 8 reports his words at order 7, naming economy,
            ' public order and fame as the effects.
            .AddLevel(99, 0, "病院", 1)
            .AddLevel(99, 16, "怪我をした冒険者の方が多いですね", 2)
            .AddLevel(99, 7, "さっきも痛そうにしながら、宿に戻ってきたよ", 3)
            .AddLevel(99, 16, "街にいくつかある診療所は、冒険者でいっぱいでした", 4)
            .AddLevel(99, 8, "近いうちに大きな病院を建設するみたいよ", 5)
            .AddLevel(99, 7, "ほんとに？", 6)
            .AddLevel(99, 8, "用事でギルドに行ったら、オーナーが話していたわ" & vbCrLf &
                "景気と治安もよくなるし、街の知名度も上げるって", 7)

            .AddLevel(99, 0, "病院を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 107 uses speakers 16 and 1, and both refer to a picture found in dungeons as
            ' the source of the castle's design.
            .AddLevel(107, 0, "城", 1)
            .AddLevel(107, 16, "ずいぶん変わった建物ですね", 2)
            .AddLevel(107, 1, "不思議な建物が描かれているよね" & vbCrLf &
                "ダンジョンでたまに見つかる絵の一つなんだけど", 3)
            .AddLevel(107, 16, "別の大陸の建物でしょうか", 4)
            .AddLevel(107, 1, "もしかしたら異世界のかもよ", 5)
            .AddLevel(107, 16, "異世界ですか" & vbCrLf &
                "はるか昔、異世界から転移してきた人物が建国した王国があったといわれていますが", 6)
            .AddLevel(107, 1, "伝説のダノナーガ王国だね" & vbCrLf &
                "難攻不落の城を建てて周辺国を制圧したという", 7)
            .AddLevel(107, 16, "この建物をその城を再現したものだと宣伝したら、この街の新たな名所になりますね", 8)
            .AddLevel(107, 1, "こんな大規模なものを作ったら、景気が悪くなるよ" & vbCrLf &
                "でもどういうわけか、冒険者の戦闘力がアップするみたいだけど", 9)

            .AddLevel(107, 0, "城を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            .AddLevel(95, 0, "カジノ", 1)
            .AddLevel(95, 1, "参ったな" & vbCrLf &
                "カジノの建設条件が整ってしまった", 2)
            .AddLevel(95, 11, "闘技場でもだいぶ治安が悪化しましたが、カジノですか", 3)
            .AddLevel(95, 1, "商人たちがこれだけ人が集まるのだからカジノが欲しいんだとさ", 4)
            .AddLevel(95, 11, "建設費用も莫大になると思いますが", 5)
            .AddLevel(95, 1, "銀行が融資するそうだ" & vbCrLf &
                "カジノなら確実に返済できるし", 6)
            .AddLevel(95, 11, "住民の反応はどうなのですか", 7)
            .AddLevel(95, 1, "悪くないんだよね" & vbCrLf &
                "遊園地に子供向けの簡単なメダルゲームを設置したんだけど、いまでは大人がはまっているし" & vbCrLf &
                "中にはグループでお金をかけてやっているのもいるらしい", 8)
            .AddLevel(95, 11, "ギャンブルにはまって犯罪をする人が出ないか心配です", 9)
            .AddLevel(95, 1, "間違いなく出るし、景気にも悪影響だよ" & vbCrLf &
                "カジノ目当ての人が増えるだろうけど、どうなることやら", 10)

            .AddLevel(95, 0, "カジノを建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 11)


            ' Development scenes (ids 70 to 93) close with a two-row notice that names the
            ' unlocked tool and the work → proposal command.
            .AddLevel(71, 0, "蒸し器", 1)
            .AddLevel(71, 7, "ふわふわでもちもちです", 2)
            .AddLevel(71, 8, "ほんとこんな調理方法があったなんて", 3)
            .AddLevel(71, 1, "昨日の残りのおかずを刻んだものを、生地で包んで蒸しただけなんだけどね", 4)
            .AddLevel(71, 8, "その蒸すという調理方法が今までなかったのよ", 5)
            .AddLevel(71, 7, "焼くと煮るしかなかったもんね", 6)

            .AddLevel(71, 0, "蒸し器の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(73, 0, "オーブン", 1)
            .AddLevel(73, 1, "ほい、鶏の丸焼きの出来上がり", 2)
            .AddLevel(73, 8, "おいしそう", 3)
            .AddLevel(73, 7, "すごい、こんなの初めて見ました", 4)
            .AddLevel(73, 1, "どうだい、オーブンのすごさがわかっただろう？", 5)
            .AddLevel(73, 8, "もぐもぐ、そうね" & vbCrLf &
                "全体を均一にきれいに焼けるなんてすごい道具だわ", 6)
            .AddLevel(73, 7, "一家に一台欲しいです", 7)

            .AddLevel(73, 0, "オーブンの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            .AddLevel(74, 0, "魔導発熱機", 1)
            .AddLevel(74, 7, "あつっ！", 2)
            .AddLevel(74, 8, "どうしたの？", 3)
            .AddLevel(74, 7, "これに触ったらすごい熱かった", 4)
            .AddLevel(74, 8, "知らないものに勝手に触っては駄目よ" & vbCrLf &
                "オーナーが開発しているものなんだから、危ないわよ", 5)
            .AddLevel(74, 7, "そうだね、気を付けるよ" & vbCrLf &
                "でもこれ何に使うんだろうね？", 6)
            .AddLevel(74, 8, "熱を発生させるみたいだから、いろいろ使い道がありそうよ" & vbCrLf &
                "これと風を出す魔導具を組み合わせたら、寒い日とか助かるわ", 7)
            .AddLevel(74, 7, "そんな魔導具があったら、薪を割ったりしなくていいから便利だね", 8)

            .AddLevel(74, 0, "魔導発熱機の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            .AddLevel(75, 0, "チェーン", 1)
            .AddLevel(75, 8, "これ何かしら？", 2)
            .AddLevel(75, 7, "鎖かな？", 3)
            .AddLevel(75, 10, "それはチェーンという鎖の一種です" & vbCrLf &
                "動力を伝達するために使用します", 4)
            .AddLevel(75, 8, "詳しいのね", 5)
            .AddLevel(75, 10, "私の父親もこのチェーンの作成に協力しているんです", 6)

            .AddLevel(75, 0, "チェーンの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(76, 0, "魔導推進船", 1)
            .AddLevel(76, 1, "ということは川の流れが速すぎて、人が漕ぐ平底船では進めないと", 2)
            .AddLevel(76, 13, "ええ、都市ロクイドンへは間違いなく進めないですね", 3)
            ' Speaker 0 marks a time skip between two parts of the development scene.
            .AddLevel(76, 0, "数日後", 4)
            .AddLevel(76, 1, "よし、できた", 5)
            .AddLevel(76, 13, "平底船の上に巨大な羽根のようなものが５枚付いていますが、これが回転するんですか", 6)
            .AddLevel(76, 1, "そう、これが回ることで推進力を得て、船が進むんだ", 7)
            .AddLevel(76, 13, "なるほど、これなら水深が浅く、流れが速い川でも進めそうですね", 8)

            .AddLevel(76, 0, "魔導推進船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)

            ' In scene 78, speaker 9 leaves after order 8, and speaker 7 calls the owner at order
            ' 9. Speaker 1's three-row line at order 10 fixes the device and names the rotator
            ' design.
            .AddLevel(78, 0, "魔導冷却器", 1)
            .AddLevel(78, 9, "ここをこうして、あれ？", 2)
            .AddLevel(78, 7, "どうしたの？", 3)
            .AddLevel(78, 9, "マナを冷やして、冷たいジュースを作ろうとしたんだけど、うまくいかないのよ", 4)
            .AddLevel(78, 7, "夏に冷たい飲み物は最高だよね", 5)
            .AddLevel(78, 9, "でもうまくいかないのよね", 6)
            .AddLevel(78, 7, "気分転換してみたら？", 7)
            .AddLevel(78, 9, "そうね" & vbCrLf &
                "少し散歩してくるね", 8)
            .AddLevel(78, 7, "オーナー、今ですよ", 9)
            .AddLevel(78, 1, "どれどれ" & vbCrLf &
                "あーなるほど、ここが間違っているんだな。ここをこうして、と" & vbCrLf &
                "僕の魔導回転器の設計図を見て、自分で魔導具を作るなんて才能あるな", 10)

            .AddLevel(78, 0, "魔導冷却器の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 11)

            ' Scene 79 has speakers 8 and 7 whipping cream by hand. Speaker 1 has a single line,
            ' at order 8, before speaker 8 closes the dialogue at order 9.
            .AddLevel(79, 0, "魔導ハンドミキサー", 1)
            .AddLevel(79, 8, "ひぃ、腕がつる", 2)
            .AddLevel(79, 7, "がんばれがんばれティアちゃん", 3)
            .AddLevel(79, 8, "もう無理、ターニャ代わって！", 4)
            .AddLevel(79, 7, "私ももう腕が動かないよ", 5)
            .AddLevel(79, 8, "ケーキを作るのがこんなに大変だったなんて知らなかったわ", 6)
            .AddLevel(79, 7, "ほんとだね" & vbCrLf &
                "泡立てるのに便利な道具はないのかな？", 7)
            .AddLevel(79, 1, "そんな期待された目で見られても困るんだが", 8)
            .AddLevel(79, 8, "期待してるのよ", 9)

            .AddLevel(79, 0, "魔導ハンドミキサーの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            .AddLevel(80, 0, "魔導オーブン", 1)
            .AddLevel(80, 8, "オーブンと何が違うの？", 2)
            .AddLevel(80, 1, "一番の違いは高温を維持できることかな", 3)
            .AddLevel(80, 8, "オーブンだと、薪を入れるときドアを開けるから、温度が下がるのよね", 4)
            .AddLevel(80, 1, "そう！　魔導オーブンは、薪の代わりにマナを使うからそれがないんだよ", 5)
            .AddLevel(80, 8, "じゃあ、また新しい料理ができるのね" & vbCrLf &
                "楽しみだわ", 6)

            .AddLevel(80, 0, "魔導オーブンの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            .AddLevel(81, 0, "発酵促進箱", 1)
            .AddLevel(81, 7, "発酵？", 2)
            .AddLevel(81, 1, "人の目には見えない生き物の働きで植物が分解されて、おいしい食べ物に変化することだよ", 3)
            .AddLevel(81, 7, "変化するというと、腐るのとは違うのですか", 4)
            .AddLevel(81, 1, "違いは人にとって有益なら発酵、有害になるから腐敗になるんだよ" & vbCrLf &
                "有名なのはお酒だね", 5)
            .AddLevel(81, 7, "冒険者さんが好きなやつですね", 6)

            .AddLevel(81, 0, "発酵促進箱の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Speaker 1 explains in dialogue why the bicycle stays upright. The explanation is
            ' story text and is passed to nothing else.
            .AddLevel(88, 0, "自転車", 1)
            .AddLevel(88, 1, "よし、完成だ！", 2)
            .AddLevel(88, 10, "えっ、タイヤ二つと骨組みしかありませんが", 3)
            .AddLevel(88, 1, "これで完成なんだよ" & vbCrLf &
                "乗るから見ててご覧", 4)
            .AddLevel(88, 10, "おお、上手ですね" & vbCrLf &
                "なんで倒れないんでしょう", 5)
            .AddLevel(88, 1, "ええっとね、なんていったかな" & vbCrLf &
                "たしかジャイロ効果と慣性の法則が働いて倒れないんだよ", 6)
            .AddLevel(88, 10, "聞いたことない法則です" & vbCrLf &
                "私でも乗れるんでしょうか？", 7)
            .AddLevel(88, 1, "バランス取れるようになるまでは難しいけど、一度乗れたら大丈夫だよ", 8)

            .AddLevel(88, 0, "自転車の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 92 has speaker 10 build a noodle machine and mention speaker 9's cooler from
            ' scene 78. The noodle machine has no line from speaker 1.
            .AddLevel(92, 0, "製麺機", 1)
            .AddLevel(92, 10, "うどんはおいしいけど、作るのが大変なのよ", 2)
            .AddLevel(92, 7, "全体重を乗せて、伸ばさないといけないもんね", 3)
            .AddLevel(92, 10, "そうそう、でも麺はスープに絡んでおいしいじゃない", 4)
            .AddLevel(92, 7, "わかる" & vbCrLf &
                "つるつるしこしこして食べやすいし", 5)
            .AddLevel(92, 10, "というわけで作ってみました、製麺機" & vbCrLf &
                "決してメルが魔導冷却器を作ったのがうらやましかったわけじゃないのよ", 6)
            .AddLevel(92, 7, "うらやましかったんだね", 7)

            .AddLevel(92, 0, "製麺機の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            .AddLevel(93, 0, "かき氷", 1)
            ' Speaker 0 is used for a sound effect, repeated over three rows.
            .AddLevel(93, 0, "しゃりしゃりしゃりしゃり" & vbCrLf &
                "しゃりしゃりしゃりしゃり" & vbCrLf &
                "しゃりしゃりしゃりしゃり", 2)
            .AddLevel(93, 1, "おいおい、そんなに勢いよく食べたら", 3)
            .AddLevel(93, 7, "うっ！", 4)
            .AddLevel(93, 8, "うっ！", 5)
            .AddLevel(93, 1, "頭痛くなるぞって言おうと思ったけど、遅かったか", 6)
            .AddLevel(93, 8, "だって甘くておいしいものがあったら止まらないじゃない", 7)

            .AddLevel(93, 0, "かき氷の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 82 uses speakers 1 and 13. Speaker 13 confirms the rocky stretch on the river
            ' that speaker 1 cites as the reason for a boat without paddles.
            .AddLevel(82, 0, "魔導推力船", 1)
            .AddLevel(82, 1, "よし、新しい船の設計図が完成したぞ", 2)
            .AddLevel(82, 13, "推進船ではだめだったのですか？", 3)
            .AddLevel(82, 1, "都市ロクイドンまでは問題なく行けたんだけど、" & vbCrLf &
                "そこから先は川のあちこちに岩があって羽根がぶつかって、壊れったって報告が多くてね", 4)
            .AddLevel(82, 13, "ああ、そういえば岩がごろごろしている区間がありました", 5)
            .AddLevel(82, 1, "羽根があると細かい操作が難しいのもあって、羽根がない船を考えていたんだ" & vbCrLf &
                "そこで船の先頭から空気を吸い込んで、後方から噴き出すようにしたんだ", 6)
            .AddLevel(82, 13, "すごく未来的な船ですね", 7)

            .AddLevel(82, 0, "魔導推力船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 83 says the craftsmen's guild is expected to succeed in making boats lighter.
            ' The flat engine layout is speaker 1's part, and building it is left to the guild.
            .AddLevel(83, 0, "魔導水平エンジン船", 1)
            .AddLevel(83, 10, "魔導エンジン船はすごい人気ですね", 2)
            .AddLevel(83, 1, "だけど、最近はさらに速い船を求める声も出ていてね", 3)
            .AddLevel(83, 10, "さらにですか？" & vbCrLf &
                "エンジンの改良とか船の軽量化を図らないとだめですね", 4)
            .AddLevel(83, 1, "船の軽量化は職人ギルドで成功しそうなんだって", 5)
            .AddLevel(83, 10, "魔導エンジンをさらに改良する余地はないと思うんですが", 6)
            .AddLevel(83, 1, "基本部分はそうだね" & vbCrLf &
                "だから左右に爆発させる部分を並べてエンジンを水平にすることで、" & vbCrLf &
                "重心を低くして、重量バランスや回転バランスが良くなると思うんだよね", 7)
            .AddLevel(83, 10, "なるほど、でもこのエンジンは作成難易度が高いと思います", 8)
            .AddLevel(83, 1, "その辺は職人ギルドにおまかせってことで", 9)

            .AddLevel(83, 0, "魔導水平エンジン船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            .AddLevel(89, 0, "魔導推力エンジン船", 1)
            .AddLevel(89, 9, "魔導推力船は小回りは聞くけど、速度はあまり出ないのよ", 2)
            .AddLevel(89, 10, "魔導水平エンジン船は速度は出るけど、小回りが効きません", 3)
            .AddLevel(89, 1, "だったら、両者のいいところを組み合わせれば、最強の船ができる", 4)
            .AddLevel(89, 9, "すごい安直です", 5)
            .AddLevel(89, 10, "でも完成させるのがオーナーのすごいところです", 6)
            .AddLevel(89, 1, "これぞ、僕の考えた最強の船だ！", 7)

            .AddLevel(89, 0, "魔導推力エンジン船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Speaker 9 asks to move from cooling to freezing, and speaker 1 links frozen meat and
            ' fish to new dishes. These are dialogue only.
            .AddLevel(84, 0, "魔導凍結機", 1)
            .AddLevel(84, 1, "さらに改良がしたい？", 2)
            .AddLevel(84, 9, "はい、今までは冷やすことしかできなかったので、次は凍らせたいです", 3)
            .AddLevel(84, 1, "なるほど肉や魚を凍らせれば、保存食にしないで、遠くまで運べるね", 4)
            .AddLevel(84, 9, "そうなんですよ" & vbCrLf &
                "そうすれば、オーナーの新しい料理ができますよね" & vbCrLf &
                "従業員一同楽しみにしているんです", 5)
            .AddLevel(84, 1, "まあ、仕事に差し支えない範囲でだったら、開発頑張ってね", 6)

            .AddLevel(84, 0, "魔導凍結機の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 85 has no speaker 1. Speakers 8 and 7 alternate across orders 2 to 6, ending
            ' with speaker 8 asking for a chopping tool.
            .AddLevel(85, 0, "フードプロセッサ", 1)
            .AddLevel(85, 8, "おりゃー、二刀流、玉ねぎのみじん切り", 2)
            .AddLevel(85, 7, "ティアちゃん、玉ねぎがあちこちに飛んでるよ", 3)
            .AddLevel(85, 8, "うーん、この方法は駄目ね" & vbCrLf &
                "もっと効率的にみじん切りができる方法はないかしら", 4)
            .AddLevel(85, 7, "普通に切ったほうが早いと思うよ", 5)
            .AddLevel(85, 8, "助けてオーナー" & vbCrLf &
                "野菜を細かくできる道具を作ってー", 6)

            .AddLevel(85, 0, "フードプロセッサの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 86 has no speaker 1 either. Speakers 7 and 8 alternate across orders 2 to 7,
            ' and speaker 8's last line asks about a staff discount.
            .AddLevel(86, 0, "魔導空調機", 1)
            .AddLevel(86, 7, "この部屋は常に一定の温度で快適だね", 2)
            .AddLevel(86, 8, "夏は涼しく、冬は暖かいわね", 3)
            .AddLevel(86, 7, "魔導冷却器と魔導オーブンの技術を組み合わせたってオーナーが言ってたよ", 4)
            .AddLevel(86, 8, "私の部屋にもこの魔導具が欲しいわ", 5)
            .AddLevel(86, 7, "オーナーに頼んで、安く売ってもらおうよ", 6)
            .AddLevel(86, 8, "従業員割引ってあるのかしら", 7)

            .AddLevel(86, 0, "魔導空調機の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 87 sets dried fruit against salted dried meat, then brings in the dryer. The
            ' jokes about time and price are story text only.
            .AddLevel(87, 0, "魔導乾燥機", 1)
            .AddLevel(87, 7, "街が発展して、ドライフルーツが売られるようになってうれしいな", 2)
            .AddLevel(87, 8, "ほんとよね" & vbCrLf &
                "昔は固い干し肉くらいしか売ってなかったもんね", 3)
            .AddLevel(87, 7, "そうそう、しかも塩辛いからお湯で戻さないと食べられなかったよ" & vbCrLf &
                "その点、ドライフルーツは甘くておいしいね", 4)
            .AddLevel(87, 8, "あっ、この街で売っている果物をドライフルーツにしたら、いつでも食べられるんじゃない", 5)
            .AddLevel(87, 7, "それはいい考えだよ" & vbCrLf &
                "さっそく買ってこようか", 6)
            .AddLevel(87, 1, "ドライフルーツは天日干しだと１５日くらいかかるよ" & vbCrLf &
                "しかも鳥や昆虫に食べられたり、雨が降って腐ったりするから素人にはおすすめできないな", 7)
            .AddLevel(87, 7, "それなら自分で作るより、買ったほうがいいですね", 8)
            .AddLevel(87, 1, "じゃーん、そんな君たちに、魔導乾燥機" & vbCrLf &
                "これを使えば、二日でドライフルーツが作れるんだ", 9)
            .AddLevel(87, 7, "すごーい", 10)
            .AddLevel(87, 8, "でもお高いんでしょ？", 11)
            ' The price in this line is part of a joke in the dialogue. No value is passed for it.
            .AddLevel(87, 1, "それがなんと、金47000、金47000で誰でも簡単にドライフルーツが作れるんです", 12)
            .AddLevel(87, 7, "やすーい", 13)

            .AddLevel(87, 0, "魔導乾燥機の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 14)


            ' Room-style scenes (ids 21 to 30) each close with a three-row notice. It says the
            ' plain variant is unlocked, names the rebuild command, and states that the normal and
            ' quality variants keep the same guest professions.
            .AddLevel(24, 0, "おしゃれな部屋", 1)
            .AddLevel(24, 1, "ノーマさん、おしゃれって何ですかね？", 2)
            .AddLevel(24, 18, "そんなもの冒険者だった私にわかるわけないだろう", 3)
            .AddLevel(24, 1, "ですよね", 4)
            .AddLevel(24, 18, "だが、野営しているときの夜空は綺麗だったぞ", 5)
            .AddLevel(24, 1, "夜空ですか、確かに綺麗ですね" & vbCrLf &
                "……確かあれがここにあったはず", 6)
            .AddLevel(24, 18, "おいおい、それは真珠じゃないか" & vbCrLf &
                "真珠をすりつぶすなんてもったいないことをするんだ、君は", 7)
            .AddLevel(24, 1, "黒い壁に真珠の粉を吹き付けたらおしゃれかなと思いまして" & vbCrLf &
                "どうですかね？", 8)
            .AddLevel(24, 18, "おしゃれだ！" & vbCrLf &
                "これなら貴族や職人、役人も喜ぶだろう", 9)
            ' The guest professions named in each room-style scene are dialogue only. The closing
            ' notice says the higher grades keep the same professions, so there is no per-grade
            ' list to maintain here.
            .AddLevel(24, 0, "おしゃれで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "おしゃれで普通の部屋、おしゃれで上質な部屋を利用する客の職種は変わりません", 10)


            ' Scene 27's speaker 19 names adventurers, nobles and merchants as the likely guests.
            ' Speaker 1 names the city of id 68 as the design source.
            .AddLevel(27, 0, "避暑地風な部屋", 1)
            .AddLevel(27, 19, "なかなか涼しげな部屋ですね", 2)
            .AddLevel(27, 1, "都市リエンタルの家を参考にしたんだ", 3)
            .AddLevel(27, 19, "なるほど、南のほうは一年中暑いですからね", 4)
            .AddLevel(27, 1, "ここは四季があるから、そのまま採用するわけにはいかないから苦労したよ", 5)
            .AddLevel(27, 19, "この部屋なら冒険者や貴族、商人が喜びそうですね", 6)

            .AddLevel(27, 0, "避暑地風で質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "避暑地風で普通の部屋、避暑地風で上質な部屋を利用する客の職種は変わりません", 7)


            ' Scene 28 uses speakers 15 and 1. Speaker 15 names knights, adventurers and merchants
            ' as the guests.
            .AddLevel(28, 0, "異世界風な部屋", 1)
            .AddLevel(28, 15, "なんですか、この見たことない部屋は？", 2)
            .AddLevel(28, 1, "見たことないのも当然だね" & vbCrLf &
                "これは異世界風の部屋だよ" & vbCrLf &
                "いやあ、この部屋を作るのは大変だったよ", 3)
            .AddLevel(28, 15, "異世界ですか？", 4)
            .AddLevel(28, 1, "そう、魔術師の塔で時々ドロップする本を参考に、再現してみたんだ", 5)
            .AddLevel(28, 15, "こんなに変わった部屋なら、騎士や冒険者、商人が泊まってくれそうですね", 6)

            .AddLevel(28, 0, "異世界風で質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "異世界風で普通の部屋、異世界風で上質な部屋を利用する客の職種は変わりません", 7)


            ' Scene 30 says speaker 2 urged the bold colours, and speaker 15 names travellers and
            ' craftsmen as the guests. The closing notice follows the three-row room form.
            .AddLevel(30, 0, "ポップな部屋", 1)
            .AddLevel(30, 1, "うっ、目が痛い", 2)
            .AddLevel(30, 15, "オーナーのオーダー通りに作ったんですけど", 3)
            .AddLevel(30, 1, "ごめんごめん" & vbCrLf &
                "確かに女の子が好きそうな部屋といったけど、ここまでピンクと赤にする必要はあるのかい？", 4)
            .AddLevel(30, 15, "そういわれると、でもやるからには突き抜けたほうがいいと、メティスさんにいわれまして", 5)
            .AddLevel(30, 1, "やっぱり先輩の差し金か" & vbCrLf &
                "あっ、でもこの模様はいいね", 6)
            .AddLevel(30, 15, "この模様はトレントの葉を参考にしてみました" & vbCrLf &
                "旅人や職人が好きなデザインだと思います", 7)

            .AddLevel(30, 0, "ポップで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "ポップで普通の部屋、ポップで上質な部屋を利用する客の職種は変わりません", 8)


            ' Scene 31 gives bath sizes by grade: cheap 2, normal 3, quality 4. The notice limits
            ' baths to one on the first floor, matching the rule stated in scene 33.
            .AddLevel(31, 0, "風呂", 1)
            ' Scene 31 is spoken by speakers 1, 8 and 7. Speaker 1 adds that a bath costs upkeep
            ' without profit but raises satisfaction.
            .AddLevel(31, 1, "そろそろ風呂を設置したほうがいいかな", 2)
            .AddLevel(31, 8, "有名な宿屋には、必ずあるのよね", 3)
            .AddLevel(31, 1, "そうだけど、逆に無名の宿屋には設置されてないほうが圧倒的に多い", 4)
            .AddLevel(31, 7, "風呂は薪とか燃料が大変だと思いますけど", 5)
            .AddLevel(31, 1, "魔導発熱機を使うから、燃料は必要ないよ" & vbCrLf &
                "さらにお湯を循環させるから２４時間いつでも入れるようにする", 6)
            .AddLevel(31, 8, "お風呂は結構サイズも大きいのよね" & vbCrLf &
                "いくつか部屋を減らさないといけないんじゃない？", 7)
            .AddLevel(31, 1, "いま設置できるチープな風呂はサイズ２だね" & vbCrLf &
                "ランクアップした普通の風呂はサイズ３、上質な風呂はサイズ４になる", 8)
            .AddLevel(31, 8, "維持費はかかるけど風呂を設置したほうが、宿泊客の満足度は上がるのよね", 9)
            .AddLevel(31, 1, "利益にはならないけど、間違いなく満足度が上がるから早めに設置したほうがいいね", 10)

            .AddLevel(31, 0, "チープな風呂が解禁されました" & vbCrLf &
                "コマンド改築→１Fのみに一つだけ風呂を設置できます", 11)


            ' Scene 2 opens with the kingdom's letter of thanks arriving. Speaker 1 says later in
            ' this scene that no inn has received one before.
            .AddLevel(2, 0, "エンディング", 1)
            .AddLevel(2, 1, "はい、確かに受け取りました" & vbCrLf &
                "遠路はるばるご苦労様でした", 2)
            .AddLevel(2, 7, "ふう、緊張したよ", 3)
            .AddLevel(2, 8, "ターニャはただオーナーの後ろにいただけじゃない" & vbCrLf &
                "私は使者の案内をしたり、大変だったんだからね", 4)
            .AddLevel(2, 7, "私がその役目をしたら、緊張で失敗するってわかってたんだもん", 5)
            .AddLevel(2, 1, "まあまあ、これを見てごらん" & vbCrLf &
                "これが王国感謝状だよ" & vbCrLf &
                "これを貰った宿屋は、『夕暮れの満月亭』が初めてなんだよ", 6)
            .AddLevel(2, 8, "これが上流貴族が認めた店にしか発行されない王国感謝状なのね", 7)
            ' Scene 1's notice says the ending has a further hidden condition. This line gives a
            ' rumoured figure of 500 upper-class noble stays in dialogue only, and no value is
            ' passed for it.
            .AddLevel(2, 1, "噂では上流貴族500人の宿泊が条件らしいよ", 8)
            .AddLevel(2, 7, "知名度は関係ないんですか？" & vbCrLf &
                "『夕暮れの満月亭』は王国一の宿屋と評判ですけど", 9)
            .AddLevel(2, 1, "それも関係あるだろうね" & vbCrLf &
                "やっぱり、知名度がないと貴族は泊まってくれないから", 10)
            .AddLevel(2, 8, "それで、この王国感謝状はどこに飾るの？", 11)
            .AddLevel(2, 1, "もちろん、フロントの一番目立つところに飾ろう" & vbCrLf &
                "さらに宿屋に箔がつくからね", 12)
            .AddLevel(2, 7, "でもやっと王国から認められましたね" & vbCrLf &
                "街の発展を裏から手助けしていたのはオーナーなのに", 13)
            .AddLevel(2, 1, "そのことはほとんどの人は知らないだろうし、わざわざ喧伝することでもないよ" & vbCrLf &
                "僕はこの『夕暮れの満月亭』が有名になるためにやってきたことだし" & vbCrLf &
                "さあ、これからも宿屋は続くんだし、開店の準備をしよう", 14)

            ' Credit lines keep the same two-row layout: a role heading, then a name.
            .AddLevel(2, 0, "<<王国裏街道の宿場街>>" & vbCrLf &
                "制作" & vbCrLf &
                "ixrotra", 15)

            ' Unlike order 15, which puts a bracketed title row before its role heading, orders 16
            ' to 20 each have exactly two rows, a heading and a name.
            .AddLevel(2, 0, "企画" & vbCrLf &
                "almetia", 16)

            .AddLevel(2, 0, "プログラム" & vbCrLf &
                "almetia", 17)

            .AddLevel(2, 0, "BGM" & vbCrLf &
                "MusMus様", 18)

            .AddLevel(2, 0, "SE" & vbCrLf &
                "ザ・マッチメイカアズ2nd様", 19)

            .AddLevel(2, 0, "スペシャルサンクス" & vbCrLf &
                "プレイしたいただいた皆様", 20)


            ' Scene 5 introduces speaker 2. Later scenes use speaker 2 for that character without
            ' introducing her again.
            .AddLevel(5, 0, "メティス先輩登場", 1)
            ' Scene 5 runs 23 orders and has no closing notice. Speaker 1 only enters at order 12,
            ' after speakers 2, 7 and 8 have set up who the visitor is.
            .AddLevel(5, 2, "こんにちは、ここにシャルムいる？", 2)
            .AddLevel(5, 7, "えーっと、……宿泊者名簿を確認しましたが、シャルムという方は泊まっていません", 3)
            .AddLevel(5, 2, "宿泊客じゃないわよ、ここのオーナーよ", 4)
            .AddLevel(5, 7, "オーナーですか" & vbCrLf &
                "それならさっき外に出たので、そろそろ帰ってくると思いますが", 5)
            .AddLevel(5, 2, "そう、それじゃ少し待たせてもらうわ", 6)
            .AddLevel(5, 8, "あの、オーナーとはどういう関係なんですか？", 7)
            ' Speaker 2 gives the graduating classes of herself and speaker 1 as 99 and 100, one
            ' apart. These are story figures only.
            .AddLevel(5, 2, "王立ロンデール学院の先輩よ" & vbCrLf &
                "私は昨年度卒業の第99回卒業生" & vbCrLf &
                "彼は今年度卒業の第100回卒業生", 8)
            .AddLevel(5, 8, "王立ロンデール学院って王国でも優秀な人物しか合格できないとこでしょ" & vbCrLf &
                "なんでこんな街で宿屋やってるのよ", 9)
            .AddLevel(5, 7, "いろいろ詳しいのも納得です", 10)
            .AddLevel(5, 2, "そういえば在学中、街発展研究会なんてものを立ち上げて、いろいろな設定の街を発展させる研究をしていたわね", 11)
            .AddLevel(5, 1, "ただいま" & vbCrLf &
                "あれ、メティス先輩じゃないですか", 12)
            .AddLevel(5, 2, "やあ、久しぶりだね" & vbCrLf &
                "私もこの街に商会を置くことにしたから、その挨拶にね", 13)
            .AddLevel(5, 1, "なんでわざわざこの街に？", 14)
            .AddLevel(5, 2, "それをいったら君だってそうじゃないか" & vbCrLf &
                "風の噂で君がペンタインに行ったって聞いたから、これは何かあると思って進出してきたんだよ" & vbCrLf &
                "今日は挨拶だけだから、これで失礼するよ", 15)
            .AddLevel(5, 7, "商会を置くって言ってましたけど、そんな簡単に進出ってできるんですか？", 16)
            .AddLevel(5, 1, "まさか、そんなわけないよ" & vbCrLf &
                "ギルドの審査、彼女の場合はたぶん商業ギルドだと思うけど、登録には厳しい審査があるんだ", 17)
            .AddLevel(5, 8, "ふーん、そうなの" & vbCrLf &
                "小さな街だから、簡単な審査で登録されると思っていたわ", 18)
            .AddLevel(5, 1, "登録してある商会が問題を起こした場合は、ギルドにもその責任の一端はあるからね" & vbCrLf &
                "下手したら、ギルドがつぶれることもあるから審査は慎重になるんだ", 19)
            .AddLevel(5, 8, "オーナーがここに居るのを知ってから来て、もうギルド登録されるって！", 20)
            .AddLevel(5, 1, "何しろ彼女はテルミスト商会の娘だからね", 21)
            .AddLevel(5, 8, "テルミスト商会！" & vbCrLf &
                "王国御用達商人の一つじゃないの！" & vbCrLf &
                "そんなすごいところとコネを持てるとはおそるべし王立ロンデール学院", 22)
            .AddLevel(5, 7, "これからこの街がどう変わっていくか楽しみだよ", 23)


            ' Scene 10 is spoken by speakers 2 and 1 only. Speaker 2 warns at order 10 that shop
            ' prices rise as the town grows, which is dialogue and not a value.
            .AddLevel(10, 0, "貸店舗を作る理由", 1)
            .AddLevel(10, 2, "頼まれていた空き店舗、いくつか確保したわよ", 2)
            .AddLevel(10, 1, "ありがとうございます", 3)
            .AddLevel(10, 2, "シャルム君もやるもんだね" & vbCrLf &
                "学院時代の知り合いで、店をやりたいけど、次男、三男で家を継げない人に貸して、" & vbCrLf &
                "間接的にギルドに影響力持つなんて、王国御用達商人の手口だよ", 4)
            .AddLevel(10, 1, "法律の抜け穴を突くのは、王国御用達商人が一番詳しいですからね" & vbCrLf &
                "その手法を真似させてもらいました", 5)
            .AddLevel(10, 2, "ギルドに所属できない宿屋が、ギルドに影響力を持つにはこの方法が確実だろうね" & vbCrLf &
                "あとは借りた人が、頑張って所属ギルドに影響力を持ってくれればいいわけだし", 6)
            .AddLevel(10, 1, "そういうことです" & vbCrLf &
                "面倒なんで、できたらやりたくないんですけど、このままだとこの街は過疎化が進むだけでしょうから", 7)
            .AddLevel(10, 2, "無理を言ってこの街に進出した私としても、この街が沈むと立場上困るんでね" & vbCrLf &
                "できる限りバックアップするからシャルム君に頑張ってもらわないと", 8)
            .AddLevel(10, 1, "今後も空き店舗の確保をお願いします", 9)
            .AddLevel(10, 2, "もちろんだよ" & vbCrLf &
                "ただわかっていると思うけど、こちらも商売だからね" & vbCrLf &
                "街が発展すれば高くなるし、ほかに欲しい人がいれば売ることになるよ", 10)

            ' This notice states two rules. Buying a rental shop and signing a shop raises the
            ' influence of the shop's guild. A shop's level-up raises that guild's maximum
            ' influence.
            .AddLevel(10, 0, "コマンド店舗が解禁されました" & vbCrLf &
                "貸店舗を購入し、店と契約すると、その店が所属しているギルドの影響力が増えます" & vbCrLf &
                "店がレベルがアップすると、所属ギルドの最大影響力が増えます", 11)


            ' Scene 32 gives dining hall sizes by grade: cheap 1, normal 3, quality 5. Menu counts
            ' are 5, 10 and 20.
            .AddLevel(32, 0, "食堂", 1)
            ' Speaker 7 notes that the cheap dining hall is the same size as the cheap featureless
            ' room. Scene 14 gives that room size 1, matching the dining sizes that follow.
            .AddLevel(32, 7, "いまの『チープな食堂』は『特徴のないチープな部屋』と同じサイズでしょ" & vbCrLf &
                "ランクアップしたら大きくなるのかな？", 2)
            .AddLevel(32, 8, "たしかオーナーが部屋はランクアップしても大きくならないっていってたわ" & vbCrLf &
                "だから、食堂もならないんじゃない", 3)
            ' For example, a quality dining hall of size 5 fills one whole side of a floor,
            ' because each side holds five size-1 slots.
            .AddLevel(32, 1, "食堂はどんどん大きくなるよ" & vbCrLf &
                "『チープな食堂』はサイズ１だけど、『普通の食堂』はサイズ３、『上質な食堂』はサイズ５になる", 4)
            .AddLevel(32, 8, "ずいぶん大きくなるけど、何かメリットはあるの？", 5)
            .AddLevel(32, 1, "そうだね、メニュの数が増えることかな" & vbCrLf &
                "チープな食堂だとメニュは５つ、普通の食堂だとメニュは１０、上質な食堂だとメニュは２０になる", 6)
            .AddLevel(32, 7, "メニュが２０もあったら、料理コストもすごいことになりそうです", 7)
            .AddLevel(32, 1, "いますぐ上質になることはないから、すこしづつ成長していけばいいさ" & vbCrLf &
                "上質な食堂を設置できるころには、従業員も増えているよ", 8)

            ' The notice states two preconditions for placing a normal dining hall. The cheap one
            ' must be demolished first, and three empty room slots must exist, which matches its
            ' size of 3. Otherwise it does not appear in the list.
            .AddLevel(32, 0, "『普通の食堂』を設置するときは、『チープな食堂』を解体する必要があります" & vbCrLf &
                "また３部屋分、部屋を未設置にしていないと、リストに表示されません" & vbCrLf &
                "解体は、解体したい部屋をクリックすると　『解体する』が表示されます", 9)


            ' Scene 22 uses speakers 13 and 1. Speaker 1 names travellers, officials and merchants
            ' as the guests, and the notice follows the three-row room form.
            .AddLevel(22, 0, "頑丈な部屋", 1)
            .AddLevel(22, 13, "スライムの粘液を混ぜるだけで、こんなに頑丈になるなんて！", 2)
            .AddLevel(22, 1, "思い付きでやってみたんだけど、まさかこんな結果が出るとは思わなかったよ", 3)
            .AddLevel(22, 13, "要望が多かったですからね。頑丈な部屋が欲しいと", 4)
            .AddLevel(22, 1, "ええっと、旅人と役人、それと商人だね", 5)
            .AddLevel(22, 13, "はい、頑丈な部屋だと安心するそうです", 6)

            .AddLevel(22, 0, "頑丈で質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "頑丈で普通の部屋、頑丈で上質な部屋を利用する客の職種は変わりません", 7)


            ' Scene 23 says the wall pattern comes from the city of id 61, and speaker 1 names
            ' adventurers, travellers and merchants as the guests.
            .AddLevel(23, 0, "ファンシーな部屋", 1)
            .AddLevel(23, 13, "その模様、メロミスでよく見る模様ですね", 2)
            .AddLevel(23, 1, "よくわかったね" & vbCrLf &
                "冒険者や旅人、商人の女性からかわいい感じの部屋が欲しいという要望があってね" & vbCrLf &
                "メロミスの模様がそれに合いそうだと思って組み合わせてみたんだ", 3)
            .AddLevel(23, 13, "なるほど、良くあってますよ" & vbCrLf &
                "私もメロミスに行ったとき、この模様がある部屋に泊まりました", 4)
            .AddLevel(23, 1, "もしかして有名なのかな？", 5)
            .AddLevel(23, 13, "そんなことないですよ" & vbCrLf &
                "メロミスは行くのが大変ですし、その模様もそこでだけ流行っている模様なので", 6)
            .AddLevel(23, 1, "それならメロミス模様と前面に押し出していこう", 7)
            .AddLevel(23, 13, "これでメロミスが有名になったらいいですね" & vbCrLf &
                "有名になったら、道が整備されるからもしれないですし", 8)

            .AddLevel(23, 0, "ファンシーで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "ファンシーで普通の部屋、ファンシーで上質な部屋を利用する客の職種は変わりません", 9)


            ' Scene 17 sets up investment and partnership. Scene 11 adds the friendship and
            ' "skipping" rules, and scene 149 adds the rules that apply after partnership.
            .AddLevel(17, 0, "探索依頼", 1)
            ' Scene 17 names an area that the town alone controls. Scene 148 reports that same
            ' area as the first one fully cleared.
            .AddLevel(17, 8, "冒険者ギルドが『木漏れ日の森』の探索依頼を出したって話題になってるわ", 2)
            .AddLevel(17, 7, "冒険者が探索して手に入れたものを買取はしてたけど、" & vbCrLf &
                "わざわざギルドが探索依頼を出すから不思議がってるね", 3)
            .AddLevel(17, 8, "そうなのよ。いままでそんな依頼はなかったみたい" & vbCrLf &
                "カフィン草を三つ納品とか、ふわふわ茸を５つとか、商人から受けた依頼を張り出すのが仕事で、" & vbCrLf &
                "なぜ冒険者ギルド自らが探索依頼を出したのかしら？", 4)
            .AddLevel(17, 1, "この街から冒険者を他へ移籍させないためだよ" & vbCrLf &
                "なにしろこの街が独占している探索エリア『木漏れ日の森』は初心者冒険者しか来ないからね", 5)
            .AddLevel(17, 8, "確かに成長した冒険者はこの街を出ていくわね" & vbCrLf &
                "でもそれと冒険者ギルドが探索依頼を出すこととどう関係するの？", 6)
            .AddLevel(17, 1, "将来、都市と提携を結びたいんだ", 7)
            .AddLevel(17, 7, "都市と提携？", 8)
            .AddLevel(17, 1, "そう、都合がいいことに、この街から離れれば離れるほど難易度が高い探索エリアがあるんだ" & vbCrLf &
                "この街が提携した都市のエリアを、冒険者ギルドが探索依頼を出すことで、" & vbCrLf &
                "移籍する冒険者を少しでも引き留められないか、と考えたんだよ", 9)
            .AddLevel(17, 8, "でも冒険者ギルドはそれで利益が出るの？" & vbCrLf &
                "冒険者は難易度が高いエリアを探索して成長できるし、" & vbCrLf &
                "得られた情報を報告して報酬がもらえて、探索で手に入れた素材はギルドが買い取るんでしょ", 10)
            ' Speaker 1 says he takes half of the materials the guild buys and keeps the reason
            ' secret. Scene 122 is where the dialogue gives that reason.
            .AddLevel(17, 1, "間違いなく出ないね" & vbCrLf &
                "何しろ、買い取った素材の半分は僕が貰うからね", 11)
            .AddLevel(17, 8, "なんでそこでオーナーが出てくるのよ" & vbCrLf &
                "まさかアイデア料？", 12)
            .AddLevel(17, 1, "それに関しては秘密" & vbCrLf &
                "そのうちわかることだけど、街の発展にかかわることだから、今は言えないんだ", 13)
            .AddLevel(17, 7, "気になります" & vbCrLf &
                "何かヒントをください", 14)
            .AddLevel(17, 1, "ヒントねぇ" & vbCrLf &
                "より冒険者をこの街に呼び寄せるためとだけ言っておくよ", 15)
            .AddLevel(17, 8, "それでこの依頼は利益が出ないのに続けていけるの？", 16)
            .AddLevel(17, 1, "冒険者ギルドを除いた三つのギルドが依頼のお金を出しているから続けることはできるよ" & vbCrLf &
                "冒険者が街に多くいることはメリットだし、話を聞いた三つのギルドも納得している", 17)
            .AddLevel(17, 8, "お金を一番使う冒険者がいるのは、確かに街にとってうれしいわね", 18)

            ' Investing raises friendship, and enough friendship allows a partnership. The
            ' thresholds are not stated here. Scene 149 gives 10 as the friendship needed for
            ' migration.
            .AddLevel(17, 0, "いくつかの条件を満たすと、都市に投資できるようになります" & vbCrLf &
                "投資をして、友好度を上げると、都市と提携ができるようになります", 19)


            ' Scene 145 says the stable brings knights and, once upgraded, middle and upper
            ' guests. Scene 14 names this stable as what knights require.
            .AddLevel(145, 0, "厩舎", 1)
            .AddLevel(145, 8, "最近は馬で移動する人も増えたわね", 2)
            .AddLevel(145, 7, "歩いて移動するより何倍も速いもんね", 3)
            .AddLevel(145, 1, "そろそろそういう人を取り込む時期かな？", 4)
            .AddLevel(145, 2, "あちこちから厩舎を設置してほしいって依頼があって忙しいわ", 5)
            .AddLevel(145, 7, "オーナー、うちも設置しましょうよ", 6)
            .AddLevel(145, 1, "そうだね、設置すれば今まで泊まってくれなかった騎士も泊まってくれるようになるし" & vbCrLf &
                "強化すれば、中流や上流のお客も来るようになるかもね", 7)

            .AddLevel(145, 0, "裏庭に厩舎を設置できるようになりました", 8)


            ' Scene 72 has speaker 8 say the rotator turns natural mana into rotation. Speaker 1
            ' does not speak in this scene.
            .AddLevel(72, 0, "魔導回転器", 1)
            .AddLevel(72, 7, "ぐるぐるまわっるー", 2)
            .AddLevel(72, 8, "飽きもせず、良くずっと見てるわね" & vbCrLf &
                "ただ回っているだけじゃない", 3)
            .AddLevel(72, 7, "そうだけど、すごいよ" & vbCrLf &
                "回転する魔導具って初めて見たけど、ずっと回っているんだよ", 4)
            .AddLevel(72, 8, "自然に存在するマナを使用して、回転運動に変換するんだって", 5)
            .AddLevel(72, 7, "オーナーはこんなのも作れるんだね", 6)
            .AddLevel(72, 8, "学院時代に魔導具研究会で学んだって言っていたわ", 7)

            .AddLevel(72, 0, "魔導回転器の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 142 runs 20 orders and has speaker 2 supply the building. It is the only
            ' back-yard facility scene whose dialogue explains why speaker 1 researches items.
            .AddLevel(142, 0, "研究所", 1)
            .AddLevel(142, 1, "冒険者ギルドからアイテムを受け取ったし、あとは研究棟を設置するだけだ", 2)
            .AddLevel(142, 2, "御入用かね、シャルム君" & vbCrLf &
                "研究所の建設資材と研究道具一式仕入れているよ", 3)
            .AddLevel(142, 1, "相変わらず耳が早い" & vbCrLf &
                "資金がたまったら設置をお願いしますよ", 4)
            .AddLevel(142, 2, "わかっていると思うが、基礎レベルの研究しかできないよ" & vbCrLf &
                "アイテムによっては研究することができないのはわかってるね？", 5)
            .AddLevel(142, 1, "わかってますよ" & vbCrLf &
                "そういうアイテムは研究棟を強化することで研究できるようになるんですよね", 6)
            .AddLevel(142, 2, "そういうこと、今後もよろしく", 7)
            .AddLevel(142, 7, "あの何でオーナーがアイテムの研究をするんですか？", 8)
            .AddLevel(142, 8, "前に行っていた、マナ欠乏症と関係あるのかしら", 9)
            .AddLevel(142, 1, "鋭いね" & vbCrLf &
                "そう、マナ欠乏症はマナを初期化し、自然に増えることはないんだけど、" & vbCrLf &
                "アイテムを自分の体に取り込むことで増やすことができるんだ", 10)
            .AddLevel(142, 7, "取り込む？　それって危なくないんですか？", 11)
            .AddLevel(142, 8, "そうよ、私たちが頑張るから、そんな危険なことしないでよ", 12)
            .AddLevel(142, 1, "安全に取り込むためにアイテムを薬にする研究をするんだよ" & vbCrLf &
                "とはいってもほぼ副作用は出るけどね", 13)
            .AddLevel(142, 7, "どんな副作用が出るんですか？", 14)
            ' The seven side effects are split over three lines: two at order 15, three at order
            ' 16 and two at order 17, for 2 + 3 + 2 = 7, matching the count that opens this line.
            .AddLevel(142, 1, "副作用は７種類" & vbCrLf &
                "マナ酔い　薬を使用することができなくなる" & vbCrLf &
                "中毒　マナ回復ができなくなる", 15)
            .AddLevel(142, 1, "呪い　マナの最大値が増えなくなる" & vbCrLf &
                "無気力　改築、改装、裏庭関係ができなくなる" & vbCrLf &
                "頭痛　研究、錬金、アイテムの売買ができなくなる", 16)
            ' This row lists every command blocked by the silence side effect. If a command is
            ' renamed, this text needs the same change.
            .AddLevel(142, 1, "沈黙　指南、店舗購入、契約、店舗売却、提案、任命、指導、従業員雇用、会合ができなくなる" & vbCrLf &
                "味音痴　料理開発ができなくなる", 17)
            .AddLevel(142, 8, "副作用でマナが回復できなくなったり、最大値が増えなくなるじゃない", 18)
            .AddLevel(142, 1, "副作用は数日でなくなるから、その期間だけ気を付ければ大丈夫", 19)

            ' The closing notice only mentions the back-yard research building. The side-effect
            ' rules above are dialogue and come with no separate notice.
            .AddLevel(142, 0, "裏庭に研究棟を設置できるようになりました", 20)


            ' Scene 7 runs 22 orders and is the ability tutorial. Each of the five abilities gets
            ' its own line from speaker 1, at orders 11 to 15.
            .AddLevel(7, 0, "従業員の能力", 1)
            ' The count of five given here uses a half-width digit, while most figures in this
            ' scene's notices use full-width digits.
            .AddLevel(7, 1, "今日は従業員の能力に関して説明しておこうか" & vbCrLf &
                "能力は全部で5つあるけど、わかるかな？", 2)
            .AddLevel(7, 7, "はい！" & vbCrLf &
                "接客、清掃、調理、警備、保守です", 3)
            .AddLevel(7, 1, "正解" & vbCrLf &
                "ではそれぞれの能力がどう影響するか、知ってるかい？", 4)
            .AddLevel(7, 8, "接客はお客さんの満足度に影響を与えるって言っていたわね", 5)
            .AddLevel(7, 7, "調理は料理に必要な能力だよ", 6)
            .AddLevel(7, 8, "清掃は部屋をきれいにするのに必要だし", 7)
            .AddLevel(7, 7, "警備は悪い人が入ってこないようにするために必要かな", 8)
            .AddLevel(7, 8, "保守……これは何かしら？", 9)
            .AddLevel(7, 7, "なんだろうね？", 10)
            .AddLevel(7, 1, "じゃあ一つ一つ説明していこうか" & vbCrLf &
                "接客は言葉の通り、宿泊客の満足度に直接影響する能力" & vbCrLf &
                "これが低いと、宿泊客は満足できず、満足度が増えない", 11)
            .AddLevel(7, 1, "清掃は、部屋を掃除する能力" & vbCrLf &
                "これが低いと、部屋の掃除が終わらずにお客さんを泊めることができなくなる", 12)
            .AddLevel(7, 1, "調理は料理を作る能力" & vbCrLf &
                "これが低いと料理作成に失敗して、宿泊客の満足度が減る", 13)
            .AddLevel(7, 1, "警備は宿屋を警戒する能力" & vbCrLf &
                "これが低いと、宿屋にダメージを受けることがある", 14)
            ' Maintenance is tied to durability here, and the improvement targets are listed as
            ' exterior, entrance, front desk, corridor and amenities. That list is the only place
            ' this method names them.
            .AddLevel(7, 1, "保守は改装に必要な耐久を増やす能力" & vbCrLf &
                "改装できるのは、外観、玄関、フロント、廊下、アメニティで、それを強化するには耐久を消費するんだけど、" & vbCrLf &
                "保守が高いほど、耐久が増えやすくなるんだ", 15)
            .AddLevel(7, 8, "満足度は、宿屋の知名度に影響を与えると前にも言っていたわね" & vbCrLf &
                "改装で強化する必要はあるのかしら", 16)
            .AddLevel(7, 1, "重要だよ" & vbCrLf &
                "接客が良くても、宿屋の設備がしょぼいとお客は満足しないんだ" & vbCrLf &
                "だから強化するほど宿泊客の満足度に影響があるんだ", 17)
            .AddLevel(7, 7, "宿屋の見栄えが良くないと、いくら接客が良くてもダメなんですね", 18)
            ' Satisfaction is stated to come from three inputs: service, room price and
            ' improvements. The opening scene repeats the price and service part.
            .AddLevel(7, 1, "そういうこと" & vbCrLf &
                "接客と宿泊費、この改装が満足度を高める要素になる", 19)
            .AddLevel(7, 8, "じゃあ警備は必要？" & vbCrLf &
                "これは冒険者を雇って警備してもらったほうがいいんじゃないの？", 20)
            .AddLevel(7, 1, "信用できる冒険者がずっと依頼を受けてくれればいいけど、それは難しい" & vbCrLf &
                "なかには犯罪者を手引きするような人物もいたりするから、警備は信用できる従業員にしてほしいんだよ" & vbCrLf &
                "できるだけ人は増やしていくし、能力が上がればそれだけ給料も増えるから頑張ってね", 21)

            ' The notice says experience comes both from the teaching command and slowly without
            ' it. An ability rises once a fixed amount has built up.
            .AddLevel(7, 0, "コマンド仕事→指導で従業員の能力に経験値が入ります" & vbCrLf &
                "また指導をしなくても少しづつ経験値が入り、一定値になると能力がアップします", 22)


            ' Scene 15 is the longest scene among ids 1 to 39, at 24 orders. Speaker 1 shows his
            ' own map and sets up the forest survey chain.
            .AddLevel(15, 0, "森を抜ける道", 1)
            .AddLevel(15, 7, "この地図はどのあたりですか？", 2)
            .AddLevel(15, 8, "こんな正確な地図、初めて見たわ", 3)
            .AddLevel(15, 1, "これは僕が自分で作った王国全土の地図だよ" & vbCrLf &
                "学院時代に各地を旅したついでに作っていたんだ", 4)
            .AddLevel(15, 7, "メリルフェアがあって、あっ、ペンタインはここですか" & vbCrLf &
                "王国の西側中央に位置するんですね", 5)
            .AddLevel(15, 1, "王国を四角形だとすると、ほとんど中央西だね", 6)
            .AddLevel(15, 8, "王都ってこんな南西にあるのね", 7)
            .AddLevel(15, 1, "もともと西にある山脈を超えてこの土地にやって、ロンデリアを建設したからね" & vbCrLf &
                "そこから北と東に開発していってるから、王都は南西にあるんだ", 8)
            .AddLevel(15, 7, "ラグズってこんなところにあるんですね", 9)
            .AddLevel(15, 8, "どれどれ、へえ、ここなんだ" & vbCrLf &
                "こんな北東にあったら行くのも大変ねえ", 10)
            .AddLevel(15, 7, "商人さんたちも話題にしてるけど、行くのが大変みたいだね", 11)
            ' Scene 15 describes the north and east routes to Ragz, which the later forest and
            ' road scenes build on.
            .AddLevel(15, 1, "ラグズに行くにはいくつかルートがあるんだけど、" & vbCrLf &
                "北のレンテインまでいって、そこから東に進む北ルート" & vbCrLf &
                "リュリールから東に行って北上する東ルート、この二つが有名なんだ", 12)
            .AddLevel(15, 8, "ペンタインを通る商人は北ルートでラグズへ行くのね", 13)
            .AddLevel(15, 1, "北ルートは比較的平坦なんだけど、距離が長いうえに、" & vbCrLf &
                "レンテインからラグズ間に都市がないし、治安もよくないんだ", 14)
            .AddLevel(15, 7, "東ルートを使わずに、わざわざ治安が悪い北ルートを使うのですか？", 15)
            .AddLevel(15, 1, "東ルートは途中に都市もあるし治安は悪くない" & vbCrLf &
                "問題はリュリールとソールズ間に長い坂があることと、東の都市ロクミオから北上するんだけど、" & vbCrLf &
                "ここは道が狭いうえに整備されていないから、小型馬車しか使えないんだ", 16)
            .AddLevel(15, 8, "なるほど北ルートは護衛を雇ったり、距離が長くてコストはかかるけど、大型馬車が使える" & vbCrLf &
                "東ルートはコストは低いけど、小型馬車しか使えないと", 17)
            .AddLevel(15, 1, "だから、ここから東に突き抜けることができたら、多くの商人が通ると思うんだ", 18)
            .AddLevel(15, 7, "ここから東？", 19)
            .AddLevel(15, 8, "東はずっと森が続いているんだけど", 20)
            .AddLevel(15, 1, "僕の計算では、まっすぐ東に突き抜けたら、都市ソームルコに出るはずなんだ", 21)
            .AddLevel(15, 7, "えっと、森は？", 22)
            .AddLevel(15, 1, "もちろん切り開くのさ" & vbCrLf &
                "とはいっても、まずは森の調査が先だけどね", 23)

            .AddLevel(15, 0, "提案、第一次森林調査が発生しました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 24)


            ' Scene 20 uses speakers 7, 1 and 8 and ends with speaker 8 at order 10 with no
            ' closing notice.
            .AddLevel(20, 0, "道具の開発", 1)
            .AddLevel(20, 7, "オーナーって良く何か作っていますね？", 2)
            .AddLevel(20, 1, "料理道具や街の発展に必要な魔導具を作っているんだよ", 3)
            .AddLevel(20, 8, "それを職人ギルドに売るのかしら？", 4)
            .AddLevel(20, 1, "いやお金は取らないよ" & vbCrLf &
                "その代わり、できるだけ安く売るようにしてもらうけどね", 5)
            .AddLevel(20, 8, "作るのにもお金がかかるのに、無料だなんて", 6)
            .AddLevel(20, 1, "僕が作っているのは、その道具のコアの技術部分だけなんだ" & vbCrLf &
                "商品にするには、それを使いやすいデザインにしたり、安全性なんかを考えないといけない" & vbCrLf &
                "そういうのは苦手で、職人ギルドに丸投げしているから、僕一人で完成品を作っているわけではないよ", 7)
            .AddLevel(20, 7, "職人さんは、同じものを作り続けないといけないですもんね", 8)
            .AddLevel(20, 1, "僕はいろいろ考えるのは好きだけど、ひたすら量産するとかは嫌いなんだ" & vbCrLf &
                "そういうのはお金をもらってもやりたくないよ", 9)
            .AddLevel(20, 8, "人には向き不向きがあるのね", 10)


            ' Scene 124 follows scene 123 in the story. Its dialogue says boats now reach the
            ' cities of ids 46 and 53, with more cities still unreached.
            .AddLevel(124, 0, "第二次船着き場拡張", 1)
            .AddLevel(124, 8, "ここまで船が並んでいると壮観よね", 2)
            .AddLevel(124, 7, "ほんとだね" & vbCrLf &
                "少し前までは、想像もできない光景だよ", 3)
            .AddLevel(124, 1, "北は都市レンテイン" & vbCrLf &
                "南は都市タンデンまで川を移動して行けるようになったからね" & vbCrLf &
                "でもまだ行けない都市もあるんだ", 4)
            .AddLevel(124, 8, "さらに船が来るの？", 5)
            .AddLevel(124, 7, "大丈夫かな", 6)
            .AddLevel(124, 1, "だから今のうちにさらに船着き場を拡張しないとね", 7)

            .AddLevel(124, 0, "第二次船着き場拡張ができるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 90 uses speakers 10 and 1. Speaker 10 answers that difficulty is what draws
            ' craftsmen, citing her father as in scene 75.
            .AddLevel(90, 0, "魔導チェーンソー", 1)
            .AddLevel(90, 10, "これはすごい複雑な魔道具ですね", 2)
            .AddLevel(90, 1, "木を切るための魔道具だよ" & vbCrLf &
                "この歯の周りにある、チェーンが動くことで木を切るんだ", 3)
            .AddLevel(90, 10, "そんな魔道具見たことありませんよ", 4)
            .AddLevel(90, 1, "職人でも作るのは難しいかな？", 5)
            .AddLevel(90, 10, "むしろ逆でしょう" & vbCrLf &
                "難しいからこそ挑戦するのが、職人ですよ" & vbCrLf &
                "私の父親もそうですし", 6)
            .AddLevel(90, 1, "僕の仕事はここまでだ" & vbCrLf &
                "あとは職人に頑張って作ってもらおう", 7)

            .AddLevel(90, 0, "魔導チェーンソーの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' The dialogue title here differs from the AddText title for id 34. The scene has no
            ' closing notice, and the city it leads to is unlocked in scene 48, which follows it.
            .AddLevel(34, 0, "堅い木", 1)
            .AddLevel(34, 1, "そんなに堅い木ですか", 2)
            .AddLevel(34, 2, "一本の木を切るのに、三日かかったって", 3)
            .AddLevel(34, 1, "ペイスリーとエシロン間に森があることは聞いていましたが", 4)
            .AddLevel(34, 2, "そうそう、なんでつながってないんだって思ってたけど、そういう理由があったわけだ" & vbCrLf &
                "小型の馬車なら、なんとか森を通れるけど、ものすごく時間がかかるみたい" & vbCrLf &
                "当然、我々が求めている大型馬車での通行は無理だね", 5)
            .AddLevel(34, 1, "何か道具を作らないと、森を切り開けませんね", 6)

            ' Scene 48 uses speakers 1 and 17. Speaker 17 compares the old fifteen-day trip with
            ' the three days given at order 2, which are story figures only.
            .AddLevel(48, 0, "都市エシロン", 1)
            .AddLevel(48, 1, "魔導チェーンソーの威力はすさまじいな" & vbCrLf &
                "魔の森をまっすぐに切り開いて、三日に短縮したようだ", 2)
            .AddLevel(48, 17, "私が商会に勤めていた時、ペイスリーからエシロンに行くには、小型馬車で十五日はかかりました", 3)
            .AddLevel(48, 1, "ペンタインからエシロンまで行っても十分利益が出せる距離になったから、" & vbCrLf &
                "ペンタインを通る商人は増えるはずだ", 4)
            .AddLevel(48, 17, "エシロンの特産品はミルクと野菜ですが、商人はその先のラグズを目指すのでしょうね", 5)
            .AddLevel(48, 1, "当然だね、王都を除けば、最大の都市だ" & vbCrLf &
                "商人なら目指さないわけにはいかないよ", 6)

            .AddLevel(48, 0, "都市エシロンへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 33 states the early building rules: a three-floor limit, and dining and bath
            ' only on the first floor, one of each.
            .AddLevel(33, 0, "改築", 1)
            ' Scene 33 opens with half of the first floor still empty. Speaker 1 gives upkeep and
            ' cleaning cost as the reason.
            .AddLevel(33, 8, "１Fの半分はまだ部屋を設置していないけどどうしたの？", 2)
            .AddLevel(33, 1, "これ以上部屋を設置すると、維持費と清掃コストでバランスが取れなくなるんだ", 3)
            .AddLevel(33, 7, "私たちの能力が上がったら設置するということですね", 4)
            .AddLevel(33, 1, "それと資金に余裕があればだね", 5)
            .AddLevel(33, 8, "食堂をなくすことはできないの？" & vbCrLf &
                "接客と掃除だけでも結構大変なんだけど", 6)
            .AddLevel(33, 1, "大変かもしれないけど、食堂の設置は法律で決まっているから駄目だね", 7)
            .AddLevel(33, 7, "１Fに全部部屋を設置したら、どうするんですか？", 8)
            .AddLevel(33, 1, "そしたら増築して２Fを作るよ" & vbCrLf &
                "そのために基礎を丈夫に作ってもらったんだ", 9)
            .AddLevel(33, 8, "この街に２Fがある建物なんてギルドくらいしかないわ" & vbCrLf &
                "といっても土地が余っているから、増築する必要なんてないんだけど", 10)
            ' The three-floor limit rises in steps of three through scenes 154, 155 and 156, to 6,
            ' 9 and 12. Scene 1 says the foundation allows about 10 floors.
            .AddLevel(33, 1, "将来人が増えて、土地がなくなれば、より高層階まで増築する必要が出てくるよ" & vbCrLf &
                "いまのところ、この街のルールでは３Fまでしか増築できないけどね", 11)
            .AddLevel(33, 7, "増築したら食堂を最上階とかにできるんですか？", 12)
            ' This line states the rule behind the notice at order 14, that gathering rooms must
            ' be on the first floor for evacuation.
            .AddLevel(33, 1, "それはできないんだよ" & vbCrLf &
                "人が集まる食堂と風呂は、すぐに避難できる１Fに作らないといけないんだ", 13)

            .AddLevel(33, 0, "コマンド改築が解禁されました" & vbCrLf &
                "食堂と風呂はコマンド改築→１Fのみに一つだけ設置できます", 14)


            ' Scene 123 says boats started coming once rocks on the riverbed were removed. Speaker
            ' 9 is one of the three speakers, with 8 and 1.
            .AddLevel(123, 0, "第一次船着き場拡張", 1)
            .AddLevel(123, 9, "最近はいろんな船を見るね", 2)
            .AddLevel(123, 8, "前は川底に岩があって危険だったんだけど、削って船が通れるようにしたのよ" & vbCrLf &
                "そしたらいろんな都市から商人が船で来るようになったわ", 3)
            .AddLevel(123, 9, "でもそのせいか、船着き場のあたりは言い争う声がすごいね", 4)
            .AddLevel(123, 8, "商人はすぐに積み荷を降ろしたいけど、なかなか船着き場が空かないみたいね", 5)
            .AddLevel(123, 1, "さすがに拡張しないとまずいな", 6)

            .AddLevel(123, 0, "第一次船着き場拡張ができるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 77 uses speakers 8, 1 and 10 after the id-0 sound at order 2. Speaker 10 says
            ' the south of the river is deep enough for a screw.
            .AddLevel(77, 0, "魔導エンジン船", 1)
            ' Speaker 0 is used for an engine sound.
            .AddLevel(77, 0, "ブオンブオンブオオオオオン", 2)
            .AddLevel(77, 8, "ちょっとうるさいわよ" & vbCrLf &
                "お客様が驚いているのよ", 3)
            .AddLevel(77, 1, "ごめん、ごめん" & vbCrLf &
                "すぐ止めるよ", 4)
            .AddLevel(77, 10, "マナを圧縮して爆発させるとすごいエネルギーが発生しますね", 5)
            .AddLevel(77, 1, "だろ！" & vbCrLf &
                "あとはこのエネルギーをチェーンを使って、このスクリューと連動させれば、速い船が作れるぞ", 6)
            .AddLevel(77, 10, "メリルフェアより南は水深も深いので、スクリューも問題ないですね" & vbCrLf &
                "エンジン音が大きいのが問題ですが、職人ギルドで吸音素材などを使って小さくできると思います", 7)
            .AddLevel(77, 1, "製品のブラッシュアップはギルドに任せられるから楽だな", 8)

            .AddLevel(77, 0, "魔導エンジン船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 69 has speaker 18 recall being left behind by her party. Speaker 1 links the
            ' local dish to the city's chicken and spices.
            .AddLevel(69, 0, "都市トーガイ", 1)
            .AddLevel(69, 1, "９つの島からなる都市なんだ", 2)
            .AddLevel(69, 18, "船が島を巡回していてな、それで移動するのだ" & vbCrLf &
                "寝坊して、パーティメンバーに置いてけぼりにされたことがあるぞ", 3)
            .AddLevel(69, 1, "嬉しそうに言うことじゃないから、それ", 4)
            .AddLevel(69, 18, "鳥の手羽先を甘辛くした料理がうまかったな", 5)
            .AddLevel(69, 1, "特産が鶏肉と香辛料だから、鶏の余った部位を使った料理ですね", 6)

            .AddLevel(69, 0, "都市トーガイへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Speaker 13 says the route pays for peddlers because of royal subsidies. Speaker 1
            ' checks the goods, wild greens and spices, at order 5.
            .AddLevel(60, 0, "都市チェラーラ", 1)
            .AddLevel(60, 13, "チェラーラは都市にしてはかなり貧しいところです", 2)
            .AddLevel(60, 1, "ブラニッジから東は山と山に挟まれた渓谷を進まないといけないんだっけ？", 3)
            .AddLevel(60, 13, "そうなんです" & vbCrLf &
                "水の心配はいらないんですけど、野営のとき、燃やすものが手に入らないから寒いし、" & vbCrLf &
                "道が狭いから馬車のすれ違える場所も少ないし、大変でした", 4)
            .AddLevel(60, 1, "特産は周囲の山からとれた山菜と香辛料だっけ？", 5)
            .AddLevel(60, 13, "そうです" & vbCrLf &
                "でも行商人にとってはおいしいルートなんですよ", 6)
            .AddLevel(60, 1, "そうなの？", 7)
            .AddLevel(60, 13, "はい、ああいう難所の都市へ行くと王国から補助金がもらえるんです" & vbCrLf &
                "それに結構高く売って、安く仕入れられるので、ミドルリスクでハイリターンなんです", 8)

            .AddLevel(60, 0, "都市チェラーラへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Speaker 18 names seafood, fish and pork as the city's goods and mentions a dangerous
            ' island area. The rumour of a dragon there is story text only.
            .AddLevel(44, 0, "都市シップパーク", 1)
            .AddLevel(44, 18, "シップパークか懐かしいな", 2)
            .AddLevel(44, 7, "行ったことあるんですか？", 3)
            .AddLevel(44, 18, "うむ。冒険者をしていた時、依頼を受けて探索したことがあるぞ" & vbCrLf &
                "あそこは海が近いからな、海産物と魚、それと豚肉が特産だ", 4)
            .AddLevel(44, 7, "シップパークは都市の周辺でも危険なモンスターが出るんですよね？", 5)
            .AddLevel(44, 18, "よく知っているな。有名な場所として『ヨークトル孤島』というのがある" & vbCrLf &
                "聞いた話ではさらに危険な場所があるということだったが、結局教えてもらえなかった" & vbCrLf &
                "噂では龍が住む場所らしいぞ", 6)
            .AddLevel(44, 7, "龍！　そこを探索できたら、素材もすごそうです", 7)

            .AddLevel(44, 0, "都市シップパークへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 1 is the opening, though it is registered near the end of the method.
            .AddLevel(1, 0, "オープニング", 1)
            .AddLevel(1, 1, "注文通り、基礎をしっかりしてくれたようだな" & vbCrLf &
                "これなら10階くらいまで増築していけるぞ" & vbCrLf &
                "あとは従業員を募集したら開業だ", 2)
            ' Scene 1 uses speaker 0 for a time skip at order 3, between speaker 1 inspecting the
            ' building and the two staff arriving.
            .AddLevel(1, 0, "数日後", 3)
            .AddLevel(1, 7, "ここが私たちが働く宿屋だね", 4)
            .AddLevel(1, 8, "新築だからきれいだわ" & vbCrLf &
                "でもこんな何もない街に宿屋を新設するなんてオーナーは何を考えているのかしら？", 5)
            .AddLevel(1, 7, "そのおかげで就職できたんだからいいじゃない" & vbCrLf &
                "仕事がなくて街を出ようか相談していたんだから", 6)
            .AddLevel(1, 8, "それはそうなんだけどさ、就職してすぐに無職になったら嫌じゃない" & vbCrLf &
                "親もここで大丈夫か心配してたし", 7)
            .AddLevel(1, 1, "僕なりに勝算があってここに宿屋を開いたんだから、そんなに心配しないで大丈夫だよ", 8)
            .AddLevel(1, 7, "あっ、オーナーこんにちは", 9)
            .AddLevel(1, 1, "やあ、今日からよろしくね" & vbCrLf &
                "といっても、しばらくはお客さんもそれほど来ないし、君たちの指導が中心になるかな", 10)
            .AddLevel(1, 8, "お客さん来なくて大丈夫なの？", 11)
            .AddLevel(1, 1, "ずっとこなかったら困るけど、宿泊料金を安くしてるし、満足度を高めたら、お客さんも増えるはずさ", 12)
            .AddLevel(1, 8, "料金が安いことが満足度につながるのね", 13)
            .AddLevel(1, 1, "それもあるね" & vbCrLf &
                "だけどそれだけじゃなく、君たちの接客が良ければさらに満足度も上がるんだよ" & vbCrLf &
                "満足度が上がれば、宿泊したお客さんが口コミでこの宿屋のことを広めてくれるさ", 14)
            .AddLevel(1, 7, "責任重大ですね" & vbCrLf &
                "がんばります", 15)
            .AddLevel(1, 8, "料金を安くして、お客を集めて知名度を上げるわけね" & vbCrLf &
                "上手くいくかわからないけど、しっかり考えているようで安心したわ", 16)
            .AddLevel(1, 1, "安心してもらえたところでそろそろ始めようか" & vbCrLf &
                "宿屋『夕暮れの満月亭』　開業だ！", 17)

            ' The notice states the win goal, mentions a further hidden condition for the ending,
            ' and restates that running out of funds ends the game.
            .AddLevel(1, 0, "それではゲームスタートです" & vbCrLf &
                "目標は知名度『王国一の宿屋』になること（エンディング発生にはさらに隠し条件があります）" & vbCrLf &
                "資金が足りなくなるとゲームオーバーです", 18)
            ' Scene 1 ends with two speaker-0 notices in a row, at orders 18 and 19. The first
            ' gives the goal and the game-over rule, and the second names the commands for the
            ' early game.
            .AddLevel(1, 0, "コマンドを実行することでゲームが進行します" & vbCrLf &
                "序盤はコマンド仕事→指導で従業員の能力アップをしましょう" & vbCrLf &
                "マナが足りないとき、することがないときはコマンド休息で進めましょう", 19)


            ' Scene 35 opens with a shop contract already signed. That assumes the shop command
            ' unlocked in scene 10.
            .AddLevel(35, 0, "ギルド影響力", 1)
            .AddLevel(35, 1, "ふう、無事に店と契約できた", 2)
            .AddLevel(35, 2, "お疲れさん" & vbCrLf &
                "さっそくだけど、悪い知らせがある", 3)
            .AddLevel(35, 1, "なんですか？", 4)
            .AddLevel(35, 2, "君が裏にいることがばれた", 5)
            .AddLevel(35, 1, "ええっ！　いくらなんでも速くないですか？", 6)
            .AddLevel(35, 2, "こんな寂れた街に宿屋を建てたんだ" & vbCrLf &
                "ギルドもどこか警戒していたんだろうね" & vbCrLf &
                "私から説明しておいたから、いきなり街を追い出されることはないよ", 7)
            .AddLevel(35, 1, "僕のほうからも説明に向かったほうがいいですね" & vbCrLf &
                "あっ、そうだ！" & vbCrLf &
                "宿屋の知名度によってギルドの影響力を一定値以上にしないようにします", 8)
            .AddLevel(35, 2, "なるほど、それならギルドも必要以上に警戒しないだろう" & vbCrLf &
                "どうせなら、ギルドと会合するのもいいのではないかね", 9)
            .AddLevel(35, 1, "なるほど、直接、ギルド影響力を増やすのもありですね", 10)

            ' The cap grows as the inn's fame grows. The guild influence maximum itself is not
            ' capped.
            .AddLevel(35, 0, "ギルド影響力は制限され、宿屋の知名度が上がるほど上限は大きくなります" & vbCrLf &
                "また、ギルド影響力の最大値は制限を受けません", 11)

            ' The meeting command spends mana and money to raise guild influence but not its
            ' maximum. The maximum grows only through shop level-ups, as scene 10's notice says.
            .AddLevel(35, 0, "会合が解禁されました" & vbCrLf &
                "マナとお金を消費して、ギルド影響力を増やせますが、最大値を増やすことはできません" & vbCrLf &
                "コマンド仕事→会合で実行できます", 12)


            ' Scene 12 explains the fame ceiling. The closing notice says building certain
            ' structures can raise it, which ties it to the building unlock scenes (94 to 130).
            .AddLevel(12, 0, "知名度の上限", 1)
            .AddLevel(12, 7, "だいぶ知名度も上がってきたね", 2)
            .AddLevel(12, 8, "そうね。この宿屋を指名してきてくれる人も増えたわ" & vbCrLf &
                "この調子でどんどん知名度を上げていくわよ", 3)
            .AddLevel(12, 7, "うん、がんばろうね", 4)
            .AddLevel(12, 1, "……うーん", 5)
            .AddLevel(12, 7, "どうしたんですかオーナー", 6)
            .AddLevel(12, 1, "まだ大丈夫だとは思うんだけど、このままだと知名度は頭打ちになるだろうな", 7)
            .AddLevel(12, 7, "どうしてですか？" & vbCrLf &
                "順調ですよ", 8)
            .AddLevel(12, 1, "宿屋の知名度なんてたかが知れているからね" & vbCrLf &
                "せいぜい隣の都市くらいまでだよ", 9)
            .AddLevel(12, 8, "まあそうね" & vbCrLf &
                "私が知ってる一番遠い宿屋って、隣の隣の街だもん" & vbCrLf &
                "都市の宿屋なんてうわさでしか聞いたことないわ", 10)
            .AddLevel(12, 1, "街を出たことがない人ならそれが普通だよ" & vbCrLf &
                "だから宿屋の知名度を上げるには、それ以上に街の知名度を上げないといけない", 11)
            .AddLevel(12, 7, "方法はあるんですね", 12)
            .AddLevel(12, 1, "都市に行くと、無駄にでかい建物があったりするんだけど、それが答えだよ", 13)
            .AddLevel(12, 8, "そういえば、お土産に訳の分からない建物が描かれた絵をもらったことがあるわ", 14)
            .AddLevel(12, 1, "人が話題にする建物を作ることで、お土産になったりして、知名度を上げるんだ" & vbCrLf &
                "都市や街の知名度が上がることで、そこにある有名な宿屋として知名度を上げるわけ", 15)
            .AddLevel(12, 7, "じゃあ、この街にもそういうものが必要ということですね", 16)
            .AddLevel(12, 1, "そうだね" & vbCrLf &
                "だけどそういうのは住民には不必要なもので、理解されないから、建設は大変なんだよ", 17)

            .AddLevel(12, 0, "知名度が上がらなくなった場合、建物を設置すると上限がアップすることがあります", 18)


            ' Gorgeous rooms are said to be placed only on floor 10 or above. Under the 3/6/9/12
            ' limits in scenes 33 and 154 to 156, that floor only exists once the 12-floor permit
            ' has been granted.
            .AddLevel(29, 0, "ゴージャスな部屋", 1)
            .AddLevel(29, 17, "これはまた、すごい部屋ですね", 2)
            .AddLevel(29, 1, "わかるかい？" & vbCrLf &
                "ほとんどの人には、ただのよくある多少良い部屋くらいにしか見えないんだけど", 3)
            .AddLevel(29, 17, "私も商会に勤めていたので、何かすごい部屋ということがわかるくらいです" & vbCrLf &
                "材料とか値段は全く見当がつきません", 4)
            .AddLevel(29, 1, "都市ラグズでしか手に入らない、それも貴重な材料が使ってあるんだ" & vbCrLf &
                "この部屋は分かる人しか泊まれない部屋にする予定だからね" & vbCrLf &
                "さらに10階以上にしか設置しないで、よりプレミアム感をだすんだ", 5)
            .AddLevel(29, 17, "となると、貴族や神官、商人ぐらいしか泊まれませんね", 6)

            .AddLevel(29, 0, "ゴージャスで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "ゴージャスで普通の部屋、ゴージャスで上質な部屋を利用する客の職種は変わりません", 7)


            ' Scene 36 gives the winter festival rules. It lasts 30 days each winter, with the
            ' royal festival in odd years and the guild festival in even years.
            .AddLevel(36, 0, "感謝祭", 1)
            ' Scene 36's speaker 1 says the festival is funded by a royal subsidy that the guilds
            ' applied for. The subsidy is dialogue only.
            .AddLevel(36, 8, "王国感謝祭？　噂には聞いたことがあるけど、この街でも開催するの？", 2)
            .AddLevel(36, 1, "王国の一部地域を除いて、冬の３０日間は開催されるんだけど", 3)
            .AddLevel(36, 7, "ここペンタインはその一部地域だったんですか" & vbCrLf &
                "ショックです", 4)
            .AddLevel(36, 8, "若い人は出て行って、店がなくなっていく過疎化したこの街では人もお金もなかったのね" & vbCrLf &
                "少し良くなってきたとはいえ、よく開催できたわね", 5)
            .AddLevel(36, 1, "王国に申請することで補助金がもらえるんだよ" & vbCrLf &
                "面倒な書類をいっぱい書かないといけないけどね" & vbCrLf &
                "その辺はギルドの人たちが頑張ったよ", 6)
            .AddLevel(36, 7, "じゃあ、これからは毎年、王国感謝祭が開催されるんですね", 7)
            .AddLevel(36, 1, "それはちがうんだ" & vbCrLf &
                "今年は王国感謝祭だけど、来年の冬はギルド感謝祭になる", 8)
            .AddLevel(36, 8, "交互に開催するってこと？", 9)
            .AddLevel(36, 1, "そう、一般の人にはどちらも同じお祭りなんだけど、王国感謝祭は店の経験値が二倍になる" & vbCrLf &
                "ギルド感謝祭は、店の影響力が二倍になるんだ", 10)
            .AddLevel(36, 8, "王国感謝祭のときは、レベルを上げたい店と契約しておいて、" & vbCrLf &
                "ギルド感謝祭のときは、影響力を増やしたいギルドの店と契約するといいのね", 11)

            ' The royal festival doubles shop experience, and the guild festival doubles shop
            ' influence. Scene 38 later gives a level-band festival the same effect as the royal
            ' one.
            .AddLevel(36, 0, "毎年、冬の間はお祭りが開催されます" & vbCrLf &
                "奇数年は王国感謝祭、偶数年はギルド感謝祭です" & vbCrLf &
                "王国感謝祭は店に経験値、ギルド感謝祭は店の影響力が二倍になります", 12)


            ' Scene 37 adds the random festivals, one per guild, each lasting 10 days outside
            ' winter and doubling influence for shops of that guild.
            .AddLevel(37, 0, "地域の祭り　１", 1)
            ' Scene 37 opens just after a royal festival and scene 39 just after a guild festival,
            ' which fits the alternation set out in scene 36.
            .AddLevel(37, 7, "王国感謝祭、終わっちゃったね", 2)
            .AddLevel(37, 8, "次の冬は、ギルド感謝祭ね" & vbCrLf &
                "お祭りが待ち遠しいわ", 3)
            .AddLevel(37, 7, "本当にね" & vbCrLf &
                "いままでお祭りなんて行ったことなかったけど、楽しかったね" & vbCrLf &
                "あー、早く冬が来ないかな", 4)
            .AddLevel(37, 1, "そんな君たちに朗報だよ" & vbCrLf &
                "冬以外の季節にランダムでお祭りが開催されるようになったよ", 5)
            .AddLevel(37, 8, "どんなお祭りなの？", 6)
            .AddLevel(37, 1, "商人祭り、職人祭り、冒険者祭り、生産者祭りの四つだね" & vbCrLf &
                "開催期間は１０日間で、どれが、いつ開催するかわからないお祭りだよ", 7)
            .AddLevel(37, 7, "ギルドと同じ名前ということは、そのお祭りを開催中、所属している店には何か効果があるんですね", 8)
            .AddLevel(37, 1, "そう、影響力が二倍になるよ" & vbCrLf &
                "特定のギルドを対象にしたギルド感謝祭だね", 9)
            .AddLevel(37, 8, "商人祭りのときに、商人ギルド所属の店と契約していたら、その店のギルド影響力が二倍になるのね", 10)

            .AddLevel(37, 0, "ランダムでお祭りが発生します" & vbCrLf &
                "期間は１０日間です", 11)


            ' Scene 39 adds the shop-size festivals, which apply 1.5 times both influence and
            ' experience and raise the chance of a festival.
            .AddLevel(39, 0, "地域の祭り　2", 1)
            ' Scene 39's dialogue title uses a full-width space and a half-width 2, while scene
            ' 37's uses a full-width 1. A search for these titles has to allow for both forms.
            .AddLevel(39, 7, "ギルド感謝祭も無事に終わったね", 2)
            .AddLevel(39, 8, "そうね" & vbCrLf &
                "でも去年の王国感謝祭と違いは判らなかったわ", 3)
            .AddLevel(39, 1, "店をしている人以外には関係ないからね" & vbCrLf &
                "純粋に祭りを楽しめばいいんだよ", 4)
            .AddLevel(39, 8, "まあ、そうよね" & vbCrLf &
                "ところで、オーナーが手に持っている書類は何？", 5)
            .AddLevel(39, 1, "祭りの追加書類だよ" & vbCrLf &
                "今年から小型店祭り、中型店祭り、大型店祭りが発生するよ", 6)
            .AddLevel(39, 7, "ギルドは関係なく、貸店舗の大きさで祭りに参加できるんですね", 7)
            .AddLevel(39, 1, "小型店には小型店の、中型店には中型店の、大型店には大型店の悩みがあるからね" & vbCrLf &
                "大きさで集まって会合を開いていたら、このメンバーで祭りを開催したいって相談されていたんだ", 8)
            .AddLevel(39, 8, "祭りに参加する店にとってはどういうメリットがあるの？", 9)
            ' For example, a shop that would gain 10 influence and 10 experience gains 15 of each
            ' while its size's festival runs.
            .AddLevel(39, 1, "ギルド影響力と経験値が１．５倍になる", 10)
            .AddLevel(39, 8, "１．５倍だけど、ギルド影響力と経験値の両方に効果があるのはおいしいわね", 11)
            .AddLevel(39, 1, "それと少しだけど、祭りが発生する確率がアップする", 12)
            .AddLevel(39, 7, "お祭りが増えるのはうれしいな", 13)

            .AddLevel(39, 0, "小型店祭り、中型店祭り、大型店祭りが追加されます" & vbCrLf &
                "祭り開催中、貸店舗の大きさが同じなら、ギルド影響力と経験値が１．５倍になります", 14)


            ' Scene 96 uses speakers 16 and 1. Speaker 1 says the gate will stand in a square
            ' rather than at the town entrance.
            .AddLevel(96, 0, "勝利の門", 1)
            .AddLevel(96, 16, "これは街の入り口に建設するんですか", 2)
            .AddLevel(96, 1, "いや、どこかの広場に建設する予定だよ", 3)
            .AddLevel(96, 16, "えっと、これは門ですよね", 4)
            .AddLevel(96, 1, "そうなんだけど、これは冒険者が、十五カ所のエリアを踏破した記念に建設するんだ", 5)
            .AddLevel(96, 16, "記念碑なのですね", 6)
            .AddLevel(96, 1, "そうそう、なんで門なのかというと、オベリスクや塔と違う様式にしたかっただけなんだけどね", 7)
            .AddLevel(96, 16, "これができると、名所になって、冒険者が集まってきそうです", 8)
            .AddLevel(96, 1, "街の知名度にも貢献すると思うよ", 9)

            .AddLevel(96, 0, "勝利の門を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 98 has no speaker 1. Speakers 8 and 7 alternate across orders 2 to 6.
            .AddLevel(98, 0, "塔", 1)
            .AddLevel(98, 8, "また逮捕者が出たの？", 2)
            .AddLevel(98, 7, "そうみたい" & vbCrLf &
                "どうして高いところに上りたいのかな？", 3)
            .AddLevel(98, 8, "ほんとよね、オベリスクの記念碑ってつるつるに磨かれているのに", 4)
            .AddLevel(98, 7, "高いところが好きな人が多いのかな？", 5)
            .AddLevel(98, 8, "安全なら好きな人も多いんじゃない" & vbCrLf &
                "オーナーも街から船着き場を一望できる建物があったら名所になるっていってたし", 6)

            .AddLevel(98, 0, "塔を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 41 is spoken mostly by speaker 1, who gives vegetables and milk as this city's
            ' goods at order 2 and again at order 7.
            .AddLevel(41, 0, "都市メリルフェア", 1)
            .AddLevel(41, 1, "メリルフェアは表街道、裏街道の南の終点で、もともと王都ロンデリアへの食料供給のために作られた都市だったんだよ" & vbCrLf &
                "特産は野菜とミルク", 2)
            .AddLevel(41, 7, "メリルフェア産の野菜っておいしいけど高いんだよね", 3)
            .AddLevel(41, 8, "ほんとよね" & vbCrLf &
                "なんであんなにおいしいのかしら", 4)
            .AddLevel(41, 1, "王国が東に拡大するとそちらでも食料を作るようになってライバルが増えたから、量から質に転換したんだよ" & vbCrLf &
                "いまではおいしい料理店がたくさんあって、美食の都なんて呼ばれてるよ", 5)
            .AddLevel(41, 7, "美食の都！" & vbCrLf &
                "いつか行ってみたいです", 6)
            .AddLevel(41, 1, "あと野菜だけじゃなくて、乳牛も育てていて、ミルクもおいしいんだ" & vbCrLf &
                "いままではここまで運べなかったけど、平底船ができたから、都市提携を結べば供給されるようになるよ", 7)

            .AddLevel(41, 0, "都市メリルフェアに投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 40 describes the city as the northern end of both roads. Its goods, chicken
            ' and seasonings, are named at order 2 by speaker 1.
            .AddLevel(40, 0, "都市ブラニッジ", 1)
            .AddLevel(40, 1, "ブラニッジは北方の玄関口にあたる都市で、南北の物流拠点として発展しました" & vbCrLf &
                "表街道、裏街道の北の終点になります" & vbCrLf &
                "特産は鶏肉と調味料です", 2)
            .AddLevel(40, 8, "観光案内のような文章だけど、勉強になるわ", 3)
            .AddLevel(40, 7, "ブラニッジと友好都市になると鶏肉が流通するのですね", 4)
            .AddLevel(40, 8, "調味料というのが気になるわ" & vbCrLf &
                "このあたりじゃ、ほぼ塩だけだから", 5)
            .AddLevel(40, 7, "売っているけど高くて買えないんだよね", 6)
            .AddLevel(40, 1, "友好都市になるには時間がかかるから、特産品が流通するのはもうしばらく後かな", 7)

            .AddLevel(40, 0, "都市ブラニッジへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 58 has speaker 1 describe the kingdom's centre as once forest, with rice first
            ' grown here twenty years ago.
            .AddLevel(58, 0, "都市レディクス", 1)
            .AddLevel(58, 1, "昔はレディクスから北はほぼ森なんだよ", 2)
            .AddLevel(58, 8, "王国の中央は森だったってこと？", 3)
            .AddLevel(58, 1, "簡単に言えば、そういうこと" & vbCrLf &
                "それを切り開いて村を作り、人が集まって街になり、それが発展して都市になったんだ", 4)
            .AddLevel(58, 8, "レディクスって言ったら香辛料よね" & vbCrLf &
                "あのピリッとしたのが有名でしょ", 5)
            .AddLevel(58, 1, "あの香辛料があったからレディクスは昔から有名で人が集まり、都市になったともいえるね" & vbCrLf &
                "そのせいで、昔は人が増えて食料に困ったんだけどね", 6)
            .AddLevel(58, 8, "それで米の栽培をしたのね" & vbCrLf &
                "確かこの国で初めて栽培に成功したのよね", 7)
            .AddLevel(58, 1, "米はアロイス王国の特産品で、この国でも栽培したんだけど、うまくいっていなかったんだ" & vbCrLf &
                "２０年前にレディクスで栽培に成功して、ここから東の都市は米が普及するようになったんだよ", 8)

            .AddLevel(58, 0, "都市レディクスへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 21 uses speakers 1 and 17. The night-glowing plant that speaker 17 holds
            ' becomes the room's feature, and speaker 1 names craftsmen, priests and knights as
            ' the guests.
            .AddLevel(21, 0, "シックな部屋", 1)
            .AddLevel(21, 1, "うーん、いいデザインが思いつかないなあ", 2)
            .AddLevel(21, 17, "何を悩んでいるんですか？", 3)
            .AddLevel(21, 1, "頑丈な部屋だと物足りないから、粋な部屋が欲しいという要望があってね" & vbCrLf &
                "壁を白、床を白と黒を交互に並べることで行けると思うだけど、ワンポイント何か欲しいんだよね" & vbCrLf &
                "おや、君が持っているのは何かな？", 4)
            .AddLevel(21, 17, "これですか？" & vbCrLf &
                "綺麗だったので、夜光草を並べたものですよ", 5)
            .AddLevel(21, 1, "いいね、それ！　これをワンポイントに使うとしよう" & vbCrLf &
                "これなら職人や神官、騎士も喜ぶだろう", 6)

            .AddLevel(21, 0, "シックで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "シックで普通の部屋、シックで上質な部屋を利用する客の職種は変わりません", 7)


            .AddLevel(49, 0, "都市ローエタ", 1)
            .AddLevel(49, 17, "ローエタってあまり印象にないんですよね" & vbCrLf &
                "商会にいたころ、何度か通った記憶はあるんですが", 2)
            .AddLevel(49, 1, "北にラグズがあって、南にはエシロンがあるから通過点にある都市という印象が強いね" & vbCrLf &
                "何とか埋もれないように商品作物として、砂糖の生産に成功したんだよ", 3)
            .AddLevel(49, 17, "砂糖ですか？" & vbCrLf &
                "私が行ったときはなかったように思います", 4)
            .AddLevel(49, 1, "成功したのはここ数年だね" & vbCrLf &
                "研究自体はだいぶ前からしていたみたいだけど、なかなか結果が出なかったみたいだ", 5)
            .AddLevel(49, 17, "そうだったんですね" & vbCrLf &
                "牛肉料理があったのは思い出したんですが、砂糖は記憶になかったもので", 6)
            .AddLevel(49, 1, "どの都市も生き残るのに必死なんだよ" & vbCrLf &
                "商人が訪れない都市なんて、寂れていくしかないからね", 7)

            .AddLevel(49, 0, "都市ローエタへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            .AddLevel(67, 0, "都市ユーバル", 1)
            .AddLevel(67, 17, "山と森に囲まれた都市です", 2)
            .AddLevel(67, 2, "私も行ったことあるけど、冒険者が多かったわ", 3)
            .AddLevel(67, 17, "樹海を探索して得られる素材がいい値段で売れるからですね" & vbCrLf &
                "勤めていた商会でも買取をしていました", 4)
            .AddLevel(67, 2, "食事が焼いた豚肉に砂糖をかけただけだったのには驚いたわ", 5)
            .AddLevel(67, 17, "特産がそれで、豊富にあるのがそれだけだからですね", 6)
            .AddLevel(67, 2, "でも固い豚肉が柔らかくなったのは驚いたわ", 7)

            .AddLevel(67, 0, "都市ユーバルへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 150 has only five orders and no closing notice. Speaker 1 adds that a fast
            ' ship is needed as well as a dish.
            .AddLevel(150, 0, "ソールズの美食家", 1)
            .AddLevel(150, 2, "リュリールの東には都市ソールズがあるけど" & vbCrLf &
                "あそこは投資を受け付けていないのよね", 2)
            .AddLevel(150, 1, "正確にはある条件を満たせば投資できますけどね", 3)
            .AddLevel(150, 2, "だけど、その条件が今まで食べたことない料理で、領主を満足させたらだからね" & vbCrLf &
                "今までどれだけの商人がその壁に阻まれてきたことか" & vbCrLf &
                "ソールズの美食家の名は伊達じゃないわ", 4)
            .AddLevel(150, 1, "料理もそうですけど、長い距離をすばやく移動できる船も必要ですからね", 5)


            ' Scene 50 has speakers 1 and 2 quizzing each other. Speaker 8 ties it at order 9 to
            ' the dish that satisfied the lord.
            .AddLevel(50, 0, "都市ソールズ", 1)
            .AddLevel(50, 1, "大草原にできた都市ソールズ" & vbCrLf &
                "都市メリルフェアに変わって食料の一大生産地になり、いまだにその地位は健在です", 2)
            .AddLevel(50, 2, "大変よくできました" & vbCrLf &
                "では特徴といえば？", 3)
            .AddLevel(50, 1, "王国中央南部から南東地域の中心都市で冒険者が非常に多く治安が悪いです", 4)
            .AddLevel(50, 2, "正解" & vbCrLf &
                "では特産品は？", 5)
            .AddLevel(50, 1, "野菜、ミルク、小麦です", 6)
            .AddLevel(50, 8, "何やってるの？", 7)
            .AddLevel(50, 7, "たまに遊びに来て、ああやってクイズを出しあってるんだよね" & vbCrLf &
                "学生のころからやってたみたい", 8)
            .AddLevel(50, 8, "『トンカツ』で領主を満足させて、投資できるようになったから勉強しているのかしら", 9)

            .AddLevel(50, 0, "都市ソールズへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 10)


            ' Scene 148 says a fully explored area (100%) resets and grows harder. The notice says
            ' each full clear lengthens exploration time.
            .AddLevel(148, 0, "踏破", 1)
            ' Scene 148 uses speakers 1 and 7, and the area it names is the one that scene 17
            ' describes as the town's own.
            .AddLevel(148, 1, "エリア『木漏れ日の森』を踏破したようだね", 2)
            .AddLevel(148, 7, "エリアを100％にすることを踏破というんですよね" & vbCrLf &
                "踏破したらエリアは探索できないんですか？", 3)
            .AddLevel(148, 1, "エリアは踏破されると、初期化されるんだ", 4)
            .AddLevel(148, 7, "ということは、アイテムも復活する", 5)
            .AddLevel(148, 1, "そういうこと" & vbCrLf &
                "だけど、難易度が上がるから、冒険者の危険度が上がる", 6)
            .AddLevel(148, 7, "じゃあ、探索にかかる時間が増えるんですね", 7)
            .AddLevel(148, 1, "そうだね" & vbCrLf &
                "その分、アイテムを入手できる確率が増えるはず", 8)

            .AddLevel(148, 0, "エリアを踏破するたびに、探索期間が増えます", 9)


            ' Scene 153 sets level 15 as the point where a shop may found a new one. The dialogue
            ' adds that further conditions may apply.
            .AddLevel(153, 0, "店の独立", 1)
            .AddLevel(153, 2, "ついに店の従業員が独立して、新しい店を設立したね", 2)
            ' Level 15 falls in the 11 to 20 band used by scenes 38 and 151.
            .AddLevel(153, 1, "元の店のレベルが15になったので独立ですね", 3)
            .AddLevel(153, 7, "あの、喜んでますけど、元の店からしたら従業員に独立されたら困るのでは？", 4)
            .AddLevel(153, 2, "確かにそう思うよね" & vbCrLf &
                "従業員が独立するとき、元の店は新しく設立する店の売り上げの一部を一定期間貰えるのよ", 5)
            .AddLevel(153, 7, "そのお金で元の店は新人教育したりするんですね" & vbCrLf &
                "でもライバルが増えるから大変なのでは", 6)
            .AddLevel(153, 1, "独立する理由は、いろいろあるけど、元の店だけだと客をさばききれないからが多いんだ", 7)
            .AddLevel(153, 7, "需要に供給が追い付いていない", 8)
            .AddLevel(153, 2, "そういうこと" & vbCrLf &
                "ほかには元の店と少し違うことをしたいとかね" & vbCrLf &
                "複数の店の従業員が一緒になって新しい店を設立するなんてのもあるわ", 9)
            .AddLevel(153, 7, "じゃあ、いろいろな店をレベル15以上にするといいんですね", 10)
            .AddLevel(153, 2, "それプラス、条件が必要だったりするんだけどね", 11)

            .AddLevel(153, 0, "店のレベルが15になると、新しい店を設立することがあります", 12)


            ' Scene 152 says new shops appear once conditions are met, and that one shop may need
            ' several conditions.
            .AddLevel(152, 0, "店の設立", 1)
            ' Scene 152 says four shops were founded through school contacts. Research, new
            ' dishes, cleared areas and partnerships are listed as founding conditions, in
            ' dialogue only.
            .AddLevel(152, 1, "学院の伝手で４つの店を設立できました", 2)
            .AddLevel(152, 2, "この短い時間でよくやったね", 3)
            .AddLevel(152, 1, "ほかにも手紙を出しているので、何か条件を満たせば設立してくれるそうです", 4)
            .AddLevel(152, 2, "条件？", 5)
            .AddLevel(152, 1, "エリアの踏破数や新しい料理、アイテム研究、都市提携などですね" & vbCrLf &
                "それ以外にも、住民が増えれば商売したいといっている人もいました", 6)
            .AddLevel(152, 2, "自分が店を設立して成功できるか見極めているんだね" & vbCrLf &
                "君の手紙だけですぐに設立してこないなんてしっかりしているな", 7)
            .AddLevel(152, 1, "だからこそ、設立してくれれば、間違いなく成功しますよ", 8)

            .AddLevel(152, 0, "条件を満たすと店を設立します" & vbCrLf &
                "設立の条件は一つだけでなく、複数の場合があります", 9)


            ' Scene 38 adds the shop-level festivals and says no further festival types come after
            ' these.
            .AddLevel(38, 0, "地域の祭り　3", 1)
            ' Scene 38 opens with speaker 1 back from a guild meeting, and speakers 7 and 8 guess
            ' that more festivals are coming.
            .AddLevel(38, 1, "ただいまー、うっぷ", 2)
            .AddLevel(38, 7, "おかえりなさい" & vbCrLf &
                "うっ、お酒臭い", 3)
            .AddLevel(38, 8, "はい、水", 4)
            .AddLevel(38, 1, "ごくごく、ふー、ありがとう", 5)
            .AddLevel(38, 7, "また祭りが増えるんですか？" & vbCrLf &
                "増えるんですね？", 6)
            .AddLevel(38, 1, "この時期の会合に参加したら、そう思うよね" & vbCrLf &
                "その通りなんだけど" & vbCrLf &
                "新規店祭り、中堅店祭り、老舗店祭りが追加だよ", 7)
            .AddLevel(38, 8, "新規とか、中堅とか、老舗とか、どういう基準なのかしら？", 8)
            ' The bands are level 10 or below, 11 to 20, and 21 or above. Together they cover
            ' every level with no gap or overlap, so a level-10 shop counts as new and a level-11
            ' shop as mid-tier. Scene 151 uses the same bands.
            .AddLevel(38, 1, "これは店のレベルだね" & vbCrLf &
                "新規はレベル10以下、中堅はレベル11から20、老舗はレベル21以上になる" & vbCrLf &
                "開催中は店の経験値が二倍", 9)
            .AddLevel(38, 8, "王国感謝祭と同じ効果ね", 10)
            .AddLevel(38, 7, "また祭りが増えるということは、発生確率がアップしますか？", 11)
            .AddLevel(38, 1, "もちろん、さらに確率がアップするよ" & vbCrLf &
                "だけど、もうこれ以上は祭りは増えないけどね", 12)

            .AddLevel(38, 0, "新規店祭り、中堅店祭り、老舗店祭りが追加されます" & vbCrLf &
                "新規はレベル10以下、中堅はレベル11から20、老舗はレベル21以上です" & vbCrLf &
                "祭り開催中、経験値が２倍になります", 13)


            ' Scenes 154, 155 and 156 are the height permits in steps of three floors. Each closes
            ' with the same two-row proposal notice.
            .AddLevel(154, 0, "建物の６階まで増築許可", 1)
            .AddLevel(154, 8, "いつの間にか二階建て、三階建ての建物も増えてきたわね", 2)
            .AddLevel(154, 1, "人口が増えても、街中に建物が建てられる土地は限られているからね", 3)
            .AddLevel(154, 7, "最近は野宿している人も増えているようです", 4)
            .AddLevel(154, 8, "住むところもないし、家賃も高いから、そういう人もいるわね", 5)
            .AddLevel(154, 1, "３階制限があるから、これ以上高層にもできないんだよね" & vbCrLf &
                "さすがにこの制限を緩和しないといけないな", 6)

            .AddLevel(154, 0, "建物の６階まで増築許可を提案できます" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 155 says inns extend late because they cannot borrow, which is the rule stated
            ' in scene 4.
            .AddLevel(155, 0, "建物の９階まで増築許可", 1)
            .AddLevel(155, 7, "うわー、ここからの眺めはいいですね", 2)
            .AddLevel(155, 8, "ほんとよね" & vbCrLf &
                "だけど、いくつも同じ高さの建物があるのね", 3)
            .AddLevel(155, 1, "高さ制限が６階になったのは結構前だからね" & vbCrLf &
                "借金ができない宿屋は、利益が十分に出てから増築するから、遅くなるんだ", 4)
            .AddLevel(155, 8, "借金して、一番最初に６階建ての建物を建てた人とかいたわね" & vbCrLf &
                "いまでは街一番の有名な建物になっているみたい", 5)
            .AddLevel(155, 7, "そうそう、それを真似して建物を建てたけど失敗して、借金で大変になった人もいるみたい", 6)

            .AddLevel(155, 0, "建物の９階まで増築許可を提案できます" & vbCrLf &
                "コマンド仕事→提案から実行できます", 7)


            ' Scene 156 ties the 12-floor permit to older guests struggling with stairs. Speaker 1
            ' proposes the elevator at order 10.
            .AddLevel(156, 0, "建物の１２階まで増築許可", 1)
            .AddLevel(156, 1, "うーん", 2)
            .AddLevel(156, 7, "何を悩んでいるんですか？", 3)
            .AddLevel(156, 1, "高層階の宿屋が増えてきたし、他とは違うものが欲しいと思ってね" & vbCrLf &
                "何かヒントを探していたんだ" & vbCrLf &
                "君たちは何かあるかい？", 4)
            .AddLevel(156, 7, "そういわれても", 5)
            .AddLevel(156, 8, "ねえ、ただ仕事をしているだけだし", 6)
            .AddLevel(156, 1, "じゃあ、仕事をしていて不便とか、大変だと感じたことは？", 7)
            .AddLevel(156, 7, "それなら、ご老人を高い階層の部屋に案内するのは大変ですね" & vbCrLf &
                "荷物を持って上がるのは大変ですし、階段で転ばないように気を付けています", 8)
            .AddLevel(156, 8, "高齢者ほど高層の部屋を希望するのよね" & vbCrLf &
                "階段を登るの大変だから低層の部屋を進めているんだけど", 9)
            .AddLevel(156, 1, "最近、『魔導エレベータ』を開発したんだけど、それを導入してみようか", 10)

            .AddLevel(156, 0, "建物の１２階まで増築許可を提案できます" & vbCrLf &
                "コマンド仕事→提案から実行できます", 11)


            ' Scene 151 raises maximum guild influence on level-up by band: 5 at level 10 or
            ' below, 10 at levels 11 to 20, and 20 at level 21 or above. These are the same bands
            ' as the festivals in scene 38.
            .AddLevel(151, 0, "店のレベルアップ２", 1)
            ' Scene 151 opens with the first shop reaching level 11, the lowest level of the
            ' middle band.
            .AddLevel(151, 1, "ついにレベルが11になった店が出てきたか", 2)
            .AddLevel(151, 8, "レベル11になると何かいいことがあるの", 3)
            .AddLevel(151, 1, "最大ギルド影響力が増えるんだ" & vbCrLf &
                "レベル10以下は5で、レベル11から20は10" & vbCrLf &
                "そしてレベル21以上は20増える", 4)
            .AddLevel(151, 8, "でもレベルが上がるほど、レベルアップに必要な経験値は増えるんでしょ" & vbCrLf &
                "だったらレベルが低い店を優先したほうがいいんじゃない", 5)
            ' Shops that match their preferred store gain more experience, according to this line.
            ' That rule is stated only here.
            .AddLevel(151, 1, "それもいい方法だね" & vbCrLf &
                "だけど、店には希望店舗があるし、それにできるだけ合致している店のほうが経験値も入るんだ", 6)
            .AddLevel(151, 8, "希望店舗に合致している店を優先したほうがいいのね", 7)


            ' Scenes 157 and 158 are the two town enlargements. The first doubles the town's
            ' length and width, and the second doubles them again.
            .AddLevel(157, 0, "第一次街拡張", 1)
            .AddLevel(157, 7, "建物の高さが６階までになって、一時的には住居不足が解決したけど", 2)
            .AddLevel(157, 8, "最近、また野宿している人が増えてきたわね", 3)
            .AddLevel(157, 1, "移住してくる人が多いから、どうしても足りないんだな" & vbCrLf &
                "抜本的な対策をとらないと、王都みたいに治安が悪く危険なスラムができてしまう", 4)
            .AddLevel(157, 8, "何かいい方法があるの？", 5)
            .AddLevel(157, 1, "街を拡張するのさ" & vbCrLf &
                "そうだな、縦横を今の倍にすれば問題ないはずだ", 6)
            .AddLevel(157, 7, "城壁を新しく作るんですか" & vbCrLf &
                "時間とお金がかかりそうですけど", 7)
            .AddLevel(157, 1, "いやその方法だと間に合わないから、土魔法使いに頼んで作ってもらう" & vbCrLf &
                "ものすごい金額と王家に伝手がないとできない方法だけど、今のこの街の勢いなら可能なはずだ", 8)

            .AddLevel(157, 0, "第一次街拡張を提案できます" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 158 introduces an index of rent movement invented by speaker 1. The index and
            ' its chart are dialogue only, and no figure is passed for them.
            .AddLevel(158, 0, "第二次街拡張", 1)
            .AddLevel(158, 1, "よし！　さらに街を拡張しよう", 2)
            .AddLevel(158, 7, "えっ、この前拡張したばかりですよ", 3)
            .AddLevel(158, 8, "そうよ、まだ建物が立っていない場所も結構あるわ", 4)
            .AddLevel(158, 1, "毎日家賃の値段を記録していたんだけど、ここのところR値が上がりだしているんだ", 5)
            .AddLevel(158, 7, "R値？", 6)
            .AddLevel(158, 1, "僕が考えた指標で家賃の値動きを把握するための数値だよ" & vbCrLf &
                "ほらこれを見てごらん", 7)
            .AddLevel(158, 8, "線が上がったり下がったりしてるわ", 8)
            .AddLevel(158, 7, "右の端は徐々に上がっていますね", 9)
            .AddLevel(158, 1, "これは季節の推移だけど、このままだとこの前みたいに住居が足りなくて野宿する人が増えるよ" & vbCrLf &
                "だからその前に手を打っておきたいんだ", 10)
            .AddLevel(158, 7, "この前みたいに土魔法使いに頼んで一気に拡張しないんですか？", 11)
            ' For example, if the first enlargement takes a side from 1 to 2 units, the second
            ' takes it from 2 to 4, which is why this one is said to need more time.
            .AddLevel(158, 1, "縦横二倍程度の拡張だから、土魔法ついに一気にやってもらったけど、今度はさらに二倍だからね" & vbCrLf &
                "さすがに王家の土魔法使いでもこの長さは時間をかけないと無理だよ", 12)
            .AddLevel(158, 8, "だから早めに拡張をするのね", 13)

            .AddLevel(158, 0, "第二次街拡張を提案できます" & vbCrLf &
                "コマンド仕事→提案から実行できます", 14)


            ' Scene 160 has no closing notice. It ends on speaker 2 alone after the speaker-0
            ' scene change at order 7.
            .AddLevel(160, 0, "ソールズの美食家２", 1)
            .AddLevel(160, 2, "くんくん、なんだかいい匂いがするな", 2)
            .AddLevel(160, 1, "ソールズの美食家に出す料理にかけるソースですよ" & vbCrLf &
                "やっと調味料が納得できる味になりました", 3)
            .AddLevel(160, 2, "ソース？　このドロッとした黒い液体のことか" & vbCrLf &
                "大量の油に、謎の粉と液体" & vbCrLf &
                "そしてメイン食材は豚肉？", 4)
            .AddLevel(160, 1, "そうです" & vbCrLf &
                "豚肉と調味料、それとあと二つの食材で、新しい料理を開発する予定です", 5)
            .AddLevel(160, 2, "どんな料理かたのしみだ", 6)
            ' The speaker-0 line marks a change of place, and speaker 2's reflection on the way
            ' home follows at order 8.
            .AddLevel(160, 0, "帰り道", 7)
            .AddLevel(160, 2, "良くいろいろな料理を開発できるな" & vbCrLf &
                "学院時代、ダンジョンで行方不明になったと聞いたが、まさか……噂は本当だったのか", 8)


            ' Scene 91 has speaker 10 credit the engine of id 89 and the chainsaw of id 90, so its
            ' text assumes both.
            .AddLevel(91, 0, "魔導エレベータ", 1)
            .AddLevel(91, 7, "だんだん上の階層へ行くのがつらくなってきたよ", 2)
            .AddLevel(91, 8, "９階まで階段を登るのはつらいし、時間もかかるわ", 3)
            .AddLevel(91, 10, "そうだろうと思って考えてみました" & vbCrLf &
                "名付けて、動く部屋、です", 4)
            .AddLevel(91, 8, "箱が上下に動くの？", 5)
            .AddLevel(91, 10, "そうです" & vbCrLf &
                "オーナーが開発した魔導推力エンジンと魔導チェーンソーからヒントを得て考えました", 6)
            .AddLevel(91, 7, "すごい、これなら階段を登らなくて済むね", 7)

            .AddLevel(91, 0, "魔導エレベータの開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 51 uses speakers 18 and 1. Speaker 1 names the rice, fish and seafood dish,
            ' which is story text only.
            .AddLevel(51, 0, "都市ロクミオ", 1)
            .AddLevel(51, 18, "ロクミオって、川の魚と海の魚が食べられるのよね", 2)
            .AddLevel(51, 1, "あそこは汽水域が広いですからね" & vbCrLf &
                "入り江が内陸の深くまで伸びていて、そこに河がつながっている不思議な地形になっています" & vbCrLf &
                "これ前にも話しましたよね", 3)
            .AddLevel(51, 18, "そうだっけ？" & vbCrLf &
                "冒険者は常に警戒しながら話をしているから、あんまり覚えていないんだよ", 4)
            .AddLevel(51, 1, "ふつうは警戒しているときは、話をしないものですよ", 5)
            .AddLevel(51, 18, "あそこで食べた、米と魚と海産物を炒めた料理はおいしかったな", 6)
            .AddLevel(51, 1, "パエリアですね" & vbCrLf &
                "あれは米と新鮮な魚と海産物があったら、ここでも作れますね", 7)

            .AddLevel(51, 0, "都市ロクミオへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 54 says the city grew from a village into the sea gateway within ten years, a
            ' story figure with no value passed.
            .AddLevel(54, 0, "都市コンマイン", 1)
            .AddLevel(54, 1, "１０年前までは何もない南国のひなびた村だったんだけど、" & vbCrLf &
                "コンマインはいつの間にか王国の海の玄関口になったんだよ", 2)
            .AddLevel(54, 19, "いまは立派な桟橋があるでござるよ" & vbCrLf &
                "他国から訪れる者はまずここに降り立つでござる", 3)
            .AddLevel(54, 1, "旅行者だけじゃなく、商人も多く訪れるコンマインは香辛料の取り扱いが多いんだよ", 4)
            .AddLevel(54, 19, "そういえば、果物と海産物と香辛料の料理は不思議な味でござったな", 5)
            .AddLevel(54, 1, "甘いのと酸っぱいのが混じった料理は王国でもここでしか食べられないんだよ" & vbCrLf &
                "かなり好き嫌いが分かれる料理だから宿屋では提供できないんけどね", 6)
            .AddLevel(54, 19, "匂いも独特でござるから、専門店以外では難しいでござるな", 7)

            .AddLevel(54, 0, "都市コンマインへ投資できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 14 explains room grades and sizes. Grades go cheap, normal, quality, and sizes
            ' run from 1 to 5.
            .AddLevel(14, 0, "部屋のランク", 1)
            .AddLevel(14, 7, "特徴のない普通の部屋が設置できるようになりました", 2)
            .AddLevel(14, 1, "評価『最高』が一定数になると解禁されるんだ", 3)
            .AddLevel(14, 8, "いままでは特徴のないチープな部屋しか設置できなかったけど、何が違うのかしら？" & vbCrLf &
                "部屋のサイズは同じみたいだけど", 4)
            .AddLevel(14, 1, "部屋のランクが上がると、ランクの高い宿泊客が泊まりやすくなるんだ", 5)
            .AddLevel(14, 7, "ランクが高い？", 6)
            .AddLevel(14, 8, "要はお金をたくさん使うってことでしょ", 7)
            .AddLevel(14, 1, "身のふたもない言い方をすればそうだね" & vbCrLf &
                "下流、中流、上流とお客にもランクがあるんだ" & vbCrLf &
                "ランクの高い客は、護衛などカウントされない人を連れているから、料理などたくさん注文するんだ", 8)
            .AddLevel(14, 7, "じゃあ、もっとランクの高い部屋なら、さらにお金を使ってくれるんですね", 9)
            .AddLevel(14, 1, "部屋のランクはチープ、普通、上質と上がっていくよ" & vbCrLf &
                "部屋もいまは『特徴のない』だけだけど、条件を満たすといろいろな部屋を設置できるようになる", 10)
            .AddLevel(14, 8, "条件？", 11)
            .AddLevel(14, 1, "アイテム研究や都市提携などが条件で解禁される" & vbCrLf &
                "それに設置した部屋で、宿泊してくれる客の職業が違うんだ", 12)
            .AddLevel(14, 8, "職業でお金を使う量も違うのかしら？", 13)
            .AddLevel(14, 1, "貴族や騎士はお金を使ってくれるね" & vbCrLf &
                "あと商人や冒険者も結構使ってくれる", 14)
            .AddLevel(14, 7, "じゃあ、そういう人に泊まってもらえばいいんですね", 15)
            .AddLevel(14, 8, "でも貴族が『特徴のない』部屋に泊まるかしら？", 16)
            ' Knights need a stable, merchants need a carriage yard, and nobles need both. These
            ' are the same facilities unlocked in scenes 145 and 146.
            .AddLevel(14, 1, "そのとおり！　部屋によって泊まってくれる職種が違うよ" & vbCrLf &
                "それと騎士には厩舎、商人には馬車置き場、貴族は両方が必要になる" & vbCrLf &
                "あとできるだけ強化しないと上流客はなかなか泊まってくれない", 17)
            .AddLevel(14, 1, "ちなみに『特徴のない』部屋の場合" & vbCrLf &
                "泊まってくれる職種は冒険者と農民だね", 18)
            .AddLevel(14, 7, "貴族が泊まる部屋ってどんなのだろうね？", 19)
            .AddLevel(14, 8, "やっぱり広いわよね", 20)
            .AddLevel(14, 1, "そうそう部屋のサイズも最小の１から最大で５まである", 21)
            .AddLevel(14, 8, "サイズ５はサイズ１が五つ分ってこと？", 22)
            ' Each side of a floor holds five size-1 slots, so a floor holds 10. Two size-5 rooms,
            ' one per side, fill a whole floor.
            .AddLevel(14, 1, "そう、１フロアで左右にサイズ１の部屋が５つずつ設置できるから" & vbCrLf &
                "最大サイズの部屋を左右に設置すると二部屋になってしまう" & vbCrLf &
                "サイズが大きい部屋は比較的宿泊費も高いけど、清掃コストなども大きいから注意が必要だ", 23)


            ' Scene 25 uses speakers 18 and 1. A wolf fang becomes the room's feature, and the
            ' guests named are farmers, officials and priests.
            .AddLevel(25, 0, "ワイルドな部屋", 1)
            .AddLevel(25, 18, "うーむ、何かが足りないな", 2)
            .AddLevel(25, 1, "やはりそう思いますか", 3)
            .AddLevel(25, 18, "うむ、パンチ力が足りないな" & vbCrLf &
                "こう、ワイルドさが演出されるような一品が欲しい", 4)
            .AddLevel(25, 1, "とある部族の男性は股間を角で隠すそうですが、なかなかワイルドですよね", 5)
            .AddLevel(25, 18, "それだ！" & vbCrLf &
                "銀狼の牙があっただろ、あれを飾るのだ", 6)
            .AddLevel(25, 1, "銀狼の牙があるといい感じに野生っぽさが出ますね" & vbCrLf &
                "この部屋なら、農民や役人、神官が泊まってくれそうです", 7)

            .AddLevel(25, 0, "ワイルドで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "ワイルドで普通の部屋、ワイルドで上質な部屋を利用する客の職種は変わりません", 8)


            ' Scene 26 alternates speakers 1 and 9 across orders 2 to 9 as a checklist of parts,
            ' including the air conditioner of id 86. Speaker 1 closes at order 10.
            .AddLevel(26, 0, "ジャングルな部屋", 1)
            .AddLevel(26, 1, "香りのいい花のポプリ", 2)
            .AddLevel(26, 9, "あります", 3)
            .AddLevel(26, 1, "南国の葉っぱ", 4)
            .AddLevel(26, 9, "あります", 5)
            .AddLevel(26, 1, "ゴールドホーンの角", 6)
            .AddLevel(26, 9, "あります", 7)
            .AddLevel(26, 1, "魔導空調機", 8)
            .AddLevel(26, 9, "あります", 9)
            .AddLevel(26, 1, "やっとジャングルな部屋が完成したぞ" & vbCrLf &
                "これなら騎士や旅人、農民が泊まるだろう", 10)

            .AddLevel(26, 0, "ジャングルで質素な部屋が解禁されました" & vbCrLf &
                "コマンド改築→指定したフロアで部屋を設置できます" & vbCrLf &
                "ジャングルで普通の部屋、ジャングルで上質な部屋を利用する客の職種は変わりません", 11)


            ' Scene 144 states the field rules. Planting a researched crop yields 10 items after a
            ' set time, fertiliser is required, and the planted item does not have to be in stock.
            .AddLevel(144, 0, "畑", 1)
            .AddLevel(144, 1, "そうですか、肥料の調達は難しいと", 2)
            .AddLevel(144, 2, "どうもシャルム君が求めるレベルの高純度のマナ肥料は扱ってないみたい", 3)
            .AddLevel(144, 1, "残念ですが、肥料はこっちで何とかするしかないですね", 4)
            .AddLevel(144, 2, "畑の設置はこっちで請け負うからね" & vbCrLf &
                "仕様は分かっているね？", 5)
            .AddLevel(144, 1, "研究済みで栽培できるアイテムを植えると、一定期間後に１０個収穫できる" & vbCrLf &
                "栽培には肥料が必要ですね", 6)
            .AddLevel(144, 2, "そうそう、あと植えるアイテムは在庫になくてもかまわないからね", 7)

            .AddLevel(144, 0, "裏庭に畑を設置できるようになりました" & vbCrLf &
                "栽培には肥料が必要で、特殊効果を持つ店と契約すると入手できます" & vbCrLf &
                "畑を強化しないと栽培できないアイテムもあります", 8)


            ' Scene 149 states two rules after partnership: friendship must be at least 10 for
            ' migration, and the influence needed to invest doubles.
            .AddLevel(149, 0, "都市提携", 1)
            .AddLevel(149, 1, "無事、都市提携できたようで安心したよ" & vbCrLf &
                "これからは商人がこの街にやってくるようになるぞ", 2)
            .AddLevel(149, 8, "投資をした効果があったわね" & vbCrLf &
                "これで、都市提携した都市には投資をしなくていいのね", 3)
            .AddLevel(149, 1, "投資をすると影響力を消費するからしたくないけど、続ける必要があるんだ", 4)
            .AddLevel(149, 8, "どうして？" & vbCrLf &
                "エリアを探索できるし、特産品も入ってくるし、『飛ばし』にもならないでしょ", 5)
            .AddLevel(149, 1, "そうなんだけど、友好度が10以上ないと、この街に住民が移住してこないんだよ", 6)
            .AddLevel(149, 8, "なるほど、住民が増えないと街が発展しないのね", 7)
            ' For example, an investment that cost 10 influence before partnership costs 20
            ' afterwards.
            .AddLevel(149, 1, "そういうこと" & vbCrLf &
                "だけど、都市提携すると、投資に必要な影響力が二倍になる" & vbCrLf &
                "さっき、ティア君が言ったように都市提携がゴールだと思っている人が多いんだ", 8)
            .AddLevel(149, 8, "ギルド会員を説得するのが大変になるのね", 9)

            .AddLevel(149, 0, "都市提携をすると、投資に必要なギルド影響力が二倍になります" & vbCrLf &
                "都市の友好度が10以上ないと、移住が発生しません", 10)


            ' The AddText title for id 11 differs from this dialogue title. Both refer to the same
            ' scene id.
            .AddLevel(11, 0, "都市への投資", 1)
            .AddLevel(11, 1, "投資するメリット？", 2)
            .AddLevel(11, 7, "はい、ここより大きな都市になんで投資するのかな、と", 3)
            .AddLevel(11, 1, "そうだね。まず投資をするとその都市の友好度が上がる、これはいいね？" & vbCrLf &
                "それで、友好度が上がると、その都市が独占しているエリアへの探索をすることができるようになる" & vbCrLf &
                "これは以前、探索依頼で話した、冒険者を移籍させないためだね", 4)
            .AddLevel(11, 7, "なるほど友好度は知名度でもあるんですね", 5)
            .AddLevel(11, 1, "そして重要なのは、友好度が一定以上になると都市と提携を結ぶことができるようになる", 6)
            .AddLevel(11, 7, "提携ですか", 7)
            .AddLevel(11, 1, "提携を結ぶと、お互いの商人が相手の都市で自由に特産品を売ることができるんだ", 8)
            .AddLevel(11, 7, "私たちでも買えるようになるんですか", 9)
            .AddLevel(11, 1, "現地で買うよりは運送コストの分高くなるけどね" & vbCrLf &
                "僕の場合は、料理開発の素材とレベル（星）が上がって、新しい料理が開発できるようになる" & vbCrLf &
                "そして最大のメリットは『飛ばし』対策だね", 10)
            .AddLevel(11, 7, "『飛ばし』？　聞いたことない言葉です", 11)
            ' This is the worked example of "skipping": investing in a farther city without first
            ' partnering with the nearer one on the same road.
            .AddLevel(11, 1, "例えば、南にある都市メリルフェアと提携を結ばずに、さらに南の都市リュリールに投資する" & vbCrLf &
                "これを『飛ばし』というんだ" & vbCrLf &
                "王国法で禁止されているわけじゃないけど、これをすると嫌がらせ、またはそれ以上のことをされる", 12)
            .AddLevel(11, 7, "どんな嫌がらせをされるんですか？", 13)
            .AddLevel(11, 1, "よくあるのが、ギルドで商品売買の手数料を高くされたり、または禁止されたりする" & vbCrLf &
                "酷いと都市に入るのを拒否されることもある" & vbCrLf &
                "行政官や役人のさじ加減でいくらでも嫌がらせできる", 14)
            .AddLevel(11, 7, "都市に入れないって嫌がらせってレベルじゃないですよ" & vbCrLf &
                "それが許されるんですか？", 15)
            .AddLevel(11, 1, "検問で入る人を決めるのは、その都市の権利だからね" & vbCrLf &
                "どうしてこんな慣習ができたかは説明が面倒だから省くけど、" & vbCrLf &
                "そういう嫌がらせを受けないためにも、提携を結んでいくんだ", 16)
            .AddLevel(11, 7, "なるほど、わかりました" & vbCrLf &
                "この街のように弱小な街は通る都市にしっかり挨拶する必要があるですね", 17)
            .AddLevel(11, 1, "そういうこと" & vbCrLf &
                "たいていの都市は投資だけで提携を結べるけど、コネがないと提携できない都市もあるからね" & vbCrLf &
                "このような都市は提携するのが、本当に大変なんだ", 18)
            ' Friendship falls when the season changes. It rises faster with more merchants and
            ' more slowly for cities farther away. This scene gives these rules only in dialogue
            ' and closes with no notice.
            .AddLevel(11, 1, "あと重要なポイントとして、季節が変わると友好度が下がる" & vbCrLf &
                "それと、商人が多いほど、友好度は増えやすいが、ペンタインから遠い都市は上がりにくい", 19)
            .AddLevel(11, 7, "ということは、商人が少ないときは、あまり遠くの都市に投資をしても意味がないと", 20)
            .AddLevel(11, 1, "意味がないわけじゃないけど、都市提携は難しいだろうね", 21)


            ' Scene 161 uses speakers 1 and 2. Speaker 2 warns about the building cost, and
            ' speaker 1 says the better teaching pays it back.
            .AddLevel(161, 0, "指導棟", 1)
            .AddLevel(161, 1, "従業員も増えたし、そろそろ専用の棟が必要かな", 2)
            .AddLevel(161, 2, "教科に合わせて最適な場所を作って、そこで指導するなんて聞いたことないぞ", 3)
            .AddLevel(161, 1, "僕が思いついたものなので、たぶんこの国では初めてじゃないですかね" & vbCrLf &
                "はい、これが設計図です", 4)
            .AddLevel(161, 2, "どれどれ……" & vbCrLf &
                "これを建設するのは、結構お金かかるぞ", 5)
            .AddLevel(161, 1, "指導効率が上がるので、元は取れるはず", 6)

            .AddLevel(161, 0, "裏庭に指導棟を設置できるようになりました", 7)


            ' Scenes 118, 119, 122 and 126 each raise experience for shops of one guild:
            ' producers, merchants, craftsmen and adventurers. Each closes with a three-row notice
            ' naming that guild.
            .AddLevel(118, 0, "水田", 1)
            .AddLevel(118, 14, "お米っておいしいわねえ" & vbCrLf &
                "ほのかな甘みがたまりません", 2)
            .AddLevel(118, 8, "腹持ちもいいから、仕事の途中でお腹が鳴らなくなったわ", 3)
            .AddLevel(118, 14, "でも、お値段がするのよね", 4)
            .AddLevel(118, 8, "こればっかりは、どうしようもないわよ" & vbCrLf &
                "王国でも限られた都市でしか作られていないんだもの" & vbCrLf &
                "むしろこの街で買えることを喜ぶべきだわ", 5)
            .AddLevel(118, 1, "そんな君たちに朗報だよ" & vbCrLf &
                "学校の教師に雇った人に米を作った人がいてね" & vbCrLf &
                "この街でも米を作れることになったんだ", 6)
            .AddLevel(118, 8, "本当に？", 7)
            .AddLevel(118, 14, "これでお米がたくさん食べられるのね" & vbCrLf &
                "うれしいわ", 8)
            .AddLevel(118, 1, "ぼくとしては、契約している生産者ギルド所属の店の経験値アップがおいしいんだけどね", 9)

            .AddLevel(118, 0, "水田を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます" & vbCrLf &
                "設置すると契約している生産者ギルド所属の店の経験値がアップします", 10)


            ' Scene 119 says the market is for merchants trading with merchants. Speaker 1 gives a
            ' better economy, higher experience for merchants' guild shops and weaker combat as
            ' its effects.
            .AddLevel(119, 0, "市場", 1)
            .AddLevel(119, 16, "ただいま戻りました", 2)
            .AddLevel(119, 8, "予定より遅かったけど、時間かかったの？", 3)
            .AddLevel(119, 16, "そうなんですよ" & vbCrLf &
                "街に入るのに、商人がいっぱい並んでいたので、なかなか入れませんでした", 4)
            .AddLevel(119, 8, "街の大通りも屋台がいっぱい並んでいるのはいいけど、歩きにくいのよね" & vbCrLf &
                "しかもどこかでだいたい喧嘩してるし", 5)
            .AddLevel(119, 1, "商人ギルドの要望もあって、街の外に市場を作ることになりそうだよ", 6)
            .AddLevel(119, 8, "混雑を緩和してほしいけど、街の外だと、買い物に行くのが大変になるわ", 7)
            .AddLevel(119, 1, "市場は商人相手の商人で、住民相手の商人は、これまで通り街で商売だよ", 8)
            .AddLevel(119, 16, "なるほど商人同士での取引だと、積み荷も多くなるので、場所を分けたのですね", 9)
            .AddLevel(119, 1, "そういうこと、市場を設置すると商売がやりやすくなって景気が良くなる" & vbCrLf &
                "それに契約している商人ギルド所属の店の経験値がアップするんだ" & vbCrLf &
                "ただ警備に優秀な冒険者が雇われるから、探索に出る冒険者が減って、戦闘能力が落ちるのがデメリットかな", 10)

            .AddLevel(119, 0, "市場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます" & vbCrLf &
                "設置すると契約している商人ギルド所属の店の経験値がアップします", 11)


            ' Scene 122 uses speakers 7, 8 and 1. Speaker 1 explains that the dungeon's floors are
            ' added by hand, at intervals, to raise combat strength.
            .AddLevel(122, 0, "人工ダンジョン", 1)
            .AddLevel(122, 7, "また街の外に何か作るみたいだね", 2)
            .AddLevel(122, 8, "今度は北のほうで何かやっているわね", 3)
            .AddLevel(122, 1, "ああ、整地しているのを見たのかな" & vbCrLf &
                "あそこには人工ダンジョンを設置するんだ", 4)
            .AddLevel(122, 7, "ダンジョン！", 5)
            .AddLevel(122, 8, "危なくないの？", 6)
            .AddLevel(122, 1, "職人ギルドがしっかり管理するから、スタンピードみたいなことは起きないよ" & vbCrLf &
                "もちろんダンジョンだから、入ったら危険はあるけどね", 7)
            .AddLevel(122, 8, "探索依頼を出すことで冒険者をほかの場所に移籍しなくなったのに、ダンジョンまで作るの？", 8)
            .AddLevel(122, 1, "難易度のエリアを探索するためにも、より冒険者を集めるために必要なんだ" & vbCrLf &
                "それに人工ダンジョンはコストもかかるけど、冒険者が探索して稼げば、街の景気も良くなるからね", 9)
            .AddLevel(122, 7, "冒険を終えて帰ってきた冒険者は、良くお酒を飲んで暴れる人もいるからちょっと怖いです", 10)
            .AddLevel(122, 1, "ああ、治安は少し悪くなるだろうね" & vbCrLf &
                "そこは冒険者ギルドに頑張ってもらうしかないな", 11)
            .AddLevel(122, 8, "人工ダンジョンって聞いたことないけど、王国にたくさんあるの？", 12)
            .AddLevel(122, 1, "いくつかの都市には設置してあるし、研究も進んで安全性は確保されてる" & vbCrLf &
                "まあ、人工ダンジョンのコアになるダンジョンコアは簡単には手に入らないけどね", 13)
            .AddLevel(122, 8, "ダンジョンコアって高いの？", 14)
            .AddLevel(122, 1, "そうだね、見つけて売れば一生遊んで暮らせるかな", 15)
            .AddLevel(122, 8, "ギルドはよくそんなもの手に入れられたわね", 16)
            ' This line answers scene 17's secret: the core was paid for in explored items rather
            ' than money.
            .AddLevel(122, 1, "ああ、ダンジョンコアは僕が売ったんだ" & vbCrLf &
                "売った対価はお金じゃなくて、探索したアイテムを貰うことにしたけど", 17)
            .AddLevel(122, 7, "それで、探索でギルドが買い取ったアイテムを貰っていたんですね", 18)
            .AddLevel(122, 1, "そういうこと、僕としてもお金より、いろいろなアイテムを貰ったほうが助かるからね" & vbCrLf &
                "あと、人工ダンジョンの設置は重要な計画だから、いままで言えなかったんだ" & vbCrLf &
                "それに設置すると契約している職人ギルド所属の店の経験値がアップもあるし", 19)
            .AddLevel(122, 8, "ダンジョンって、時間がたつとどんどん深くなっていくって聞くけど", 20)
            .AddLevel(122, 1, "それは天然ダンジョンの場合だね" & vbCrLf &
                "人工ダンジョンは、階層を増やしたい場合、人の手でコアを操作する必要がある", 21)
            .AddLevel(122, 8, "じゃあ、階層は増やさないのね", 22)
            .AddLevel(122, 1, "いや、定期的に増やす方針だ" & vbCrLf &
                "階層が深いほど、冒険者の戦闘力がアップして、探索依頼を成功させやすいからね", 23)

            .AddLevel(122, 0, "人工ダンジョンを設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます" & vbCrLf &
                "設置すると契約している職人ギルド所属の店の経験値がアップします", 24)


            ' Scene 126 says the guild runs the betting, so it always profits. Speaker 1 sets
            ' worse public order against higher combat strength.
            .AddLevel(126, 0, "闘技場", 1)
            .AddLevel(126, 11, "人工ダンジョンに続いて、また街の外に何か作ろうとしているね", 2)
            .AddLevel(126, 16, "また何か作るんですかね？", 3)
            .AddLevel(126, 11, "整地している広さが、人工ダンジョンより大きかったよ", 4)
            .AddLevel(126, 1, "今度は闘技場を作る予定だよ", 5)
            .AddLevel(126, 16, "戦う場所ですか？", 6)
            .AddLevel(126, 1, "それだけじゃないよ、観客はどちらが勝つか賭けることもできる" & vbCrLf &
                "胴元はギルドだから、確実にもうかる", 7)
            .AddLevel(126, 11, "治安がすごく悪化しそうだけど、大丈夫ですか？", 8)
            .AddLevel(126, 1, "人が集まるから、治安に関してはけっこう危惧している" & vbCrLf &
                "だけど、設置すると契約している冒険者ギルド所属の店の経験値が増える" & vbCrLf &
                "それに冒険者の戦闘力がアップするから、探索にはすごくプラスなんだ", 9)

            .AddLevel(126, 0, "闘技場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます" & vbCrLf &
                "設置すると契約している冒険者ギルド所属の店の経験値がアップします", 10)


            ' Scene 105 closes with a notice that the bank raises influence for signed shops of
            ' any guild, not only one guild as in the scenes above.
            .AddLevel(105, 0, "銀行", 1)
            ' Scene 105 has speaker 1 say the bank raises signed shops' guild influence, which the
            ' notice at order 9 repeats.
            .AddLevel(105, 1, "よし、銀行の設立許可が下りた！", 2)
            .AddLevel(105, 8, "オーナーが興奮するなんて珍しい", 3)
            .AddLevel(105, 16, "私は初めて見ました", 4)
            .AddLevel(105, 1, "街に銀行ができるんだよ" & vbCrLf &
                "景気も良くなるし、商人がたくさん移住するようになる" & vbCrLf &
                "それに契約している店のギルド影響力がアップするんだ", 5)
            .AddLevel(105, 8, "銀行ってお金を預けるだけじゃないの", 6)
            .AddLevel(105, 16, "そうなんですけど、預けたお金をほかの都市の銀行でも引き出せるんです" & vbCrLf &
                "商人にとっては、お金を持ち歩かなくていいので便利だし、安全です", 7)
            .AddLevel(105, 1, "そういうこと" & vbCrLf &
                "商人の評価は、銀行があるかないか、といっても過言ではないんだ", 8)

            .AddLevel(105, 0, "銀行を建設できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます" & vbCrLf &
                "建設すると、契約している店のギルド影響力がアップします", 9)


            ' Scene 125 begins with speakers 8 and 7 discussing the casino. Speaker 1's three-row
            ' line at order 7 decides on the theatre.
            .AddLevel(125, 0, "円形劇場", 1)
            .AddLevel(125, 8, "カジノの人気はすごいわねえ", 2)
            .AddLevel(125, 7, "カジノに入り浸っている冒険者もいるみたいだよ", 3)
            .AddLevel(125, 8, "私はギャンブルよりも感動する娯楽が欲しいわ" & vbCrLf &
                "王都には演劇をする舞台があるんだって", 4)
            .AddLevel(125, 7, "そんなのがこの街にもあったら、治安もよくなりそうだね", 5)
            .AddLevel(125, 8, "演劇を観るために、いろんなところから観光客が来るわ", 6)
            .AddLevel(125, 1, "なんだかおねだりされてるみたいだ" & vbCrLf &
                "でも治安と景気が良くなる円形劇場か、悪くないな" & vbCrLf &
                "なにより、この街の象徴になりそうだ", 7)

            .AddLevel(125, 0, "円形劇場を設置できるようになりました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 8)


            ' Scene 70 opens with the bank works from id 115 drawing people to the river. Speaker
            ' 1 explains that rocks and shallows keep boats away.
            .AddLevel(70, 0, "平底船", 1)
            .AddLevel(70, 7, "護岸工事されてから釣りに行く人が増えたね" & vbCrLf &
                "私も休みの日にお父さんと行ってみたんだけど、" & vbCrLf &
                "あんな大きな川が流れているのに、なんで船が少ないんだろうね？", 2)
            .AddLevel(70, 8, "子供は川に行くのは禁止だけど、大人は良く釣りをしているわね", 3)
            .AddLevel(70, 1, "それは浅いところが多いうえに、川底に大きな岩がごろごろしているからだね" & vbCrLf &
                "船底に岩がぶつかって穴が空いたら大損だから、ほとんど船が使われないんだ" & vbCrLf &
                "子供が川に行くの禁止しているのも、川遊びして岩に挟まったら危険だからだと思うな", 4)
            .AddLevel(70, 7, "なるほどそういう理由があったんですね", 5)
            .AddLevel(70, 8, "でももったいないわね" & vbCrLf &
                "この川を利用できればもっと大量に物を運べるのにって言ってたわ" & vbCrLf &
                "たしか北の大都市レンテインから海までつながっているんでしょ", 6)
            .AddLevel(70, 7, "もしかしてオーナーが船着き場を設置したのはこれが理由ですか", 7)
            .AddLevel(70, 1, "そういう意識を街の人が持ってくれると、次の作戦もスムースにいくかな" & vbCrLf &
                "職人も増えてきたし、底が平べったい船の建造を提案してみますかね", 8)

            .AddLevel(70, 0, "平底船の開発が解禁されました" & vbCrLf &
                "コマンド仕事→提案から実行できます", 9)


            ' Scene 159 lists six shop stats, and speaker 1 explains them three per line at orders
            ' 5 and 6, so 3 + 3 = 6.
            .AddLevel(159, 0, "店のレベルアップ", 1)
            .AddLevel(159, 2, "店がレベルアップしたわね" & vbCrLf &
                "たしかレベルアップすると経験値がもらえるのよね", 2)
            .AddLevel(159, 1, "そうです。それを使用して、店を強化できます", 3)
            .AddLevel(159, 2, "知名度、影響力、成長力、商品力、生産力、接客力の六つね" & vbCrLf &
                "それぞれどういう効果があるの？", 4)
            .AddLevel(159, 1, "知名度は、確率で、ギルド影響力と最大ギルド影響力アップ" & vbCrLf &
                "影響力は、ギルド影響力がアップします" & vbCrLf &
                "成長力は、店のレベルアップが早くなります", 5)
            .AddLevel(159, 1, "商品力は、レベルアップ時、最大ギルド影響力アップ" & vbCrLf &
                "生産力は、商品生産力が上がります" & vbCrLf &
                "接客力は、レベルアップ時、確率で経験値が増えます", 6)
            .AddLevel(159, 2, "となると、最初に強化するのは成長力かしら", 7)
            .AddLevel(159, 1, "影響力も重要ですが、それが無難でしょうね" & vbCrLf &
                "残りのは確率だったり、販売数に影響するので、少しづつ強化していくのがいいでしょう", 8)
            .AddLevel(159, 2, "影響力の強化だけじゃなく、販売数が増えても、ギルド影響力は増えるのよね", 9)
            .AddLevel(159, 1, "そうです" & vbCrLf &
                "ちなみに店の成長には販売数は影響しません", 10)

            .AddLevel(159, 0, "コマンド店舗→指南で店を強化できます" & vbCrLf &
                "強化にはレベルアップでもらえる経験値を消費します", 11)
            ' Leveling up lengthens contract periods and also the wait before a shop reappears in
            ' the list after its contract ends.
            .AddLevel(159, 0, "レベルアップすると契約時、契約期間が長くなります" & vbCrLf &
                "また契約終了後、リストに再出現するまでの期間が長くなります", 12)


            ' Scene 6 is background history only and closes with no notice.
            .AddLevel(6, 0, "街の歴史", 1)
            ' Scene 6 runs 23 orders with speakers 7, 8 and 1. Speaker 1 first enters at order 7,
            ' partway into the conversation.
            .AddLevel(6, 7, "なんでこの街を通っている街道は裏街道なの？", 2)
            .AddLevel(6, 8, "西にある街道が表街道だからでしょ", 3)
            .AddLevel(6, 7, "そういうことじゃなくて、なんでこっちが裏街道なのかな？", 4)
            .AddLevel(6, 8, "うーん、私たちが生まれたころから、そう呼ばれてたわね", 5)
            .AddLevel(6, 7, "そうそう、親もそう呼んでるし、なんでだろうね？", 6)
            .AddLevel(6, 1, "８０年前に今のレンテインあたりで鉄が取れることがわかって、王国は北へ開拓団の派遣を決定" & vbCrLf &
                "開拓団を送るため、定期的な距離に村を作りながら街道を整備したんだ", 7)
            .AddLevel(6, 1, "北からは鉄、南からは食料を運ぶため、当時、この街道は商人が行列して通ったそうだよ" & vbCrLf &
                "人が動けば、宿屋や食料が必要になり、街道の村に住む人も増え、小さな村は街へ、また街から都市になった", 8)
            .AddLevel(6, 7, "あっ、オーナー", 9)
            .AddLevel(6, 8, "突然話に入ってくるからびっくりしたわ", 10)
            .AddLevel(6, 1, "街道の南の拠点、メリルフェアから北のブラニッジ間には、すぐそばを大きな川が流れていて、" & vbCrLf &
                "約５０年前、大雨でこの川が氾濫し、南北の流通がストップし、王国は大混乱に陥ったんだ", 11)
            .AddLevel(6, 8, "ということはここペンタインも大変だったの？", 12)
            .AddLevel(6, 1, "記録によれば、一週間水が引かず、畑は全滅、家畜もかなりの数が流されたとあるね" & vbCrLf &
                "この被害を重く見た王国は、川がない西回りのルートを開拓したんだ", 13)
            .AddLevel(6, 8, "それが今の表街道ね", 14)
            ' The story rule here is one-way traffic by day: odd days run south to north, and even
            ' days north to south.
            .AddLevel(6, 1, "そう。ただ当時の表街道は一つ問題があった" & vbCrLf &
                "それは、馬車がすれ違えないほど、石や岩が転がっている場所が20キロも続くことだ" & vbCrLf &
                "そのため、ここは奇数日は南から北へ、偶数日は北から南への一方通行になっていた", 15)
            .AddLevel(6, 7, "運が悪いと丸一日待機しないといけないね", 16)
            .AddLevel(6, 8, "商人は護衛に冒険者を雇っているだろうし、宿泊費や食費でコストがかさむわ", 17)
            .AddLevel(6, 1, "一方通行を待っていた商人の護衛が暇つぶしに、そこら辺にあった石を割ったんだ" & vbCrLf &
                "そしたらなんと、大きな宝石の原石が中から出てきてびっくり" & vbCrLf &
                "その話が伝わると、この場所は一獲千金を求める人が集まった", 18)
            .AddLevel(6, 1, "これによって、一気に村が発展したうえに、通行の邪魔をしていた石や岩が取り除かれた" & vbCrLf &
                "さすがに今はもう宝石は出ないけど、川がなく街道が整備されていて、街や都市が活気があるから西回りを表街道" & vbCrLf &
                "こちらを裏街道と呼ぶようになったようだよ", 19)
            .AddLevel(6, 7, "そんな出来事があったんですね" & vbCrLf &
                "５０年前だと、親も知らなかったのかな？", 20)
            .AddLevel(6, 8, "生まれてなかっただろうし、知らなかったか、子供のころ聞かされても忘れているかでしょうね" & vbCrLf &
                "というか、再び大雨が来ないか大丈夫なのかしら", 21)
            .AddLevel(6, 1, "その心配は必要ないよ" & vbCrLf &
                "その大雨で岸が削られて川幅は二倍に広がったようだし、街自体も離れたところに再建したからね", 22)
            .AddLevel(6, 8, "それなら安心だわ", 23)

        End With
    End Sub
End Module
