' Runs a plot selection screen on top of SubMenuPanel for three actions: Build, Upgrade and
' Cultivate. BeginSelection loads the plot list for the chosen action, draws a 3x5 tile grid and
' sets up the base Menu. Mouse moves hit-test the same grid into _hoverNumber. A left click on a
' tile then either opens the Menu with candidate ids (Build, Cultivate) or picks the plot at once
' (Upgrade). The Menu's ItemDraw and SelectionChanged events draw the candidates and record the
' pick, after which UpdateConfirmation prices it, fills the info box and enables the execute
' button only when every cost is covered. ExecuteRequested then applies the action with
' _buildingId and _selectedNumber.
Option Explicit On
''' <summary>
''' All selection state is reset by BeginSelection, so it must run before any mouse or Menu event
''' reads _items.
''' </summary>
Public Class FacilitySelectPanel
    Inherits SubMenuPanel

    'ヘッダー-------------
    Dim _actionType As TextCatalog.ActionType
    ''' <summary>
    ''' ItemStatSet entries in display order; tile number n (1-based) maps to _items(n - 1), and the
    ''' grid shows at most 15 of them.
    ''' </summary>
    Dim _items As ArrayList '施設リスト
    'バナー----------------
    Dim _infoBox As PictureBox
    ''' <summary>
    ''' Same box as the literal 800x110 at (240, 600) used by the constructor and ShowInfo, so a
    ''' change must be made in all three places.
    ''' </summary>
    Const InfoWidth As Integer = 800
    Const InfoLeft As Integer = 240
    Const InfoTop As Integer = 600
    Const InfoHeight As Integer = 110
    '操作
    Dim _buildingId As Integer '=建物のId
    ''' <summary>
    ''' Candidate id picked from the Menu (a room or crop id from the ids array built in
    ''' HandleMouseClick), used for previews, costs and execution.
    ''' </summary>
    Dim _selectedNumber As Integer '番号
    ''' <summary>
    ''' 1-based tile number of the last clicked plot; HandleSelectionChanged copies it into
    ''' _buildingId.
    ''' </summary>
    Dim _selectedPlace As Integer '選択した場所

    '建物マス
    Const BuildingRows As Integer = 3
    Const BuildingColumns As Integer = 5
    Const BuildingTop As Integer = 120
    Const BuildingGap As Integer = 20
    Const BuildingWidth As Integer = 160
    Const BuildingHeight As Integer = 130

    'バックヤードマス
    Const BackyardIconSize As Integer = 30
    Const BackyardLeft As Integer = 200
    ''' <summary>
    ''' 1-based tile under the pointer, 0 when the pointer is over no tile or over a tile past the
    ''' end of _items.
    ''' </summary>
    Dim _hoverNumber As Integer 'マウスを合わせている番号

    'ステータス
    'ボトム-----------------------------
    Private Sub DrawScreen()
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim line3 As String = ""
        ' The Graphics is disposed at End Using, so all drawing onto the panel image must stay
        ' inside this block.
        Using img As Graphics = RenderBackground(True, 0)
            Dim ox, oy, w As Integer
            w = 400
            ' Centres the 400-wide banner: (1280 - 400) \ 2 = 440.
            ox = (1280 - w) \ 2
            oy = 60
            SceneRenderer.DrawIconSized(img, "calcmsg", ox, oy, w, 50)

            'タイトル
            Dim title As String = ""
            Select Case _actionType
                Case TextCatalog.ActionType.Build
                    title = "設置"
                    line1 = "設置する土地を選択してください"
                Case TextCatalog.ActionType.Upgrade
                    title = "強化"
                    line1 = "強化する建物を選択してください"
                    line2 = "最大星５です"
                Case TextCatalog.ActionType.Cultivate
                    title = "栽培"
                    line1 = "栽培する畑を選択してください"
                    line2 = "畑のレベル(星)が高いほど栽培できるアイテムが増えます"
                    ' The third guidance line includes the current Facilities.gdn value, which
                    ' UpdateConfirmation compares against the crop's gjt cost.
                    line3 = "栽培は肥料を消費します(所持" & SceneRenderer.Facilities.gdn & ")"
                Case Else
            End Select
            GraphicsHelper.DrawOutlinedText(img, title, Fonts.Meiryo18Bold, 1, ox, oy, w, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)


            '建物一覧
            Dim n As Integer = 0
            For Each item As ItemStatSet In _items
                ' Tile position from index: n = 7 gives column 2 and row 1, so ox = 200 + 360 =
                ' 560 and oy = 120 + 160 = 280.
                ox = 200 + 180 * (n Mod 5)
                oy = 120 + 160 * (n \ 5)

                ' Only the chosen plot gets a preview of the pending action; every other tile is
                ' drawn as it currently stands in the Else branch.
                If item.FirstValue = _buildingId Then
                    Select Case _actionType
                        Case TextCatalog.ActionType.Build
                            img.DrawRectangle(Pens.White, New Rectangle(ox, oy, 160, 130))
                            ' The Build preview shows the candidate room's image instead of the
                            ' plot's own; the source rectangle starts at y = 30, so the top 30
                            ' pixels of each 160-tall image are cropped to fit the 130-tall tile.
                            img.DrawImage(SceneRenderer.Images.GetBitmap("by" & _selectedNumber.ToString("00")), ox, oy, New Rectangle(0, 30, 160, 130), GraphicsUnit.Pixel) 'このままで問題ない(インターフェイスとしてのキャレクター
                        Case TextCatalog.ActionType.Upgrade
                            img.DrawImage(SceneRenderer.Images.GetBitmap("by" & item.SecondValue.ToString("00")), ox, oy, New Rectangle(0, 30, 160, 130), GraphicsUnit.Pixel) 'このままで問題ない(インターフェイスとしてのキャレクター
                            img.DrawRectangle(Pens.White, New Rectangle(ox, oy, 160, 130))
                        Case TextCatalog.ActionType.Cultivate
                            img.DrawImage(SceneRenderer.Images.GetBitmap("by" & item.SecondValue.ToString("00")), ox, oy, New Rectangle(0, 30, 160, 130), GraphicsUnit.Pixel)
                            ' The Cultivate preview draws a darkened 50x50 corner with the
                            ' candidate crop icon and its GetCropHarvestTime text over the field
                            ' image.
                            GraphicsHelper.FillTranslucent(img, New Point(ox, oy), New Size(50, 50), Color.Black, 50)
                            img.DrawRectangle(Pens.Black, New Rectangle(ox, oy, 50, 50))
                            'すでに設置されている右下番号
                            SceneRenderer.DrawIcon(img, "i" & _selectedNumber.ToString("000"), ox, oy, 50)
                            GraphicsHelper.wx(img, SceneRenderer.Facilities.GetCropHarvestTime(_selectedNumber), Fonts.Meiryo12, New RectangleF(ox, oy, 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
                        Case Else
                    End Select
                    ' A plot with a non-zero ThirdValue gets its own item icon and FourthValue
                    ' text in the same 50x50 corner, drawn after any preview, so it covers the
                    ' Cultivate preview when both exist.
                    If item.ThirdValue > 0 Then
                        GraphicsHelper.FillTranslucent(img, New Point(ox, oy), New Size(50, 50), Color.Black, 50)
                        img.DrawRectangle(Pens.Black, New Rectangle(ox, oy, 50, 50))
                        SceneRenderer.DrawIcon(img, "i" & item.ThirdValue.ToString("000"), ox, oy, 50)
                        GraphicsHelper.wx(img, item.FourthValue, Fonts.Meiryo12, New RectangleF(ox, oy, 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
                    End If
                Else
                    img.DrawImage(SceneRenderer.Images.GetBitmap("by" & item.SecondValue.ToString("00")), ox, oy, New Rectangle(0, 30, 160, 130), GraphicsUnit.Pixel) 'このままで問題ない(インターフェイスとしてのキャレクター
                    If item.ThirdValue > 0 Then
                        GraphicsHelper.FillTranslucent(img, New Point(ox, oy), New Size(50, 50), Color.Black, 50)
                        img.DrawRectangle(Pens.Black, New Rectangle(ox, oy, 50, 50))
                        SceneRenderer.DrawIcon(img, "i" & item.ThirdValue.ToString("000"), ox, oy, 50)
                        GraphicsHelper.wx(img, item.FourthValue, Fonts.Meiryo12, New RectangleF(ox, oy, 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center) 'ここreturn使ってます※
                    End If
                End If

                ' Stars are drawn only for plots with a building (SecondValue > 0), centred along
                ' the tile's bottom edge.
                If item.SecondValue > 0 Then
                    Dim nk As Integer '☆の開始x座標
                    Dim ty As Integer '☆のy座標
                    Dim s As Integer '★の数
                    ' Centring: FifthValue = 3 gives a row 45 wide, so nk = ox + (160 - 45) \ 2 =
                    ' ox + 57, and ty = oy + 115.
                    nk = ox + (BuildingWidth - item.FifthValue * 15) \ 2
                    ty = oy + BuildingHeight - 15
                    s = item.FifthValue
                    For q As Integer = 1 To s
                        img.DrawImage(SceneRenderer.Images.GetBitmap("star"), nk + (q - 1) * 15, ty, New Rectangle(0, 0, 15, 15), GraphicsUnit.Pixel)
                    Next
                End If
                n += 1
            Next
            SceneRenderer.DrawStatusBar(img)
        End Using

        ' Button refresh runs after the image is rebuilt and before the info box is written.
        RefreshButtons()

        'ステータス
        Select Case _actionType
            Case TextCatalog.ActionType.Build
                ShowInfo(line1, line2, line3)
            Case TextCatalog.ActionType.Upgrade
                ShowInfo(line1, line2, line3)
            Case TextCatalog.ActionType.Cultivate
                ShowInfo(line1, line2, line3)
            Case Else
        End Select
    End Sub
    '描画=================================
    Public Sub BeginSelection(actionType As TextCatalog.ActionType)
        _actionType = actionType

        ' The Menu stays hidden until a tile click calls Show with candidate ids.
        Menu.Visible = False
        _buildingId = 0
        _selectedNumber = 0
        _selectedPlace = 0
        _hoverNumber = 0

        ' The list depends on the action type, so each mode gets its own set of tiles.
        _items = SceneRenderer.Facilities.ListGardenPlots(_actionType)
        ' Reset runs before DrawScreen, so the first draw starts from the base panel's reset
        ' state.
        Reset()

        DrawScreen()

        '選択要素
        If _items.Count > 0 Then
            With Menu
                ' Only Build and Cultivate set a layout, because Upgrade never opens the Menu;
                ' there the Menu keeps whatever layout it already had.
                If _actionType = TextCatalog.ActionType.Build Then
                    .Rows = 3
                    .Columns = 2
                    .ItemWidth = 160
                    .ItemHeight = 160
                ElseIf _actionType = TextCatalog.ActionType.Cultivate Then
                    .Rows = 3
                    .Columns = 2
                    .ItemWidth = 240
                    .ItemHeight = 170
                End If

                ' The scroll step is set to the column count, 2 in both layouts.
                .ScrollStep = .Columns

                ' The x offset uses Rows and ItemWidth. For Build, with gap g, this is (1280 - 480
                ' - 2g) \ 2, and the top edge is fixed at 120.
                .Location = New Point((1280 - .Rows * .ItemWidth - (.Rows - 1) * .HorizontalGap) \ 2, 120)

                .BorderWidth = 50
                .LockSelection = True
            End With
        Else
            ' With no plots at all, nothing is configured and a single line per mode is shown; an
            ' unknown mode leaves msg empty, and nothing is shown.
            Dim msg As String = ""
            Select Case _actionType
                Case TextCatalog.ActionType.Build
                    msg = "裏庭にスペースがありません"
                Case TextCatalog.ActionType.Upgrade
                    msg = "最大まで強化されています"
                Case TextCatalog.ActionType.Cultivate
                    msg = "栽培できる畑がありません"
            End Select
            If msg <> "" Then
                ShowInfo(msg)
            End If
        End If

    End Sub
    'コンストラクタオーバーライド
    Sub New(parentBox As PictureBox)
        MyBase.New(parentBox, "", "")

        _buildingId = 0
        _selectedNumber = 0
        _selectedPlace = 0
        _hoverNumber = 0

        ' Keyboard input is switched off here; selection on this panel runs through the mouse
        ' handlers.
        _keyEnabled = False
        ImageName = "backyard"


        'バナー
        _titlePanel.Location = New Point(490, 50)
        ResizeTitlePanel(400, 50)

        'メイン------
        '栽培表示
        _infoBox = New PictureBox
        With _infoBox
            .Location = New Point(240, 600)
            ' The info box takes the size of the bitmap returned for 800x110, and ShowInfo draws
            ' into that bitmap directly.
            Dim bm As Bitmap = GraphicsHelper.vi(800, 110)
            .Image = bm
            .Size = bm.Size
            .Visible = True
        End With
        Controls.Add(_infoBox)


    End Sub

    ''' <summary>
    ''' Repaints the whole info box each call, so text from an earlier call never remains. Up to
    ''' four lines are drawn at y = 10, 30, 50 and 70, each 20 high; empty strings are skipped,
    ''' leaving a blank row.
    ''' </summary>
    Private Sub ShowInfo(ca As String, Optional cb As String = "", Optional cc As String = "", Optional cd As String = "")
        Using g As Graphics = Graphics.FromImage(Me._infoBox.Image)
            ' Copies the panel image's region under the box (240, 600, 800x110) as a background,
            ' so the box blends with whatever DrawScreen last drew there.
            g.DrawImage(Image, 0, 0, New Rectangle(240, 600, 800, 110), GraphicsUnit.Pixel)

            GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), 0, 0, 800, 110, 20, 20) 'とりあえず四角
            If ca <> "" Then GraphicsHelper.wx(g, ca, Fonts.Meiryo14Regular, New RectangleF(0 + 25, 10, 800 - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
            If cb <> "" Then GraphicsHelper.wx(g, cb, Fonts.Meiryo14Regular, New RectangleF(0 + 25, 30, 800 - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
            If cc <> "" Then GraphicsHelper.wx(g, cc, Fonts.Meiryo14Regular, New RectangleF(0 + 25, 50, 800 - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
            If cd <> "" Then GraphicsHelper.wx(g, cd, Fonts.Meiryo14Regular, New RectangleF(0 + 25, 70, 800 - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
        End Using
        ' Refresh is needed because the bitmap was changed in place and the PictureBox would not
        ' repaint on its own.
        _infoBox.Refresh()
    End Sub

    ''' <summary>
    ''' Hit-tests the pointer against the same 3x5 grid as DrawScreen, with edges inclusive. Tiles
    ''' are 20 apart across and 30 apart down, so at most one tile can match.
    ''' </summary>
    Private Sub HandleMouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim n As Integer = 0
        For y As Integer = 0 To 2
            For x As Integer = 0 To 4
                Dim iox As Integer = 200 + x * 160 + x * 20
                Dim ioy As Integer = 120 + y * 160
                If iox <= e.X AndAlso e.X <= iox + 160 AndAlso ioy <= e.Y AndAlso e.Y <= ioy + 130 Then
                    ' 1-based tile number: row 1, column 2 gives 1*5 + 2 + 1 = 8.
                    n = y * 5 + x + 1
                    Exit For
                End If
            Next
        Next
        ' Tiles past the end of the list are drawn empty, so hovering them counts as no tile.
        If n > _items.Count Then n = 0 '範囲外はクリア
        If _hoverNumber <> n Then
            _hoverNumber = n
        End If
    End Sub

    ''' <summary>
    ''' While the sub-menu is closed, a left click acts on the hovered tile. While it is open, any
    ''' left click calls fgd and clears IsDialogOpen.
    ''' </summary>
    Private Sub HandleMouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If Not _isOpen Then
            If _hoverNumber > 0 AndAlso e.Button = MouseButtons.Left Then
                Dim item As ItemStatSet = DirectCast(_items(_hoverNumber - 1), ItemStatSet)
                ' The tile number is kept so HandleSelectionChanged can bind it after the Menu
                ' choice.
                _selectedPlace = _hoverNumber
                Select Case _actionType
                    Case TextCatalog.ActionType.Build '設置---------
                        ' SecondValue = 0 is treated as empty ground; only then are buildable
                        ' rooms offered.
                        If item.SecondValue = 0 Then
                            '空き地
                            Dim c As Collection = SceneRenderer.Facilities.GetBuildableRooms(_actionType)
                            If c.Count > 0 Then
                                Dim ids As Integer() = New Integer(c.Count - 1) {}
                                ' The Collection is indexed from 1 and the ids array from 0, hence
                                ' c(i) into ids(i - 1).
                                For i As Integer = 1 To c.Count
                                    Dim facility As FacilityInfo = DirectCast(c(i), FacilityInfo)
                                    ids(i - 1) = facility.gjj
                                Next
                                ' Show opens the Menu with these ids; each id comes back as y in
                                ' HandleItemDraw and through Menu.ItemAt in
                                ' HandleSelectionChanged.
                                Show(ids, "")
                            End If
                        Else
                            ShowDialog("", False, Nothing)
                        End If
                    Case TextCatalog.ActionType.Cultivate '栽培-------
                        '畑
                        If item.SecondValue = 3 Then
                            '畑　レベル
                            If item.ThirdValue = 0 Then
                                '栽培中か
                                Dim crops As ArrayList = SceneRenderer.Facilities.ListItemsForPlot(item.FirstValue)
                                If crops.Count > 0 Then
                                    Dim ids As Integer() = New Integer(crops.Count - 1) {}
                                    For i As Integer = 1 To crops.Count
                                        Dim crop As ListItem = DirectCast(crops(i - 1), ListItem)
                                        ' Each crop's id is the first element of its uo, converted
                                        ' with CInt.
                                        ids(i - 1) = CInt(crop.uo(0))
                                    Next
                                    Show(ids, "")
                                Else
                                    ShowDialog("", False, Nothing)
                                End If
                            Else
                                '栽培中
                                ShowDialog(SceneRenderer.Facilities.dps(item.ThirdValue) & "を栽培しています", False, Nothing)
                            End If
                        Else
                            ShowDialog("", False, Nothing)
                        End If
                    Case TextCatalog.ActionType.Upgrade 'パワーアップ---------
                        '建物
                        If item.SecondValue > 0 Then
                            ' Upgrade skips the Menu: it takes the plot's FirstValue directly and
                            ' goes straight to the confirmation. A plot at FifthValue 5 is
                            ' refused.
                            If item.FifthValue < 5 Then
                                _buildingId = item.FirstValue
                                '施設ならば
                                DrawScreen() '再描画
                                ' UpdateConfirmation reads _items(_hoverNumber - 1) in Upgrade
                                ' mode, so it must run here while _hoverNumber still names the
                                ' clicked tile.
                                UpdateConfirmation() 'コマンド更新
                            Else
                                ShowDialog("最大まで強化済みです", False, Nothing)
                            End If
                        ElseIf item.SecondValue = 0 Then
                            ShowDialog("設置先を選択してください", False, Nothing)
                        Else
                            ShowDialog("栽培先を選択してください", False, Nothing)
                        End If
                    Case Else
                End Select
            End If
        ElseIf e.Button = MouseButtons.Left Then
            fgd() '施設
            IsDialogOpen = False
        End If
    End Sub

    ''' <summary>
    ''' Draws one Menu candidate into the box at (ox, oy, w, h); y is the candidate id from the ids
    ''' array passed to Show.
    ''' </summary>
    Private Sub HandleItemDraw(ByRef ha As Graphics, x As Integer, y As Integer, o As Boolean, ox As Integer, oy As Integer, w As Integer, h As Integer) Handles MyBase.ItemDraw
        'ボックス座標が渡される
        Select Case _actionType
            Case TextCatalog.ActionType.Build '設置 '基本垂直---------------------------------
                ' Unlike the plot grid, the candidate image is drawn uncropped at its full
                ' 160x160.
                ha.DrawImage(SceneRenderer.Images.GetBitmap("by" & y.ToString("00")), ox, oy, New Rectangle(0, 0, 160, 160), GraphicsUnit.Pixel)

                Dim p As FacilityInfo = SceneRenderer.Cities.FindDoor(y)

                'ブロック座標
                Dim jy As Integer
                jy = 2

                'ブロック名
                GraphicsHelper.wx(ha, p.gjk, Fonts.Meiryo14Regular, New RectangleF(ox, oy + jy, w, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
                '設置金
                GraphicsHelper.wx(ha, "設置費用 " & p.gjl, Fonts.Meiryo14Regular, New RectangleF(ox, oy + 20 + jy, w, 20), Color.White, StringAlignment.Near, StringAlignment.Center)

                'マナ消費
                Dim eng As Integer = SceneRenderer.Finance.ComputeActionCost(_actionType, y, 0, 0, 0)
                GraphicsHelper.wx(ha, "消費マナ " & eng, Fonts.Meiryo14Regular, New RectangleF(ox, oy + 40 + jy, w, 20), Color.White, StringAlignment.Near, StringAlignment.Center)

            Case TextCatalog.ActionType.Cultivate '栽培----------------------------------------
                'ボックス座標が渡される
                SceneRenderer.DrawIcon(ha, "i" & y.ToString("000"), ox, oy, 50)

                Dim bl As CropInfo = SceneRenderer.Cities.FindDialog(y)
                Dim pl As FlagRecord = SceneRenderer.Facilities.dju(y, True)
                GraphicsHelper.wx(ha, bl.gjo, Fonts.Meiryo12, New RectangleF(ox + 50, oy + 15, w - 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center)
                GraphicsHelper.wx(ha, "No." & bl.gjn, Fonts.Meiryo11, New RectangleF(ox + 50, oy + 0, w - 50, 16), Color.White, StringAlignment.Far, StringAlignment.Center)
                ' Star count is (gjs - 1) \ 2 + 1: gjs 1 or 2 gives 1 star, 3 or 4 gives 2, and 5
                ' gives 3.
                For q As Integer = 1 To (bl.gjs - 1) \ 2 + 1
                    'star 15x15
                    SceneRenderer.DrawIcon(ha, "star", ox + 50 + (q - 1) * 15, oy + 35, 15)
                Next

                ' Stat rows are laid out 30 apart from y = 55, with a left column at x = 0 and a
                ' right column at x = 120. Each icon sits 5 above its text.
                Dim ss As Integer = 30 '行間
                Dim tt As Integer = 25 '高さ
                Dim lx1 As Integer = 55 '左列基準y座標
                Dim lw1 As Integer = 90 '列幅
                Dim rx1 As Integer = 120 '右列基準x座標

                SceneRenderer.DrawIcon(ha, "box", ox + 0, oy + lx1 - 5, ss)
                GraphicsHelpers.DrawTextLines(ha, pl.Agility, Fonts.Meiryo12, New RectangleF(ox + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                SceneRenderer.DrawIcon(ha, "coin", ox + rx1, oy + lx1 - 5, ss)
                GraphicsHelpers.DrawTextLines(ha, bl.gjr, Fonts.Meiryo12, New RectangleF(ox + rx1 + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)

                lx1 += 30
                SceneRenderer.DrawIcon(ha, "research", ox + 0, oy + lx1 - 5, ss)
                GraphicsHelpers.DrawTextLines(ha, pl.Intellect & "/" & bl.gjq, Fonts.Meiryo12, New RectangleF(ox + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)

                ' The extra rows (gjx icon, gju, gjv/gjw, gjt and harvest time) are drawn only
                ' when pl.IsHidden is true; otherwise only the first two rows appear.
                If pl.IsHidden Then
                    If bl.gjx > 0 Then
                        ' The icon name is "sick" followed by gjx, so each positive gjx value
                        ' needs its own image. When gjz is true, a "medicine" icon is inserted and
                        ' the text shifts right by one icon width.
                        SceneRenderer.DrawIcon(ha, "sick" & bl.gjx, ox + rx1, oy + lx1 - 5, ss)
                        If Not bl.gjz Then
                            GraphicsHelpers.DrawTextLines(ha, bl.gjy, Fonts.Meiryo12, New RectangleF(ox + rx1 + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                        Else
                            SceneRenderer.DrawIcon(ha, "medicine", ox + rx1 + ss, oy + lx1 - 5, ss)
                            GraphicsHelpers.DrawTextLines(ha, bl.gjy, Fonts.Meiryo12, New RectangleF(ox + rx1 + ss + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                        End If
                    End If

                    lx1 += 30
                    SceneRenderer.DrawIcon(ha, "heart", ox + 0, oy + lx1 - 5, ss)
                    GraphicsHelpers.DrawTextLines(ha, bl.gju, Fonts.Meiryo12, New RectangleF(ox + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                    SceneRenderer.DrawIcon(ha, "heartmax", ox + rx1, oy + lx1 - 5, ss)
                    GraphicsHelpers.DrawTextLines(ha, bl.gjv & "/" & bl.gjw, Fonts.Meiryo12, New RectangleF(ox + rx1 + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)

                    lx1 += 30
                    SceneRenderer.DrawIcon(ha, "hiryo", ox, oy + lx1 - 5, ss)
                    GraphicsHelpers.DrawTextLines(ha, bl.gjt, Fonts.Meiryo12, New RectangleF(ox + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                    SceneRenderer.DrawIcon(ha, "time", ox + rx1, oy + lx1 - 5, ss)
                    GraphicsHelpers.DrawTextLines(ha, SceneRenderer.Facilities.GetCropHarvestTime(y), Fonts.Meiryo12, New RectangleF(ox + rx1 + ss, oy + lx1, lw1, tt), Color.White, StringAlignment.Near, True)
                End If
            ' Upgrade never opens the Menu, so there is nothing to draw here.
            Case TextCatalog.ActionType.Upgrade '強化-------------------------------------
            Case Else
        End Select
    End Sub

    'アクション
    Private Sub HandleSelectionChanged(y As Integer, o As Boolean) Handles MyBase.SelectionChanged
        ' The 1-based tile number from HandleMouseClick becomes _buildingId, which DrawScreen
        ' matches against FirstValue and HandleExecute passes to Facilities.
        _buildingId = _selectedPlace
        ' Menu.ItemAt turns the selected position y into the candidate id that was placed in the
        ' ids array.
        _selectedNumber = Menu.ItemAt(y) '画面上の座標から施設属性へ
        '施設を設置-----
        fgd()
        ' Redrawing after both fields are set is what shows the preview on the chosen tile.
        DrawScreen() '再描画
        UpdateConfirmation()
        IsDialogOpen = False
    End Sub

    Private Sub HandleItemClick(y As Integer) Handles MyBase.ItemClick
    End Sub

    Private Sub HandleItemHover(y As Integer) Handles MyBase.ItemHover
    End Sub

    ''' <summary>
    ''' Prices the pending choice and writes it into the info box, appending a "(不足 n)" shortfall to
    ''' each cost that is not covered. The execute button is enabled only when every compared
    ''' resource suffices.
    ''' </summary>
    Private Sub UpdateConfirmation()
        Dim r As Boolean = False

        Select Case _actionType
            Case TextCatalog.ActionType.Build '設置---------
                Dim cb As FacilityInfo = SceneRenderer.Cities.FindDoor(_selectedNumber)
                Dim soc As Integer = cb.gjl '必要金額
                Dim eng As Integer = SceneRenderer.Finance.ComputeActionCost(_actionType, _selectedNumber, 0, 0, 0) '必要マナ
                Dim rs(2) As String
                rs(0) = cb.gjk & "を設置します"
                rs(1) = "設置費用 金" & soc
                rs(2) = "消費マナ" & eng

                ' Build needs gjl against Finance.gcs and mana against Finance.gcu. For example,
                ' gjl = 500 with gcs = 300 appends (不足200).
                If soc <= SceneRenderer.Finance.gcs AndAlso eng <= SceneRenderer.Finance.gcu Then
                    r = True
                Else
                    If SceneRenderer.Finance.gcs < soc Then
                        rs(1) &= "(不足" & soc - SceneRenderer.Finance.gcs & ")"
                    End If
                    If SceneRenderer.Finance.gcu < eng Then
                        rs(2) &= "(不足" & eng - SceneRenderer.Finance.gcu & ")"
                    End If
                End If
                ShowInfo(rs(0), rs(1), rs(2))
            Case TextCatalog.ActionType.Cultivate '栽培-------
                Dim cb As CropInfo = SceneRenderer.Cities.FindDialog(_selectedNumber)
                Dim fet As Integer = cb.gjt '必要肥料
                ' The mana cost for Cultivate is computed from the crop's gjs, not its id, while
                ' the fertiliser check compares gjt with Facilities.gdn.
                Dim eng As Integer = SceneRenderer.Finance.ComputeActionCost(_actionType, cb.gjs, 0, 0, 0) '必要マナ
                Dim kp As Integer = SceneRenderer.Facilities.GetCropHarvestTime(_selectedNumber) '必要日数
                Dim rs(3) As String
                rs(0) = cb.gjo & "を栽培します"
                rs(1) = "消費肥料" & fet
                rs(2) = "消費マナ" & eng
                rs(3) = "収穫には" & kp & "日かかります"

                If SceneRenderer.Finance.gcu >= eng AndAlso SceneRenderer.Facilities.gdn >= fet Then
                    r = True
                Else
                    If SceneRenderer.Facilities.gdn < fet Then
                        rs(1) &= "(不足" & fet - SceneRenderer.Facilities.gdn & ")"
                    End If
                    If SceneRenderer.Finance.gcu < eng Then
                        rs(2) &= "(不足" & eng - SceneRenderer.Finance.gcu & ")"
                    End If
                End If
                ShowInfo(rs(0), rs(1), rs(2), rs(3))
            Case TextCatalog.ActionType.Upgrade 'パワーアップ---------
                ' Reads the hovered tile rather than _buildingId, which relies on HandleMouseClick
                ' calling this before the pointer leaves the tile.
                Dim item As ItemStatSet = DirectCast(_items(_hoverNumber - 1), ItemStatSet)
                Dim cb As FacilityInfo = SceneRenderer.Cities.FindDoor(item.SecondValue)
                ' Both costs take the current FifthValue, so the price depends on the level being
                ' raised from.
                Dim eng As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.Upgrade, item.SecondValue, item.FifthValue, 0, 0) 'マナ
                Dim soc As Integer = SceneRenderer.Facilities.GetRoomUpgradeCost(cb.gjj, item.FifthValue) 'コイン
                Dim rs(2) As String
                rs(0) = cb.gjk & "を強化します"
                rs(1) = "強化費用 金" & soc
                rs(2) = "消費マナ" & eng

                If soc <= SceneRenderer.Finance.gcs AndAlso eng <= SceneRenderer.Finance.gcu Then
                    r = True
                Else
                    If SceneRenderer.Finance.gcs < soc Then
                        rs(1) &= "(不足" & soc - SceneRenderer.Finance.gcs & ")"
                    End If
                    If SceneRenderer.Finance.gcu < eng Then
                        rs(2) &= "(不足" & eng - SceneRenderer.Finance.gcu & ")"
                    End If
                End If
                ShowInfo(rs(0), rs(1), rs(2))
            Case Else
        End Select

        ' The cursor is moved to the execute button only when the action is affordable; the
        ' button's fxo flag is always set to the result.
        If r Then CenterCursorOnExecute()
        ExecuteButton.fxo = r 'ボタン
    End Sub

    ''' <summary>
    ''' Runs the confirmed action. Each mode calls Rooms.PlayByName with its cue name and then the
    ''' matching Facilities call with _buildingId (plus _selectedNumber for Build and Cultivate).
    ''' </summary>
    Private Sub HandleExecute() Handles MyBase.ExecuteRequested
        'コマンド発動
        Select Case _actionType
            Case TextCatalog.ActionType.Build
                SceneRenderer.Rooms.PlayByName("建設")
                SceneRenderer.Facilities.BuildRoom(_buildingId, _selectedNumber)
            Case TextCatalog.ActionType.Upgrade
                SceneRenderer.Rooms.PlayByName("other")
                SceneRenderer.Facilities.UpgradeGardenPlot(_buildingId)
            Case TextCatalog.ActionType.Cultivate
                SceneRenderer.Rooms.PlayByName("other")
                SceneRenderer.Facilities.PlantCrop(_buildingId, _selectedNumber)
            Case Else
        End Select

        ' Called after the Select for every mode, including an unmatched one.
        HideAndConfirm()

    End Sub

End Class
