' Lets the player take on stores in two modes. In hire mode the player picks a vacant lot from the
' base menu and an applicant store from a scrollable grid, then executes a contract. In buy mode
' the stores offered for sale are listed, and a click opens their details in a GuildPanel. SetMode
' must be called to fill the panel: it reloads stores and lots, builds one sortable ListItem row
' per store, redraws the background and then paints the controls that copy it. The sort buttons,
' the store grid, the lot menu and the instruction box all share _mode, _selectedLot and
' _selectedStore, where 0 means nothing is chosen.
Partial Public Class ContractPanel
    Inherits SubMenuPanel

    ''' <summary>
    ''' Set by SetMode; every handler branches on it, and only the hire and buy action types have
    ''' code paths.
    ''' </summary>
    Private _mode As TextCatalog.ActionType

    ''' <summary>
    ''' SkillSet entries from Progress for the current mode, whose FirstValue is the store id used
    ''' for Cities.GetStore and for grid items. It stays Nothing until the first SetMode.
    ''' </summary>
    Private _stores As ArrayList

    ''' <summary>
    ''' Holds up to three lines of instruction text; it is redrawn from the panel background each
    ''' time, so it must sit over the region given by the Instruction constants.
    ''' </summary>
    Private _instructionBox As PictureBox
    Private Const InstructionWidth = 800
    Private Const InstructionLeft = 240

    Private Const InstructionTop = 640
    Private Const InstructionHeight = 70

    '選択状態
    Private _selectedStore As Integer = 0
    Private _selectedRow As Integer = 0
    Private _selectedColumn As Integer = 0

    '店舗情報
    Private Const StoreColumns As Integer = 3
    Private Const StoreRows As Integer = 3
    Private Const CellWidth As Integer = 120
    Private Const CellHeight As Integer = 20
    Private Const StoreItemWidth As Integer = 262
    Private Const StoreItemHeight As Integer = 140
    Private Const StoreMargin As Integer = 20
    Private Const StoreGridLeft As Integer = 260
    Private Const MenuColumns As Integer = 4
    Private Const MenuRows As Integer = 3
    Private Const MenuItemWidth As Integer = 240
    Private Const MenuItemHeight As Integer = 80
    Private Const MenuGridLeft = 280
    Private Const MenuGridTop As Integer = 140
    Private Const DetailAreaLeft As Integer = 1146
    Private Const DetailAreaTop As Integer = 340

    Private _page As Integer = 0
    Private _filterButtons(4) As PictureBox
    Private _filterValues(4) As Integer

    Private WithEvents cTeaching As PictureBox

    ''' <summary>
    ''' One ListItem of 15 text columns per store, built in SetMode: 0 store id, 1 constant 0, 2
    ''' level, 3 experience, 4 contract or sale period, 5 to 10 the six ss values, 11 to 13 coin,
    ''' pay and influence, 14 mana cost. SortStores reorders it and feeds column 0 to the grid.
    ''' </summary>
    Private _sortItems As New ArrayList

    Private _sortRequest As ActionRequest

    ''' <summary>
    ''' 26 buttons, two per sortable column: pair k (tags 2k and 2k+1) sorts column k+2, so the 13
    ''' pairs cover columns 2 to 14.
    ''' </summary>
    Private _sortButtons(25) As PictureBox


    ''' <summary>
    ''' Grid of stores whose items are store ids, so ItemAt and IndexOfItem translate between a cell
    ''' index and an id.
    ''' </summary>
    Private WithEvents plBase As SelectableGrid
    ''' <summary>
    ''' One ExtendedStatSet per vacant lot: FirstStat is the lot id, and Second to Fifth pick the
    ''' road, traffic, size and looks icons as well as the tile and store images.
    ''' </summary>
    Private _vacantLots As New ArrayList
    ''' <summary>
    ''' Lot id chosen for the contract, with 0 meaning none; hire mode starts it at the first vacant
    ''' lot.
    ''' </summary>
    Private _selectedLot As Integer

    ''' <summary>
    ''' Detail panel used in buy mode; its CloseRequested event ends this panel.
    ''' </summary>
    Private WithEvents fInstruction As GuildPanel

    Public Sub New(e As PictureBox)
        MyBase.New(e, "", "")

        _keyEnabled = False
        _titlePanel.Location = New Point(490, 50)
        ResizeTitlePanel(400, 50)

        _instructionBox = New PictureBox()
        With _instructionBox
            .Location = New Point(InstructionLeft, InstructionTop)
            Dim oBitmap As Bitmap = GraphicsHelper.CreateBitmap(InstructionWidth, InstructionHeight)
            .Image = oBitmap
            .Size = oBitmap.Size
            .Visible = True
        End With
        Me.Controls.Add(_instructionBox)

        ' 3 by 3 cells of 262 by 140; ScrollStep equals Columns, so one scroll step moves a whole
        ' row.
        plBase = New SelectableGrid()
        With plBase
            .Rows = StoreRows
            .Columns = StoreColumns
            .ItemWidth = StoreItemWidth
            .ItemHeight = StoreItemHeight
            .ScrollStep = 3
            .Location = New Point(StoreGridLeft, 120)
            .BorderWidth = 50
            .LockSelection = False
            .ShowFrames = False
            .ControlName = "PictureBox"
        End With
        Me.Controls.Add(plBase)

        ' The base menu lists vacant lots in hire mode: 4 by 3 cells, with a ScrollStep of 4,
        ' again one row. SetMode hides it until cTeaching opens it.
        With Menu
            .Rows = MenuRows
            .Columns = MenuColumns
            .ItemWidth = MenuItemWidth
            .ItemHeight = MenuItemHeight
            .ScrollStep = 4
            .VerticalGap = 20
            .HorizontalGap = 20
            .Location = New Point(MenuGridLeft, MenuGridTop)
            .BorderWidth = 50
            .LockSelection = False
            .ShowFrames = False
            .TransparentBackground = True
            .ShowNames = False
        End With

        ' Two columns of 60 by 30 buttons: x is 1280-120-30 = 1130 for even i and 1210 for odd i,
        ' and y is 120 + (i \ 2)*40, so i = 5 lands at (1210, 200), the third row.
        For i As Integer = 0 To _sortButtons.Count - 1
            Dim oBitmap As Bitmap = GraphicsHelper.CreateBitmap(60, 30)
            _sortButtons(i) = New PictureBox()
            With _sortButtons(i)
                .Location = New Point(1280 - oBitmap.Width * 2 - 30 + (i Mod 2) * 80, 120 + (i \ 2) * 40)
                .Size = oBitmap.Size
                .Image = oBitmap
                ' The tag carries the index that SortButton_MouseClick turns into a column and a
                ' direction.
                .Tag = i
                AddHandler .MouseClick, AddressOf SortButton_MouseClick
            End With
            Me.Controls.Add(_sortButtons(i))
        Next

        ' Button that opens the lot menu; it starts hidden and only hire mode in SetMode shows it.
        cTeaching = New PictureBox()
        With cTeaching
            .Location = New Point(70, 210)
            Dim oBitmap As Bitmap = GraphicsHelper.CreateBitmap(120, 50)
            .Image = oBitmap
            .Size = oBitmap.Size
            .Visible = False
        End With
        Me.Controls.Add(cTeaching)

        ' Created once and reused; buy mode loads a store into it on each grid click.
        fInstruction = New GuildPanel(Me)
    End Sub

    Private Sub DrawScreen()
        ' Five empty lines, so DrawInstruction only redraws the framed box without any text.
        Dim sTextField(5 - 1) As String

        Using g As Graphics = RenderBackground(True, 0)


            Dim sTitle As String = Guilds.ActionTypeText(_mode)
            ' (1280-400)\2 = 440 centres the 400-wide title on a 1280-wide screen.
            Dim iTitleLeft As Integer = (1280 - 400) \ 2
            Dim iTitleTop As Integer = 60
            DrawIconSized(g, "calcmsg", iTitleLeft, iTitleTop, 400, 50)
            GraphicsHelper.DrawOutlinedText(g, sTitle, Meiryo18Bold, 1, iTitleLeft, iTitleTop, 400, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

            Select Case _mode
                Case TextCatalog.ActionType.eSTOREGET_HIRE
                    GraphicsHelper.DrawFrame(g, Images.GetImage(""), 20, 60, 220, 50, 20, 20)
                    GraphicsHelper.DrawOutlinedText(g, "貸店舗", Meiryo18Bold, 1, 20, 60 + 2, 220, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)
                    ' Only the lot whose FirstStat equals _selectedLot is drawn, at most once
                    ' because of Exit For; with no lot chosen, the area under the header stays
                    ' empty.
                    If _selectedLot > 0 Then

                        Dim iLeft As Integer = 20
                        Dim iTop As Integer = 60 + 60

                        For Each f As ExtendedStatSet In _vacantLots

                            With f

                                If .FirstStat <> _selectedLot Then Continue For

                                Dim sName As String = Progress.GetLotName(f)
                                Dim sStoreTileKey As String = "storetile" & .SecondStat & "_" & .ThirdStat
                                Dim sStoreKey As String = "store" & .FourthStat & "_" & .FifthStat

                                GraphicsHelper.FillTranslucent(g, New Point(iLeft + 0, iTop + 0), New Size(220, 80), Color.Black, 50)

                                GraphicsHelper.DrawText(g, sName, Meiryo12, New RectangleF(iLeft, iTop, 120, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                                g.DrawImage(Images.GetImage(sStoreTileKey), iLeft, iTop - 20, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)
                                g.DrawImage(Images.GetImage(sStoreKey), iLeft, iTop - 20, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)

                                DrawIcon(g, "road" & .SecondStat, iLeft + 100, iTop + 30, 30)
                                DrawIcon(g, "traffic" & .ThirdStat, iLeft + 100 + 30, iTop + 30, 30)
                                DrawIcon(g, "size" & .FourthStat, iLeft + 100 + 30 + 30, iTop + 30, 30)
                                DrawIcon(g, "looks" & .FifthStat, iLeft + 100 + 30 + 30 + 30, iTop + 30, 30)

                            End With

                            Exit For
                        Next

                    End If
                Case TextCatalog.ActionType.eSTOREGET_BUY

            End Select

            ' The legend frame starts 20 pixels below cTeaching, at y 280, and its rows start at
            ' 290, 20 pixels apart, so 14 rows take 280 of the frame's 300 pixels.
            GraphicsHelper.DrawFrame(g, Images.GetImage(""), 20, cTeaching.Top + cTeaching.Height + 20, 220, 300, 20, 20)
            ' Icon keys and labels pair by index. The first 13 also label the 13 sort button rows,
            ' matching ListItem columns 2 to 14, while the last, the special effect, has no sort
            ' column.
            Dim sSs() As String = {"lv", "exp", "time", "ss0", "ss1", "ss2", "ss3", "ss4", "ss5", "coin", "pay", "influence", "heart", "sozai2"}
            Dim sSsHeader() As String = {"レベル", "経験値", "契約期間", "知名度", "影響力", "成長力", "商品力", "生産力", "接客力", "単価", "家賃", "ギルド影響力", "消費マナ", "特殊効果"}

            For i As Integer = 0 To sSs.Count - 1
                DrawIconRegion(g, sSs(i), 40, cTeaching.Top + cTeaching.Height + 30 + i * 20, 20, 30)
                GraphicsHelper.DrawText(g, sSsHeader(i), Meiryo12, New RectangleF(70, cTeaching.Top + cTeaching.Height + 30 + i * 20, 200, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                ' Skips the last entry and places the icon for sort row i at y 120 + i*40, the
                ' same height as buttons 2i and 2i+1.
                If i < sSs.Count - 1 Then
                    DrawIcon(g, sSs(i), _sortButtons(0).Left - 40, 120 + i * 40, 30)
                End If

            Next

            DrawStatusBar(g)

        End Using
        ' Runs after the Using block so that the finished background is already in place.
        RefreshButtons()

        Call DrawInstruction(sTextField)

    End Sub

    ''' <summary>
    ''' Resets the selection and paging, reloads the data for the mode, rebuilds _sortItems,
    ''' redraws, then paints the sort buttons and mode controls over the new background. Calling it
    ''' again replaces all of the previous state.
    ''' </summary>
    Public Sub SetMode(e As TextCatalog.ActionType)
        _mode = e
        Menu.Visible = False

        _selectedStore = 0
        _selectedRow = 0
        _selectedColumn = 0
        _page = 0

        Dim sTextInstruction(4) As String

        ImageName = GetCityImageName()

        cTeaching.Visible = False

        _selectedLot = 0
        _vacantLots.Clear()
        plBase.Visible = False
        ' _stores is Nothing before the first call, hence the check.
        If Not IsNothing(_stores) Then _stores.Clear()

        Dim i As Integer

        For i = 0 To _sortButtons.Count - 1
            _sortButtons(i).Visible = False
        Next

        Select Case _mode

            Case TextCatalog.ActionType.eSTOREGET_HIRE

                _stores = Progress.GetApplicantStores()
                _vacantLots = Progress.GetVacantLots()
                ' With no vacant lots, _selectedLot stays 0, so UpdateInstruction never enables
                ' executing.
                If _vacantLots.Count > 0 Then

                    Dim f As ExtendedStatSet = _vacantLots(0)
                    _selectedLot = f.FirstStat

                End If

            Case TextCatalog.ActionType.eSTOREGET_BUY

                '売りに出されている貸し店舗
                _stores = Progress.GetStoresForSale()

        End Select

        '基本ソート
        _sortItems.Clear()

        ' The column order of each row must match the tag arithmetic in SortButton_MouseClick and
        ' the icons beside the sort buttons.
        For Each fp1 As SkillSet In _stores

            Dim fs1 As CharacterRecord = Cities.GetStore(fp1.FirstValue)
            Dim af1 As New ListItem(15, False)

            ' Column 0, the store id, is what SortStores hands to the grid; column 1 is 0 for
            ' every row.
            af1.Append = CStr(fp1.FirstValue)
            af1.Append = CStr(0)
            af1.Append = CStr(fp1.SecondValue)
            af1.Append = CStr(fp1.ThirdValue)
            If _mode = TextCatalog.ActionType.eSTOREGET_HIRE Then
                af1.Append = CStr(Progress.GetContractPeriod(fp1.SecondValue))
            ElseIf _mode = TextCatalog.ActionType.eSTOREGET_BUY Then
                af1.Append = CStr(Progress.GetSalePeriod(fp1.FirstValue))
            End If
            ' fp1(0) to fp1(5) become columns 5 to 10, the six ss values that ItemPaint also
            ' shows.
            For i = 0 To 6 - 1
                af1.Append = CStr(fp1(i))
            Next
            af1.Append = CStr(fs1.SeventhAttribute)
            af1.Append = CStr(fs1.EighthAttribute)
            af1.Append = CStr(fs1.EleventhAttribute)
            ' Column 14 uses the same CalcManaCost arguments as UpdateInstruction and the cell
            ' painter, so sorting, display and the execute check agree.
            af1.Append = CStr(Finance.CalcManaCost(_mode, fs1.EighthAttribute, fs1.SeventhAttribute, 0, 0))

            _sortItems.Add(af1)
        Next

        For i = 0 To _sortButtons.Count - 1
            _sortButtons(i).Visible = True
        Next

        Reset()

        Call DrawScreen()

        ' Painted after DrawScreen because each button first copies the part of the panel Image
        ' beneath it, which gives it the new background.
        For i = 0 To _sortButtons.Count - 1

            With _sortButtons(i)
                Using g As Graphics = Graphics.FromImage(.Image)

                    g.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)

                    ' Odd indices get the sortask icon and even ones sortdesk.
                    If i Mod 2 = 1 Then
                        DrawIconSized(g, "sortask", 0, 0, 60, 30)
                    Else
                        DrawIconSized(g, "sortdesk", 0, 0, 60, 30)
                    End If
                End Using
                .Refresh()
                .Visible = True
            End With
        Next

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE

                ' ShowStoreList makes the grid visible, then SortStores(1) fills it, sorting by
                ' column 1, which holds 0 for every row.
                If _stores.Count > 0 Then
                    '希望店舗リスト表示
                    Call ShowStoreList()

                    SortStores(1)
                Else
                    sTextInstruction(0) = "契約できる店舗がありません"
                    DrawInstruction(sTextInstruction)
                End If

                ' cTeaching gets the panel background under it, a button image and its label, and
                ' is then shown.
                With cTeaching

                    Using g As Graphics = Graphics.FromImage(.Image)

                        g.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                        DrawIconSized(g, "button", 0, 0, 120, 50)
                        GraphicsHelper.DrawText(g, "変更する", Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)

                    End Using

                    .Refresh()
                    .Visible = True

                End With

                ExecuteButton.Visible = True

            Case TextCatalog.ActionType.eSTOREGET_BUY
                cTeaching.Visible = False
                If _stores.Count > 0 Then
                    ' SortStores(-1) skips sorting, so stores for sale keep the order Progress
                    ' returned.
                    SortStores(-1)
                Else
                    sTextInstruction(0) = "契約している店舗がありません"
                    DrawInstruction(sTextInstruction)
                End If

                ExecuteButton.Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' Tag 5, for example, gives column 5 \ 2 + 2 = 4, the period column, sorted descending because
    ''' 5 is odd.
    ''' </summary>
    Private Sub SortButton_MouseClick(sender As Object, e As MouseEventArgs)
        Dim iTag As Integer = CInt(DirectCast(sender, PictureBox).Tag)
        Dim bDescending As Boolean = False
        If iTag Mod 2 = 1 Then
            bDescending = True
        End If
        SortStores((iTag \ 2) + 2, bDescending)
    End Sub

    ''' <summary>
    ''' Lines are 20 pixels apart starting at y 10. Empty strings are skipped but keep their slot,
    ''' so entry i always lands on row i. The box is 70 high, so entries after index 2 fall outside
    ''' it.
    ''' </summary>
    Private Sub DrawInstruction(e() As String)
        Using g As Graphics = Graphics.FromImage(_instructionBox.Image)

            ' Copying the panel background under the box first erases the previous text before
            ' anything is redrawn.
            g.DrawImage(Image, 0, 0, New Rectangle(InstructionLeft, InstructionTop, InstructionWidth, InstructionHeight), GraphicsUnit.Pixel)
            GraphicsHelper.DrawFrame(g, Images.GetImage(""), 0, 0, InstructionWidth, InstructionHeight, 20, 20)

            For i As Integer = 0 To e.Count - 1
                If e(i) = "" Then Continue For
                GraphicsHelper.DrawText(g, e(i), Meiryo14Regular, New RectangleF(25, 10 + i * 20, InstructionWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            Next

        End Using
        _instructionBox.Refresh()

    End Sub

    ''' <summary>
    ''' e is a ListItem column, and a negative e keeps the current order. When f is True the same
    ''' key is added a second time, which is how a descending sort is requested.
    ''' </summary>
    Private Sub SortStores(e As Integer, Optional f As Boolean = False)

        ' With no stores, the grid is left as it was.
        If _stores.Count = 0 Then Return

        Dim iColumn As Integer = e

        Dim o As New ActionRequest
        If e >= 0 Then
            o.AddKey(iColumn)
            If f Then o.AddKey(iColumn)
            GraphicsHelper.SortItems(_sortItems, o)
        End If

        Dim iSorted(0 To _sortItems.Count - 1) As Integer
        Dim i As Integer = 0

        For Each o1 As ListItem In _sortItems

            iSorted(i) = o1.GetValue(0)
            i += 1
        Next

        ' The grid receives only store ids in sorted order; ItemPaint looks everything else up by
        ' id.
        plBase.SetItems(iSorted)

        '選択項目再選択
        If _selectedStore > 0 Then
            ' Re-sorting moves cells, so the selected store is found again by its id and
            ' reselected.
            Dim iSelected As Integer = plBase.IndexOfItem(_selectedStore)
            plBase.SetSelected(iSelected, True)
        End If
    End Sub

    ''' <summary>
    ''' Linear search of _stores by id. When nothing matches, a new SkillSet built from a fixed
    ''' string is returned, so callers never get Nothing.
    ''' </summary>
    Private Function FindStore(e As Integer) As SkillSet

        FindStore = New SkillSet("体験版　王国裏街道の宿場街")

        For Each f As SkillSet In _stores
            If f.FirstValue = e Then
                FindStore = f
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' In hire mode the menu item is a lot id, because cTeaching filled the menu with FirstStat
    ''' values.
    ''' </summary>
    Private Sub Menu_SelectionChanged(e As Integer, f As Boolean) Handles MyBase.SelectionChanged

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE
                _selectedLot = Menu.ItemAt(e)

                '予定をする店舗選択されたらその商店街に移動したことにする
                CloseMenu()
                IsDialogOpen = False

                ' Shows and fills the store grid only when no store has been chosen yet; otherwise
                ' the current grid and selection stay as they are.
                If _selectedStore = 0 Then
                    ShowStoreList()
                    SortStores(1)
                End If

                DrawScreen()
                ' UpdateInstruction checks the store, the lot and the mana together, so picking
                ' the lot after the store can enable execute.
                UpdateInstruction()

            Case TextCatalog.ActionType.eSTOREGET_BUY


        End Select

    End Sub

    ''' <summary>
    ''' f is the menu item, a lot id. The matching lot is drawn with its tile, store image, name and
    ''' four rank icons placed 30 pixels apart from x+100.
    ''' </summary>
    Private Sub Menu_ItemDraw(ByRef g As Graphics, e As Integer, f As Integer, bSelected As Boolean, x As Integer, y As Integer, w As Integer, h As Integer) Handles MyBase.ItemDraw

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE
                For Each f1 As ExtendedStatSet In _vacantLots
                    With f1
                        If .FirstStat <> f Then Continue For
                        Dim sName As String = Progress.GetLotName(f1)
                        Dim sStoreTileKey As String = "storetile" & .SecondStat & "_" & .ThirdStat
                        Dim sStoreKey As String = "store" & .FourthStat & "_" & .FifthStat

                        g.DrawImage(Images.GetImage(sStoreTileKey), x, y - 20, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)
                        g.DrawImage(Images.GetImage(sStoreKey), x, y - 20, New Rectangle(0, 0, 100, 100), GraphicsUnit.Pixel)

                        GraphicsHelper.FillTranslucent(g, New Point(x + 100, y + 30), New Size(120, 30), Color.Black, 50)

                        GraphicsHelper.DrawText(g, sName, Meiryo12, New RectangleF(x, y, w, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)


                        DrawIcon(g, "road" & .SecondStat, x + 100, y + 30, 30)
                        DrawIcon(g, "traffic" & .ThirdStat, x + 100 + 30, y + 30, 30)
                        DrawIcon(g, "size" & .FourthStat, x + 100 + 30 + 30, y + 30, 30)
                        DrawIcon(g, "looks" & .FifthStat, x + 100 + 30 + 30 + 30, y + 30, 30)

                    End With
                    Exit For

                Next
            Case TextCatalog.ActionType.eSTOREGET_BUY

        End Select

    End Sub


    ''' <summary>
    ''' Only hire mode does anything here. Once both a store and a lot are chosen, it marks the
    ''' store checked and compares the store's mana cost with Finance.Mana. For example, a cost of
    ''' 30 with 20 mana shows 消費マナ30 (不足10) and keeps execute inactive, while 40 mana enables it.
    ''' </summary>
    Private Sub UpdateInstruction()
        Dim iAction As Boolean = False
        Dim sTextInstruction(6 - 1) As String
        Dim bAllSsZero As Boolean = True
        Dim iMana As Integer = 0

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE
                If _selectedStore > 0 AndAlso _selectedLot > 0 Then

                    Progress.MarkChecked(_selectedStore, True)

                    Dim fs2 As CharacterRecord = Cities.GetStore(_selectedStore)

                    iMana = Finance.CalcManaCost(_mode, fs2.EighthAttribute, fs2.SeventhAttribute, 0, 0)

                    sTextInstruction(0) = "消費マナ" & iMana
                    If Finance.Mana >= iMana Then
                        iAction = True
                    ElseIf iMana > Finance.Mana Then
                        sTextInstruction(0) &= " (不足" & iMana - Finance.Mana & ")"
                    End If

                End If

            Case TextCatalog.ActionType.eSTOREGET_BUY


        End Select


        DrawInstruction(sTextInstruction)

        ' Every call sets IsActive, so missing a lot or store, or running short of mana, disables
        ' execute again.
        ExecuteButton.IsActive = iAction

        If iAction Then

            If bAllSsZero Then
                ' Moves the cursor onto the execute button whenever it becomes active.
                CenterCursorOnExecute()
            End If

        End If
    End Sub

    ''' <summary>
    ''' f is the cell's new selected state as reported by the grid.
    ''' </summary>
    Private Sub plBase_ItemClicked(e As Integer, f As Boolean) Handles plBase.ItemClicked

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE
                ' Hire mode keeps one store selected: a click on a different store first clears
                ' the old cell.
                If _selectedStore > 0 AndAlso _selectedStore <> plBase.ItemAt(e) Then
                    plBase.SetSelected(plBase.IndexOfItem(_selectedStore), False)
                    '選択解除
                End If
                If f Then
                    _selectedStore = plBase.ItemAt(e)
                    UpdateInstruction()
                Else
                    ' Deselecting clears the choice and disables execute directly, without
                    ' redrawing the instruction text.
                    If _selectedStore > 0 Then
                        _selectedStore = 0
                        ExecuteButton.IsActive = False
                    End If

                End If
            Case TextCatalog.ActionType.eSTOREGET_BUY
                ' Buy mode has no selection step: each click loads that store's details into
                ' fInstruction.
                _selectedStore = plBase.ItemAt(e)
                fInstruction.LoadGuild(_mode, _selectedStore)
        End Select

    End Sub

    ''' <summary>
    ''' f is the store id and e the cell index; both modes share this layout.
    ''' </summary>
    Private Sub plBase_ItemPaint(ByRef g As Graphics, e As Integer, f As Integer, bSelected As Boolean, x As Integer, y As Integer, w As Integer, h As Integer) Handles plBase.ItemPaint

        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_BUY, TextCatalog.ActionType.eSTOREGET_HIRE
                Dim fp1 As SkillSet = FindStore(f)
                Dim fs1 As CharacterRecord = Cities.GetStore(f)

                ' The lvup badge is drawn only when Progress reports that the store can level up.
                If Progress.CanLevelUp(f) Then
                    g.DrawImage(Images.GetImage("lvup"), x + 10, y + 35, New Rectangle(0, 0, 40, 20), GraphicsUnit.Pixel)
                End If

                GraphicsHelper.DrawText(g, fs1.Name, Meiryo12, New RectangleF(x + 20, y + 2, w, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                Dim sRanks(3) As String
                sRanks(0) = "road" & fs1.SecondAttribute
                sRanks(1) = "traffic" & fs1.ThirdAttribute
                sRanks(2) = "size" & fs1.FourthAttribute
                sRanks(3) = "looks" & fs1.FifthAttribute

                DrawIconRegion(g, "guild" & fs1.SixthAttribute, x, y + 0, 20, 40)
                GraphicsHelper.DrawText(g, "希望店舗", Meiryo12, New RectangleF(x, y + 25, 80, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                For i As Integer = 0 To 3
                    Dim iIconLeft As Integer = 80 + x + i * 20
                    Dim iIconTop As Integer = y + 20
                    DrawIconRegion(g, sRanks(i), iIconLeft, iIconTop, 20, 30)
                Next

                Dim iLeft As Integer = 0
                Dim iTop As Integer = 0
                Dim sKeys() As String = {"lv", "exp", "time", "heart"}
                ' The four slots are level, experience, period and mana. The period is the
                ' contract period for the store's level in hire mode and the store's sale period
                ' in buy mode.
                Dim iValues() As Integer = {fp1.SecondValue, fp1.ThirdValue, Progress.GetContractPeriod(fp1.SecondValue), Finance.CalcManaCost(_mode, fs1.EighthAttribute, fs1.SeventhAttribute, 0, 0)}
                If _mode = TextCatalog.ActionType.eSTOREGET_BUY Then
                    iValues(2) = Progress.GetSalePeriod(f)
                End If

                ' Slots are 65 pixels apart at y+45. Only the last one, the mana cost, turns red
                ' when it exceeds Finance.Mana, as with a cost of 50 against 40 mana.
                For i As Integer = 0 To sKeys.Count - 1
                    DrawIconRegion(g, sKeys(i), (i Mod 4) * 65 + x, y + 45, 20, 30)
                    If i <> sKeys.Count - 1 Then
                        GraphicsHelper.DrawText(g, iValues(i), Meiryo12, New RectangleF(x + 20 + (i Mod 4) * 65, y + 50, 65, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    ElseIf Finance.Mana >= iValues(i) Then
                        GraphicsHelper.DrawText(g, iValues(i), Meiryo12, New RectangleF(x + 20 + (i Mod 4) * 65, y + 50, 65, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    Else
                        GraphicsHelper.DrawText(g, iValues(i), Meiryo12, New RectangleF(x + 20 + (i Mod 4) * 65, y + 50, 65, 20), Color.Red, StringAlignment.Near, StringAlignment.Center, False)
                    End If
                Next

                ' Six ss values 42 pixels apart: 6*42 = 252 fits inside the 262-wide cell.
                For j As Integer = 0 To 5
                    Dim iSsLeft As Integer = x + (j Mod 6) * 42
                    Dim iSsTop As Integer = y + 65
                    DrawIconRegion(g, "ss" & j, iSsLeft, iSsTop, 20, 30)
                    GraphicsHelper.DrawText(g, fp1(j), Meiryo12, New RectangleF(iSsLeft + 18, iSsTop + 5, 40, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                Next

                Dim sMoneyKeys() As String = {"coin", "pay", "influence"}
                Dim iMoneyValues() As Integer = {fs1.SeventhAttribute, fs1.EighthAttribute, fs1.EleventhAttribute}

                For k As Integer = 0 To sMoneyKeys.Count - 1
                    iTop = y + 85
                    iLeft = x + (k Mod 3) * 87
                    DrawIconRegion(g, sMoneyKeys(k), iLeft, iTop, 20, 30)
                    GraphicsHelper.DrawText(g, iMoneyValues(k), Meiryo12, New Rectangle(iLeft + 20, iTop + 5, 131, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                Next

                ' The special effect row appears only when TwelfthAttribute is positive; its text
                ' is the effect name followed by ThirteenthAttribute.
                If fs1.TwelfthAttribute > 0 Then
                    DrawIconRegion(g, "sozai2", x, y + 105, 20, 30)
                    GraphicsHelper.DrawText(g, Guilds.TownEffectText(CType(fs1.TwelfthAttribute, TextCatalog.TownEffect)) & fs1.ThirteenthAttribute, Meiryo12, New Rectangle(x + 20, y + 105 + 5, 131, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If

                ' Only hire mode draws a white frame around the selected cell.
                If bSelected AndAlso _mode = TextCatalog.ActionType.eSTOREGET_HIRE Then
                    g.DrawRectangle(Pens.White, New Rectangle(x, y, w - 1, h - 1))
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Opens the base menu with every vacant lot id; Menu_ItemDraw and Menu_SelectionChanged then
    ''' work on those ids.
    ''' </summary>
    Private Sub cTeaching_MouseClick(sender As Object, e As MouseEventArgs) Handles cTeaching.MouseClick

        Dim aiSortable(_vacantLots.Count - 1) As Integer

        ' With no vacant lots, no menu opens.
        If _vacantLots.Count = 0 Then Return
        Dim i As Integer = 0
        For Each f As ExtendedStatSet In _vacantLots
            aiSortable(i) = f.FirstStat
            i += 1
        Next
        Show(aiSortable, "")
    End Sub

    ''' <summary>
    ''' A left click on the panel while the menu is open closes it, the same way choosing a lot
    ''' does.
    ''' </summary>
    Private Sub ContractPanel_MouseClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseClick

        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso _isOpen Then

            CloseMenu()
            IsDialogOpen = False

        End If

    End Sub

    ''' <summary>
    ''' Only hire mode contracts: Rooms.Record runs first, then Progress.ContractStore binds the
    ''' chosen store to the chosen lot, and the panel closes.
    ''' </summary>
    Private Sub ContractPanel_ExecuteRequested() Handles MyBase.ExecuteRequested
        Select Case _mode
            Case TextCatalog.ActionType.eSTOREGET_HIRE

                '変更を適用する
                Call Rooms.Record("other")
                Call Progress.ContractStore(_selectedLot, _selectedStore)

                HideAndConfirm()
        End Select

    End Sub

    ''' <summary>
    ''' In buy mode, closing the detail panel also closes this panel.
    ''' </summary>
    Private Sub fInstruction_CloseRequested() Handles fInstruction.CloseRequested
        HideAndConfirm()
    End Sub

    ''' <summary>
    ''' 希望店舗リスト表示: brings the grid of stores that want a lot to the front, enabled, so a
    ''' store can be picked for the chosen lot. SortStores then fills it.
    ''' </summary>
    Private Sub ShowStoreList()
        With plBase
            .Enabled = True
            .BringToFront()
            .Visible = True
        End With
    End Sub

End Class
