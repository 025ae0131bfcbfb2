' wx, DrawOutlinedText and FillTranslucent below are GraphicsHelper's drawing helpers, called without the class name.
Imports App.GraphicsHelper

''' <summary>
''' Holds the shared game-state objects and the routines that paint each scene onto a GDI+ Graphics.
''' The routines read state through these public fields, not through parameters, so each field must
''' hold its object before any Draw routine runs.
''' </summary>
Module SceneRenderer
    Public MainForm As Form
    ''' <summary>
    ''' Every image drawn below is looked up from this cache by a string key through GetBitmap.
    ''' </summary>
    Public Images As New BitmapCache
    Public Rooms As New SoundPlayer
    Public Guests As New GuestCollection
    Public Players As New FileHelper
    Public Staff As New SettingsStore
    Public Buildings As New BuildingData
    Public Cities As New SaveManager
    Public Guilds As New TextCatalog
    ''' <summary>
    ''' Supplies the quest and friend flags, gold, energy, season and day, plus an indexer that
    ''' gives ailment counts for the status bar.
    ''' </summary>
    Public Finance As New CityState
    ''' <summary>
    ''' Supplies the floor count, the image and guest icon for each room cell, the garden plots and
    ''' the revenue figure.
    ''' </summary>
    Public Facilities As New Hotel
    ''' <summary>
    ''' Supplies member totals, the building, facility and lot lists, guild records and faction
    ''' figures.
    ''' </summary>
    Public Progress As New Town
    Public Calendar As New RecordStore
    Public Const TrialProductName As String = "psbktrial"
    Public Const TrialTitle As String = "体験版　王国裏街道の宿場街"
    Public PathSeparators As String = "/:;.,\"
    Public Const ProductName As String = "psbk"
    Public Const TitleText As String = "王国裏街道の宿場街"
    Public Const VisibleRoomRows As Integer = 3
    Public Const VisibleRoomColumns As Integer = 4
    ''' <summary>
    ''' These match the 300x200 source rectangle used for room cards, and DrawRoomCard also uses
    ''' them as the layout box for the floor label.
    ''' </summary>
    Public Const RoomImageWidth As Integer = 300
    Public Const RoomImageHeight As Integer = 200
    ''' <summary>
    ''' DrawMap places a map node at column c at x = 80 + (c-1)*(130+40). For c = 3 that gives 80 +
    ''' 340 = 420.
    ''' </summary>
    Public Const CardWidth As Integer = 130
    Public Const CardHeight As Integer = 30
    Public Const CardSpacingX As Integer = 40
    Public Const CardSpacingY As Integer = 26
    Public Const MapNodeSpacingX As Integer = 80
    Public Const MapNodeSpacingY As Integer = 40

    ''' <summary>
    ''' Backyard plots and city buildings are drawn as 160x160 tiles.
    ''' </summary>
    Private Const TileSize As Integer = 160
    Private Const ThumbnailSize As Integer = 80

    ''' <summary>
    ''' Left edge of the five-column garden grid. Together with TileGapX it gives a horizontal pitch
    ''' of 180.
    ''' </summary>
    Private Const BackyardLeft As Integer = 250
    Public Const CityTierCount As Integer = 3
    Public Const MaxStars As Integer = 5
    Private Const TileGapX As Integer = 20
    Private Const TileGapY As Integer = 20
    Public Const StoreRowWidth As Integer = 240
    Public Const StoreRowHeight As Integer = 160
    Public Const StoreRowGap As Integer = 10
    Public Const StatsPerRow As Integer = 5
    Public Const StatColumnWidth As Integer = 60
    Public Const StatBlockWidth As Integer = 240
    Public Const SmallIconSize As Integer = 50
    Public Const LargeIconSize As Integer = 100
    Public Const StoreWidth As Integer = 320
    Public Const StoreHeight As Integer = 135
    Public Const StoreColumns As Integer = 4
    Public Const FacilityColumns As Integer = 3
    Public Const LevelStepCount As Integer = 10
    Public Const LevelRowCount As Integer = 10

    ''' <summary>
    ''' This DrawImage overload copies the top-left size×size region of the bitmap at its natural
    ''' scale to (x, y). Any pixels beyond that square are cropped, not shrunk.
    ''' </summary>
    Public Sub DrawIcon(ByVal canvas As Graphics, ByVal imageName As String, ByVal x As Integer, ByVal y As Integer, ByVal size As Integer)
        canvas.DrawImage(Images.GetBitmap(imageName), x, y, New Rectangle(0, 0, size, size), GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' Works like DrawIcon but crops a width×height rectangle. The status bar uses it for its
    ''' 1280x40 strip.
    ''' </summary>
    Public Sub DrawIconSized(ByVal canvas As Graphics, ByVal imageName As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        canvas.DrawImage(Images.GetBitmap(imageName), x, y, New Rectangle(0, 0, width, height), GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' Unlike the two routines above, this one scales. The sourceSize square is stretched or shrunk
    ''' into a size square, so size 20 with sourceSize 30 draws a 30-pixel icon at two-thirds scale.
    ''' </summary>
    Public Sub DrawIconRegion(ByVal canvas As Graphics, ByVal imageName As String, ByVal x As Integer, ByVal y As Integer, ByVal size As Integer, ByVal sourceSize As Integer)
        canvas.DrawImage(Images.GetBitmap(imageName), New Rectangle(x, y, size, size), New Rectangle(0, 0, sourceSize, sourceSize), GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' Draws the front background, then up to twelve floor cards in four rows of three. Floors are
    ''' numbered left to right, starting at the bottom row and moving up. Floors above
    ''' Facilities.FloorCount are skipped, so a five-floor inn fills the first row and two cards of
    ''' the second.
    ''' </summary>
    Public Sub DrawRoomGrid(ByRef canvas As Graphics, ByVal originX As Integer, ByVal originY As Integer, Optional ByVal showGuests As Boolean = True)
        canvas.DrawImage(Images.GetBitmap("front"), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        For row As Integer = 1 To 4
            For column As Integer = 1 To 3
                ' Row 2, column 1 gives floor 4.
                Dim floor As Integer = (row - 1) * 3 + column
                ' Columns are 300 apart, the same as the card width, so cards sit edge to edge
                ' horizontally.
                Dim x As Integer = originX + (column - 1) * 300
                ' Each row up moves 200 up and then 40 back down, a net rise of 160 per row. Row 3
                ' therefore sits at originY - 320, and vertically adjacent cards overlap by 40
                ' pixels.
                Dim y As Integer = originY - (row - 1) * 200 + (row - 1) * 40
                If floor <= Facilities.FloorCount Then
                    DrawRoomCard(canvas, floor, x, y, True)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Draws a room base and then ten cells in two diagonal rows of five. Cells 10 to 6 form the
    ''' back row and cells 1 to 5 the front row. Higher-numbered cells lie further right and higher
    ''' up. Each row is painted from its highest cell down, and the front row is painted after the
    ''' back row, so lower-left cells overlap the ones behind them.
    ''' </summary>
    Public Sub DrawRoomCard(ByRef canvas As Graphics, ByVal floor As Integer, ByVal x As Integer, ByVal y As Integer, Optional ByVal showGuests As Boolean = True)
        canvas.DrawImage(Images.GetBitmap("roombase2"), x, y, New Rectangle(0, 0, 300, 200), GraphicsUnit.Pixel)
        ' These are declared once for both loops and passed into GetCellIconName for every cell.
        ' The drawing code reads whatever they hold after that call. complaint starts at -1, which
        ' means no complaint badge.
        Dim offsetX As Integer = 0
        Dim offsetY As Integer = 0
        Dim iconName As String = ""
        Dim complaint As Integer = -1
        Dim rating As Integer = 0
        For cell As Integer = 10 To 6 Step -1
            ' Each step to a higher cell moves 38 right and, on the next line, 16 up. Cell 6 is at
            ' (x+1, y-61) and cell 10 is at (x+153, y-125).
            Dim cellX As Integer = x + 1 + (cell - 6) * 38
            Dim cellY As Integer = y + 139 - 200 - (cell - 6) * 16
            Dim roomImage As String = Facilities.GetRoomImageKey(floor, cell)
            ' An empty key means the cell has no room image, but guest drawing still runs.
            If roomImage <> "" Then
                canvas.DrawImage(Images.GetBitmap(roomImage), cellX, cellY, New Rectangle(0, 0, 300, 200), GraphicsUnit.Pixel)
            End If
            If showGuests Then
                iconName = Facilities.GetCellIconName(floor, cell, offsetX, offsetY, complaint, rating)
                If iconName <> "" Then
                    ' The guest sprite is cropped to its top-left 50x50 square.
                    canvas.DrawImage(Images.GetBitmap(iconName), cellX + offsetX, cellY + offsetY, New Rectangle(0, 0, 50, 50), GraphicsUnit.Pixel)
                    If complaint >= 0 Then
                        ' complaint chooses a 20-pixel band of the complaint sheet. For example,
                        ' complaint 2 crops rows 40 to 59.
                        canvas.DrawImage(Images.GetBitmap("不満リスト"), cellX + offsetX, cellY + offsetY, New Rectangle(0, complaint * 20, 20, 20), GraphicsUnit.Pixel)
                    End If
                    ' Rating 2 draws "starb" and rating 3 draws "star", each 15 pixels wide and
                    ' placed 25 pixels below the icon's top. Any other rating draws no star.
                    Select Case rating
                        Case 2
                            DrawIcon(canvas, "starb", cellX + offsetX, cellY + offsetY + 25, 15)

                        Case 3
                            DrawIcon(canvas, "star", cellX + offsetX, cellY + offsetY + 25, 15)

                    End Select
                Else
                    ' When a cell has no guest icon, occupancy is shown instead. For example, 2
                    ' visitors draws "roomstatus2", shrunk from 50 to 30 pixels. Zero visitors
                    ' draws nothing.
                    Dim visitors As Integer = Facilities.GetCellVisitors(floor, cell)
                    If visitors > 0 Then
                        DrawIconRegion(canvas, "roomstatus" + CStr(visitors), cellX + offsetX, cellY + offsetY, 30, 50)

                    End If
                End If

            End If
        Next

        For cell As Integer = 5 To 1 Step -1
            ' Front-row cells sit 66 pixels right of and 58 pixels below the matching back-row
            ' cells. Cell 1 is at (x+67, y-3) and cell 5 is at (x+219, y-67).
            Dim cellX As Integer = x + 67 + (cell - 1) * 38
            Dim cellY As Integer = y + 197 - 200 - (cell - 1) * 16
            Dim roomImage As String = Facilities.GetRoomImageKey(floor, cell)
            If roomImage <> "" Then
                canvas.DrawImage(Images.GetBitmap(roomImage), cellX, cellY, New Rectangle(0, 0, 300, 200), GraphicsUnit.Pixel)
            End If
            If showGuests Then
                iconName = Facilities.GetCellIconName(floor, cell, offsetX, offsetY, complaint, rating)
                If iconName <> "" Then
                    canvas.DrawImage(Images.GetBitmap(iconName), cellX + offsetX, cellY + offsetY, New Rectangle(0, 0, 50, 50), GraphicsUnit.Pixel)
                    If complaint >= 0 Then
                        canvas.DrawImage(Images.GetBitmap("不満リスト"), cellX + offsetX, cellY + offsetY, New Rectangle(0, complaint * 20, 20, 20), GraphicsUnit.Pixel)
                    End If

                    Select Case rating
                        Case 2
                            DrawIcon(canvas, "starb", cellX + offsetX, cellY + offsetY + 25, 15)

                        Case 3
                            DrawIcon(canvas, "star", cellX + offsetX, cellY + offsetY + 25, 15)

                    End Select
                Else
                    Dim visitors As Integer = Facilities.GetCellVisitors(floor, cell)
                    If visitors > 0 Then
                        DrawIconRegion(canvas, "roomstatus" + CStr(visitors), cellX + offsetX, cellY + offsetY, 30, 50)

                    End If
                End If

            End If
        Next
        ' The floor label, such as "3F", is drawn last so it stays on top of every cell image.
        DrawOutlinedText(canvas, CStr(floor) + "F", Fonts.Meiryo26Bold, 2, x + 10, y + 10, RoomImageWidth, RoomImageHeight, Color.Black, Color.White, StringAlignment.Near, StringAlignment.Near)
    End Sub
    ''' <summary>
    ''' For each index from 0 to 30 that IsFriendNew flags, draws a card at the record's column
    ''' (ThirdAttribute) and row (SecondAttribute), both counted from 1. A connector line then runs
    ''' FifthAttribute steps in the FourthAttribute direction.
    ''' </summary>
    Public Sub DrawMap(ByRef canvas As Graphics)
        canvas.DrawImage(Images.GetBitmap("map"), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim linePen As Pen = New Pen(Color.Blue, 2)
        Dim gap As Integer = 1
        For index As Integer = 0 To 30
            If Finance.IsFriendNew(index) Then
                Dim node As MapRecord = Cities.FindMonster(index)
                ' With ThirdAttribute 2, nodeX = 80 + 130 + 40 = 250.
                Dim nodeX As Integer = MapNodeSpacingX + (node.ThirdAttribute - 1) * CardWidth + (node.ThirdAttribute - 1) * CardSpacingX
                ' With SecondAttribute 3, nodeY = 40 + 60 + 52 = 152.
                Dim nodeY As Integer = MapNodeSpacingY + (node.SecondAttribute - 1) * CardHeight + (node.SecondAttribute - 1) * CardSpacingY
                FillTranslucent(canvas, New Point(nodeX, nodeY), New Size(CardWidth, CardHeight), Color.White, 50)
                ' The border is white when the friend flag is set or the index is 0, and black
                ' otherwise.
                If Finance.GetFriendFlag(index) OrElse index = 0 Then
                    canvas.DrawRectangle(Pens.White, New Rectangle(nodeX, nodeY, CardWidth, CardHeight))
                Else
                    canvas.DrawRectangle(Pens.Black, New Rectangle(nodeX, nodeY, CardWidth, CardHeight))
                End If
                DrawOutlinedText(canvas, node.Name, Fonts.Meiryo14BoldAlt, 1, nodeX, nodeY + 2, CardWidth, CardHeight, Color.Black, Color.Coral, StringAlignment.Center, StringAlignment.Center)
                Dim direction As TextCatalog.Direction = CType(node.FourthAttribute, TextCatalog.Direction)
                Dim endX As Integer = 0
                Dim endY As Integer = 0
                Select Case direction
                    Case TextCatalog.Direction.East
                        ' East lines start one pixel past the card's right edge, at mid-height (15
                        ' is half of the card height of 30). Each further step adds 40 for the gap
                        ' plus 130 for the card passed over. One step spans 41 pixels and two
                        ' steps span 211.
                        nodeX = nodeX + 130 + gap
                        nodeY = nodeY + 15
                        endX = nodeX + 40 * node.FifthAttribute + (node.FifthAttribute - 1) * 130 + gap
                        endY = nodeY

                    Case TextCatalog.Direction.North
                        ' North lines start at the card's top centre, 65 being half of 130. One
                        ' step ends 25 pixels higher, and each further step adds 56.
                        nodeX = nodeX + 65
                        endX = nodeX
                        endY = nodeY - 26 * node.FifthAttribute - (node.FifthAttribute - 1) * 30 + gap

                    Case TextCatalog.Direction.South
                        nodeX = nodeX + 65
                        endX = nodeX
                        ' South lines start just below the card's bottom edge. One step reaches 25
                        ' pixels down, and each further step adds 56.
                        nodeY = nodeY + (30 + gap)
                        endY = nodeY + 26 * node.FifthAttribute + (node.FifthAttribute - 1) * 30 - gap

                    Case TextCatalog.Direction.West
                        ' West lines start at the card's left edge. One step ends at nodeX - 39.
                        endX = nodeX - 40 * node.FifthAttribute - (node.FifthAttribute - 1) * 130 + gap
                        nodeY = nodeY + 15
                        endY = nodeY

                End Select
                ' Index 0 gets a card but no line, so it acts as the starting node that the other
                ' lines lead from.
                If index > 0 Then
                    canvas.DrawLine(linePen, nodeX, nodeY, endX, endY)
                End If
                node = Nothing
            End If
        Next index
        ' A single pen is created for all connector lines and disposed once the loop ends.
        linePen.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out the garden plots five to a row on a 180-pixel pitch in both directions, starting at
    ''' (250, 80), in collection order.
    ''' </summary>
    Public Sub DrawBackyard(ByVal canvas As Graphics)
        canvas.DrawImage(Images.GetBitmap("backyard"), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim plots As Collection = Facilities.GetGardenPlots()
        Dim index As Integer = 0
        For Each plot As ItemStatSet In plots
            With plot
                ' Index 7 lands in column 2 of row 1, at (610, 260).
                Dim x As Integer = BackyardLeft + (index Mod 5) * (TileSize + TileGapX)
                Dim y As Integer = 80 + (index \ 5) * (TileSize + TileGapY)
                ' The key is "by" plus the plot type as two digits, so type 3 gives "by03".
                canvas.DrawImage(Images.GetBitmap("by" + .SecondValue.ToString("00")), x, y, New Rectangle(0, 0, TileSize, TileSize), GraphicsUnit.Pixel)
                If .FifthValue > 0 Then
                    ' The stars are centred along the tile's bottom edge. Three stars are 45
                    ' pixels wide, so they start at x + (160-45)\2 = x + 57.
                    Dim starLeft As Integer = x + (TileSize - .FifthValue * 15) \ 2
                    Dim starTop As Integer = y + TileSize - 15
                    For star As Integer = 1 To .FifthValue
                        canvas.DrawImage(Images.GetBitmap("star"), starLeft + (star - 1) * 15, starTop, New Rectangle(0, 0, 15, 15), GraphicsUnit.Pixel)
                    Next
                End If
                ' Only type-3 plots with a nonzero ThirdValue show an item. The item is drawn as
                ' "i" plus three digits (7 gives "i007") on a dark square 40 pixels below the tile
                ' top, with FourthValue written over its top 20 pixels.
                If .SecondValue = 3 AndAlso .ThirdValue > 0 Then
                    y = y + 40
                    FillTranslucent(canvas, New Point(x, y), New Size(SmallIconSize, SmallIconSize), Color.Black, 50)
                    canvas.DrawRectangle(Pens.Black, New Rectangle(x, y, SmallIconSize, SmallIconSize))
                    DrawIcon(canvas, "i" + plot.ThirdValue.ToString("000"), x, y, SmallIconSize)
                    wx(canvas, plot.FourthValue, Fonts.Meiryo12, New RectangleF(x, y, SmallIconSize, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                End If
                ' The index counts every plot, so positions leave no gaps. The y shift above does
                ' not carry over because the next plot recomputes y.
                index += 1
            End With
        Next plot
    End Sub
    ''' <summary>
    ''' Maps the total member count to a level. Each bound is exclusive: 149 gives 1, 150 gives 2
    ''' and 29999 gives 10. Counts of 30000 or more give 12, so no count produces 11.
    ''' </summary>
    Public Function GetCityLevel() As Integer
        Dim level As Integer
        Dim members As Integer = Progress.TotalMembers()
        If members < 150 Then
            level = 1

        ElseIf members < 300 Then
            level = 2

        ElseIf members < 600 Then
            level = 3

        ElseIf members < 900 Then
            level = 4

        ElseIf members < 1200 Then
            level = 5

        ElseIf members < 2400 Then
            level = 6

        ElseIf members < 5000 Then
            level = 7

        ElseIf members < 10000 Then
            level = 8

        ElseIf members < 20000 Then
            level = 9

        ElseIf members < 30000 Then
            level = 10

        Else
            level = 12

        End If
        Return level
    End Function
    Public Function GetCityImageName() As String
        Dim imageName As String
        Dim level As Integer = GetCityLevel()
        ' Any level above 10, which here can only be 12, reuses the "city10" image.
        If level <= 10 Then
            imageName = "city" + CStr(level)

        Else
            imageName = "city10"

        End If
        Return imageName
    End Function

    ''' <summary>
    ''' Draws the background for the current city level, then each building on a six-column grid
    ''' with a 170x165 pitch starting at (240, 60). The shop's Label serves as both the image key
    ''' and the caption.
    ''' </summary>
    Public Sub DrawCityMap(ByVal canvas As Graphics)
        Dim imageName As String = GetCityImageName()
        canvas.DrawImage(Images.GetBitmap(imageName), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim buildingList As Collection = Progress.GetBuildings()
        Dim index As Integer = 0
        Dim building As ItemStatSet
        ' Called once before the loop, ahead of every FindShop lookup.
        Cities.EnemyCollection()
        For Each building In buildingList
            ' Index 7 lands in column 1 of row 1, at (410, 225).
            Dim x As Integer = 240 + (index Mod 6) * 170
            Dim y As Integer = 60 + (index \ 6) * 165
            Dim shop As TitledCounter = Cities.FindShop(building.SecondValue)
            canvas.DrawImage(Images.GetBitmap(shop.Label), x, y, New Rectangle(0, 0, TileSize, TileSize), GraphicsUnit.Pixel)
            DrawOutlinedText(canvas, shop.Label, Fonts.Meiryo18Bold, 1, x, y + TileSize - 20, TileSize, 20, Color.White, Color.Black, StringAlignment.Center, StringAlignment.Center)
            index += 1
        Next
    End Sub
    ''' <summary>
    ''' Builds the screen in layers, each drawn full-size at the origin so later layers cover
    ''' earlier ones. The layers are an area background picked by quest progress, a city overlay,
    ''' then one overlay per facility.
    ''' </summary>
    Public Sub DrawCityArea(ByVal canvas As Graphics)
        Dim areaImage As String = "cityarea"
        ' Quests are checked highest first. A completed 158 selects variant 3 even if 138 is also
        ' done, and the city overlay below works the same way with 157 and 154.
        If Finance.IsQuestCompleted(158) Then
            areaImage += "3"
        ElseIf Finance.IsQuestCompleted(138) Then
            areaImage += "2"
        Else
            areaImage += "1"
        End If
        canvas.DrawImage(Images.GetBitmap(areaImage), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim cityImage As String = "cityareacity"
        If Finance.IsQuestCompleted(157) Then
            cityImage += "3"
        ElseIf Finance.IsQuestCompleted(154) Then
            cityImage += "2"
        Else
            cityImage += "1"
        End If
        canvas.DrawImage(Images.GetBitmap(cityImage), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim facilityList As Collection = Progress.GetFacilities()
        For Each facility As ItemStatSet In facilityList
            canvas.DrawImage(Images.GetBitmap("facility" + CStr(facility.SecondValue)), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Next facility
    End Sub
    ''' <summary>
    ''' Each lot gets a translucent 320x135 panel in three columns with a 330x145 pitch, starting at
    ''' (240, 50).
    ''' </summary>
    Public Sub DrawStoreList(ByVal canvas As Graphics)
        Dim imageName As String = GetCityImageName()
        canvas.DrawImage(Images.GetBitmap(imageName), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
        Dim lots As Collection = Progress.GetLots()
        Dim index As Integer = 0
        For Each lot As ExtendedStatSet In lots
            With lot
                ' Index 4 lands in column 1 of row 1, at (570, 195).
                Dim x As Integer = 240 + (index Mod 3) * 330
                Dim y As Integer = 50 + (index \ 3) * 145
                FillTranslucent(canvas, New Point(x, y), New Size(320, 135), Color.Black, 50)
                ' Sprite keys are built from stat pairs; SecondStat 1 with ThirdStat 2 gives
                ' "storetile1_2". Both 100x100 images are drawn at the same point 50 pixels above
                ' the panel, so the store image covers the tile.
                Dim tileName As String = "storetile" + CStr(.SecondStat) + "_" + CStr(.ThirdStat)
                Dim storeName As String = "store" + CStr(.FourthStat) + "_" + CStr(.FifthStat)
                wx(canvas, Progress.FormatLotAddress(lot), Fonts.Meiryo12, New RectangleF(x + 100, y + 5, 320, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                canvas.DrawImage(Images.GetBitmap(tileName), x, y - 50, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)
                canvas.DrawImage(Images.GetBitmap(storeName), x, y - 50, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)
                ' Four 30-pixel rating icons are shrunk to 20 and placed 20 pixels apart at the
                ' panel's right end.
                DrawIconRegion(canvas, "road" + CStr(.SecondStat), x + 320 - 90, y + 5, 20, 30)
                DrawIconRegion(canvas, "traffic" + CStr(.ThirdStat), x + 320 - 70, y + 5, 20, 30)
                DrawIconRegion(canvas, "size" + CStr(.FourthStat), x + 320 - 50, y + 5, 20, 30)
                DrawIconRegion(canvas, "looks" + CStr(.FifthStat), x + 320 - 30, y + 5, 20, 30)
                ' A positive SixthStat is the tenant id used for both lookups. Zero or less shows
                ' the no-contract text instead.
                If .SixthStat > 0 Then
                    If .EnabledFlag Then
                        canvas.DrawImage(Images.GetBitmap("lvup"), x + 10, y + 30, New Rectangle(0, 0, 40, 20), GraphicsUnit.Pixel)

                    End If
                    Dim tenant As CharacterRecord = Cities.FindCharacter(.SixthStat)
                    Dim guild As SkillSet = Progress.FindGuild(.SixthStat, True)
                    ' With innerWidth at 262, the four-column row steps by 65 (262\4) and the
                    ' three-column reward row steps by 87.
                    Dim innerWidth As Integer = 320 - 58

                    wx(canvas, If(tenant.Name, ""), Fonts.Meiryo12, New RectangleF(x + 100, y + 30, 315, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    DrawIconRegion(canvas, "guild" + CStr(tenant.SixthAttribute), x + 70, y + 15, 30, 40)
                    Dim columnX As Integer = 0
                    Dim rowY As Integer = 0
                    Dim labels() As String = {"lv", "exp", "time", "pay"}
                    ' The lot's SeventhStat fills the "time" slot; the other three values come
                    ' from the guild record.
                    Dim values() As Integer = {guild.SecondValue, guild.ThirdValue, lot.SeventhStat, guild.SpecialValue}
                    rowY = 45 + y
                    For i As Integer = 0 To labels.Count - 1
                        DrawIconRegion(canvas, labels(i), x + (i Mod 4) * (innerWidth \ 4), rowY, 20, 30)
                        wx(canvas, values(i), Fonts.Meiryo12, New RectangleF(x + 20 + (i Mod 4) * (innerWidth \ 4), rowY + 5, 200, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next
                    ' The guild's indexer supplies stats 0 to 5, drawn 42 pixels apart, 25 pixels
                    ' below the label row.
                    For i As Integer = 0 To 5
                        Dim statX As Integer = x + (i Mod 6) * 42
                        Dim statY As Integer = rowY + 25
                        DrawIconRegion(canvas, "ss" + CStr(i), statX, statY, 20, 30)
                        wx(canvas, guild(i), Fonts.Meiryo12, New RectangleF(statX + 18, statY + 5, 40, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    Dim rewardLabels() As String = {"coin", "pay", "influence"}
                    Dim rewardValues() As Integer = {tenant.SeventhAttribute, tenant.EighthAttribute, tenant.EleventhAttribute}
                    ' The reward row sits 45 pixels below the label row, which is 20 pixels below
                    ' the stat row.
                    rowY = rowY + 45

                    For i As Integer = 0 To rewardLabels.Count - 1
                        columnX = x + (i Mod 3) * (innerWidth \ 3)
                        DrawIconRegion(canvas, rewardLabels(i), columnX, rowY, 20, 30)
                        wx(canvas, rewardValues(i), Fonts.Meiryo12, New Rectangle(columnX + 20, rowY + 5, innerWidth \ 2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next
                    ' A tenant with a town effect gets an extra line: the effect text followed by
                    ' the ThirteenthAttribute amount.
                    If tenant.TwelfthAttribute > 0 Then
                        rowY = rowY + 20
                        DrawIconRegion(canvas, "sozai2", x, rowY, 20, 30)
                        wx(canvas, Guilds.TownEffectText(CType(tenant.TwelfthAttribute, TextCatalog.TownEffect)) & CStr(tenant.ThirteenthAttribute), Fonts.Meiryo12, New Rectangle(x + 20, rowY + 5, innerWidth \ 2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    End If
                Else
                    wx(canvas, "契約なし", Fonts.Meiryo12, New RectangleF(x + 0, y + 70, 320, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                End If
            End With
            index += 1
        Next lot
    End Sub

    ''' <summary>
    ''' Fills the 40-pixel top bar with the season icon, the day, gold, revenue, energy, members,
    ''' budget, four faction columns and ailment counts. The season index is shifted by one, so
    ''' index 0 draws "season1".
    ''' </summary>
    Public Sub DrawStatusBar(ByVal canvas As Graphics)
        DrawIconSized(canvas, "mainbar", 0, 0, 1280, 40)
        DrawIcon(canvas, "season" + CStr(Finance.GetSeasonIndex() + 1), 0, 0, 40)
        Dim textFont As Font = Fonts.Meiryo14Regular
        Dim top As Integer = 2

        wx(canvas, Finance.GetDayOfSeason(), Fonts.Meiryo20Bold, New RectangleF(40, 8, 50, 40), Color.White, StringAlignment.Far, StringAlignment.Center, False)
        wx(canvas, Finance.Gold, textFont, New RectangleF(170, 0 + top, 120, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        wx(canvas, Facilities.CalculateRevenue(), textFont, New RectangleF(170, 20 + top, 80, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)
        wx(canvas, Finance.Energy, textFont, New RectangleF(320, 0 + top, 80, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        wx(canvas, Finance.MaxEnergy, textFont, New RectangleF(320, 20 + top, 80, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        wx(canvas, Progress.TotalMembers(), textFont, New RectangleF(440, 0 + top, 100, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        wx(canvas, Progress.CalculateBudget(), textFont, New RectangleF(440, 20 + top, 100, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        Dim areaLeft As Integer = 540
        Dim padding As Integer = 20
        Dim gap As Integer = 20
        Dim rows As Integer = 2
        Dim labelWidth As Integer = 70
        Dim valueWidth As Integer = 140
        ' columnWidth is 250. Kinds 0 and 1 fill column 0 on rows 0 and 1, and kinds 2 and 3 fill
        ' column 1. For kind 3, the count starts at x 810 and the influence box starts at 540 +
        ' 500 - 140 = 900, on the lower line.
        Dim columnWidth As Integer = labelWidth + valueWidth + padding + gap
        For kind As Integer = 0 To 3
            wx(canvas, Progress.GetFactionMembers(CType(kind, TextCatalog.WorkerKind)), textFont, New RectangleF(areaLeft + padding + (kind \ rows) * columnWidth, (kind Mod rows) * 20 + top, labelWidth, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            wx(canvas, CStr(Progress.GetFactionInfluence(CType(kind, TextCatalog.WorkerKind))) & "/" & CStr(Progress.GetFactionMaxInfluence(CType(kind, TextCatalog.WorkerKind))), textFont, New RectangleF(areaLeft + columnWidth * (kind \ rows + 1) - valueWidth, (kind Mod rows) * 20 + top, valueWidth, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        Next
        Dim iconLeft As Integer = 1040
        Dim shown As Integer = 0
        Dim iconSpacing As Integer = 60
        Dim perRow As Integer = 4
        ' shown advances only for ailments with a positive count, so icons pack without gaps, four
        ' per line and 60 apart. The fifth icon shown wraps to y 20.
        For ailment As Integer = Guilds.AilmentMin() To Guilds.AilmentMax()
            ' The default indexer gives the count for this ailment id.
            Dim count As Integer = Finance(ailment)
            If count > 0 Then
                canvas.DrawImage(Images.GetBitmap("sick" & CStr(ailment)), New Rectangle(iconLeft + (shown Mod perRow) * iconSpacing, (shown \ perRow) * 20, 20, 20), New Rectangle(0, 0, 30, 30), GraphicsUnit.Pixel)
                wx(canvas, count, textFont, New RectangleF(iconLeft + 20 + (shown Mod perRow) * iconSpacing, (shown \ perRow) * 20 + top, 60, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                shown += 1
            End If
        Next
    End Sub
    ' Names the callers use
    ''' <summary>
    ''' The inn (Facilities), as ThumbnailPanel names it when it asks whether a part can be upgraded.
    ''' </summary>
    Public ReadOnly Property ImageResolver As Hotel
        Get
            Return Facilities
        End Get
    End Property

    ''' <summary>
    ''' Adds one line to a day report, the Collection of ListItem that ReportPanel draws. Columns:
    ''' 0 section key ("guild", "influence", "hotel", "shop", "city"), 1 row number within the
    ''' section counted from 1 (0 for the heading), 2 text, 3 True for a row and False for the
    ''' section heading, 4 value (drawn at the row's right end), 5 colour as hex without "#",
    ''' 6 note (drawn in the section's note column), 7 n. For example two "guild" rows get row
    ''' numbers 1 and 2 whatever other sections lie between them.
    ''' </summary>
    Public Sub AddReport(ByVal reports As Collection, ByVal key As String, ByVal text As String, ByVal isRow As Boolean, ByVal color As String, ByVal n As Integer, ByVal value As String, ByVal note As String)
        ' A heading keeps row 0.
        Dim row As Integer = 0
        If isRow Then
            row = 1
            ' Counts the earlier entries with the same key whose column 3 reads back as True, then
            ' numbers the new row one higher. Column 3 holds CStr of a Boolean, which is why CBool
            ' can read it back.
            For Each item As ListItem In reports
                If item.uo(0) = key AndAlso CBool(item.uo(3)) Then
                    row += 1
                End If
            Next
        End If
        Dim entry As New ListItem(10, False)
        entry.up(0, key)
        entry.up(1, CStr(row))
        entry.up(2, text)
        entry.up(3, CStr(isRow))
        entry.up(4, value)
        entry.up(5, color)
        entry.up(6, note)
        entry.up(7, CStr(n))
        ' Entries are appended, so the report keeps insertion order.
        reports.Add(entry)
    End Sub
End Module
