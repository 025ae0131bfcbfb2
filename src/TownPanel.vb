' Shows an information panel with ten page buttons down the left side and a grid of cells whose
' content and shape change with the chosen page. Reset2 redraws the background and buttons through
' cvn, returns to the overview page and calls RefreshList. A page button click stores its Tag as
' the current ViewKind and calls RefreshList again. RefreshList fills _items for that view, sets
' the grid's rows, columns, cell size and scroll step, and passes one integer id per entry to the
' grid. OnItemDraw, the handler for the base ItemDraw event, paints each cell it is given
' according to _view, reading game state from SceneRenderer at draw time.
Partial Public Class TownPanel
    Inherits SubMenuPanel

    ''' <summary>
    ''' Holds the ListItem entries of the current view; RefreshList refills or replaces it and reads
    ''' one id from each entry to pass to the grid.
    ''' </summary>
    Private _items As New ArrayList
    ''' <summary>
    ''' Overlay painted by ShowMessage, created hidden in the constructor; its bitmap is
    ''' MessageWidth by MessageHeight pixels.
    ''' </summary>
    Private _messageBox As PictureBox

    '================================================================================
    ' 定数(入力)
    '================================================================================
    Private Const MessageWidth As Integer = 800
    ''' <summary>
    ''' MessageLeft and MessageTop equal the literal location the constructor gives the box (240,
    ''' 580); ShowMessage copies the background from this point, so changing one without the other
    ''' makes the copied background stop lining up with what lies under the box.
    ''' </summary>
    Private Const MessageLeft As Integer = 240
    Private Const MessageTop As Integer = 580
    ''' <summary>
    ''' With 20-pixel text rows starting at y 10, a height of 130 leaves room for six lines in
    ''' ShowMessage; the sixth spans 110 to 130.
    ''' </summary>
    Private Const MessageHeight As Integer = 130

    '================================================================================
    ' 変数(スクロール制御)
    '================================================================================
    Private _scrollX As Integer = 0
    ''' <summary>
    ''' Reset2 sets these scroll values, together with _scrollX, back to zero before redrawing.
    ''' </summary>
    Private _scrollY As Integer = 0
    Private _scrollIndex As Integer = 0
    Private _scrollMax As Integer = 0

    '================================================================================
    ' 定数(ページ切り替え)
    '================================================================================
    Private Const PageColumns As Integer = 3
    Private Const PageRows As Integer = 4
    ''' <summary>
    ''' Width of each page button bitmap and of the slice taken from the "button" image in cvn; the
    ''' buttons are 50 pixels tall.
    ''' </summary>
    Private Const ButtonWidth As Integer = 120
    Private Const ButtonSpacing As Integer = 20
    Private Const CellWidth As Integer = 180
    Private Const CellHeight As Integer = 120
    ''' <summary>
    ''' Left offset of the page buttons, and also the last two arguments ShowMessage passes to
    ''' GraphicsHelper.xa.
    ''' </summary>
    Private Const Margin As Integer = 20
    Private Const PanelWidth As Integer = 250

    ''' <summary>
    ''' Labels of the ten page buttons; name i is drawn on button i, whose Tag is i + 1, so this
    ''' order must follow the ViewKind values: 宿屋 is Overview, 部屋 is Inns, 宿泊客 is Rooms, and so on
    ''' to 提案 as Proposals.
    ''' </summary>
    Private _pageNames() As String = {"宿屋", "部屋", "宿泊客", "料理", "アイテム", "錬金", "店", "都市", "エリア", "提案"}
    ''' <summary>
    ''' Sized from _pageNames, which is already set because field initialisers run in declaration
    ''' order; ten names give indices 0 to 9.
    ''' </summary>
    Private _pageButtons(_pageNames.Count - 1) As PictureBox

    ''' <summary>
    ''' Starts at 1 so each value equals the Tag of its page button; OnPageButtonClick assigns the
    ''' Tag straight to _view, so a new page needs a member here and a name in _pageNames at the
    ''' matching position.
    ''' </summary>
    Private Enum ViewKind
        Overview = 1
        Inns
        Rooms
        Dishes
        Items
        Alchemy
        Shops
        Cities
        Areas
        Proposals
    End Enum
    ''' <summary>
    ''' Chooses both the data RefreshList loads and the branch OnItemDraw paints; it has to be set
    ''' before RefreshList runs.
    ''' </summary>
    Private _view As ViewKind

    ''' <summary>
    ''' Returns the panel to its opening state: scroll values zero, base Reset, screen and buttons
    ''' redrawn by cvn, then the overview page loaded.
    ''' </summary>
    Public Sub Reset2()
        _scrollX = 0
        _scrollY = 0
        _scrollIndex = 0
        _scrollMax = 0

        Me.Reset()
        Me.cvn()

        Me.BackButton.aqg()

        ' Any page chosen earlier is dropped, so reopening the panel lands on the overview; _view
        ' is set before RefreshList because RefreshList takes its data and grid shape from it.
        Me._view = ViewKind.Overview
        Me.RefreshList()
    End Sub

    ''' <summary>
    ''' Builds the ten page buttons, configures the grid and creates the hidden message box; the
    ''' buttons get blank bitmaps here and only receive their look when cvn paints them.
    ''' </summary>
    Public Sub New(owner As PictureBox)
        MyBase.New(owner)

        '  ------------------------------------------------------------
        '  ボタン
        '  ------------------------------------------------------------

        Me._keyEnabled = False
        Me.ImageName = "front"

        Me.ExecuteButton.Visible = False

        Dim i As Integer

        ' Buttons stack down the left edge 60 pixels apart: button 0 at y 40 and button 9 at y
        ' 580, each 50 pixels tall, so 10 pixels separate neighbours.
        For i = 0 To Me._pageButtons.Count - 1
            Me._pageButtons(i) = New PictureBox

            With Me._pageButtons(i)
                Dim bm As Bitmap = GraphicsHelper.vi(ButtonWidth, 50)

                .Image = bm
                .Location = New Point(Margin, 40 + i * 60)
                .Size = bm.Size
                ' Tag is i + 1 so that it equals the matching ViewKind value read back in
                ' OnPageButtonClick.
                .Tag = i + 1

                ' All buttons share one handler, which tells them apart only by Tag.
                AddHandler .MouseClick, AddressOf Me.OnPageButtonClick
                Me.Controls.Add(Me._pageButtons(i))
            End With
        Next

        '  ------------------------------------------------------------
        '  インフォメーション
        '  ------------------------------------------------------------

        With Me.Menu
            ' These cell sizes are only defaults; every view in RefreshList sets its own ItemWidth
            ' and ItemHeight.
            .ItemWidth = 180
            .ItemHeight = 120

            ' Placed to the right of the page buttons, which end at x 140.
            .Location = New Point(160, 80)

            .BorderWidth = 75
            .LockSelection = True
        End With

        '  ------------------------------------------------------------

        Me._messageBox = New PictureBox

        With Me._messageBox
            .Location = New Point(240, 580)

            Dim bm As Bitmap = GraphicsHelper.vi(MessageWidth, MessageHeight)

            .Image = bm
            .Size = bm.Size
            ' Starts hidden; ShowMessage paints the bitmap but does not change Visible.
            .Visible = False
        End With

        Me.Controls.Add(Me._messageBox)
    End Sub

    '================================================================================
    ' 編集モード
    '================================================================================

    Private Sub ShowMessage(lines() As String)
        ' Draws into the box's own bitmap: each line i goes at y 10 + i * 20 in a 790-wide strip
        ' starting 25 pixels in, so up to six lines fit.
        Using g As Graphics = Graphics.FromImage(Me._messageBox.Image)
            ' Copying the panel image from MessageLeft, MessageTop first wipes any earlier message
            ' and makes the box match the background behind it.
            g.DrawImage(Me.Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, MessageHeight), GraphicsUnit.Pixel)

            GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), 0, 0, MessageWidth, MessageHeight, Margin, Margin)

            For i As Integer = 0 To lines.Count - 1
                ' Empty strings are skipped but still use their row, so a blank entry leaves a
                ' gap: {"a", "", "b"} puts "b" at y 50.
                If lines(i) <> "" Then
                    GraphicsHelper.wx(g, lines(i), Fonts.Meiryo14Regular, New RectangleF(25, 10 + i * 20, 800 - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If
            Next
        End Using

        ' The bitmap was changed in place, so the PictureBox has to be told to repaint before the
        ' new text shows.
        Me._messageBox.Refresh()
    End Sub

    '================================================================================
    ' ボタン(イベント)
    '================================================================================

    Private Sub OnPageButtonClick(sender As Object, e As MouseEventArgs)
        ' Tag holds 1 to 10 from the constructor; the Integer is assigned to the ViewKind field
        ' directly, and clicking the current page's button again simply reloads the same view.
        Dim kind As Integer = CInt(DirectCast(sender, PictureBox).Tag)

        Me._view = kind
        Me.RefreshList()
    End Sub

    Private Sub RefreshList()
        ' Empties the list currently held before the chosen view either refills it or replaces it
        ' with a list from SceneRenderer.
        Me._items.Clear()

        ' True only for the overview, which then gets a scroll step of 1 instead of its column
        ' count.
        Dim oneFlag As Boolean = False

        '  ------------------------------------------------------------
        '  初期化
        '  ------------------------------------------------------------

        Dim myInfomation As SelectableGrid = Me.Menu
        ' Frames are on for every view except the overview, so this line restores them when
        ' leaving the overview.
        myInfomation.ShowFrames = True

        '  ------------------------------------------------------------
        '  データ
        '  ------------------------------------------------------------

        Select Case Me._view
            ' Ten placeholder entries numbered 1 to 10 through ftd; OnItemDraw treats id 1 as the
            ' current summary and ids 2 to 10 as history tables, each in a 1050 by 185 cell with
            ' frames off.
            Case ViewKind.Overview
                '  ------------------------------------------------------------
                '  宿屋
                '  ------------------------------------------------------------

                For i = 1 To 10
                    Dim myDataInn As New ListItem(10, False)

                    myDataInn.ftd = i

                    Me._items.Add(myDataInn)
                Next

                myInfomation.Rows = 1
                myInfomation.Columns = 3

                myInfomation.ItemWidth = 1050
                myInfomation.ItemHeight = 185

                myInfomation.ShowFrames = False

                oneFlag = True

            ' Each remaining view replaces _items with a list from SceneRenderer and sets a grid
            ' shape to suit its cells; rooms, for example, use 3 rows by 4 columns of 300 by 140
            ' pixels.
            Case ViewKind.Inns
                '  ------------------------------------------------------------
                '  部屋
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Facilities.GetFacilityList()

                myInfomation.Rows = 3
                myInfomation.Columns = 4

                myInfomation.ItemWidth = 300
                myInfomation.ItemHeight = 140

            Case ViewKind.Dishes
                '  ------------------------------------------------------------
                '  料理
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Facilities.ListRecipes()

                myInfomation.Rows = 4
                myInfomation.Columns = 5

                myInfomation.ItemWidth = 260
                myInfomation.ItemHeight = 110

            ' ViewKind.Rooms is the page labelled 宿泊客 and shows guest counts per occupation; its
            ' 160-pixel cells hold the six tier and gender lines OnItemDraw draws, the last ending
            ' at 150.
            Case ViewKind.Rooms
                '  ------------------------------------------------------------
                '  宿泊客
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Facilities.GetRangeOptions()

                myInfomation.Rows = 5
                myInfomation.Columns = 2

                myInfomation.ItemWidth = 180
                myInfomation.ItemHeight = 160

            Case ViewKind.Items
                '  ------------------------------------------------------------
                '  アイテム
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Facilities.ListAllItemDefs()

                myInfomation.Rows = 4
                myInfomation.Columns = 5

                myInfomation.ItemWidth = 260
                myInfomation.ItemHeight = 120

            Case ViewKind.Alchemy
                '  ------------------------------------------------------------
                '  錬金
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Facilities.ListCraftableItems()

                myInfomation.Rows = 4
                myInfomation.Columns = 5

                myInfomation.ItemWidth = 260
                myInfomation.ItemHeight = 110

            Case ViewKind.Shops
                '  ------------------------------------------------------------
                '  店
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Progress.GetShopEntries()

                myInfomation.Rows = 4
                myInfomation.Columns = 4

                myInfomation.ItemWidth = 262
                myInfomation.ItemHeight = 140

            Case ViewKind.Cities
                '  ------------------------------------------------------------
                '  都市
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Finance.GetItemList()

                myInfomation.Rows = 6
                myInfomation.Columns = 5

                myInfomation.ItemWidth = 170
                myInfomation.ItemHeight = 110

            Case ViewKind.Areas
                '  ------------------------------------------------------------
                '  エリア
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Finance.GetCommodityList()

                myInfomation.Rows = 4
                myInfomation.Columns = 4

                myInfomation.ItemWidth = 240
                myInfomation.ItemHeight = 130

            Case ViewKind.Proposals
                '  ------------------------------------------------------------
                '  提案
                '  ------------------------------------------------------------

                Me._items = SceneRenderer.Finance.GetActiveQuestList()

                myInfomation.Rows = 4
                myInfomation.Columns = 5

                myInfomation.ItemWidth = 260
                myInfomation.ItemHeight = 110

        End Select

        ' ScrollStep equals the column count in every view except the overview, which gets 1; for
        ' dishes, for example, that is 5.
        If Not oneFlag Then
            myInfomation.ScrollStep = myInfomation.Columns
        Else
            myInfomation.ScrollStep = 1
        End If

        '  ------------------------------------------------------------
        '  リストセット
        '  ------------------------------------------------------------

        If Me._items.Count > 0 Then
            ' The grid gets only integer ids, one per entry in list order, each taken from uo(0)
            ' of the ListItem.
            Dim myList(Me._items.Count - 1) As Integer

            For i = 0 To Me._items.Count - 1
                ' Each element is cast to ListItem, so every list assigned above must hold
                ' ListItem objects or this line throws an InvalidCastException.
                Dim myData As ListItem = Me._items(i)

                myList(i) = myData.uo(0)
            Next

            myInfomation.SetItems(myList)
        Else
            ' An empty list hides the grid instead of calling SetItems.
            Me.Menu.Visible = False
        End If

        myInfomation = Nothing
    End Sub

    '================================================================================
    ' 描画
    '================================================================================

    Private Sub OnItemDraw(ByRef canvas As Graphics, index As Integer, itemId As Integer, selected As Boolean, x As Integer, y As Integer, width As Integer, height As Integer) Handles MyBase.ItemDraw
        ' Paints one cell at x, y of width by height for the given id; each branch looks up its
        ' records by itemId while drawing, so changed game state shows on the next repaint without
        ' rebuilding the list.
        Select Case Me._view
            Case ViewKind.Overview
                Dim labelWidth As Integer = 240
                Dim rowHeight As Integer = 20

                '  ------------------------------------------------------------
                '  宿屋
                '  ------------------------------------------------------------

                If itemId = 1 Then
                    Dim myStrList1() As String = {"都市", "天気", "景気", "治安",
                                        "最大階層", "知名度", "宿屋の評価", "宿屋の評判",
                                        "肥料"}
                    ' Values pair with myStrList1 by index, so both arrays must keep nine entries
                    ' in the same order. In the eighth entry & binds looser than -, so gds 1012
                    ' yields the GetPriceTierName text followed by "(12)".
                    Dim myStrList2() As String = {"ペンタイン",
                                        SceneRenderer.Guilds.WeatherText(SceneRenderer.Finance.gcw),
                                        SceneRenderer.Guilds.RatingText(SceneRenderer.Finance.gcx),
                                        SceneRenderer.Guilds.RatingText(SceneRenderer.Finance.gdg),
                                        CStr(SceneRenderer.Finance.gcy * 3),
                                        SceneRenderer.Guilds.InnReputationText(SceneRenderer.Facilities.GetHotelRank()),
                                        SceneRenderer.Facilities.gdp,
                                        SceneRenderer.Facilities.GetPriceTierName(SceneRenderer.Facilities.gds) & "(" & SceneRenderer.Facilities.gds - 1000 & ")",
                                        SceneRenderer.Facilities.gdn}

                    ' Labels are left-aligned and values right-aligned in the same 240-wide
                    ' rectangle, so each pair shares one 20-pixel row starting at y + 5.
                    For j = 0 To myStrList1.Count - 1
                        GraphicsHelper.wx(canvas, myStrList1(j), Fonts.Meiryo12, New RectangleF(x + 5, y + 5 + j * rowHeight, labelWidth, rowHeight), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        GraphicsHelper.wx(canvas, myStrList2(j), Fonts.Meiryo12, New RectangleF(x + 5, y + 5 + j * rowHeight, labelWidth, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    Next

                    ' Each of the three tables reads its SlotRecord from FindZoneByType with index
                    ' 0 and a different RecordPeriod member: frs, frt, then frx.
                    Dim myLineList As SlotRecord = SceneRenderer.Finance.FindZoneByType(TextCatalog.RecordPeriod.frs, 0)

                    Dim myLineName As String = "一日のベスト"

                    ' Rows of the day table start at x + 290, the season table at x + 550 (240 +
                    ' 100 + 210) and the total table at x + 810 (240 + 150 + 420); each is 210
                    ' wide, so the last ends at x + 1020 inside the 1050-wide cell. The day
                    ' heading alone sits at x + 260.
                    Dim lineX As Integer = 210
                    Dim lineY As Integer = y + 25
                    Dim lineOffset As Integer = 50

                    '  ----------------------------------------------------------

                    GraphicsHelper.wx(canvas, myLineName, Fonts.Meiryo12, New RectangleF(x + labelWidth + 20, y + 5, lineX, rowHeight), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                    ' Row j sits at y + 25 + j * 20, so where the first row lands depends on what
                    ' ReportItemMin returns; the SlotRecord is indexed by the same j as the label
                    ' text.
                    For j = SceneRenderer.Guilds.ReportItemMin() To SceneRenderer.Guilds.ReportItemMax()
                        '  ----------------------------------------------------------

                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.ReportItemText(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        GraphicsHelper.wx(canvas, myLineList(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    Next

                    '  ----------------------------------------------------------

                    Dim mySeasonLineList As SlotRecord = SceneRenderer.Finance.FindZoneByType(TextCatalog.RecordPeriod.frt, 0)

                    Dim myYearLineName As String = "季節のベスト"

                    GraphicsHelper.wx(canvas, myYearLineName, Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 2 + lineX, y + 5, lineX, rowHeight), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                    For j = SceneRenderer.Guilds.ReportItemMin() To SceneRenderer.Guilds.ReportItemMax()
                        '  ----------------------------------------------------------

                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.ReportItemText(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 2 + lineX, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        GraphicsHelper.wx(canvas, mySeasonLineList(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 2 + lineX, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    Next

                    '  ----------------------------------------------------------

                    Dim myYearLineList As SlotRecord = SceneRenderer.Finance.FindZoneByType(TextCatalog.RecordPeriod.frx, 0)

                    Dim myTotalLineName As String = "総合計"

                    GraphicsHelper.wx(canvas, myTotalLineName, Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 3 + lineX * 2, y + 5, lineX, rowHeight), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                    For j = SceneRenderer.Guilds.ReportItemMin() To SceneRenderer.Guilds.ReportItemMax()
                        '  ----------------------------------------------------------

                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.ReportItemText(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 3 + lineX * 2, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        GraphicsHelper.wx(canvas, myYearLineList(j), Fonts.Meiryo12, New RectangleF(x + labelWidth + lineOffset * 3 + lineX * 2, lineY + j * rowHeight, lineX, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    Next

                Else
                    ' Ids 2 to 10 each show six past periods as columns: ids 2 to 6 cover days
                    ' 1–6, 7–12, 13–18, 19–24 and 25–30, ids 7 and 8 seasons 1–6 and 7–12, ids 9
                    ' and 10 years 1–6 and 7–12.
                    Dim mySeasonType As TextCatalog.RecordPeriod = TextCatalog.RecordPeriod.fry

                    '現状
                    Dim mySeasonStart As Integer = 1
                    Dim mySeasonCount As Integer = 6
                    Dim mySeasonWidth As Integer = 130
                    ' myX holds a vertical position: the top of the item rows, 25 pixels below the
                    ' cell top.
                    Dim myX As Integer = y + 25
                    Dim myStr As String = "日前"
                    Dim myNameWidth As Integer = 100

                    Select Case itemId
                        ' Case 2 needs no change because the defaults (type fry, start 1, suffix
                        ' 日前) already describe it.
                        Case 2
                        Case 3
                            mySeasonStart = 7
                        Case 4
                            mySeasonStart = 13
                        Case 5
                            mySeasonStart = 19
                        Case 6
                            mySeasonStart = 25

                        Case 7
                            mySeasonType = TextCatalog.RecordPeriod.fsa
                            myStr = "季節前"
                        Case 8
                            mySeasonType = TextCatalog.RecordPeriod.fsa
                            mySeasonStart = 7
                            myStr = "季節前"

                        Case 9
                            mySeasonType = TextCatalog.RecordPeriod.frz
                            myStr = "年前"
                        Case 10
                            mySeasonType = TextCatalog.RecordPeriod.frz
                            mySeasonStart = 7
                            myStr = "年前"

                    End Select

                    '  ----------------------------------------------------------

                    For j = SceneRenderer.Guilds.ReportItemMin() To SceneRenderer.Guilds.ReportItemMax()
                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.ReportItemText(j), Fonts.Meiryo12, New RectangleF(x + 5, myX + j * rowHeight, myNameWidth, rowHeight), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    ' rt counts columns from 1; column rt starts at x + 105 + 20 * rt + 130 * (rt
                    ' - 1), giving x + 125 for the first and x + 875 for the sixth, whose 130-wide
                    ' box ends at x + 1005. Headings join the period number and suffix, so id 3's
                    ' first column reads 7日前.
                    Dim rt = 1
                    For j = mySeasonStart To mySeasonStart + mySeasonCount - 1
                        GraphicsHelper.wx(canvas, j & myStr, Fonts.Meiryo12, New RectangleF(x + myNameWidth + 5 + 20 * rt + mySeasonWidth * (rt - 1), y + 5, mySeasonWidth, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)

                        '  ----------------------------------------------------------

                        Dim myLineList As SlotRecord = SceneRenderer.Finance.FindZoneByType(mySeasonType, j)

                        For k = SceneRenderer.Guilds.ReportItemMin() To SceneRenderer.Guilds.ReportItemMax()
                            GraphicsHelper.wx(canvas, myLineList(k), Fonts.Meiryo12, New RectangleF(x + myNameWidth + 5 + 20 * rt + mySeasonWidth * (rt - 1), myX + k * rowHeight, mySeasonWidth, rowHeight), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                        Next

                        rt += 1
                    Next
                End If

            ' The room number is drawn right-aligned on top for every id; the details follow only
            ' when IsInstalled is true.
            Case ViewKind.Inns
                '  ------------------------------------------------------------
                '  部屋
                '  ------------------------------------------------------------

                GraphicsHelper.wx(canvas, "No." & itemId, Fonts.Meiryo11, New RectangleF(x + 50, y + 0, width - 50, 16), Color.White, StringAlignment.Far, StringAlignment.Center, False)

                If SceneRenderer.Facilities.IsInstalled(itemId) Then
                    Dim myRoomData = SceneRenderer.Cities.dxx(itemId)
                    Dim myGuest = SceneRenderer.Facilities.FindInstallation(itemId, True)

                    GraphicsHelper.wx(canvas, myRoomData.Title, Fonts.Meiryo12, New RectangleF(x + 2, y + 2, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    ' Icon keys and values pair by index; j Mod 3 and j \ 3 lay the six pairs out
                    ' as three columns 100 apart and two rows 30 apart, so j = 4 lands in column 1
                    ' of row 1.
                    Dim myStrList() As String = {"expense", "pay", "size", "ability0", "hummer", "guest"}
                    Dim myValueList() As Integer = {myRoomData.Range, myRoomData.Cost, myRoomData.Level, myRoomData.Defense, myRoomData.Power, myGuest.Third}

                    For j = 0 To myStrList.Count - 1
                        SceneRenderer.DrawIcon(canvas, myStrList(j), x + 2 + (j Mod 3) * 100, y + 30 + (j \ 3) * 30, 30)
                        GraphicsHelper.wx(canvas, myValueList(j), Fonts.Meiryo12, New RectangleF(x + 30 + (j Mod 3) * 100, y + 35 + (j \ 3) * 30, 70, 30), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    '  ------------------------------------------------------------

                    If myRoomData.Luck <> TextCatalog.RoomTheme.fzj And myRoomData.Luck <> TextCatalog.RoomTheme.fzk Then
                        '  ------------------------------------------------------------

                        For j = 0 To 4
                            ' The source rectangle at row j * 20 picks the j-th 20-pixel tile of
                            ' the vertical strip image; entries 0 to 2 go on the row at y + 95 and
                            ' 3 to 4 on the row at y + 115, each followed by myGuest(j).
                            canvas.DrawImage(SceneRenderer.Images.GetBitmap("不満リスト"), x + (j Mod 3) * 100, y + 95 + (j \ 3) * 20, New Rectangle(0, j * 20, 20, 20), GraphicsUnit.Pixel)
                            GraphicsHelper.wx(canvas, myGuest(j), Fonts.Meiryo12, New RectangleF(x + 20 + (j Mod 3) * 100, y + 95 + (j \ 3) * 20 + 2, 70, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        Next
                    End If
                End If

            Case ViewKind.Rooms
                '  ------------------------------------------------------------
                '  宿泊客
                '  ------------------------------------------------------------

                GraphicsHelper.wx(canvas, SceneRenderer.Guilds.OccupationText(itemId), Fonts.Meiryo12, New RectangleF(x, y + 5, width, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                ' Three tiers times two genders give six lines: rowY is 30 + (j - 1) * 40 + q *
                ' 20, so tier 1 uses 30 and 50, tier 2 70 and 90, tier 3 110 and 130. q 0 takes a
                ' "gm" icon and q 1 a "gw" icon keyed by the two-digit id, such as gm07 for id 7.
                For j = 1 To 3
                    For q = 0 To 1
                        Dim rowY As Integer = 30 + (j - 1) * 40 + q * 20

                        If q = 0 Then
                            SceneRenderer.DrawIconRegion(canvas, "gm" & itemId.ToString("00"), x, y + rowY - 2, 20, 50)
                        Else
                            SceneRenderer.DrawIconRegion(canvas, "gw" & itemId.ToString("00"), x, y + rowY - 2, 20, 50)
                        End If

                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.GenderText(q) & SceneRenderer.Guilds.RankTierText(j) & "客", Fonts.Meiryo11, New RectangleF(x + 20, y + rowY, 100, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        ' The count comes from GetCropYield with the id, tier and gender index,
                        ' right-aligned in the last 100 pixels of the cell.
                        GraphicsHelper.wx(canvas, SceneRenderer.Facilities.GetCropYield(itemId, j, q) & "人", Fonts.Meiryo11, New RectangleF(x + width - 100, y + rowY, 100, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                    Next
                Next

            Case ViewKind.Dishes
                '  ------------------------------------------------------------
                '  料理
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Cities.FindScene(itemId)

                ' The number is drawn for every id; the icon and details appear only once
                ' IsRecipeUnlocked is true.
                GraphicsHelper.wx(canvas, "No." & myData.gjf, Fonts.Meiryo11, New RectangleF(x + 0, y + 2, width - 50, 16), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                If SceneRenderer.Facilities.IsRecipeUnlocked(itemId) Then
                    ' The icon key pads the id to three digits, so id 5 uses c005.
                    SceneRenderer.DrawIcon(canvas, "c" & itemId.ToString("000"), x + 0, y + 10, 50)

                    GraphicsHelper.wx(canvas, myData.gir, Fonts.Meiryo12, New RectangleF(x + 65, y + 2, 180, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    Dim mySeasonList() As Integer = {myData.gix, myData.giy, myData.giz, myData.gja}

                    ' Four season columns share the width after the 50-pixel icon: in a 260-wide
                    ' cell each is (260 - 50) \ 4 = 52 pixels, with its value 20 pixels right of
                    ' the season icon.
                    For c = 0 To 3
                        SceneRenderer.DrawIconRegion(canvas, "season" & (c + 1), x + 50 + (c Mod 4) * ((width - 50) \ 4), y + 30, 20, 40)
                        GraphicsHelper.wx(canvas, mySeasonList(c), Fonts.Meiryo12, New RectangleF(x + 70 + (c Mod 4) * ((width - 50) \ 4), y + 30 + 1, (width - 50 - 40) \ 4, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    ' value2 is both the icon width and the text offset; the four values form a 2
                    ' by 2 grid at x and x + 90, on rows y + 65 and y + 90, since y + 60 + value2
                    ' + 5 equals y + 85 + 5.
                    Dim value2 = 20
                    SceneRenderer.DrawIconRegion(canvas, "coin", x + 0, y + 60, value2, 30)
                    SceneRenderer.DrawIconRegion(canvas, "pay", x + 90, y + 60, value2, 30)
                    SceneRenderer.DrawIconRegion(canvas, "ability3", x + 0, y + 85, value2, 30)
                    SceneRenderer.DrawIconRegion(canvas, "dish", x + 90, y + 85, value2, 30)

                    GraphicsHelper.wx(canvas, myData.gis, Fonts.Meiryo12, New RectangleF(x + value2, y + 60 + 5, 90 - value2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    GraphicsHelper.wx(canvas, myData.git, Fonts.Meiryo12, New RectangleF(x + value2 + 90, y + 60 + 5, 90 - value2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    GraphicsHelper.wx(canvas, myData.giu, Fonts.Meiryo12, New RectangleF(x + value2, y + 60 + value2 + 5, 90 - value2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    GraphicsHelper.wx(canvas, SceneRenderer.Facilities.dok(itemId), Fonts.Meiryo12, New RectangleF(x + value2 + 90, y + 85 + 5, 90 - value2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If

            Case ViewKind.Items
                '  ------------------------------------------------------------
                '  アイテム
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Cities.FindDialog(itemId)

                GraphicsHelper.wx(canvas, "No." & myData.gkb, Fonts.Meiryo11, New RectangleF(x + 5, y + 0, width - 50, 16), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                ' The cell shows only its number until dju reports a Strength above zero;
                ' IsItemReady then only switches the name between white and yellow.
                Dim myData2 = SceneRenderer.Facilities.dju(itemId, True)

                If myData2.Strength > 0 Then
                    SceneRenderer.DrawIcon(canvas, "i" & itemId.ToString("000"), x + 0, y + 10, 50)

                    If SceneRenderer.Facilities.IsItemReady(itemId) Then
                        GraphicsHelper.wx(canvas, myData.gjo, Fonts.Meiryo12, New RectangleF(x + 50, y + 15, width - 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Else
                        GraphicsHelper.wx(canvas, myData.gjo, Fonts.Meiryo12, New RectangleF(x + 50, y + 15, width - 50, 20), Color.Yellow, StringAlignment.Near, StringAlignment.Center, False)
                    End If

                    ' Stars use (gjs - 1) \ 2 + 1 with integer division: gjs 1 or 2 gives one
                    ' star, 3 or 4 two, 5 three, placed 15 pixels apart after the icon.
                    For c = 1 To (myData.gjs - 1) \ 2 + 1
                        SceneRenderer.DrawIcon(canvas, "star", x + 50 + (c - 1) * 15, y + 35, 15)
                    Next

                    ' Layout values: value is the text offset past each icon and the icon height,
                    ' extension the current row's top (55, then 75, then 95), value2 the left edge
                    ' of the right-hand column.
                    Dim value = 30

                    Dim valueY = 25

                    Dim extension = 55

                    Dim textWidth = 90

                    Dim value2 = 100

                    SceneRenderer.DrawIconRegion(canvas, "box", x + 0, y + extension, 20, value)
                    GraphicsHelpers.DrawTextLines(canvas, myData2.Agility, Fonts.Meiryo12, New RectangleF(x + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)

                    SceneRenderer.DrawIconRegion(canvas, "coin", x + value2, y + extension, 20, value)
                    Dim myFont As Font = Fonts.Meiryo12
                    GraphicsHelpers.DrawTextLines(canvas, myData.gjr, myFont, New RectangleF(x + value2 + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)

                    extension += 20

                    SceneRenderer.DrawIconRegion(canvas, "research", x + 0, y + extension, 20, value)
                    GraphicsHelpers.DrawTextLines(canvas, myData2.Intellect & "/" & myData.gjq, myFont, New RectangleF(x + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)

                    ' Further detail appears only after Intellect reaches gjq, the same pair
                    ' printed as progress on the research row above.
                    If myData2.Intellect >= myData.gjq Then
                        '  ------------------------------------------------------------

                        If myData.gjp Then
                            ' When gjp is set, the leaf and hiryo icons and gjt go to the right of
                            ' the star area at y + 35, starting at x + 135.
                            SceneRenderer.DrawIconRegion(canvas, "leaf", x + 50 + 75 + 10, y + 35, 20, 30)
                            SceneRenderer.DrawIconRegion(canvas, "hiryo", x + 50 + 75 + 10 + 25, y + 35, 20, 30)

                            GraphicsHelpers.DrawTextLines(canvas, myData.gjt, myFont, New RectangleF(x + 50 + 75 + 10 + 50, y + 35, textWidth, valueY), Color.White, StringAlignment.Near, True)
                        End If

                        '  ------------------------------------------------------------

                        If myData.gjx > 0 Then
                            SceneRenderer.DrawIconRegion(canvas, "sick" & myData.gjx, x + value2, y + extension, 20, value)

                            ' With gjz set, a medicine icon is inserted first and gjy moves right
                            ' by one more 30-pixel offset.
                            If Not myData.gjz Then
                                GraphicsHelpers.DrawTextLines(canvas, myData.gjy, myFont, New RectangleF(x + value2 + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)
                            Else
                                SceneRenderer.DrawIconRegion(canvas, "medicine", x + value2 + value, y + extension, 20, value)
                                GraphicsHelpers.DrawTextLines(canvas, myData.gjy, myFont, New RectangleF(x + value2 + value + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)
                            End If
                        End If

                        ' The heart row is reached only inside this branch, so it always sits at y
                        ' + 95.
                        extension += 20

                        SceneRenderer.DrawIconRegion(canvas, "heart", x + 0, y + extension, 20, value)
                        GraphicsHelpers.DrawTextLines(canvas, myData.gju, myFont, New RectangleF(x + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)

                        SceneRenderer.DrawIconRegion(canvas, "heartmax", x + value2, y + extension, 20, value)
                        Dim str As String = myData.gjv & "/" & myData.gjw
                        GraphicsHelpers.DrawTextLines(canvas, str, myFont, New RectangleF(x + value2 + value, y + extension, textWidth, valueY), Color.White, StringAlignment.Near, True)
                    End If
                End If

            Case ViewKind.Alchemy
                '  ------------------------------------------------------------
                '  錬金
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Cities.FindDialog(itemId)

                GraphicsHelper.wx(canvas, "No." & myData.gkb, Fonts.Meiryo11, New RectangleF(x + 50, y + 1, width - 50, 16), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                If SceneRenderer.Facilities.dju(itemId, True).Strength > 0 Then
                    SceneRenderer.DrawIcon(canvas, "i" & itemId.ToString("000"), x + 0, y + 0, 50)

                    If SceneRenderer.Facilities.IsItemReady(itemId) Then
                        GraphicsHelper.wx(canvas, myData.gjo, Fonts.Meiryo12, New RectangleF(x + 50, y + 15, width - 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Else
                        GraphicsHelper.wx(canvas, myData.gjo, Fonts.Meiryo12, New RectangleF(x + 50, y + 15, width - 50, 20), Color.Yellow, StringAlignment.Near, StringAlignment.Center, False)
                    End If

                    For c = 1 To (myData.gjs - 1) \ 2 + 1
                        SceneRenderer.DrawIcon(canvas, "star", x + 50 + (c - 1) * 15, y + 35, 15)
                    Next

                    ' Ingredients come from scanning the whole TileCollection on every draw and
                    ' keeping entries whose gki equals the id; each match adds one 20-pixel line
                    ' below y + 50, written as name * count(stock).
                    Dim myDataList = SceneRenderer.Cities.TileCollection()
                    Dim myY = 0

                    For Each myData2 As RecipeIngredient In myDataList
                        If myData2.gki = itemId Then
                            GraphicsHelper.wx(canvas, SceneRenderer.Facilities.dps(myData2.gkj) & " * " & myData2.gkk & "(" & SceneRenderer.Facilities.GetItemStock(myData2.gkj) & ")", Fonts.Meiryo12, New RectangleF(x + 10, y + 50 + myY * 20, width - 0, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                            myY += 1
                        End If
                    Next
                End If

            Case ViewKind.Shops
                '  ------------------------------------------------------------
                '  店
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Progress.FindGuild(itemId, True)

                Dim myData2 = SceneRenderer.Cities.FindCharacter(itemId)

                GraphicsHelper.wx(canvas, "No." & myData2.FourteenthAttribute, Fonts.Meiryo11, New RectangleF(x + 50, y + 0, width - 50, 16), Color.White, StringAlignment.Far, StringAlignment.Center, False)

                If myData.FirstValue > 0 Then
                    GraphicsHelper.wx(canvas, myData2.Name, Fonts.Meiryo12, New RectangleF(x + 20, y + 2, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    ' Icon keys join a prefix with an attribute value, so road with
                    ' SecondAttribute 2 gives road2; the four icons sit 20 pixels apart after the
                    ' label at x + 80.
                    Dim myStrList() As String = {"road" & myData2.SecondAttribute, "traffic" & myData2.ThirdAttribute,
                                       "size" & myData2.FourthAttribute, "looks" & myData2.FifthAttribute}

                    SceneRenderer.DrawIconRegion(canvas, "guild" & myData2.SixthAttribute, x, y + 0, 20, 40)

                    GraphicsHelper.wx(canvas, "希望店舗", Fonts.Meiryo12, New RectangleF(x, y + 25, 80, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    For j = 0 To 3
                        Dim myX As Integer = 80 + x + j * 20
                        Dim myY As Integer = y + 20

                        SceneRenderer.DrawIconRegion(canvas, myStrList(j), myX, myY, 20, 30)
                    Next

                    '  ------------------------------------------------------------

                    Dim myX2 As Integer = 0
                    Dim myY2 As Integer = 0

                    Dim myStrList2() As String = {"lv", "exp", "time"}
                    ' The third value is GetRentForLevel applied to the level held in SecondValue;
                    ' columns are width \ 4 wide, so only three of the four slots are used.
                    Dim myValueList2() As Integer = {myData.SecondValue, myData.ThirdValue, SceneRenderer.Progress.GetRentForLevel(myData.SecondValue)}

                    For j = 0 To myStrList2.Count - 1
                        SceneRenderer.DrawIconRegion(canvas, myStrList2(j), (j Mod 4) * (width \ 4) + x, y + 45, 20, 30)
                        GraphicsHelper.wx(canvas, myValueList2(j), Fonts.Meiryo12, New RectangleF(x + 20 + (j Mod 4) * (width \ 4), y + 50, (width \ 4), 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    '  ------------------------------------------------------------

                    For j = 0 To 5
                        Dim myX As Integer = x + (j Mod 6) * (width \ 6)
                        Dim myY As Integer = y + 65

                        SceneRenderer.DrawIconRegion(canvas, "ss" & j, myX, myY, 20, 30)
                        GraphicsHelper.wx(canvas, myData(j), Fonts.Meiryo12, New RectangleF(myX + 18, myY + 5, 40, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    '  ------------------------------------------------------------

                    Dim myStrList3() As String = {"coin", "pay", "influence"}
                    Dim myValueList3() As Integer = {myData2.SeventhAttribute, myData2.EighthAttribute, myData2.EleventhAttribute}

                    For j = 0 To myStrList3.Count - 1
                        myY2 = y + 85
                        myX2 = x + (j Mod 3) * (width \ 3)

                        SceneRenderer.DrawIconRegion(canvas, myStrList3(j), myX2, myY2, 20, 30)
                        GraphicsHelper.wx(canvas, myValueList3(j), Fonts.Meiryo12, New Rectangle(myX2 + 20, myY2 + 5, width \ 2, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    '  ------------------------------------------------------------

                    If myData2.TwelfthAttribute > 0 Then
                        SceneRenderer.DrawIconRegion(canvas, "sozai2", x + 0, y + 105, 20, 30)
                        GraphicsHelper.wx(canvas, SceneRenderer.Guilds.TownEffectText(myData2.TwelfthAttribute) & myData2.ThirteenthAttribute, Fonts.Meiryo12, New Rectangle(x + 20, y + 105 + 5, 180, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    End If
                End If

            Case ViewKind.Cities
                '  ------------------------------------------------------------
                '  都市
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Finance.FindFriend(itemId, True)

                ' Details need Quantity above zero; the lock icon is drawn only for locked
                ' entries, while the level icon and Level always follow.
                If myData.Quantity > 0 Then
                    Dim myData2 = SceneRenderer.Cities.FindMonster(itemId)

                    GraphicsHelper.wx(canvas, myData2.Name, Fonts.Meiryo14Regular, New RectangleF(x + 0, y + 2, width, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                    If myData.Locked Then
                        SceneRenderer.DrawIconRegion(canvas, "sozai5", x + 0, y + 20, 20, 30)
                    End If

                    SceneRenderer.DrawIconRegion(canvas, "sozai4", x + 20, y + 20, 20, 30)
                    GraphicsHelper.wx(canvas, myData.Level, Fonts.Meiryo12, New RectangleF(x + 40, y + 2 + 20, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    Dim myDataList = SceneRenderer.Cities.SkillCollection()

                    ' Specialties are placed by their Slot value, not by match order: Slot 1 lands
                    ' at y + 42 and Slot 2 at y + 62, so two entries with the same slot draw in
                    ' one place.
                    For Each myData3 As CitySpecialty In myDataList
                        If myData3.CityId = itemId Then
                            GraphicsHelper.wx(canvas, "特産" & myData3.Slot & " " & SceneRenderer.Guilds.IngredientText(myData3.Ingredient), Fonts.Meiryo12, New RectangleF(x + 0, y + 2 + 20 + myData3.Slot * 20, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        End If
                    Next
                End If

            Case ViewKind.Areas
                '  ------------------------------------------------------------
                '  エリア
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Finance.FindProject(itemId, True)

                ' FirstCounter above zero gates the cell; ThirdCounter and SecondCounter then
                ' share one row at x + 20 and x + 80.
                If myData.FirstCounter > 0 Then
                    Dim myData2 = SceneRenderer.Cities.FindNpc(itemId)

                    GraphicsHelper.wx(canvas, myData2.gkq, Fonts.Meiryo14Regular, New RectangleF(x + 0, y + 2, width, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)
                    SceneRenderer.DrawIconRegion(canvas, "sozai6", x + 0, y + 20, 20, 30)
                    GraphicsHelper.wx(canvas, myData.ThirdCounter, Fonts.Meiryo12, New RectangleF(x + 20, y + 2 + 20, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    SceneRenderer.DrawIconRegion(canvas, "sozai3", x + 60, y + 20, 20, 30)
                    GraphicsHelper.wx(canvas, myData.SecondCounter, Fonts.Meiryo12, New RectangleF(x + 80, y + 2 + 20, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    Dim myDataList = SceneRenderer.Cities.EventCollection()
                    Dim myX = 0

                    ' Only entries for this id with a positive GetTravelValue are drawn, and myX
                    ' grows only for those, so skipped entries leave no gap; names stay yellow
                    ' while IsItemReady is false.
                    For Each myData3 As Equipment In myDataList
                        If myData3.gkm = itemId Then
                            Dim myValue As Integer = SceneRenderer.Finance.GetTravelValue(itemId, myData3.gko)

                            If myValue > 0 Then
                                SceneRenderer.DrawIconRegion(canvas, "sozai1", x + 0, y + 40 + myX * 20, 20, 30)

                                If SceneRenderer.Facilities.IsItemReady(myData3.gko) Then
                                    GraphicsHelper.wx(canvas, SceneRenderer.Facilities.dps(myData3.gko), Fonts.Meiryo12, New RectangleF(x + 20, y + 2 + 40 + myX * 20, width, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                                Else
                                    GraphicsHelper.wx(canvas, SceneRenderer.Facilities.dps(myData3.gko), Fonts.Meiryo12, New RectangleF(x + 20, y + 2 + 40 + myX * 20, width, 20), Color.Yellow, StringAlignment.Near, StringAlignment.Center, False)
                                End If

                                GraphicsHelper.wx(canvas, myValue, Fonts.Meiryo12, New RectangleF(x + 20, y + 2 + 40 + myX * 20, width - 30, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)

                                myX += 1
                            End If
                        End If

                        myData3 = Nothing
                    Next
                End If

            Case ViewKind.Proposals
                '  ------------------------------------------------------------
                '  提案
                '  ------------------------------------------------------------

                Dim myData = SceneRenderer.Finance.ded(itemId, True)
                Dim myData2 = SceneRenderer.Cities.FindChest(itemId)

                ' Proposal cells show the title centred and the progress text beside a time icon.
                GraphicsHelper.wx(canvas, SceneRenderer.Finance.GetQuestTitle(itemId), Fonts.Meiryo12, New RectangleF(x + 0, y + 5, width, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)
                SceneRenderer.DrawIconRegion(canvas, "time", x + 20, y + 25, 20, 30)
                GraphicsHelper.wx(canvas, SceneRenderer.Finance.GetQuestProgress(itemId), Fonts.Meiryo12, New RectangleF(x + 42, y + 26, 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

        End Select
    End Sub

    Private Sub OnItemClick(index As Integer) Handles MyBase.ItemClick
    End Sub

    Private Sub OnItemHover(index As Integer) Handles MyBase.ItemHover
    End Sub

    '================================================================================
    ' 画面描画
    '================================================================================

    ''' <summary>
    ''' Draws the screen after Reset: the background with the title and the status bar, then the
    ''' ten page buttons over it (each copies the background under itself first).
    ''' </summary>
    Private Sub cvn()
        ' titleLeft centres the 400-wide title on a 1280-pixel width: (1280 - 400) \ 2 = 440.
        Dim titleWidth As Integer = 400
        Dim titleLeft As Integer = (1280 - titleWidth) \ 2
        Dim titleTop As Integer = 10

        ' The Graphics from RenderBackground is disposed at End Using; the title text is drawn
        ' over the calcmsg image in the same rectangle.
        Using g As Graphics = RenderBackground(True, 0)
            SceneRenderer.DrawIconSized(g, "calcmsg", titleLeft, titleTop, titleWidth, 50)
            GraphicsHelper.DrawOutlinedText(g, SceneRenderer.Guilds.ActionTypeText(TextCatalog.ActionType.Info), Fonts.Meiryo18Bold, 1, titleLeft, titleTop, titleWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

            SceneRenderer.DrawStatusBar(g)
        End Using

        RefreshButtons()

        For i As Integer = 0 To Me._pageButtons.Count - 1
            With Me._pageButtons(i)
                Using g As Graphics = Graphics.FromImage(.Image)
                    ' Each button first copies the panel image under its own bounds, so any part
                    ' the button image leaves uncovered matches the background; this relies on the
                    ' background drawn above being finished.
                    g.DrawImage(Me.Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                    g.DrawImage(SceneRenderer.Images.GetBitmap("button"), 0, 0, New Rectangle(0, 0, ButtonWidth, 50), GraphicsUnit.Pixel)
                    GraphicsHelper.DrawOutlinedText(g, Me._pageNames(i), Fonts.Meiryo14Regular, 1, 0, 0, .Width, .Height, Color.Black, Color.Blue, StringAlignment.Center, StringAlignment.Center)
                End Using
                ' The bitmap was redrawn in place, so Refresh is what makes the new label show.
                .Refresh()
                .Visible = True
            End With
        Next
    End Sub

End Class
