''' <summary>
''' A two-mode screen panel. SetMode chooses the mode and loads _entries: meeting mode shows up to
''' four guild boxes that the player clicks to include or exclude, and proposal mode lists proposals
''' in a menu with twelve sort buttons. Mouse moves, clicks and menu selection change _hoverIndex,
''' IsEnabled flags or _selectedProposal. Each change reaches UpdateSelectionStatus, which writes
''' costs and shortfalls into the status box and turns the execute button on only when the choice is
''' affordable. ExecuteRequested then runs the meeting or starts the selected proposal's mission.
''' </summary>
Public Class MeetingRoom
    Inherits SubMenuPanel
    ''' <summary>
    ''' Current mode; every drawing, mouse and selection handler branches on it, and it decides what
    ''' type the items in _entries have.
    ''' </summary>
    Private _mode As TextCatalog.ActionType
    ''' <summary>
    ''' Holds ActivityRecord items in meeting mode and ProposalEntry items in proposal mode;
    ''' handlers cast items by _mode, so the list must always be reloaded together with a mode
    ''' change in SetMode.
    ''' </summary>
    Private _entries As System.Collections.ArrayList
    ''' <summary>
    ''' Status box laid over the panel; its position and size come from the four constants below,
    ''' which ShowStatus also uses to copy the matching patch of panel background.
    ''' </summary>
    Private _statusBox As PictureBox '状況表示
    Private Const StatusWidth As Integer = 800
    Private Const StatusLeft As Integer = 240
    Private Const StatusTop As Integer = 580
    Private Const StatusHeight As Integer = 130

    ''' <summary>
    ''' Repaints the whole panel through RenderBackground, draws the mode's content, then refreshes
    ''' buttons and writes the mode's prompt into the status box; sub2 is never filled here, so only
    ''' two status lines show.
    ''' </summary>
    Private Sub DrawScreen()

        Dim msg As String = ""
        Dim sub1 As String = ""
        Dim sub2 As String = ""
        Dim cnt As Integer = 0
        Dim wid As Integer
        Dim x As Integer
        Dim y As Integer
        Dim title As String

        Using g As Graphics = RenderBackground(True, 0)
            wid = 400
            ' Centres the 400 px title plate on the 1280 px layout: (1280 - 400) \ 2 = 440.
            x = (1280 - wid) \ 2
            y = 60
            SceneRenderer.DrawIconSized(g, "calcmsg", x, y, wid, 50)

            'タイトル表示
            title = SceneRenderer.Guilds.ActionTypeText(_mode)
            GraphicsHelper.DrawOutlinedText(g, title, Fonts.Meiryo18Bold, 1, x, y, wid, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)
            Select Case _mode
                Case TextCatalog.ActionType.会合
                    '会合

                    msg = "会合するギルドを選択してください"
                    sub1 = "会合するギルドが多いほど、効果が高くなりますが、費用とマナの消費が増えます"

                    For Each rec As ActivityRecord In _entries
                        With rec
                            ' Boxes fill a 2x2 grid column by column: cnt \ 2 picks the column
                            ' (220 px step = 200 box + 20 gap) and cnt Mod 2 the row (140 px
                            ' step); cnt = 3 gives x = 650, y = 320, the same mapping
                            ' MeetingRoom_MouseMove reverses.
                            x = 430 + 220 * (cnt \ 2)
                            y = 120 + (cnt Mod 2) * 140 + 60
                            GraphicsHelper.FillTranslucent(g, New Point(x, y), New Size(200, 120), Color.Black, 50)
                            ' Health acts as the guild number here, choosing the icon "guild" & n
                            ' and the kind text; UpdateSelectionStatus uses it as an index into a
                            ' four-slot array.
                            SceneRenderer.DrawIcon(g, "guild" & .Health, x + 80, y + 40, 40)

                            GraphicsHelper.wx(g, SceneRenderer.Guilds.WorkerKindText(.Health) & "ギルド", Fonts.Meiryo12, New RectangleF(x + 0, y + 10, 200, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)
                            GraphicsHelper.wx(g, rec.Mana & "/" & rec.Stamina, Fonts.Meiryo12, New RectangleF(x + 0, y + 90, 200, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)

                            ' A white frame marks entries currently chosen for the meeting;
                            ' MeetingRoom_MouseClick toggles this flag.
                            If .IsEnabled Then
                                g.DrawRectangle(Pens.White, New Rectangle(x, y, 200, 120))
                            End If

                        End With
                        cnt += 1
                    Next

                Case TextCatalog.ActionType.other
                    '提案
                    msg = "提案を選択してください"
                    sub1 = "マナと各ギルドの影響力を消費します"

                    ' Info panel sits right of the menu at InfoLeft (980) and stretches to 30 px
                    ' from the right edge: 1280 - 980 - 30 = 270 px wide.
                    x = InfoLeft
                    y = Menu.Top
                    Dim boxW As Integer = 1280 - x - 30
                    Dim boxH As Integer = 140
                    GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(1), x, y, boxW, boxH, 20, 20)
                    ' Six legend rows: indexes 0 to 3 are the guild influence costs, 4 the mana
                    ' cost and 5 the duration, in the same order as the sort columns built in
                    ' SetMode.
                    Dim icons(5) As String
                    Dim labels(5) As String
                    Dim iconSizes(5) As Integer
                    For j As Integer = 0 To 3
                        icons(j) = "guild" & j
                        labels(j) = SceneRenderer.Guilds.WorkerKindText(CType(j, TextCatalog.WorkerKind)) & "ギルドの影響力消費"
                        iconSizes(j) = 40
                    Next
                    icons(4) = "heart"
                    icons(5) = "time"
                    labels(4) = "消費マナ"
                    labels(5) = "期間"
                    iconSizes(4) = 30
                    iconSizes(5) = 30
                    ' Each legend row is 20 px apart inside the info panel; the icon is drawn a
                    ' second time at y = 340 + j * 40, beside row j of the sort buttons, so each
                    ' pair of buttons is labelled with the value it sorts.
                    For j As Integer = 0 To icons.Count - 1
                        SceneRenderer.DrawIconRegion(g, icons(j), x + 20, y + 10 + j * 20, 20, iconSizes(j))
                        GraphicsHelper.wx(g, labels(j), Fonts.Meiryo12, New Rectangle(x + 20 + 40, y + 10 + j * 20 + 0, boxW, 20), _
                             Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        SceneRenderer.DrawIconRegion(g, icons(j), x + 20, 340 + j * 40, 30, iconSizes(j))
                    Next
            End Select
            ' Drawn after the mode content so the status bar lies on top of it.
            SceneRenderer.DrawStatusBar(g)
        End Using

        RefreshButtons()
        ShowStatus(msg, sub1, sub2)
    End Sub

    ''' <summary>
    ''' Clears selection and hover state, hides the menu and sort buttons, loads the mode's data,
    ''' then calls Reset and DrawScreen; sort button images and menu items are set afterwards
    ''' because the buttons copy from the freshly drawn panel image.
    ''' </summary>
    Public Sub SetMode(ByVal mode As TextCatalog.ActionType)
        _mode = mode
        Menu.Visible = False
        Me._selectedProposal = 0
        Me._auxValue1 = 0
        Me._auxValue2 = 0
        Me._hoverIndex = 0
        If Not IsNothing(_entries) Then _entries.Clear()
        For j As Integer = 0 To _sortButtons.Count - 1
            _sortButtons(j).Visible = False
        Next
        Select Case _mode
            Case TextCatalog.ActionType.会合
                _entries = SceneRenderer.Progress.GetAllFactions

            Case TextCatalog.ActionType.other
                Me._entries = SceneRenderer.Finance.GetQuestsReadyToShow()
                SceneRenderer.Finance.gdd = True
                _request = New ActionRequest
                _items.Clear()
                Dim rk As ListItem
                ' Builds one sortable ListItem per proposal; values go to ftd in a fixed order:
                ' gkx, glc, the four reward parts, the ComputeTravelReward cost and the mission
                ' duration. ApplySort's columns 2 to 7 therefore match the six values after the
                ' first two.
                For Each entry As ProposalEntry In _entries
                    SceneRenderer.Cities.FindChest(entry.gkx)
                    rk = New ListItem(10, False)
                    rk.ftd = entry.gkx
                    rk.ftd = entry.glc
                    Dim costs As Integer() = SceneRenderer.Finance.GetRewardParts(entry.gkx)
                    For j As Integer = 0 To costs.Count - 1
                        rk.ftd = costs(j)
                    Next
                    rk.ftd = SceneRenderer.Finance.ComputeTravelReward(entry.gkx)   'コスト
                    rk.ftd = SceneRenderer.Finance.GetMissionDuration(entry.gkx)   '期間
                    _items.Add(rk)
                Next
        End Select
        Reset()
        DrawScreen()
        Select Case _mode
            Case TextCatalog.ActionType.other
                For j As Integer = 0 To _sortButtons.Count - 1
                    With _sortButtons(j)
                        Using g As Graphics = Graphics.FromImage(.Image)
                            ' Copies the panel pixels under the button into its own bitmap so the
                            ' button blends with the background, then overlays the direction icon:
                            ' "sortask" on odd indexes, "sortdesk" on even ones.
                            g.DrawImage(Me.Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                            If (j Mod 2) = 1 Then
                                SceneRenderer.DrawIconSized(g, "sortask", 0, 0, 60, 30)
                            Else
                                SceneRenderer.DrawIconSized(g, "sortdesk", 0, 0, 60, 30)
                            End If
                        End Using
                        .Refresh()
                        .Visible = True
                    End With
                Next
                ' With no proposals the menu stays hidden and the prompt DrawScreen wrote is
                ' replaced by the "no proposals" message.
                If _entries.Count > 0 Then
                    Dim ids(_entries.Count - 1) As Integer
                    Dim cnt As Integer = 0
                    For Each entry As ProposalEntry In _entries
                        ' Menu items are proposal ids (gkx), not list positions; _selectedProposal
                        ' and ApplySort work with these ids.
                        ids(cnt) = entry.gkx
                        cnt += 1
                    Next
                    Menu.SetItems(ids)
                Else
                    ShowStatus("提案がありません")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the status box and the twelve sort buttons and sets the proposal menu to a 5 x 3 grid
    ''' of 280 x 75 cells starting at (40, 120); the buttons stay hidden until SetMode enters
    ''' proposal mode.
    ''' </summary>
    Public Sub New(ByVal owner As PictureBox)
        MyBase.New(owner, "", "")
        _keyEnabled = False
        ImageName = "meetingroom"
        _titlePanel.Location = New Point(490, 50)
        ResizeTitlePanel(400, 50)
        _statusBox = New PictureBox
        With _statusBox
            .Location = New Point(StatusLeft, StatusTop)
            ' The box takes its size from the bitmap, so StatusWidth x StatusHeight fixes both.
            Dim bmp As Bitmap = GraphicsHelper.vi(StatusWidth, StatusHeight)
            .Image = bmp
            .Size = bmp.Size
            .Visible = True
        End With
        Controls.Add(_statusBox)
        With Menu
            .Rows = 3
            .Columns = 5
            .ItemWidth = 280
            .ItemHeight = 75
            .ScrollStep = 5
            .VerticalGap = 20
            .HorizontalGap = 20
            .Location = New Point(40, 120)
            .BorderWidth = 50
            .LockSelection = False
            .ShowFrames = False
        End With

        For j As Integer = 0 To _sortButtons.Count - 1
            Dim bmp As Bitmap = GraphicsHelper.vi(60, 30)
            _sortButtons(j) = New PictureBox
            With _sortButtons(j)
                ' Two columns 80 px apart from x = 1050 and six rows 40 px apart from y = 340; j =
                ' 5 lands at (1130, 420). Tag keeps j for SortButton_MouseClick.
                .Location = New Point(1050 + (j Mod 2) * 80, 340 + (j \ 2) * 40)
                .Size = bmp.Size
                .Image = bmp
                .Tag = j
                AddHandler .MouseClick, AddressOf SortButton_MouseClick
            End With
            Controls.Add(_sortButtons(j))
        Next
    End Sub

    Private Sub SortButton_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '選択肢
        Dim index As Integer = CInt(CType(sender, PictureBox).Tag)
        ApplySort(index)
    End Sub

    ''' <summary>
    ''' Writes up to five lines, 20 px apart from y = 10, and skips empty ones; the background patch
    ''' is repainted first so earlier text is fully covered.
    ''' </summary>
    Private Sub ShowStatus(ByVal line1 As String, Optional ByVal line2 As String = "", _
                                     Optional ByVal line3 As String = "", Optional ByVal line4 As String = "", Optional ByVal line5 As String = "")
        Using g As Graphics = Graphics.FromImage(_statusBox.Image)
            ' The source rectangle is the box's own place on the panel, so the copied pixels line
            ' up with what lies behind it.
            g.DrawImage(Me.Image, 0, 0, New Rectangle(StatusLeft, StatusTop, StatusWidth, StatusHeight), GraphicsUnit.Pixel)
            GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(1), 0, 0, StatusWidth, StatusHeight, 20, 20)
            ' Text starts 25 px in and is StatusWidth - 10 = 790 px wide.
            If line1 <> "" Then GraphicsHelper.wx(g, line1, Fonts.Meiryo14Regular, New RectangleF(25, 10, StatusWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line2 <> "" Then GraphicsHelper.wx(g, line2, Fonts.Meiryo14Regular, New RectangleF(25, 30, StatusWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line3 <> "" Then GraphicsHelper.wx(g, line3, Fonts.Meiryo14Regular, New RectangleF(25, 50, StatusWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line4 <> "" Then GraphicsHelper.wx(g, line4, Fonts.Meiryo14Regular, New RectangleF(25, 70, StatusWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            If line5 <> "" Then GraphicsHelper.wx(g, line5, Fonts.Meiryo14Regular, New RectangleF(25, 90, StatusWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
        End Using
        _statusBox.Refresh()
    End Sub

    ''' <summary>
    ''' A left click while _isOpen is False toggles, in meeting mode only, the guild box under the
    ''' pointer and then recomputes the status. Any click while _isOpen is True calls fgd and clears
    ''' the flag instead.
    ''' </summary>
    Private Sub MeetingRoom_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Left AndAlso _isOpen = False Then
            Select Case _mode
                Case TextCatalog.ActionType.会合
                    ' _hoverIndex is 1-based with 0 meaning no box, hence the - 1 when indexing
                    ' _entries.
                    If _hoverIndex > 0 Then
                        With CType(_entries(_hoverIndex - 1), ActivityRecord)
                            .IsEnabled = Not .IsEnabled
                        End With
                    End If
                    ' Redraw before the status update, since DrawScreen writes its own prompt into
                    ' the status box that UpdateSelectionStatus then replaces.
                    DrawScreen()
                    UpdateSelectionStatus()
            End Select
        Else
            If _isOpen = True Then
                fgd()
                _isOpen = False
            End If
        End If
    End Sub
    '会合
    Private Const GuildColumns As Integer = 2
    Private Const GuildRows As Integer = 2
    Private Const GuildTop As Integer = 120
    Private Const GuildMargin As Integer = 20
    Private Const GuildBoxWidth As Integer = 200
    Private Const GuildBoxHeight As Integer = 120
    Private Const GuildGap As Integer = 20
    Private Const GuildLeft As Integer = 430
    'その他
    Private Const MenuColumns As Integer = 5
    Private Const MenuRows As Integer = 3
    Private Const MenuItemWidth As Integer = 280
    Private Const MenuItemHeight As Integer = 75
    Private Const MenuLeft As Integer = 40
    Private Const MenuTop As Integer = 120
    Private Const InfoLeft As Integer = 980
    Private Const SortTop As Integer = 340
    Private _slotBoxes(4) As PictureBox
    Private _slotValues(4) As Integer
    Private WithEvents cTeaching As PictureBox

    ''' <summary>
    ''' Hit-tests the four meeting boxes with the same geometry as DrawScreen; hit = col * 2 + row +
    ''' 1 undoes its cnt \ 2 and cnt Mod 2 mapping. A pointer at (700, 330) is in column 1 (650 to
    ''' 850) and row 1 (320 to 440), giving hit 4, entry 3. Nothing is redrawn here.
    ''' </summary>
    Private Sub MeetingRoom_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Select Case _mode
            Case TextCatalog.ActionType.会合
                Dim hit As Integer = 0
                For row As Integer = 0 To 1
                    For col As Integer = 0 To 1
                        Dim bx As Integer = 430 + col * 220
                        Dim by As Integer = 120 + row * 140 + 60
                        If bx <= e.X AndAlso e.X <= bx + 200 AndAlso by <= e.Y AndAlso e.Y <= by + 120 Then
                            hit = col * 2 + row + 1
                            Exit For
                        End If
                    Next
                Next
                ' With fewer than four entries, a pointer over an empty slot counts as no hit.
                If hit > _entries.Count Then hit = 0
                If _hoverIndex <> hit Then
                    _hoverIndex = hit
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sort rows built by SetMode; their order after ApplySort sets the menu order.
    ''' </summary>
    Private _items As New ArrayList
    Private _request As ActionRequest

    ''' <summary>
    ''' Keeps at most one proposal selected. A different previously selected id is deselected first;
    ''' a selection stores the id and recomputes costs. Deselecting the current one clears it,
    ''' disables execute and restores the proposal prompt.
    ''' </summary>
    Private Sub Menu_SelectionChanged(ByVal index As Integer, ByVal selected As Boolean) Handles MyBase.SelectionChanged
        '選択
        Select Case _mode
            Case TextCatalog.ActionType.other
                If _selectedProposal > 0 AndAlso _selectedProposal <> Menu.ItemAt(index) Then
                    'ひとつ選択解除
                    Menu.SetSelected(Menu.IndexOfItem(_selectedProposal), False)
                End If
                If selected = True Then
                    _selectedProposal = Menu.ItemAt(index)
                    UpdateSelectionStatus()
                Else
                    'すでにon時は選択解除する
                    If _selectedProposal > 0 Then
                        Menu.SetSelected(Menu.IndexOfItem(_selectedProposal), False)
                        _selectedProposal = 0
                        ExecuteButton.fxo = False
                        ShowStatus("提案を選択してください", "マナと各ギルドの影響力を消費します")
                    End If
                End If
        End Select
    End Sub

    Private Sub Menu_ItemDraw(ByRef g As System.Drawing.Graphics, _
                         ByVal itemIndex As Integer, ByVal itemId As Integer, _
                         ByVal selected As Boolean, _
                         ByVal px As Integer, ByVal py As Integer, ByVal pw As Integer, ByVal ph As Integer) Handles MyBase.ItemDraw
        'リスト項目のアイテムを描画する
        Select Case _mode
            Case TextCatalog.ActionType.other
                ' FindChest returns the record whose gme chooses the plan branch below and whose
                ' gmf is passed to the counter and friendship lookups.
                Dim record As ProposalRecord = SceneRenderer.Cities.FindChest(itemId)
                Dim plan As TextCatalog.TownPlan = CType(record.gme, TextCatalog.TownPlan)
                ' itemIndex is treated as 1-based into _entries.
                Dim entry As ProposalEntry = CType(_entries(itemIndex - 1), ProposalEntry)
                GraphicsHelper.wx(g, SceneRenderer.Finance.GetQuestTitle(itemId), Fonts.Meiryo12, New RectangleF(px + 10, py + 5, 280, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                Dim rk As Integer() = SceneRenderer.Finance.GetRewardParts(itemId)
                ' The four guild costs form a 2x2 block: cnt2 \ 2 chooses an 80 px column and cnt2
                ' Mod 2 a 25 px row, so cnt2 = 2 sits at px + 80, py + 25. A cost above that
                ' guild's current influence is shown in red.
                For cnt2 As Integer = 0 To 3
                    SceneRenderer.DrawIconRegion(g, "guild" & cnt2, px + (cnt2 \ 2) * 80, py + 25 + (cnt2 Mod 2) * 25, 20, 40)
                    If rk(cnt2) > SceneRenderer.Progress.GetFactionInfluence(cnt2) Then
                        GraphicsHelper.wx(g, rk(cnt2), Fonts.Meiryo12, New RectangleF(px + 20 + (cnt2 \ 2) * 80, py + 30 + (cnt2 Mod 2) * 25, 60, 20), Color.Red, StringAlignment.Near, StringAlignment.Center, False)
                    Else
                        GraphicsHelper.wx(g, rk(cnt2), Fonts.Meiryo12, New RectangleF(px + 20 + (cnt2 \ 2) * 80, py + 30 + (cnt2 Mod 2) * 25, 60, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    End If
                Next
                Dim cost As Integer = SceneRenderer.Finance.ComputeTravelReward(itemId)
                SceneRenderer.DrawIconRegion(g, "heart", px + 160, py + 25, 20, 30)
                ' The mana cost turns red when gcu is below it, matching the check in
                ' UpdateSelectionStatus.
                If SceneRenderer.Finance.gcu >= cost Then
                    GraphicsHelper.wx(g, cost, Fonts.Meiryo12, New RectangleF(px + 185, py + 30 + 0, 280, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                Else
                    GraphicsHelper.wx(g, cost, Fonts.Meiryo12, New RectangleF(px + 185, py + 30 + 0, 280, 20), Color.Red, StringAlignment.Near, StringAlignment.Center, False)
                End If
                SceneRenderer.DrawIconRegion(g, "time", px + 160, py + 50, 20, 30)
                Dim period As Integer = SceneRenderer.Finance.GetMissionDuration(itemId)
                GraphicsHelper.wx(g, period, Fonts.Meiryo12, New RectangleF(px + 185, py + 55 + 0, 280, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                ' glc set on the entry adds the "new" badge in the cell's lower right corner.
                If entry.glc = True Then
                    SceneRenderer.DrawIcon(g, "new", px + 280 - 40, py + ph - 30, 40)
                End If

                ' The right column depends on the plan: guild plans always show SecondCounter and
                ' show ThirdCounter only when above zero; other plans show GetFriendship and add
                ' an icon when GetFriendFlag is set.
                Select Case plan
                    Case TextCatalog.TownPlan.guilds
                        Dim counters As ExtendedCounters = SceneRenderer.Finance.FindProject(record.gmf, True)
                        If counters.ThirdCounter > 0 Then
                            SceneRenderer.DrawIconRegion(g, "sozai6", px + 280 - 50, py + 50, 20, 30)
                            GraphicsHelper.wx(g, counters.ThirdCounter, Fonts.Meiryo10, New RectangleF(px + 280 - 30, py + 50 + 5, pw, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                        End If
                        SceneRenderer.DrawIconRegion(g, "sozai3", px + 280 - 50, py + 25, 20, 30)
                        GraphicsHelper.wx(g, counters.SecondCounter, Fonts.Meiryo10, New RectangleF(px + 280 - 30, py + 5 + 25, pw, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                    Case TextCatalog.TownPlan.other
                        If SceneRenderer.Finance.GetFriendFlag(record.gmf) Then
                            SceneRenderer.DrawIconRegion(g, "sozai5", px + 280 - 50, py + 50, 20, 30)
                        End If
                        SceneRenderer.DrawIconRegion(g, "sozai4", px + 280 - 50, py + 25, 20, 30)
                        GraphicsHelper.wx(g, SceneRenderer.Finance.GetFriendship(record.gmf), Fonts.Meiryo10, New RectangleF(px + 280 - 30, py + 5 + 25, pw, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                End Select

                If selected = True Then
                    ' pw - 1 and ph - 1 keep the frame inside the cell, because DrawRectangle
                    ' covers one pixel beyond the given width and height.
                    g.DrawRectangle(Pens.Gold, New Rectangle(px, py, pw - 1, ph - 1))
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Runs only after the execute button was enabled by UpdateSelectionStatus. Meeting mode shows
    ''' RunMeeting's report text in a dialog; proposal mode starts the mission for the stored
    ''' proposal id. Both end with HideAndConfirm.
    ''' </summary>
    Private Sub MeetingRoom_ExecuteRequested() Handles Me.ExecuteRequested
        '選択確定
        Dim current As TextCatalog.ActionType = _mode
        Select Case current
            Case TextCatalog.ActionType.会合
                '会合決定
                SceneRenderer.Rooms.PlayByName("会合")
                Dim report As String = SceneRenderer.Progress.RunMeeting
                Dialog.ShowDialog(report, False, Nothing)

            Case TextCatalog.ActionType.other
                '提案
                SceneRenderer.Rooms.PlayByName("other")
                SceneRenderer.Finance.StartMission(_selectedProposal)
        End Select
        'クリック待ち
        Me.HideAndConfirm()
    End Sub

    ''' <summary>
    ''' Twelve sort buttons: six sort columns, each with two directions on even and odd indexes.
    ''' </summary>
    Private _sortButtons(11) As PictureBox

    ''' <summary>
    ''' Computes the current choice's costs, writes them with any shortfall into the status box and
    ''' sets ExecuteButton.fxo to whether the choice can run.
    ''' </summary>
    Private Sub UpdateSelectionStatus()
        '選択状況
        Dim canExecute As Boolean = False
        Dim msg As String = ""
        Dim sub1 As String = ""
        Dim sub2 As String = ""
        Dim sub3 As String = ""
        Dim sub4 As String = ""
        Dim centerCursor As Boolean = True
        Dim mana As Integer = 0
        Dim fee As Integer = 0
        Dim count As Integer = 0

        Dim current As TextCatalog.ActionType = _mode
        Select Case current
            Case TextCatalog.ActionType.会合
                ' In meeting mode the cursor stays where it is so the player can keep toggling
                ' guilds; in proposal mode an affordable choice moves it onto the execute button.
                centerCursor = False
                Dim amounts(3) As Integer
                For Each rec As ActivityRecord In _entries
                    With rec
                        If .IsEnabled = True Then
                            ' The array slot is chosen by guild number and holds that guild's
                            ' Stamina; unchosen guilds stay 0. If two enabled records shared a
                            ' Health value, the later one would overwrite the slot while count
                            ' still grows.
                            amounts(.Health) = .Stamina
                            count += 1
                        End If
                    End With
                Next
                mana = SceneRenderer.Finance.ComputeActionCost(_mode, amounts(0), amounts(1), amounts(2), amounts(3))
                fee = SceneRenderer.Progress.CalculateMeetingGold
                msg = "会合費 金" & fee
                sub1 = "消費マナ" & mana
                ' Needs at least one guild chosen, gcu at least mana and gcs at least the fee;
                ' otherwise each missing amount is appended, so fee 500 against gcs 300 adds
                ' "(不足200)".
                If count > 0 AndAlso SceneRenderer.Finance.gcu >= mana AndAlso SceneRenderer.Finance.gcs >= fee Then
                    canExecute = True
                Else
                    If fee > SceneRenderer.Finance.gcs Then
                        msg &= "(不足" & fee - SceneRenderer.Finance.gcs & ")"
                    End If
                    If mana > SceneRenderer.Finance.gcu Then
                        sub1 &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
                    End If
                End If

            Case TextCatalog.ActionType.other
                ' Proposal costs: the four guild parts are summed for ComputeActionCost together
                ' with the duration, and any guild whose influence is below its part blocks
                ' execution; parts 3, 0, 2, 1 give total 6.
                Dim costs As Integer() = SceneRenderer.Finance.GetRewardParts(_selectedProposal)
                Dim enough As Boolean = True
                Dim total As Integer = 0
                For cnt As Integer = 0 To 3
                    total += costs(cnt)
                    If SceneRenderer.Progress.GetFactionInfluence(cnt) < costs(cnt) Then enough = False
                Next
                mana = SceneRenderer.Finance.ComputeActionCost(_mode, total, SceneRenderer.Finance.GetMissionDuration(_selectedProposal), 0, 0)
                msg = "消費マナ" & mana
                sub1 = SceneRenderer.Guilds.WorkerKindText(0) & "ギルドへの影響力 " & costs(0)
                sub2 = SceneRenderer.Guilds.WorkerKindText(1) & "ギルドへの影響力 " & costs(1)
                sub3 = SceneRenderer.Guilds.WorkerKindText(2) & "ギルドへの影響力 " & costs(2)
                sub4 = SceneRenderer.Guilds.WorkerKindText(3) & "ギルドへの影響力 " & costs(3)

                If mana <= SceneRenderer.Finance.gcu AndAlso enough <> False Then
                    canExecute = True
                Else
                    If mana > SceneRenderer.Finance.gcu Then
                        msg &= " (不足" & mana - SceneRenderer.Finance.gcu & ")"
                    End If
                    ' Each guild line gets its own shortfall, for example a cost of 5 against an
                    ' influence of 2 appends "(不足3)".
                    If SceneRenderer.Progress.GetFactionInfluence(0) < costs(0) Then sub1 &= " (不足" & costs(0) - (SceneRenderer.Progress.GetFactionInfluence(0)) & ")"
                    If SceneRenderer.Progress.GetFactionInfluence(1) < costs(1) Then sub2 &= " (不足" & costs(1) - (SceneRenderer.Progress.GetFactionInfluence(1)) & ")"
                    If SceneRenderer.Progress.GetFactionInfluence(2) < costs(2) Then sub3 &= " (不足" & costs(2) - (SceneRenderer.Progress.GetFactionInfluence(2)) & ")"
                    If SceneRenderer.Progress.GetFactionInfluence(3) < costs(3) Then sub4 &= " (不足" & costs(3) - (SceneRenderer.Progress.GetFactionInfluence(3)) & ")"
                End If

        End Select


        ' sub3 and sub4 are filled only in proposal mode, so meeting mode shows two lines.
        ShowStatus(msg, sub1, sub2, sub3, sub4)
        ExecuteButton.fxo = canExecute
        If canExecute Then
            If centerCursor Then CenterCursorOnExecute()
        End If

    End Sub

    ''' <summary>
    ''' Id of the chosen proposal, 0 when none; kept across re-sorts so ApplySort can reselect it.
    ''' </summary>
    Private _selectedProposal As Integer = 0
    Private _auxValue1 As Integer = 0
    Private _auxValue2 As Integer = 0
    ''' <summary>
    ''' 1-based meeting box under the pointer, 0 when none; set by MeetingRoom_MouseMove and read on
    ''' click.
    ''' </summary>
    Private _hoverIndex As Integer = 0

    ''' <summary>
    ''' Re-sorts the proposal rows and reloads the menu. Button index 0 to 11 maps to column index \
    ''' 2 + 2; index 5 gives column 4. Odd indexes call yc a second time. The previous selection is
    ''' reselected by id, because its position may have moved.
    ''' </summary>
    Private Sub ApplySort(ByVal index As Integer)
        '選択肢クリック
        If _entries.Count = 0 Then Exit Sub
        Dim column As Integer = index \ 2 + 2
        Dim req As New ActionRequest
        Dim pos As Integer
        req.yc(column)
        If index Mod 2 = 1 Then req.yc(column)
        GraphicsHelper.SortItems(_items, req)
        Dim ids(_items.Count - 1) As Integer
        Dim cnt As Integer = 0
        Dim item As ListItem
        For Each item In _items
            ' The first value stored for each row in SetMode is the proposal id, so this rebuilds
            ' the menu in the new order.
            ids(cnt) = item.uo(0)
            cnt += 1
        Next
        Menu.SetItems(ids)
        If _selectedProposal > 0 Then
            pos = Menu.IndexOfItem(_selectedProposal)
            Menu.SetSelected(pos, True)
        End If
    End Sub

End Class
