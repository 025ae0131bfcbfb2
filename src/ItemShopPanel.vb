' Serves five item actions with one panel: crafting (Renkin), buying, taking a drug, researching
' and selling. ShowMode sets pType, redraws the backdrop and fills the 3-column grid with item ids
' taken from the facility lists. DrawAlignItem paints each grid tile from the catalogue record
' (FindDialog) plus the list row it finds by id. A tile click reaches jpHomeMainButtonFunc, which
' either records one chosen id and count in pgSelectItemId and pgReNum, or writes a quantity into
' the list row (column 5 for Buy, column 4 for Sell). DisplayBottom turns that choice into the
' bottom message and the execute button state, and jpHomeSubButtonFunc carries the action out. Ten
' sort buttons reorder a parallel list, pSortList, and reload the grid by id, so ShowMode must
' have filled the lists before a selection or sort does anything.
Partial Public Class ItemShopPanel
    Inherits SubMenuPanel

    ''-------------------------------------------------------------------------------
    ''　クラス変数宣言
    ''-------------------------------------------------------------------------------
    Private pType As TextCatalog.ActionType
    ''' <summary>
    ''' Rows of the current mode as returned by the facility lists. Column 0 is the item id, and the
    ''' Buy and Sell choices are written back into columns 5 and 4 of these same rows, which are
    ''' later passed whole to UsePantryItems or ApplyItemUsage.
    ''' </summary>
    Private pItemList As ArrayList
    ''' <summary>
    ''' Bottom message window, an 800x140 image placed at (240,570). Its size and place must match
    ''' the four constants below, because WindowMessage copies exactly that region of the panel
    ''' image as its backdrop.
    ''' </summary>
    Private pPictureButtonList As PictureBox

    ''-------------------------------------------------------------------------------
    ''　定数宣言
    ''-------------------------------------------------------------------------------
    Const PICTUREBUTTONLIST_WIDTH As Integer = 800
    Const PICTUREBUTTONLIST_HEIGHT As Integer = 140
    Const PICTUREBUTTONLIST_LEFT As Integer = 240
    Const PICTUREBUTTONLIST_TOP As Integer = 570

    ''-------------------------------------------------------------------------------
    ''　選択アイテム変数
    ''-------------------------------------------------------------------------------
    Private pgSelectItemId As Integer
    ''' <summary>
    ''' Count paired with pgSelectItemId (the chosen item id, 0 meaning none) for Renkin, Drug and
    ''' Research. Drug always sets it to 1, and ShowMode resets both to 0.
    ''' </summary>
    Private pgReNum As Integer

    ''-------------------------------------------------------------------------------
    ''　ソートボタン
    ''-------------------------------------------------------------------------------
    Private pSortList As ArrayList
    ''' <summary>
    ''' Ten sort buttons laid out as five rows of two. Button index i sorts by key i \ 2 + 1, and
    ''' the odd button of each pair shows the sortask image. pSortList, declared above, gets one row
    ''' per item from ShowMode and is the list these buttons reorder.
    ''' </summary>
    Private pSortButtonPicture() As PictureBox

    ''-------------------------------------------------------------------------------
    ''　メニュー画面の背景と項目名を描画
    ''-------------------------------------------------------------------------------
    Private Sub DrawMenuBackground()

        ' Hint lines passed to WindowMessage at the end. Only the Drug mode sets them; every other
        ' mode sends empty lines.
        Dim mText1 As String = ""
        Dim mText2 As String = ""
        Using iGraphics As Graphics = RenderBackground(True, 0)

            ''タイトル
            Dim mLeft As Integer = 400
            ' Centres the 400-wide title box on a 1280-wide panel: (1280 - 400) \ 2 = 440.
            Dim mX_1 As Integer = (1280 - mLeft) \ 2
            Dim mY_1 As Integer = 60
            Call SceneRenderer.DrawIconSized(iGraphics, "calcmsg", mX_1, mY_1, mLeft, 50)

            Dim mTitle As String = ""
            Select Case pType
                Case TextCatalog.ActionType.Renkin
                    mTitle = "アイテム錬金"
                Case TextCatalog.ActionType.Buy
                    mTitle = "アイテム購入"
                Case TextCatalog.ActionType.Drug
                    mTitle = "薬を飲む"
                    mText1 = "一日に一度服用できます"
                    mText2 = "服用はマナを消費しません"
                Case TextCatalog.ActionType.Research
                    mTitle = "アイテム研究"
                Case TextCatalog.ActionType.Sell
                    mTitle = "アイテム売却"
            End Select

            ''----------------------------------
            ''　選択コマンド名を描画
            ''----------------------------------
            GraphicsHelper.DrawOutlinedText(iGraphics, mTitle, Fonts.Meiryo18Bold, 1, mX_1, mY_1, mLeft, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)


            Dim mX As Integer = 1040
            Dim mY As Integer = 120
            Dim mHeight As Integer = 210
            Dim mWidth As Integer = 300

            ' Fourteen legend labels (indexes 0 to 13): six fixed rows, then ailment names that
            ' the loop below writes at index ailment + 6.
            Dim iText(13) As String

            iText(0) = "所持"
            iText(1) = "値段"
            iText(2) = "研究"
            iText(3) = "マナ回復/マナ消費"
            iText(4) = "最大マナ上昇/上限"
            iText(5) = "副作用軽減"
            iText(6) = "薬の副作用"
            iText(7) = ""
            iText(8) = ""
            iText(9) = ""
            iText(10) = ""
            iText(11) = ""
            iText(12) = ""

            ' Ailment number i lands in slot i + 6, so AilmentMax has to stay at 7 or below for
            ' iText to hold it.
            For i As Integer = SceneRenderer.Guilds.AilmentMin() To SceneRenderer.Guilds.AilmentMax()
                iText(i + 6) = SceneRenderer.Guilds.AilmentText(i)
            Next

            ''フレーム1枚目
            GraphicsHelper.xa(iGraphics, SceneRenderer.Images.GetBitmap(""), mX, mY, mHeight, mWidth, 20, 20)

            ' Inner margin inside the frame, so the legend starts at (1055,125).
            mX = mX + 15
            mY = mY + 5

            ''---------------------------------------------------------------------------
            ''　項目名
            ''---------------------------------------------------------------------------
            Dim mName() As String = {"box", "coin", "research", "heart", "heartmax", "medicine"}
            ' Grows the six icon names to an upper bound of 6 + AilmentMax. With AilmentMax 7 that
            ' makes 14 slots, the same as iText, which the loop below indexes with the same i.
            ReDim Preserve mName(mName.Count + SceneRenderer.Guilds.AilmentMax())

            For i As Integer = SceneRenderer.Guilds.AilmentMin() To SceneRenderer.Guilds.AilmentMax()
                ' Icon names follow the pattern sick1, sick2 and so on, matching the "sick" & gjx
                ' icon drawn on each tile.
                mName(i + 6) = "sick" & i
            Next

            For i = 0 To iText.Count - 1

                ' Slots the ailment loop did not fill are Nothing, which Visual Basic compares as
                ' equal to an empty string. Those rows therefore get a label but no icon.
                If mName(i) <> "" Then

                    ''項目分枠を用意
                    SceneRenderer.DrawIconRegion(iGraphics, mName(i), mX, mY + (i * 20) + 2, 20, 30)

                End If

                ''項目名
                GraphicsHelper.wx(iGraphics, iText(i), Fonts.Meiryo11, New Rectangle(mX + 38, mY + (i * 20) + 5, 180, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

            Next

            ' Second column of five icons, 300 below the legend top (125 + 300 = 425). Row i is
            ' drawn at 430 + 40*i, the same y the constructor gives sort buttons 2i and 2i+1 (430
            ' + (i \ 2)*40), so each icon labels one pair of buttons.
            Dim mY_4 As Integer = mY + mWidth + 0

            For i = 0 To 4

                ''項目分枠を用意
                SceneRenderer.DrawIconRegion(iGraphics, mName(i), mX, mY_4 + (40 * i) + 5, 30, 30)

            Next

            SceneRenderer.DrawStatusBar(iGraphics)
        End Using

        ''----------------------------------
        ''　ボタンを更新
        ''----------------------------------
        Call RefreshButtons()

        ' Called after the Using block has ended, so all backdrop drawing is finished before
        ' WindowMessage copies the region at (240,570) of Me.Image into the bottom window.
        Call WindowMessage(mText1, mText2)

    End Sub

    ''-------------------------------------------------------------------------------
    ''　メニュー画面チェンジ
    ''-------------------------------------------------------------------------------
    Public Sub ShowMode(ByVal tType As TextCatalog.ActionType)

        ''選択メニュー
        pType = tType
        ''メニューリストを隠す
        Menu.Visible = False
        ''選択アイテムを初期化
        pgSelectItemId = 0
        ' Clearing the selection here keeps a choice made in an earlier mode from reaching this
        ' mode's execute step.
        pgReNum = 0
        ''
        Me.Reset()

        ' Drawn before the list is fetched, so the title and legend appear even when the list
        ' turns out empty.
        Call DrawMenuBackground()

        ' Buy takes its rows from the pantry list; every other mode asks ListItemActions for the
        ' rows of that action.
        If pType = TextCatalog.ActionType.Buy Then
            ''アイテムリストを取得
            pItemList = SceneRenderer.Facilities.ListPantryItems()
        Else
            ''アイテムリストを取得
            pItemList = SceneRenderer.Facilities.ListItemActions(pType)
        End If

        ' Rebuilt from the new rows every time, so sorting only ever sees the current mode's
        ' items.
        pSortList.Clear()
        If pItemList.Count > 0 Then

            ' The grid holds item ids in the order the list returned them. For example, three rows
            ' give a three-element array of their uo(0) values.
            Dim iPage(pItemList.Count - 1) As Integer
            Dim mIndex As Integer = 0

            For Each itemCell As ListItem In pItemList

                iPage(mIndex) = CInt(itemCell.uo(0))
                mIndex = mIndex + 1

                ' Sort row for this item, with ten columns. The six values set through ftd are, in
                ' order, the id, two values of the FlagRecord from dju and three values of the
                ' CropInfo catalogue record.
                Dim com As New ListItem(10, False)
                Dim mItemCell As CropInfo = SceneRenderer.Cities.FindDialog(CInt(itemCell.uo(0)))
                Dim mItemPriceCell As FlagRecord = SceneRenderer.Facilities.dju(CInt(itemCell.uo(0)), True)

                com.ftd = itemCell.uo(0)
                com.ftd = CStr(mItemPriceCell.Agility)
                com.ftd = CStr(mItemCell.gjr)
                com.ftd = CStr(mItemPriceCell.Intellect)
                com.ftd = CStr(mItemCell.gju)
                com.ftd = CStr(mItemCell.gjv)
                pSortList.Add(com)

            Next

            Menu.SetItems(iPage)

            ' Leaving here skips the empty-list messages. The bottom window keeps what
            ' DrawMenuBackground showed: the Drug hint, or nothing.
            Exit Sub

        Else

            Dim mMessage As String = ""
            Select Case pType
                Case TextCatalog.ActionType.Renkin
                    ' Renkin and Research tell a missing building apart from an empty list by
                    ' asking HasRoomKind about the matching wing.
                    If SceneRenderer.Facilities.HasRoomKind(TextCatalog.BuildingWing.Renkin) = False Then
                        mMessage = "錬金棟がありません"
                    Else
                        mMessage = "錬金できるアイテムがありません"
                    End If
                Case TextCatalog.ActionType.Buy
                    mMessage = "購入できるアイテムがありません"
                Case TextCatalog.ActionType.Drug
                    mMessage = "服薬できるアイテムがありません"
                Case TextCatalog.ActionType.Research
                    If SceneRenderer.Facilities.HasRoomKind(TextCatalog.BuildingWing.Research) = False Then
                        mMessage = "研究棟がありません"
                    Else
                        mMessage = "研究できるアイテムがありません"
                    End If
                Case TextCatalog.ActionType.Sell
                    mMessage = "売却できるアイテムがありません"
            End Select

            ' Each of the five listed modes sets a message, so this guard only skips modes outside
            ' those cases.
            If mMessage <> "" Then
                ''メッセージ表示
                Call WindowMessage(mMessage)
            End If

        End If


    End Sub


    ''-------------------------------------------------------------------------------
    ''　コンストラクタ
    ''-------------------------------------------------------------------------------
    Public Sub New(ipb As PictureBox)
        MyBase.New(ipb, "", "")

        ''選択アイテム初期化
        pgSelectItemId = 0
        pgReNum = 0

        pSortList = New ArrayList
        ' PictureBox(9) makes ten slots, indexes 0 to 9, one per sort button.
        pSortButtonPicture = New PictureBox(9) {}

        ''キー操作を無効にする
        MyBase._keyEnabled = False
        ''背景にする画像名を保存
        MyBase.ImageName = "front"

        ''メニューリストの項目数
        With Menu
            ' Four visible rows of three 240x120 tiles give a 720x480 grid area whose top-left
            ' corner is (20,120).
            .Rows = 4 ''　表示行数
            .Columns = 3 ''　列数
            .ItemWidth = 240
            .ItemHeight = 120
            ' Making ScrollStep equal to Columns moves the view one full row, three items, per
            ' step.
            .ScrollStep = .Columns
            .Location = New Point(20, 120)
            .BorderWidth = 50
            .LockSelection = False
            .ShowFrames = False
        End With

        ''　選択メニュー表示座標を設定
        _titlePanel.Location = New Point(20, 100)

        ''タイトル枠のサイズ
        Call ResizeTitlePanel(400, 50)

        ''ボトムダイアログ背景
        Me.pPictureButtonList = New PictureBox
        ' The bottom window image is created at the constants' size (800x140) and placed at
        ' (240,570). WindowMessage draws into this image, so it has to exist before the first
        ' WindowMessage call.
        With (Me.pPictureButtonList)
            .Location = New Point(PICTUREBUTTONLIST_LEFT, PICTUREBUTTONLIST_TOP)
            Dim mImage As Bitmap = GraphicsHelper.vi(800, 140)
            .Image = mImage
            .Size = mImage.Size
            .Visible = True
        End With

        Me.Controls.Add(Me.pPictureButtonList)

        ''-----------------------------------------------------------------
        ''　アイテムソートボタン画像
        ''-----------------------------------------------------------------
        For i As Integer = 0 To Me.pSortButtonPicture.Count - 1

            ''押せるコマンドを作成
            Dim iImage As Bitmap = GraphicsHelper.vi(60, 30)

            pSortButtonPicture(i) = New PictureBox()
            With (pSortButtonPicture(i))

                ' Two columns 80 apart and five rows 40 apart. Button 0 sits at (1100,430), button
                ' 1 at (1180,430) and button 5 at (1180,510).
                .Location = New Point(1100 + ((i Mod 2) * 80), 430 + ((i \ 2) * 40))
                .Size = iImage.Size
                .Image = iImage

                ''ボタンに画像を描画
                Using iGraphView As Graphics = Graphics.FromImage(.Image)
                    ' Copies the part of the front background that lies under the button, so the
                    ' button image sits on the same backdrop as the panel, whose ImageName is
                    ' front.
                    iGraphView.DrawImage(SceneRenderer.Images.GetBitmap("front"), 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)

                    ' Odd indexes show sortask and even ones sortdesk. SortItemList uses the same
                    ' odd/even test to build its request.
                    If (i Mod 2) = 1 Then
                        ''選択コマンド画像描画
                        Call SceneRenderer.DrawIconSized(iGraphView, "sortask", 0, 0, 60, 30)
                    Else
                        ''選択コマンド画像描画
                        Call SceneRenderer.DrawIconSized(iGraphView, "sortdesk", 0, 0, 60, 30)
                    End If

                End Using

                ' The index stored in Tag is how MouseClick_SortButton learns which button was
                ' pressed.
                .Tag = i

                .Refresh()

                AddHandler .MouseClick, AddressOf Me.MouseClick_SortButton

            End With

            Me.Controls.Add(pSortButtonPicture(i))

        Next

    End Sub

    ''-------------------------------------------------------------------------------
    ''　ソートボタンがクリックされた時
    ''-------------------------------------------------------------------------------
    Private Sub MouseClick_SortButton(sender As Object, e As MouseEventArgs)

        ' Tag holds the button index 0 to 9 that the constructor set.
        Dim buttonId As Integer = CInt(CType(sender, PictureBox).Tag)
        Call SortItemList(buttonId)

    End Sub

    ''' <summary>
    ''' Redraws the bottom window from scratch with up to four lines, at y 10, 30, 50 and 70. An
    ''' empty argument leaves its row blank, so callers pass empty strings for the lines they don't
    ''' use.
    ''' </summary>
    Private Sub WindowMessage(ByVal msgText1 As String, Optional ByVal msgText2 As String = "", Optional ByVal msgText3 As String = "", Optional ByVal msgText4 As String = "")

        Using iGraphics As Graphics = Graphics.FromImage(pPictureButtonList.Image)

            ' Copying the panel image region back in first wipes the previous message before the
            ' frame and the new text are drawn.
            iGraphics.DrawImage(Me.Image, 0, 0, New Rectangle(PICTUREBUTTONLIST_LEFT, PICTUREBUTTONLIST_TOP, PICTUREBUTTONLIST_WIDTH, PICTUREBUTTONLIST_HEIGHT), GraphicsUnit.Pixel)

            Call GraphicsHelper.xa(iGraphics, SceneRenderer.Images.GetBitmap(""), 0, 0, PICTUREBUTTONLIST_WIDTH, PICTUREBUTTONLIST_HEIGHT, 20, 20)

            If msgText1 <> "" Then
                ''メッセージ1行目
                Call GraphicsHelper.wx(iGraphics, msgText1, Fonts.Meiryo14Regular, New RectangleF(25, 10, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If

            If msgText2 <> "" Then
                ''メッセージ2行目
                Call GraphicsHelper.wx(iGraphics, msgText2, Fonts.Meiryo14Regular, New RectangleF(25, 30, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If

            If msgText3 <> "" Then
                ''メッセージ3行目
                Call GraphicsHelper.wx(iGraphics, msgText3, Fonts.Meiryo14Regular, New RectangleF(25, 50, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If

            If msgText4 <> "" Then
                ''メッセージ4行目
                Call GraphicsHelper.wx(iGraphics, msgText4, Fonts.Meiryo14Regular, New RectangleF(25, 70, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If

        End Using

        ''画像を描画
        Me.pPictureButtonList.Refresh()
    End Sub

    ''-------------------------------------------------------------------------------
    ''　アイテムのIDに対応するアイテムセルを返す
    ''-------------------------------------------------------------------------------
    Private Function GetAlignItemList(ByVal selectID As Integer) As ListItem
        ''見つからない場合は空のアイテムセルが返る
        GetAlignItemList = New ListItem(10, False)
        ' Searches pItemList by id, not pSortList, so the result does not depend on sorting. The
        ' first row whose column 0 matches is returned; with no match, the blank ten-column row
        ' made above is returned.
        For Each mCell As ListItem In pItemList
            If CInt(mCell.uo(0)) = selectID Then
                GetAlignItemList = mCell
                Exit Function
            End If
        Next
    End Function

    ''-------------------------------------------------------------------------------
    ''　一覧アイテムを表示
    ''-------------------------------------------------------------------------------
    Private Sub DrawAlignItem(ByRef iGraphics As Graphics, ByVal imgIdx As Integer, ByVal idx As Integer, ByVal isSelect As Boolean, ByVal tX As Integer, ByVal tY As Integer, ByVal tWidth As Integer, ByVal tHeight As Integer) Handles MyBase.ItemDraw

        ' The icon name is "i" followed by the id padded to three digits, so id 7 gives i007.
        Call SceneRenderer.DrawIcon(iGraphics, "i" & idx.ToString("000"), tX, tY, 50)

        ''アイテムID、アイテムセルを取得
        Dim itemCell As CropInfo = SceneRenderer.Cities.FindDialog(idx)
        Dim mAlignItemList As ListItem = Me.GetAlignItemList(idx)

        GraphicsHelper.wx(iGraphics, itemCell.gjo, Fonts.Meiryo12, New RectangleF(tX + 50, tY + 15, tWidth - 50, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

        ''---------------------------------------------------------------------------
        ''　アイテム星表示
        ''---------------------------------------------------------------------------
        For i As Integer = 1 To (itemCell.gjs - 1) \ 2 + 1
            ' Star count comes from gjs as (gjs - 1) \ 2 + 1: one star for 1 or 2, two for 3 or 4,
            ' three for 5. A gjs of 0 also gives one star, because -1 \ 2 truncates to 0. Stars
            ' step 15 pixels to the right.
            Call SceneRenderer.DrawIcon(iGraphics, "star", tX + 50 + ((i - 1) * 15), tY + 35, 15)
        Next

        ''---------------------------------------------------------------------------
        ''　No
        ''---------------------------------------------------------------------------
        GraphicsHelper.wx(iGraphics, "No." & itemCell.gkb, Fonts.Meiryo11, New RectangleF(tX + 50, tY, tWidth - 50, 16), Color.White, StringAlignment.Far, StringAlignment.Center, False)

        ''基本の縦のずらし幅
        Dim mYDef As Integer = 30
        ''----基本の縦幅
        Dim mHeight As Integer = 25
        ' mLeft is the y offset of the current info row inside the tile (55, then 75, then 95).
        ' mYDef is the x shift past an icon, mYWid the text width, and mX_2 the x of the second
        ' column.
        Dim mLeft As Integer = 55
        Dim mYWid As Integer = 90

        Dim mX_2 As Integer = 120

        ''---------------------------------------------------------------------------
        ''　画像を変えてボックス配置
        ''---------------------------------------------------------------------------
        Call SceneRenderer.DrawIconRegion(iGraphics, "box", tX + 0, tY + mLeft - 0, 20, mYDef)

        ''---------------------------------------------------------------------------
        ''　№２アイテム情報
        ''---------------------------------------------------------------------------
        Dim iText2 As String = mAlignItemList.uo(1)

        ''表示内容を種類で決める
        If pType = TextCatalog.ActionType.Sell AndAlso IsNumeric(mAlignItemList.uo(4)) AndAlso CInt(mAlignItemList.uo(4)) > 0 Then
            ' Sell appends the quantity kept in column 4 by the selection handler, so a column 1
            ' value of 3 with quantity 2 reads "3/sell 2".
            iText2 = iText2 & "/sell " & mAlignItemList.uo(4)
        ElseIf pType = TextCatalog.ActionType.Renkin Then
            Dim iTextNum As Integer = 0
            ' Only the tile of the chosen item shows the stored craft count; every other tile
            ' shows 0.
            If idx = pgSelectItemId Then
                iTextNum = pgReNum
            End If


            iText2 = iText2 & "/錬金 " & iTextNum

        ElseIf pType = TextCatalog.ActionType.Buy AndAlso IsNumeric(mAlignItemList.uo(5)) AndAlso CInt(mAlignItemList.uo(5)) > 0 Then
            ' With a quantity entered, Buy replaces the column 1 text with the pantry stock
            ' followed by the column 5 quantity.
            iText2 = SceneRenderer.Facilities.GetPantryStock(idx) & "/buy " & mAlignItemList.uo(5)
        ElseIf pType = TextCatalog.ActionType.Buy Then
            ' With no quantity entered, Buy shows only the pantry stock.
            iText2 = CStr(SceneRenderer.Facilities.GetPantryStock(idx))
        ElseIf pType = TextCatalog.ActionType.Research AndAlso IsNumeric(mAlignItemList.uo(5)) AndAlso CInt(mAlignItemList.uo(5)) > 0 Then
            iText2 = iText2 & "/研究 " & mAlignItemList.uo(5)
        End If

        Call GraphicsHelpers.DrawTextLines(iGraphics, iText2, Fonts.Meiryo12, New RectangleF(tX + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

        '' アイテム金額を表示
        Call SceneRenderer.DrawIconRegion(iGraphics, "coin", tX + mX_2, tY + mLeft - 0, 20, mYDef)

        Dim iText As String = CStr(itemCell.gjr)
        If pType = TextCatalog.ActionType.Buy Then
            ' Buy shows five times the base price gjr, the same factor DisplayBottom charges, so
            ' gjr 20 shows 100.
            iText = CStr(itemCell.gjr * 5)
        End If

        ''---------------------------------------------------
        ''　価格テキスト
        ''---------------------------------------------------
        Dim mFont As Font = Fonts.Meiryo12
        Call GraphicsHelpers.DrawTextLines(iGraphics, iText, mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

        mLeft = mLeft + 20

        ''----------------------------------
        ''　研究した判定
        ''----------------------------------
        Call SceneRenderer.DrawIconRegion(iGraphics, "research", tX + 0, tY + mLeft - 0, 20, mYDef)

        ''研究状況を表示する
        Call GraphicsHelpers.DrawTextLines(iGraphics, mAlignItemList.uo(2) & "/" & itemCell.gjq, mFont, New RectangleF(tX + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

        ' The detail rows (growing, ailment, mana) need the column 3 flag and are never drawn for
        ' Renkin. When the flag is false, Research shows its mana cost instead; Renkin always
        ' takes its own branch below.
        If CBool(mAlignItemList.uo(3)) AndAlso pType <> TextCatalog.ActionType.Renkin Then

            ' gjp marks an item that can be grown (DisplayResearchResult labels it 栽培可能). gjt is
            ' drawn next to the fertiliser icon.
            If itemCell.gjp Then

                ''葉っぱ画像
                Call SceneRenderer.DrawIconRegion(iGraphics, "leaf", tX + 50 + 75 + 5, tY + 35, 20, 30)

                ''肥料画像
                Call SceneRenderer.DrawIconRegion(iGraphics, "hiryo", tX + 50 + 75 + 25, tY + 35, 20, 30)

                ''栽培に必要な肥料が表示される
                Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(itemCell.gjt), Fonts.Meiryo12, New RectangleF(tX + 50 + 75 + 45, tY + 35, mYWid, mHeight), Color.White, StringAlignment.Near, True)
            End If

            If itemCell.gjx > 0 Then
                ''副作用名
                Call SceneRenderer.DrawIconRegion(iGraphics, "sick" & itemCell.gjx, tX + mX_2, tY + mLeft - 0, 20, mYDef)

                ' gjz chooses between gjy as plain text and gjy after a medicine icon. In the
                ' second case the text moves one more icon width, 30 pixels, to the right.
                If itemCell.gjz = False Then
                    Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(itemCell.gjy), mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)
                Else
                    ''薬の場合
                    Call SceneRenderer.DrawIconRegion(iGraphics, "medicine", tX + mX_2 + mYDef, tY + mLeft - 0, 20, mYDef)
                    ''薬の説明を表示
                    Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(itemCell.gjy), mFont, New RectangleF(tX + mX_2 + mYDef + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

                End If
            End If

            mLeft = mLeft + 20

            ''----------------------------------
            ''　マナ回復量
            ''----------------------------------
            Call SceneRenderer.DrawIconRegion(iGraphics, "heart", tX + 0, tY + mLeft - 0, 20, mYDef)
            Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(itemCell.gju), mFont, New RectangleF(tX + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)
            ''最大マナ上昇/上限
            Call SceneRenderer.DrawIconRegion(iGraphics, "heartmax", tX + mX_2, tY + mLeft - 0, 20, mYDef)

            Dim iText3 As String = itemCell.gjv & "/" & itemCell.gjw
            ' Red marks a Drug whose gjv is non-zero while gjw is not above Finance.gcv. For
            ' example, gjv 5, gjw 100 and gcv 120 draw 5/100 in red; every other mode draws it
            ' white.
            If (pType = TextCatalog.ActionType.Drug AndAlso itemCell.gjv <> 0 AndAlso itemCell.gjw <= SceneRenderer.Finance.gcv) = False Then
                Call GraphicsHelpers.DrawTextLines(iGraphics, iText3, mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)
            Else
                Call GraphicsHelpers.DrawTextLines(iGraphics, iText3, mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.Red, StringAlignment.Near, True)
            End If

        ElseIf pType = TextCatalog.ActionType.Research Then

            ' The tile cost passes gjs with zero for the remaining arguments. DisplayBottom passes
            ' pgReNum as the third argument, so the bottom figure can differ from this one.
            Dim heart As Integer = SceneRenderer.Finance.ComputeActionCost(Me.pType, itemCell.gjs, 0, 0, 0)

            Call SceneRenderer.DrawIconRegion(iGraphics, "heart", tX + mX_2, tY + mLeft - 0, 20, mYDef)

            ''消費マナ
            Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(heart), mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)
        ElseIf pType = TextCatalog.ActionType.Renkin Then

            ' Cost of a single unit; DisplayBottom calls GetCraftCost with the chosen count
            ' instead.
            Dim complete As Integer = SceneRenderer.Facilities.GetCraftCost(idx, 1)

            Call SceneRenderer.DrawIconRegion(iGraphics, "renkin", tX + mX_2, tY + mLeft - 0, 20, mYDef)

            ' Column 4 is also the upper limit offered by the craft count input in
            ' jpHomeMainButtonFunc.
            Call GraphicsHelpers.DrawTextLines(iGraphics, mAlignItemList.uo(4) & "/" & mAlignItemList.uo(9), mFont, New RectangleF(tX + mX_2 + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

            mLeft = mLeft + 20

            Call SceneRenderer.DrawIconRegion(iGraphics, "heart", tX + 0, tY + mLeft - 0, 20, mYDef)

            Call GraphicsHelpers.DrawTextLines(iGraphics, CStr(complete), mFont, New RectangleF(tX + mYDef, tY + mLeft, mYWid, mHeight), Color.White, StringAlignment.Near, True)

        End If

        ''選択中の場合は枠を描画
        Select Case pType
            Case TextCatalog.ActionType.Buy

            Case TextCatalog.ActionType.Sell

            ' Only the single-choice modes frame the selected tile. Buy and Sell choices are
            ' quantities in the list rows, shown in the tile text instead.
            Case TextCatalog.ActionType.Drug, TextCatalog.ActionType.Research, TextCatalog.ActionType.Renkin
                If isSelect = True Then
                    iGraphics.DrawRectangle(Pens.Gold, New Rectangle(tX, tY, tWidth - 1, tHeight - 1))
                End If
        End Select

    End Sub

    ''-------------------------------------------------------------------------------
    ''　アイテムが選択されたときの処理
    ''-------------------------------------------------------------------------------
    Private Sub jpHomeMainButtonFunc(ByVal index As Integer, ByVal push As Boolean) Handles MyBase.SelectionChanged

        ''　選択されたアイテムのID
        Dim idx As Integer = MyBase.Menu.ItemAt(index)

        ''アイテムセルを取得
        Dim itemCell As CropInfo = SceneRenderer.Cities.FindDialog(idx)
        Dim mAlignItemList As ListItem = Me.GetAlignItemList(idx)

        ' Starts at 0 and is only read after ShowInput has returned True.
        Dim mReNum As Integer = 0

        Select Case pType
            Case TextCatalog.ActionType.Renkin

                ' The second argument caps the count at column 4 of the row. A True result means
                ' the input was confirmed; a count of 0 is accepted here, and DisplayBottom then
                ' keeps the execute button off.
                If Me.ShowInput(itemCell.gjo & "をいくつ錬金しますか", CInt(mAlignItemList.uo(4)), mReNum, "錬金数", 0, "") = True Then

                    ''前に選択されていたアイテムの選択を外す
                    If pgSelectItemId > 0 AndAlso pgSelectItemId <> Menu.ItemAt(index) Then
                        pgReNum = 0
                        Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), False)
                    End If

                    ''錬金するアイテムと数を保存
                    pgReNum = mReNum
                    ' The saved id is the catalogue's gjn, which IndexOfItem then looks up in the
                    ' grid.
                    pgSelectItemId = itemCell.gjn
                    Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), True)
                Else
                    ''前に選択されていたアイテム表示
                    If pgSelectItemId > 0 Then
                        ' On cancel, the previous choice is selected again, and the clicked tile
                        ' is unselected unless it is that same item. The grid therefore keeps
                        ' showing only the stored choice.
                        Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), True)
                    End If

                    If pgSelectItemId <> idx Then
                        Menu.SetSelected(Menu.IndexOfItem(idx), False)
                    End If
                End If

                Call DisplayBottom()

            Case TextCatalog.ActionType.Buy

                ' Buy caps the count at column 4 and shows the current stock from GetItemStock as
                ' extra information.
                If Me.ShowInput(itemCell.gjo & "をいくつ購入しますか", CInt(mAlignItemList.uo(4)), mReNum, "購入数", SceneRenderer.Facilities.GetItemStock(idx), "所持数") = True Then
                    ''購入数を保存する
                    mAlignItemList.up(5, CStr(mReNum))
                    ' Puts the same id back in this slot; the tile's text now comes from the
                    ' updated row.
                    Menu.SetItem(index, idx)
                    Call DisplayBottom()
                End If

            ' No count is asked for a drug: the count is fixed at 1 and only one drug can be
            ' chosen.
            Case TextCatalog.ActionType.Drug

                ''前に選択されていたアイテムの選択を外す
                If pgSelectItemId > 0 AndAlso pgSelectItemId <> Menu.ItemAt(index) Then
                    Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), False)
                ElseIf pgSelectItemId = idx Then
                    Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), True)
                End If
                pgSelectItemId = idx
                pgReNum = 1

                Call DisplayBottom()

            Case TextCatalog.ActionType.Research

                ' Unlike Renkin, a confirmed count of 0 is handled like a cancel.
                If Me.ShowInput(itemCell.gjo & "をいくつ研究しますか", CInt(mAlignItemList.uo(4)), mReNum, "研究数", 0, "") = True AndAlso mReNum > 0 Then

                    ''前に選択されていたアイテムの選択を外す
                    If pgSelectItemId > 0 AndAlso pgSelectItemId <> Menu.ItemAt(index) Then
                        Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), False)
                    End If

                    ''研究するアイテムと数を保存
                    pgReNum = mReNum
                    pgSelectItemId = itemCell.gjn
                    Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), True)
                Else
                    ''前に選択されていたアイテム表示
                    If pgSelectItemId > 0 Then
                        Menu.SetSelected(Menu.IndexOfItem(pgSelectItemId), True)
                    End If

                    If pgSelectItemId <> idx Then
                        Menu.SetSelected(Menu.IndexOfItem(idx), False)
                    End If
                End If

                Call DisplayBottom()

            Case TextCatalog.ActionType.Sell

                ' Sell caps the count at the stock held (GetItemStock), not at a list column.
                If Me.ShowInput(itemCell.gjo & "をいくつ売却しますか", SceneRenderer.Facilities.GetItemStock(idx), mReNum, "売却数", 0, "") = True Then
                    ''売却数を保存する
                    mAlignItemList.up(4, CStr(mReNum))
                    Menu.SetItem(index, idx)
                    Call DisplayBottom()
                End If

        End Select

    End Sub

    Private Sub jpHomeMainButtonClickFunc(ByVal index As Integer) Handles MyBase.ItemClick

    End Sub

    Private Sub jpHomeMainButtonHoverFunc(ByVal index As Integer) Handles MyBase.ItemHover

    End Sub

    ''-------------------------------------------------------------------------------
    ''　実行ボタンが押されたときの処理
    ''-------------------------------------------------------------------------------
    Private Sub jpHomeSubButtonFunc() Handles MyBase.ExecuteRequested

        ''処理分け
        Select Case pType
            Case TextCatalog.ActionType.Renkin

                ''選択されたアイテムを錬金
                SceneRenderer.Facilities.CraftItem(pgSelectItemId, pgReNum)
                ' Crafting uses the id and count stored by the selection handler, which
                ' DisplayBottom checked against mana before setting the execute button active.
                MyBase.ShowDialog("", False, Nothing)
                Call HideAndConfirm()

            Case TextCatalog.ActionType.Buy

                ' Buy hands over the whole list, with the quantities in column 5 of each row, so
                ' rows without a quantity are passed as well.
                SceneRenderer.Rooms.PlayByName("お金")
                ''購入候補を確定
                SceneRenderer.Facilities.UsePantryItems(pItemList)
                Call HideAndConfirm()

            Case TextCatalog.ActionType.Drug

                SceneRenderer.Rooms.PlayByName("other")
                ''選択されたアイテムを服用
                SceneRenderer.Facilities.ApplyItemEffect(pgSelectItemId)
                ' Drug leaves through HideAndNotifyBack, while the other modes call
                ' HideAndConfirm.
                Call HideAndNotifyBack()


            Case TextCatalog.ActionType.Research

                SceneRenderer.Rooms.PlayByName("research")
                ' ShowDialog receives this callback and hands it the dialog's Graphics, so the
                ' research result is drawn inside the dialog.
                Dim callback As New PaintCallback(AddressOf DisplayResearchResult)

                ''　ダイアログを表示させてから研究結果を描画する
                MyBase.ShowDialog(SceneRenderer.Facilities.dps(pgSelectItemId) & "を研究しました", False, callback)

                Call HideAndConfirm()

            Case TextCatalog.ActionType.Sell

                SceneRenderer.Rooms.PlayByName("お金")

                ''売却を確定
                SceneRenderer.Facilities.ApplyItemUsage(pItemList)
                ' Sell, like Buy, passes the whole list, with the quantities in column 4.
                Call HideAndConfirm()

        End Select

    End Sub

    ''' <summary>
    ''' Paint callback for the research dialog. Only the Research case draws anything; the other
    ''' modes leave the dialog content blank.
    ''' </summary>
    Private Sub DisplayResearchResult(ByVal itemGraphics As Graphics)
        Dim iX As Integer = 30
        Dim iWidth As Integer = 200
        Dim iHeight As Integer = 22

        Select Case Me.pType
            Case TextCatalog.ActionType.Renkin

            Case TextCatalog.ActionType.Buy

            Case TextCatalog.ActionType.Drug

            Case TextCatalog.ActionType.Research

                ''--------------------------------------
                ''　研究結果を取得
                Dim mCollection As Collection = SceneRenderer.Facilities.ActivateItem(Me.pgSelectItemId, Me.pgReNum)
                ' ActivateItem, called above with the stored id and count, returns rows whose
                ' column 0 ids are reported below as newly craftable. dju is read after that call.
                Dim iSpecial As FlagRecord = SceneRenderer.Facilities.dju(Me.pgSelectItemId, True)
                Dim iItemCell As CropInfo = SceneRenderer.Cities.FindDialog(Me.pgSelectItemId)

                ''表示位置
                Dim mX As Integer = 70
                Dim mY As Integer = 110
                Dim mYOffset As Integer = 25

                Dim mFont As Font = Fonts.Meiryo14Regular

                ''２列目の横位置
                Dim mResearchLeft As Integer = 120

                ''---------------------------------
                ''　全て研究が終わっている場合
                ''---------------------------------
                If iSpecial.IsHidden Then
                    Call GraphicsHelper.wx(itemGraphics, "研究が終わりました", Fonts.Meiryo14Regular, New RectangleF(mX, mY, 300, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    ''１　ハート画像の表示
                    Call SceneRenderer.DrawIcon(itemGraphics, "heart", mX + 0, mY + mYOffset - 5, iX)
                    ''１　マナ回復量テキスト
                    Call GraphicsHelpers.DrawTextLines(itemGraphics, CStr(iItemCell.gju), mFont, New RectangleF(mX + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)

                    ''２　ハート画像の表示
                    Call SceneRenderer.DrawIcon(itemGraphics, "heartmax", mX + mResearchLeft, mY + mYOffset - 5, iX)
                    ''２　マナ上限テキスト
                    Dim iText As String = iItemCell.gjv & "/" & iItemCell.gjw
                    Call GraphicsHelpers.DrawTextLines(itemGraphics, iText, mFont, New RectangleF(mX + mResearchLeft + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)

                    ''３　栽培できる場合
                    If iItemCell.gjp Then
                        ''　栽培OK
                        Call SceneRenderer.DrawIcon(itemGraphics, "leaf", mX + mResearchLeft + 150, mY + mYOffset - 5, iX)
                        Call GraphicsHelpers.DrawTextLines(itemGraphics, "栽培可能", mFont, New RectangleF(mX + mResearchLeft + 150 + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)
                        ''　栽培用の肥料
                        Call SceneRenderer.DrawIcon(itemGraphics, "hiryo", mX + mResearchLeft + 260, mY + mYOffset - 5, iX)
                        Call GraphicsHelpers.DrawTextLines(itemGraphics, CStr(iItemCell.gjt), mFont, New RectangleF(mX + mResearchLeft + 260 + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)
                    End If

                    ''４　副作用
                    If iItemCell.gjx > 0 Then
                        ' The ailment row moves down to offset 55, which also pushes the craftable
                        ' list below it down by 30.
                        mYOffset = 55
                        Call SceneRenderer.DrawIcon(itemGraphics, "sick" & iItemCell.gjx, mX, mY + mYOffset - 5, iX)

                        If iItemCell.gjz = False Then
                            Call GraphicsHelpers.DrawTextLines(itemGraphics, CStr(iItemCell.gjy), mFont, New RectangleF(mX + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)
                        Else
                            ''薬の場合
                            Call SceneRenderer.DrawIcon(itemGraphics, "medicine", mX + iX, mY + mYOffset - 5, iX)
                            Call GraphicsHelpers.DrawTextLines(itemGraphics, CStr(iItemCell.gjy), mFont, New RectangleF(mX + iX + iX, mY + mYOffset, iWidth, iHeight), Color.White, StringAlignment.Near, True)
                        End If
                    End If


                    ' Counts only the lines actually drawn, so skipped ids (0 or less) leave no
                    ' gaps. Line n sits at mY + mYOffset + 35 + 20n, so the first line is at 110 +
                    ' 25 + 35 = 170 when there is no ailment row.
                    Dim iResLoop As Integer = 0

                    If mCollection.Count > 0 Then

                        For Each iItemSpecial As ListItem In mCollection

                            Dim iItemId As Integer = CInt(iItemSpecial.uo(0))

                            If iItemId > 0 Then

                                Call GraphicsHelper.wx(itemGraphics, SceneRenderer.Facilities.dps(iItemId) & "を錬金できるようになりました", mFont, New RectangleF(mX, mY + mYOffset + 35 + (iResLoop * 20), 500, 22), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                                iResLoop = iResLoop + 1
                            End If
                        Next
                    End If

                Else
                    Dim iText As String = "研究結果　" & iSpecial.Intellect & " / " & iItemCell.gjq
                    Call GraphicsHelper.wx(itemGraphics, iText, mFont, New RectangleF(mX, mY, 300, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If

            Case TextCatalog.ActionType.Sell

        End Select
    End Sub

    ''-------------------------------------------------------------------------------
    ''　ボトムダイアログに選択内容を表示して実行ボタンを更新
    ''-------------------------------------------------------------------------------
    ''' <summary>
    ''' Runs after every choice in the grid. The bottom window tells what the execute button will
    ''' do (the chosen item and count, or the counts entered in the list for Buy and Sell), what it
    ''' costs in money and mana with any shortage, and the button is active only when it can run:
    ''' the same costs the Hotel charges when the action is carried out.
    ''' </summary>
    Private Sub DisplayBottom()

        Dim canExecute As Boolean = False
        ' Four lines for WindowMessage. Entries left unset stay Nothing, which WindowMessage's <>
        ' "" tests treat as empty.
        Dim mText(3) As String

        Select Case pType
            Case TextCatalog.ActionType.Renkin

                ' An item and a non-zero count are both needed, because the craft input can store
                ' 0.
                If pgSelectItemId > 0 AndAlso pgReNum > 0 Then
                    Dim itemCell As CropInfo = SceneRenderer.Cities.FindDialog(pgSelectItemId)
                    Dim mana As Integer = SceneRenderer.Facilities.GetCraftCost(pgSelectItemId, pgReNum)
                    Dim materials() As String = SceneRenderer.Facilities.GetMaterialConsumptionText(pgSelectItemId, pgReNum)
                    mText(0) = itemCell.gjo & "を" & pgReNum & "個錬金します"
                    mText(1) = "消費マナ" & mana
                    ' Finance.gcu is the value mana is checked against. With mana 30 and gcu 20,
                    ' the line reads "消費マナ30 (不足10)" and the button stays off.
                    If mana > SceneRenderer.Finance.gcu Then
                        mText(1) &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
                    Else
                        canExecute = True
                    End If
                    For i As Integer = 0 To materials.Count - 1
                        If materials(i) = "" Then Continue For
                        If i = 0 Then
                            mText(2) = materials(i)
                        ElseIf mText(3) = "" Then
                            mText(3) = materials(i)
                        Else
                            mText(3) &= "　" & materials(i)
                        End If
                    Next
                Else
                    mText(0) = "錬金するアイテムを選択してください"
                End If

            Case TextCatalog.ActionType.Buy, TextCatalog.ActionType.Sell

                ''リストに入力された数を集計
                Dim totalCount As Integer = 0
                Dim totalMoney As Integer = 0
                ' Buy quantities sit in column 5 and Sell quantities in column 4, matching where
                ' jpHomeMainButtonFunc stores them.
                Dim countColumn As Integer = 4
                If pType = TextCatalog.ActionType.Buy Then countColumn = 5
                For Each mCell As ListItem In pItemList
                    ' Rows with no quantity, non-numeric text or a count of 0 or less are left out
                    ' of the totals.
                    If IsNumeric(mCell.uo(countColumn)) AndAlso CInt(mCell.uo(countColumn)) > 0 Then
                        Dim quantity As Integer = CInt(mCell.uo(countColumn))
                        Dim itemCell As CropInfo = SceneRenderer.Cities.FindDialog(CInt(mCell.uo(0)))
                        totalCount += quantity
                        If pType = TextCatalog.ActionType.Buy Then
                            ' Buy pays five times gjr per unit and Sell earns gjr per unit. Three
                            ' units at gjr 20 cost 300 to buy and bring 60 when sold.
                            totalMoney += itemCell.gjr * 5 * quantity
                        Else
                            totalMoney += itemCell.gjr * quantity
                        End If
                    End If
                Next

                ' Mana depends only on the total number of units across all rows.
                Dim mana As Integer = SceneRenderer.Finance.ComputeActionCost(pType, totalCount, 0, 0, 0)
                canExecute = totalCount > 0 AndAlso mana <= SceneRenderer.Finance.gcu
                mText(2) = "消費マナ" & mana
                If mana > SceneRenderer.Finance.gcu Then mText(2) &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
                If pType = TextCatalog.ActionType.Buy Then
                    mText(0) = "購入数 " & totalCount
                    mText(1) = "購入費用 金" & totalMoney
                    ' Only Buy checks money, against Finance.gcs; Sell has no money limit.
                    If totalMoney > SceneRenderer.Finance.gcs Then
                        canExecute = False
                        mText(1) &= " (不足" & totalMoney - SceneRenderer.Finance.gcs & ")"
                    End If
                Else
                    mText(0) = "売却数 " & totalCount
                    mText(1) = "売却額 金" & totalMoney
                End If

            Case TextCatalog.ActionType.Drug

                ' A drug needs no count and no mana, so any chosen drug can run.
                If pgSelectItemId > 0 Then
                    mText(0) = SceneRenderer.Cities.FindDialog(pgSelectItemId).gjo & "を服用します"
                    mText(1) = "一日に一度服用できます"
                    mText(2) = "服用はマナを消費しません"
                    canExecute = True
                Else
                    mText(0) = "服用する薬を選択してください"
                End If

            Case TextCatalog.ActionType.Research

                If pgSelectItemId > 0 AndAlso pgReNum > 0 Then
                    Dim itemCell As CropInfo = SceneRenderer.Cities.FindDialog(pgSelectItemId)
                    ' Research cost is computed from gjs and the chosen count, whereas the tile
                    ' passes 0 in place of the count.
                    Dim mana As Integer = SceneRenderer.Finance.ComputeActionCost(pType, itemCell.gjs, pgReNum, 0, 0)
                    mText(0) = itemCell.gjo & "を" & pgReNum & "個研究します"
                    mText(1) = "消費マナ" & mana
                    If mana > SceneRenderer.Finance.gcu Then
                        mText(1) &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
                    Else
                        canExecute = True
                    End If
                Else
                    mText(0) = "研究するアイテムを選択してください"
                End If

        End Select

        Call WindowMessage(mText(0), mText(1), mText(2), mText(3))

        ''実行ボタン
        ExecuteButton.Active = canExecute
        If canExecute Then CenterCursorOnExecute()

    End Sub

    ''-------------------------------------------------------------------------------
    ''　ソートされたアイテムリストの中から再表示
    ''-------------------------------------------------------------------------------
    Private Sub SortItemList(ByVal sort As Integer)

        ' There is nothing to sort before ShowMode has filled the list, or when the mode has no
        ' items.
        If pSortList.Count = 0 Then
            Exit Sub
        End If

        ' Maps button pairs to keys 1 to 5: buttons 0 and 1 give key 1, and buttons 8 and 9 give
        ' key 5.
        Dim inSort As Integer = sort \ 2 + 1

        Dim iCollection As New ActionRequest
        Call iCollection.yc(inSort)
        ' Odd (sortask) buttons add the same key a second time, so SortItems receives the key
        ' either once or twice.
        If sort Mod 2 = 1 Then
            Call iCollection.yc(inSort)
        End If

        ''---------------------------------------
        ''　ソート
        Call GraphicsHelper.SortItems(pSortList, iCollection)

        ''　新規itemlistを全リストのidから作成
        Dim itemList(pSortList.Count - 1) As Integer
        Dim idx As Integer = 0

        For Each itemCell As ListItem In pSortList
            ' The grid is reloaded with ids in the sorted order. pItemList keeps its own order,
            ' which does no harm because rows are always looked up by id.
            itemList(idx) = CInt(itemCell.uo(0))
            idx = idx + 1
        Next

        ''　全アイテムリストから表示
        Menu.SetItems(itemList)

        ' SetItems replaces the grid contents, so the stored choice is found at its new index and
        ' selected again. Buy and Sell quantities live in pItemList and are unaffected by the
        ' reorder.
        If pgSelectItemId > 0 Then
            ''選択されている場合、アイテム表示
            Dim setId As Integer = Menu.IndexOfItem(pgSelectItemId)
            Menu.SetSelected(setId, True)
        End If

    End Sub

End Class
