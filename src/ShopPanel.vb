' Shows a shop screen that lists lots to buy or sell as a grid of cards, lets the player pick one
' with the mouse, and then buys or sells it. SetMode loads the list for the mode from
' SceneRenderer.Progress and draws the screen. RenderScreen paints the cards, a legend of the icon
' levels and default hints. Mouse moves store the 1-based hovered card in hoverIndex, and a left
' click turns it into selectedStoreId, redraws, and lets cmz fill the message box with costs.
' ExecuteRequested acts on selectedStoreId, so SetMode must run before any input reaches the
' panel.
Imports System.Drawing

Partial Public Class ShopPanel
    Inherits ScreenPanel
    ''' <summary>
    ''' Only the purchase and sale modes draw cards, react to the mouse or act on execute.
    ''' </summary>
    Private currentMode As TextCatalog.ActionType
    ''' <summary>
    ''' Holds ExtendedStatSet lots for the current mode and is reloaded on each SetMode; the card at
    ''' drawing position i is item i of this list.
    ''' </summary>
    Private storeList As ArrayList
    ''' <summary>
    ''' These are the bounds of the message box on the panel; ShowMessage copies exactly this
    ''' rectangle of the panel image as the box's background.
    ''' </summary>
    Private Const MessageWidth As Integer = 800
    Private Const MessageLeft As Integer = 240
    Private Const MessageTop As Integer = 580
    Private Const MessageHeight As Integer = 130
    '選択中
    Private selectedStoreId As Integer
    Private reservedIndex1 As Integer
    Private reservedIndex2 As Integer
    ''' <summary>
    ''' Holds the 1-based number of the card under the pointer, or 0 for none; MouseMove writes it
    ''' and MouseClick reads it.
    ''' </summary>
    Private hoverIndex As Integer
    '定数
    Private Const GridRows As Integer = 3
    Private Const GridColumns As Integer = 4
    Private Const GridTop As Integer = 120
    Private Const PanelPadding As Integer = 20
    Private Const CellWidth As Integer = 180
    Private Const CellHeight As Integer = 120
    Private Const LineHeight As Integer = 20
    Private Const GridLeft As Integer = 250
    Private Sub RenderScreen()
        ' messages has five slots (0 to 4), one per message line; slots left unset stay Nothing,
        ' which VB compares equal to "", so ShowMessage skips them.
        Dim messages(4) As String, x As Integer = 0, y As Integer = 0, index As Integer = 0
        Dim titleWidth As Integer = 400
        ' Centres the 400-wide title on a 1280-wide screen: (1280 - 400) \ 2 = 440.
        Dim titleLeft As Integer = (1280 - titleWidth) \ 2
        Dim titleTop As Integer = 60
        Using g As Graphics = RenderBackground(True, 0)
            SceneRenderer.DrawIconSized(g, "calcmsg", titleLeft, titleTop, titleWidth, 50)
            Dim title As String = SceneRenderer.Guilds.ActionTypeText(currentMode)
            GraphicsHelper.DrawOutlinedText(g, title, Fonts.Meiryo18Bold, 1, titleLeft, titleTop, titleWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)
            Select Case currentMode
                Case TextCatalog.ActionType.店舗屋台購入, TextCatalog.ActionType.店舗売却
                    For Each store As ExtendedStatSet In storeList
                        With store
                            ' Cards fill rows of four, 200 px apart across and 140 px down, and
                            ' each is 180 by 120, leaving 20 px gaps; index 5 gives x = 250 + 200
                            ' * 1 = 450 and y = 120 + 140 * 1 = 260.
                            x = 250 + 200 * (index Mod 4)
                            y = 120 + (index \ 4) * 140
                            GraphicsHelper.FillTranslucent(g, New Point(x, y), New Size(180, 120), Color.Black, 50)
                            Dim Text As String = SceneRenderer.Progress.FormatLotAddress(store)
                            GraphicsHelper.wx(g, Text, Fonts.Meiryo12, New RectangleF(x, y, 120, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                            '画像
                            Dim tileName As String = "storetile" & .SecondStat & "_" & .ThirdStat
                            ' Both images are picked by pairs of stat levels: the tile by
                            ' SecondStat and ThirdStat, the building by FourthStat and FifthStat.
                            Dim storeImageName As String = "store" & .FourthStat & "_" & .FifthStat
                            ' The tile is drawn first and the building over it, each from the
                            ' top-left 100 by 100 pixels of its bitmap.
                            g.DrawImage(SceneRenderer.Images.GetBitmap(tileName), x, y - 0, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)
                            g.DrawImage(SceneRenderer.Images.GetBitmap(storeImageName), x, y - 0, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)

                            ' In sale mode CalculateLotCost is asked for the sale value instead of
                            ' the purchase price; cmz makes the same call, so the card and the
                            ' message show the same figure.
                            Dim isSale As Boolean = False : If currentMode = TextCatalog.ActionType.店舗売却 Then isSale = True
                            Dim price As Integer = SceneRenderer.Progress.CalculateLotCost(store, isSale)
                            SceneRenderer.DrawIcon(g, "pay", x, y + 20, 30)
                            GraphicsHelper.wx(g, price, Fonts.Meiryo12, New RectangleF(x + 30, y + 25, 150, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                            ' Each of the four stats also gets its own icon, named by category and
                            ' level, matching the legend rows built below.
                            SceneRenderer.DrawIcon(g, "road" & .SecondStat, x + 100, y + 30, 30)
                            SceneRenderer.DrawIcon(g, "traffic" & .ThirdStat, x + 130, y + 30, 30)
                            SceneRenderer.DrawIcon(g, "size" & .FourthStat, x + 100, y + 60, 30)
                            SceneRenderer.DrawIcon(g, "looks" & .FifthStat, x + 130, y + 60, 30)

                            ' The selection is matched by FirstStat, not by list position, so the
                            ' outline follows the lot's identity.
                            If selectedStoreId = .FirstStat Then
                                g.DrawRectangle(Pens.White, New Rectangle(x, y, 180, 120))
                            End If
                            index += 1
                        End With
                    Next

                    '情報
                    Dim infoLeft As Integer = 1070
                    ' The legend is 1280 - 1070 - 20 = 190 px wide, leaving a 20 px margin at the
                    ' right edge.
                    Dim Left As Integer = 1280 - infoLeft - 20
                    Dim rowCount As Integer = 13
                    ' One 20 px row per legend line plus 20 px padding: 13 * 20 + 20 = 280.
                    Dim infoHeight As Integer = (rowCount * 20) + 20
                    Dim iconNames(rowCount - 1) As String, labels(rowCount - 1) As String
                    Dim categories() As String = {"road", "traffic", "size", "looks"}
                    ' Row 0 is the price; rows 1 to 12 hold the four categories with three levels
                    ' each.
                    iconNames(0) = "pay" : labels(0) = "値段"
                    For category As Integer = 0 To categories.Count - 1
                        For level As Integer = 1 To 3
                            ' The row index is category * 3 + level, so category 2 (size) at level
                            ' 3 lands in row 9 with icon "size3"; rows never collide because level
                            ' runs 1 to 3.
                            iconNames(category * 3 + level) = categories(category) & level
                            Select Case category
                                ' Levels 1 to 3 are cast to each category's enum to get its label
                                ' text, so the labels rely on those enums having values 1 to 3.
                                Case 0 : labels(category * 3 + level) = "道幅 " & SceneRenderer.Guilds.SpaceSizeText(CType(level, TextCatalog.SpaceSize))
                                Case 1 : labels(category * 3 + level) = "人通り " & SceneRenderer.Guilds.QuantityText(CType(level, TextCatalog.Quantity))
                                Case 2 : labels(category * 3 + level) = "サイズ " & SceneRenderer.Guilds.ScaleText(CType(level, TextCatalog.Scale))
                                Case 3 : labels(category * 3 + level) = "外観 " & SceneRenderer.Guilds.BuildingAgeText(CType(level, TextCatalog.BuildingAge))
                            End Select
                        Next
                    Next
                    GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), infoLeft, 120, Left, infoHeight, 20, 20)
                    For row As Integer = 0 To rowCount - 1
                        ' Rows step 20 px down from y 130.
                        SceneRenderer.DrawIconRegion(g, iconNames(row), infoLeft + 20, 130 + row * 20, 20, 30)
                        GraphicsHelper.wx(g, labels(row), Fonts.Meiryo12, New RectangleF(infoLeft + 40, 130 + row * 20, Left, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Next row
            End Select
            SceneRenderer.DrawStatusBar(g)
        End Using
        ' The default hints depend on whether the list is empty; they stay in the message box
        ' until a click lets cmz replace them.
        Select Case currentMode
            Case TextCatalog.ActionType.店舗売却
                If storeList.Count > 0 Then
                    messages(0) = "店を貸している場合、売却できません(リストに表示されません)"
                Else
                    messages(0) = "売却できる貸店舗がありません" : messages(1) = "店を貸している場合、売却できません(リストに表示されません)"
                End If
            Case TextCatalog.ActionType.店舗屋台購入
                If storeList.Count > 0 Then
                    ' The cap of 12 matches the check in cmz and the 3 by 4 cells that the mouse
                    ' hit test covers.
                    messages(0) = "店舗は最大" & 12 & "です"
                Else
                    messages(0) = "店舗は最大" & 12 & "です" : messages(1) = "購入できる店舗がありません。季節が変わると更新します"
                End If
        End Select
        RefreshButtons()

        ' Runs once the screen has been painted, because ShowMessage copies the panel image behind
        ' the box.
        ShowMessage(messages)
    End Sub
    Public Sub SetMode(mode As TextCatalog.ActionType)
        currentMode = mode
        selectedStoreId = 0 : reservedIndex1 = 0 : reservedIndex2 = 0 : hoverIndex = 0
        ' Any other mode leaves storeList as it was.
        Select Case currentMode
            Case TextCatalog.ActionType.店舗屋台購入
                storeList = SceneRenderer.Progress.GetVacantLotsList
            Case TextCatalog.ActionType.店舗売却
                storeList = SceneRenderer.Progress.GetUnassignedLots
        End Select
        ' storeList is set above so that RenderScreen, called next, draws and counts the list for
        ' the new mode.
        ImageName = SceneRenderer.GetCityImageName()
        ResetScreen()
        RenderScreen()
        BackButton.aqg()
    End Sub
    Public Sub New(picture As PictureBox)
        MyBase.New(picture, "", "")
        selectedStoreId = 0 : reservedIndex1 = 0 : reservedIndex2 = 0 : hoverIndex = 0
        _keyEnabled = False
        ' A separate picture box is laid over the panel at the message-box bounds and sized to its
        ' own bitmap; both ShowMessage overloads draw into that bitmap.
        messagePicture = New PictureBox
        With messagePicture
            .Location = New Point(MessageLeft, MessageTop)
            Dim bmp As Bitmap = GraphicsHelper.vi(MessageWidth, MessageHeight)
            .Image = bmp '画像をセット
            .Size = bmp.Size     'PictureBoxの大きさをBitmapにあわせる
            .Visible = True
        End With
        Controls.Add(messagePicture)
    End Sub
    ''' <summary>
    ''' This fixed five-line form is used by cmz; each line sits 20 px below the previous one,
    ''' starting at y 10, so line3 is at y 50.
    ''' </summary>
    Private Sub ShowMessage(line1 As String, Optional line2 As String = "", Optional line3 As String = "", Optional line4 As String = "", Optional line5 As String = "")
        Using g As Graphics = Graphics.FromImage(messagePicture.Image)
            'Image
            g.DrawImage(Me.Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, MessageHeight), GraphicsUnit.Pixel)
            '枠
            GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), 0, 0, MessageWidth, MessageHeight, 20, 20)
            ' An empty line is skipped but keeps its slot, so a blank line2 leaves a gap rather
            ' than moving line3 up.
            If line1 <> "" Then
                GraphicsHelper.wx(g, line1, Fonts.Meiryo14Regular, New RectangleF(25, 10, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If
            If line2 <> "" Then
                GraphicsHelper.wx(g, line2, Fonts.Meiryo14Regular, New RectangleF(25, 30, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If
            If line3 <> "" Then
                GraphicsHelper.wx(g, line3, Fonts.Meiryo14Regular, New RectangleF(25, 50, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If
            If line4 <> "" Then
                GraphicsHelper.wx(g, line4, Fonts.Meiryo14Regular, New RectangleF(25, 70, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If
            If line5 <> "" Then
                GraphicsHelper.wx(g, line5, Fonts.Meiryo14Regular, New RectangleF(25, 90, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            End If
        End Using
        ' Refresh makes the box show the redrawn bitmap.
        messagePicture.Refresh()
    End Sub
    ''' <summary>
    ''' This array form is used by RenderScreen; entry i goes at y 10 + i * 20, so five entries fit
    ''' the 130 px box (entry 4 at y 90).
    ''' </summary>
    Private Sub ShowMessage(lines() As String)
        Using g As Graphics = Graphics.FromImage(messagePicture.Image)
            'Image
            g.DrawImage(Me.Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, MessageHeight), GraphicsUnit.Pixel)
            '枠
            GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), 0, 0, MessageWidth, MessageHeight, 20, 20)
            For lineIndex As Integer = 0 To lines.Count - 1
                If lines(lineIndex) <> "" Then
                    GraphicsHelper.wx(g, lines(lineIndex), Fonts.Meiryo14Regular, New RectangleF(25, 10 + lineIndex * 20, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If
            Next
        End Using
        messagePicture.Refresh()
    End Sub
    Private Sub ShopPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Select Case currentMode
            Case TextCatalog.ActionType.店舗屋台購入, TextCatalog.ActionType.店舗売却
                ' Stays 0 when the pointer is on no card, including the 20 px gaps between cards.
                Dim hit As Integer = 0
                For row As Integer = 0 To 2
                    For column As Integer = 0 To 3
                        Dim cellX As Integer = 250 + column * 200, cellY As Integer = 120 + row * 140
                        ' Uses the same geometry as the cards in RenderScreen, with inclusive
                        ' edges; changing one layout means changing the other.
                        If cellX <= e.X AndAlso e.X <= cellX + 180 AndAlso cellY <= e.Y AndAlso e.Y <= cellY + 120 Then
                            ' Cards are numbered from 1 in drawing order: row 1, column 2 gives 1
                            ' * 4 + 2 + 1 = 7, the seventh lot.
                            hit = row * 4 + column + 1
                            Exit For
                        End If
                    Next column
                Next row
                ' Empty cells past the end of the list count as no card; with five lots, cell 7
                ' gives 0.
                If hit > storeList.Count Then hit = 0
                ' Only the state changes here; nothing is redrawn on hover.
                If hoverIndex <> hit Then hoverIndex = hit
        End Select
    End Sub
    Private Sub ShopPanel_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Left Then
            Select Case currentMode
                Case TextCatalog.ActionType.店舗屋台購入, TextCatalog.ActionType.店舗売却
                    ' A click off every card keeps the earlier selection but still redraws and
                    ' reruns cmz.
                    If hoverIndex > 0 Then
                        ' Converts the 1-based hover number to the list's 0-based position.
                        Dim store As ExtendedStatSet = DirectCast(storeList.Item(hoverIndex - 1), ExtendedStatSet)
                        selectedStoreId = store.FirstStat
                    End If
                    ' RenderScreen resets the message box to the default hints, so cmz must run
                    ' after it for the lot details to stay visible.
                    RenderScreen()
                    cmz()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Uses selectedStoreId from the last click and plays the same sound in both modes; purchase
    ''' goes through MoveLot and sale through DemolishLot.
    ''' </summary>
    Private Sub ShopPanel_ExecuteRequested() Handles MyBase.ExecuteRequested
        Select Case currentMode
            Case TextCatalog.ActionType.店舗屋台購入
                SceneRenderer.Rooms.PlayByName("お金")
                SceneRenderer.Progress.MoveLot(selectedStoreId)
            Case TextCatalog.ActionType.店舗売却
                SceneRenderer.Rooms.PlayByName("お金")
                SceneRenderer.Progress.DemolishLot(selectedStoreId)
        End Select
        ' Runs for every mode, including modes that did nothing above.
        HideAndConfirm()
    End Sub
    ''' <summary>
    ''' Runs after a click on the grid: shows what the chosen store costs or brings and the mana the
    ''' action takes, with any shortage, and makes the execute button active only when the action
    ''' can run (the same checks Town makes when it buys or sells).
    ''' </summary>
    Private Sub cmz()
        ' Stays False when no lot matches the selection; the button is then deactivated and the
        ' message box keeps what RenderScreen drew.
        Dim canExecute As Boolean = False
        Dim store As ExtendedStatSet = Nothing
        ' Looks the lot up by FirstStat rather than hoverIndex, because a click off the cards
        ' keeps the old selection.
        For Each candidate As ExtendedStatSet In storeList
            If candidate.FirstStat = selectedStoreId Then
                store = candidate
                Exit For
            End If
        Next
        If store IsNot Nothing Then
            Dim isSale As Boolean = (currentMode = TextCatalog.ActionType.店舗売却)
            Dim price As Integer = SceneRenderer.Progress.CalculateLotCost(store, isSale)
            ' The cost depends on the mode and on the current count from LotCount; the remaining
            ' arguments are passed as 0.
            Dim mana As Integer = SceneRenderer.Finance.ComputeActionCost(currentMode, SceneRenderer.Progress.LotCount(), 0, 0, 0)
            Dim line1 As String = SceneRenderer.Progress.FormatLotAddress(store)
            Dim line2 As String
            Dim line3 As String = "消費マナ" & mana
            Dim line4 As String = ""
            ' A sale needs only Finance.gcu to cover the mana; a purchase also checks Finance.gcs
            ' and the lot cap below.
            canExecute = (SceneRenderer.Finance.gcu >= mana)
            ' With mana 30 and gcu 20, for example, " (不足10)" is appended.
            If mana > SceneRenderer.Finance.gcu Then line3 &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
            If isSale Then
                line1 &= "を売却します"
                line2 = "売却額 金" & price
            Else
                line1 &= "を購入します"
                line2 = "購入費用 金" & price
                ' With price 500 and gcs 350, for example, the button is disabled and " (不足150)"
                ' is appended.
                If price > SceneRenderer.Finance.gcs Then
                    canExecute = False
                    line2 &= " (不足" & price - SceneRenderer.Finance.gcs & ")"
                End If
                ' Once 12 lots are held, no purchase is allowed, whatever the money.
                If SceneRenderer.Progress.LotCount() >= 12 Then
                    canExecute = False
                    line4 = "店舗は最大" & 12 & "です"
                End If
            End If
            ShowMessage(line1, line2, line3, line4)
        End If
        ExecuteButton.Active = canExecute
        ' The cursor moves to the execute button only when the checks above have left it active.
        If canExecute Then CenterCursorOnExecute()
    End Sub
End Class
