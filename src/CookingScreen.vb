''' <summary>
''' A panel for two cooking actions chosen by Open: ticking up to five ingredients to develop a
''' dish, or picking a cookware item to buy. Open loads the mode's list into _items, clears the
''' selection state and draws the screen. Mouse moves hit-test a grid and store a 1-based hover
''' index. Clicks use that index to toggle an ingredient or choose a tool, then redraw and call
''' UpdateCost, which shows the costs and enables the execute button. _items holds TripleRecord
''' entries in one mode and FlagSet entries in the other, so every loop over it must match _mode;
''' executing develops or buys and then calls HideAndConfirm.
''' </summary>
Public Class CookingScreen
    Inherits SubMenuPanel

    ''' <summary>
    ''' Set only by Open. Every draw, hit-test, cost and execute branch switches on it.
    ''' </summary>
    Private _mode As TextCatalog.ActionType
    ''' <summary>
    ''' Ingredient TripleRecords in dish development, purchasable tool FlagSets in cookware
    ''' purchase. Its order is the grid order, so a hover index n refers to _items(n - 1).
    ''' </summary>
    Private _items As ArrayList
    ''' <summary>
    ''' A separate control laid over the panel at InfoLeft/InfoTop. Its bitmap is repainted by
    ''' DrawInfo.
    ''' </summary>
    Private _infoBox As PictureBox

    Private Const InfoWidth As Integer = 800
    Private Const InfoLeft As Integer = 240
    Private Const InfoTop As Integer = 600
    Private Const InfoHeight As Integer = 110
    ''' <summary>
    ''' Id returned by a successful DevelopDish. DrawDishDetail reads it while the result dialog
    ''' paints.
    ''' </summary>
    Private _developedDishId As Integer = 0
    ''' <summary>
    ''' CountValue of the clicked tool. 0 after Open until a tool is clicked. It is the tool that
    ''' gets priced and bought.
    ''' </summary>
    Private _selectedTool As Integer = 0
    Private _subSelection As Integer = 0
    Private Const IngredientColumns As Integer = 4        '食材 1行の数
    Private Const IngredientRows As Integer = 4           '食材 行数
    Private Const IngredientTop As Integer = 120          '食材 開始位置Y
    Private Const RowGap As Integer = 20
    Private Const CellWidth As Integer = 150
    Private Const CellHeight As Integer = 70
    Private Const ColumnGap As Integer = 20
    Private Const IngredientLeft As Integer = 310
    Private Const ToolRows As Integer = 2                 '道具 行数
    Private Const ToolColumns As Integer = 6              '道具 カラム数
    Private Const ToolTop As Integer = 120                '道具 選択
    Private Const ToolWidth As Integer = 160
    Private Const ToolHeight As Integer = 60
    Private Const ToolLeft As Integer = 110
    Private _hoverIndex As Integer = 0                    '選択アイコン 1～ (0は非選択)

    ''' <summary>
    ''' VB array bounds run from 0 to 4, so this holds five slots.
    ''' </summary>
    Private _ingredientPictures(4) As PictureBox             '食材説画像
    Private _ingredientPositions(4) As Integer               '食材画像位置


    Private WithEvents cTeaching As PictureBox
    ''' <summary>
    ''' Filled only in cookware purchase mode. Drawn as the second, purchased-tools grid.
    ''' </summary>
    Private _ownedTools As ArrayList

    Private Sub DrawScreen()
        Dim frameWidth As Integer
        Dim frameX As Integer
        Dim frameY As Integer
        Dim title As String

        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim line3 As String = ""

        Using gr As Graphics = RenderBackground(True, 0)

            'タイトル
            frameWidth = 400
            ' Centres the 400-pixel title frame on a 1280-wide screen: (1280 - 400) \ 2 = 440.
            frameX = (1280 - frameWidth) \ 2
            frameY = 60
            SceneRenderer.DrawIconSized(gr, "calcmsg", frameX, frameY, frameWidth, 50)

            '12 料理開発 食材選択
            '16 料理開発 道具購入

            title = SceneRenderer.Guilds.ActionTypeText(_mode)

            Select Case _mode

                Case TextCatalog.ActionType.DishDevelopment  '料理開発 食材選択

                    line1 = "開発する食材を選択してください(最大5つ)"
                    line2 = "現在開発した料理数 " & SceneRenderer.Facilities.DevelopedDishCount()
                    line3 = ""

                    title = "料理" & title
                    Dim index As Integer = 0
                    For Each ingredient As TripleRecord In _items
                        ' Four cells per row, stepping 170 across and 90 down. For example, index
                        ' 5 lands in column 1, row 1, at x = 310 + 170 = 480 and y = 120 + 90 =
                        ' 210.
                        Dim x As Integer = IngredientLeft + (index Mod IngredientColumns) * (CellWidth + ColumnGap)
                        Dim y As Integer = IngredientTop + (index \ IngredientColumns) * (CellHeight + RowGap)
                        GraphicsHelper.FillBox(gr, New Point(x, y), New Size(CellWidth, CellHeight), Color.Black, 50)
                        SceneRenderer.DrawIcon(gr, "food" & ingredient.Primary, x, y, 50)
                        GraphicsHelper.DrawText(gr,
                            SceneRenderer.Guilds.IngredientText(ingredient.Primary),
                            Fonts.Meiryo12,
                            New RectangleF(x + 50, y + 2, 100, 20), Color.White,
                            StringAlignment.Near,
                            StringAlignment.Center,
                            False)
                        SceneRenderer.DrawIcon(gr, "pay", x + 50, y + 20, 30)
                        GraphicsHelper.DrawText(gr, SceneRenderer.Facilities.IngredientPrice(ingredient.Primary),
                            Fonts.Meiryo12,
                            New RectangleF(x + 80, y + 25, 100, 20), Color.White,
                            StringAlignment.Near,
                            StringAlignment.Center,
                            False)
                        ' Draws five stars, filled up to the ingredient's Secondary value and
                        ' "starb" after it. With Secondary = 3, stars 1–3 are filled and 4–5 use
                        ' "starb".
                        For i As Integer = 1 To 5
                            Dim star As String = "star"
                            If i > ingredient.Secondary Then
                                star += "b"
                            End If
                            SceneRenderer.DrawIcon(gr, star, x + 37 + (i - 1) * 15, y + 50, 15)
                        Next

                        ' Active ingredients get a white outline. This outline is the only
                        ' on-screen mark of what UpdateCost will count.
                        If ingredient.IsActive Then gr.DrawRectangle(Pens.White, New Rectangle(x, y, CellWidth, CellHeight))

                        index += 1
                    Next

                Case TextCatalog.ActionType.CookwarePurchase   '料理道具所持 道具購入

                    title = "購入可能料理道具"
                    GraphicsHelper.DrawWindowFrame(gr, SceneRenderer.Images.GetImage(""), IngredientLeft - 220, IngredientTop, 1120, 180, 20, 20)

                    Dim index As Integer = 0
                    For Each tool As FlagSet In _items
                        Dim record As TaggedRecord = SceneRenderer.Cities.GetTool(tool.CountValue)
                        ' Six tools per row, stepping 180 across and 80 down, starting 20 pixels
                        ' inside ToolLeft. Index 7 goes to x = 130 + 180 = 310 and y = 135 + 80 =
                        ' 215.
                        Dim x As Integer = ToolLeft + 20 + (index Mod ToolColumns) * (ToolWidth + ColumnGap)
                        Dim y As Integer = 135 + (index \ ToolColumns) * (CellHeight + 10)
                        ' The icon name is "t" plus the two-digit tool number; tool 3 uses "t03".
                        SceneRenderer.DrawIcon(gr, "t" & tool.CountValue.ToString("00"), x, y + 10, 50)
                        GraphicsHelper.DrawText(gr, record.Label,
                            Fonts.Meiryo12,
                            New RectangleF(x + 0, y, ToolWidth, 20), Color.White,
                            StringAlignment.Center,
                            StringAlignment.Center,
                            False)
                        SceneRenderer.DrawIcon(gr, "pay", x + 50, y + 30, 30)
                        GraphicsHelper.DrawText(gr, SceneRenderer.Progress.ToolPrice(tool.CountValue),
                            Fonts.Meiryo12,
                            New RectangleF(x + 80, y + 35, 80, 20), Color.White,
                            StringAlignment.Near,
                            StringAlignment.Center,
                            False)
                        ' Only the tool whose number equals _selectedTool is outlined, so nothing
                        ' is outlined right after Open.
                        If tool.CountValue = _selectedTool Then
                            gr.DrawRectangle(Pens.White, New Rectangle(x, y, ToolWidth, ToolHeight))
                        End If
                        index += 1
                    Next

                    SceneRenderer.DrawIconSized(gr, "calcmsg", frameX, 320, frameWidth, 50)

                    GraphicsHelper.DrawOutlinedText(gr, "購入済み料理道具", Fonts.Meiryo18Bold, 1, frameX, 320, frameWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

                    GraphicsHelper.DrawWindowFrame(gr, SceneRenderer.Images.GetImage(""), IngredientLeft - 220, 390, 1120, 180, 20, 20)
                    index = 0
                    ' Owned tools use the same six-column layout as the purchasable grid, moved
                    ' down to start at y = 405. They have no price and no selection outline.
                    For Each tool As FlagSet In _ownedTools
                        Dim record As TaggedRecord = SceneRenderer.Cities.GetTool(tool.CountValue)
                        Dim x As Integer = ToolLeft + 20 + (index Mod ToolColumns) * (ToolWidth + ColumnGap)
                        Dim y As Integer = 405 + (index \ ToolColumns) * (CellHeight + 10)
                        SceneRenderer.DrawIcon(gr, "t" & tool.CountValue.ToString("00"), x, y + 10, 50)
                        GraphicsHelper.DrawText(gr, record.Label,
                            Fonts.Meiryo12,
                            New RectangleF(x + 0, y, ToolWidth, 20), Color.White,
                            StringAlignment.Center,
                            StringAlignment.Center,
                            False)
                        index += 1
                    Next
                    line1 = "道具を購入しないと開発できない料理があります"

            End Select

            GraphicsHelper.DrawOutlinedText(gr, title, Fonts.Meiryo18Bold, 1, frameX, frameY, frameWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

            SceneRenderer.DrawStatusBar(gr)

        End Using

        ' DrawInfo copies from the panel's Image, so it runs after the whole screen has been
        ' drawn.
        RefreshButtons()

        DrawInfo(line1, line2, line3)

    End Sub

    ''' <summary>
    ''' Entry point for showing the panel. It must be called before any mouse or execute handler
    ''' runs, because those handlers read _mode and _items.
    ''' </summary>
    Public Sub Open(mode As TextCatalog.ActionType)
        _mode = mode
        Menu.Visible = False

        ' Clears all selection state so nothing from a previous visit stays highlighted or chosen.
        _developedDishId = 0
        _selectedTool = 0
        _subSelection = 0
        _hoverIndex = 0

        ' On the first Open _items is still Nothing, so Clear is only attempted on a list from an
        ' earlier visit.
        If IsNothing(_items) = False Then
            _items.Clear()
        End If

        Select Case _mode
            Case TextCatalog.ActionType.DishDevelopment
                _items = SceneRenderer.Facilities.IngredientList()
            Case TextCatalog.ActionType.CookwarePurchase
                _items = SceneRenderer.Progress.PurchasableTools()
                _ownedTools = SceneRenderer.Progress.OwnedTools()
        End Select

        ' Reset runs before DrawScreen, so the first frame is drawn after the base panel's reset.
        Reset()
        DrawScreen()

    End Sub

    Public Sub New(parent As PictureBox)
        MyBase.New(parent, "", "")
        ' Key input is switched off for this panel, so the mouse handlers below are the way items
        ' get selected.
        _keyEnabled = False
        ImageName = "front"

        _titlePanel.Location = New Point(490, 50)

        ResizeTitlePanel(400, 50)

        '説明文
        _infoBox = New PictureBox
        With _infoBox
            .Location = New Point(InfoLeft, InfoTop)
            Dim bmp As Bitmap = GraphicsHelper.CreateBitmap(InfoWidth, InfoHeight)
            .Image = bmp
            .Size = bmp.Size
            .Visible = True
        End With

        Controls.Add(_infoBox)

        With Menu
            ' Only Open assigns _mode, so here it still holds the enumeration's default value.
            If _mode = TextCatalog.ActionType.DishDevelopment Then
                '食材選択
                .Rows = ToolRows
                .Columns = 3
                .ItemWidth = CellWidth
                .ItemHeight = CellHeight
                .ScrollStep = .Columns
                .Location = New Point((1280 - ((.Rows * .ItemWidth) + ((.Rows - 1) * .HorizontalGap))) \ 2, IngredientTop)
                .BorderWidth = 50
                .LockSelection = True
            End If
        End With

    End Sub

    Private Sub DrawInfo(line1 As String, Optional line2 As String = "", Optional line3 As String = "", Optional line4 As String = "")

        Using gr As Graphics = Graphics.FromImage(_infoBox.Image)

            ' Copying the panel's pixels first gives the frame the screen's current background
            ' instead of the previous info text.
            gr.DrawImage(Me.Image, 0, 0, New Rectangle(InfoLeft, InfoTop, InfoWidth, InfoHeight), GraphicsUnit.Pixel)

            GraphicsHelper.DrawWindowFrame(gr, SceneRenderer.Images.GetImage(""), 0, 0, InfoWidth, InfoHeight, 20, 20)

            If line1 <> "" Then GraphicsHelper.DrawText(gr, line1, Fonts.Meiryo14Regular, New RectangleF(25, 10, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line2 <> "" Then GraphicsHelper.DrawText(gr, line2, Fonts.Meiryo14Regular, New RectangleF(25, 30, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line3 <> "" Then GraphicsHelper.DrawText(gr, line3, Fonts.Meiryo14Regular, New RectangleF(25, 50, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line4 <> "" Then GraphicsHelper.DrawText(gr, line4, Fonts.Meiryo14Regular, New RectangleF(25, 70, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

        End Using
        _infoBox.Refresh()

    End Sub

    ''' <summary>
    ''' Turns the pointer position into a 1-based cell number in _hoverIndex, or 0 when no cell is
    ''' under it. Edges count as inside, because the comparisons are inclusive.
    ''' </summary>
    Private Sub CookingScreen_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim hit As Integer = 0
        Select Case _mode
            Case TextCatalog.ActionType.DishDevelopment
                For i As Integer = 0 To IngredientColumns - 1
                    ' Dish development uses IngredientColumns as the bound for both loops, giving
                    ' a 4 × 4 grid whose geometry matches the ingredient layout in DrawScreen.
                    For j As Integer = 0 To IngredientColumns - 1
                        Dim x As Integer = IngredientLeft + (j * (CellWidth + ColumnGap))
                        Dim y As Integer = IngredientTop + (i * (CellHeight + RowGap))

                        If e.X >= x AndAlso e.X <= x + CellWidth AndAlso e.Y >= y AndAlso e.Y <= y + CellHeight Then
                            ' Row-major and 1-based. Row 1, column 2 gives 1 * 4 + 2 + 1 = 7,
                            ' which is _items(6).
                            hit = (i * IngredientColumns) + j + 1
                            Exit For
                        End If
                    Next
                Next
            Case TextCatalog.ActionType.CookwarePurchase
                For i As Integer = 0 To ToolRows - 1
                    For j As Integer = 0 To ToolColumns - 1
                        Dim x As Integer = ToolLeft + (j * (ToolWidth + ColumnGap))
                        ' Tool rows here step ToolHeight + RowGap = 80 pixels down from ToolTop,
                        ' and columns step 180 across from ToolLeft.
                        Dim y As Integer = ToolTop + (i * (ToolHeight + RowGap))

                        If e.X >= x AndAlso e.X <= x + ToolWidth AndAlso e.Y >= y AndAlso e.Y <= y + ToolHeight Then
                            hit = (i * ToolColumns) + j + 1
                            Exit For
                        End If
                    Next
                Next
        End Select

        '範囲外だと最後アイテムが常に選択されるので外す
        If hit > _items.Count Then
            hit = 0
        End If

        '枠の更新
        If _hoverIndex <> hit Then
            _hoverIndex = hit
        End If

    End Sub

    ''' <summary>
    ''' Only left clicks act, and only when the pointer is over an occupied cell.
    ''' </summary>
    Private Sub CookingScreen_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Left Then

            Select Case _mode

                Case TextCatalog.ActionType.DishDevelopment

                    If _hoverIndex > 0 Then

                        Dim ingredient As TripleRecord = _items(_hoverIndex - 1)
                        ' Toggling has no limit of five. Selecting more is allowed, and UpdateCost
                        ' then reports the excess and leaves execution disabled.
                        ingredient.IsActive = Not ingredient.IsActive

                        DrawScreen()
                        ' UpdateCost runs after DrawScreen, so its cost text replaces the
                        ' instructions DrawScreen just put in the info box.
                        UpdateCost()

                    End If

                Case TextCatalog.ActionType.CookwarePurchase

                    If _hoverIndex > 0 Then

                        Dim tool As FlagSet = _items(_hoverIndex - 1)
                        ' The tool is remembered by its number, not by its grid position, so
                        ' DrawScreen finds it again when it redraws.
                        _selectedTool = tool.CountValue
                        DrawScreen()
                        UpdateCost()

                    End If

            End Select

        End If
    End Sub


    'コスト計算
    Private Sub UpdateCost()
        Dim canExecute As Boolean = False
        Dim text1 As String = ""
        Dim text2 As String = ""
        Dim text3 As String = ""
        Dim text4 As String = ""
        Dim centerCursor As Boolean = True
        Select Case _mode

            Case TextCatalog.ActionType.DishDevelopment
                Dim count As Integer = 0
                Dim cost As Integer = 0
                Dim mana As Integer = 0
                Dim stars As Integer = 0

                ' Only ticked ingredients count. Ticking two priced 100 and 150 with 3 and 2 stars
                ' gives count 2, cost 250 and stars 5, which go into ManaCost.
                For Each ingredient As TripleRecord In _items
                    If ingredient.IsActive Then
                        count += 1
                        cost += SceneRenderer.Facilities.IngredientPrice(ingredient.Primary)
                        stars += ingredient.Secondary
                    End If
                Next
                mana = SceneRenderer.Finance.ManaCost(_mode, count, stars, 0, 0)

                text1 = "選択食材数" & count
                text2 = "開発費 金" & cost
                text3 = "消費マナ" & mana

                ' Requires 1 to 5 ingredients plus enough mana and gold. With 200 gold and a cost
                ' of 250, text2 gets "(不足50)" added.
                If count > 0 AndAlso count <= 5 AndAlso SceneRenderer.Finance.Mana >= mana AndAlso SceneRenderer.Finance.Gold >= cost Then
                    canExecute = True
                Else
                    If count > 5 Then
                        text1 = text1 & "(超過数" & (count - 5) & ")"
                    End If

                    If cost > SceneRenderer.Finance.Gold Then
                        text2 = text2 & "(不足" & (cost - SceneRenderer.Finance.Gold) & ")"
                    End If
                    If mana > SceneRenderer.Finance.Mana Then
                        text3 = text3 & " (不足" & (mana - SceneRenderer.Finance.Mana) & ")"
                    End If
                End If
                ' Dish development never moves the cursor, because the player usually keeps
                ' clicking ingredients.
                centerCursor = False

            Case TextCatalog.ActionType.CookwarePurchase
                Dim price As Integer
                price = SceneRenderer.Progress.ToolPrice(_selectedTool)
                ' The mana for a purchase depends on how many tools are already owned, not on
                ' which tool was picked.
                Dim mana As Integer = SceneRenderer.Finance.ManaCost(_mode, SceneRenderer.Progress.OwnedToolCount(), 0, 0, 0)
                text1 = "購入費 金" & price
                text2 = "消費マナ" & mana

                If SceneRenderer.Finance.Mana >= mana AndAlso SceneRenderer.Finance.Gold >= price Then
                    canExecute = True
                Else
                    If price > SceneRenderer.Finance.Gold Then
                        text1 = text1 & "(不足" & (price - SceneRenderer.Finance.Gold) & ")"
                    End If

                    If mana > SceneRenderer.Finance.Mana Then
                        text2 = text2 & " (不足" & (mana - SceneRenderer.Finance.Mana) & ")"
                    End If
                End If


        End Select

        DrawInfo(text1, text2, text3, text4)

        ExecuteButton.IsEnabled = canExecute
        If canExecute Then
            ' In purchase mode an affordable choice moves the cursor onto the execute button,
            ' ready to confirm.
            If centerCursor Then
                CenterCursorOnExecute()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Paint callback handed to ShowDialog after a successful development. It draws the dish icon,
    ''' the coin, price and ability values, and four season values for _developedDishId. It depends
    ''' on that field being set before the dialog paints.
    ''' </summary>
    Private Sub DrawDishDetail(gr As Graphics)

        ' The icon name is "c" plus the three-digit dish id; dish 7 uses "c007".
        SceneRenderer.DrawIcon(gr, "c" & _developedDishId.ToString("000"), 100, 100, 50)

        Dim dish As DishData = SceneRenderer.Cities.GetDish(_developedDishId)

        '価格表示
        Dim icons As String() = New String() {"coin", "pay", "ability3"}
        Dim values As String() = New String() {dish.Coin, dish.Price, dish.Ability}
        For i As Integer = 0 To icons.Count - 1
            SceneRenderer.DrawIcon(gr, icons(i), 100 + (i * 100), 150, 30)
            GraphicsHelper.DrawText(gr, values(i),
               Fonts.Meiryo12,
               New RectangleF(130 + (i * 100), 160, 70, 20), Color.White,
               StringAlignment.Near,
               StringAlignment.Center,
               False)
        Next

        '季節ポイント
        Dim seasonIcons() As String = New String(3) {}
        For i As Integer = 0 To 3
            ' In VB, & binds more loosely than +, so i + 1 is added first. i = 0 gives "season1"
            ' and i = 3 gives "season4".
            seasonIcons(i) = "season" & i + 1
        Next
        Dim seasonValues As String() = New String() {dish.Season1, dish.Season2, dish.Season3, dish.Season4}
        For i As Integer = 0 To seasonIcons.Count - 1
            SceneRenderer.DrawIconRegion(gr, seasonIcons(i), 100 + (i * 60), 180, 30, 40)
            GraphicsHelper.DrawText(gr, seasonValues(i),
               Fonts.Meiryo12,
               New RectangleF(130 + (i * 60), 190, 70, 20), Color.White,
               StringAlignment.Near,
               StringAlignment.Center,
               False)
        Next

    End Sub

    ''' <summary>
    ''' Runs when the base panel raises ExecuteRequested. Both modes end with HideAndConfirm,
    ''' whether development succeeded or not.
    ''' </summary>
    Private Sub CookingScreen_ExecuteRequested() Handles MyBase.ExecuteRequested

        Select Case _mode

            Case TextCatalog.ActionType.DishDevelopment

                SceneRenderer.Rooms.PlaySound("cook")

                Dim dishId As Integer = SceneRenderer.Facilities.DevelopDish()
                ' DevelopDish signals a new dish with an id above 0. Any other value shows the
                ' failure dialog.
                If dishId > 0 Then

                    SceneRenderer.Rooms.PlaySound("cooksuccess")

                    ' Must be stored before ShowDialog, since the callback reads this field to
                    ' draw the dish.
                    _developedDishId = dishId

                    Dim dish As DishData = SceneRenderer.Cities.GetDish(_developedDishId)

                    Dim callback As New PaintCallback(AddressOf DrawDishDetail)
                    ShowDialog(dish.Name & "を開発しました", False, callback)

                Else
                    ' The failure dialog has no message text and no paint callback.
                    ShowDialog("", False, Nothing)
                End If

            Case TextCatalog.ActionType.CookwarePurchase

                '料理道具購入
                SceneRenderer.Rooms.PlaySound("お金")
                ' Buys whatever _selectedTool holds when execute fires. This is the last tool
                ' clicked, even if UpdateCost's affordability check was based on older values.
                SceneRenderer.Progress.BuyTool(_selectedTool)

        End Select

        HideAndConfirm()

    End Sub

End Class
