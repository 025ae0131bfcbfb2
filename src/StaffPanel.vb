' Screen panel that handles three staff actions, chosen by ShowMode: appointing a leader for each
' duty type, training chosen staff in one duty type, and hiring one of the available staff.
' ShowMode resets the shared state (_selected, _items, _leaders, _hoverIndex), loads the staff
' list from Facilities and sets up the inherited Menu picker. RedrawScreen then paints the whole
' background for the current action, and ShowMessage paints the hint box below it. Picks made on
' the grid, in the picker or with the select-all button are each followed by RedrawScreen and
' UpdateExecuteState, which writes the cost text and decides whether execute is enabled.
' StaffPanel_ExecuteRequested writes the result back to Facilities and closes the panel.
Imports App.TextCatalog

Public Class StaffPanel
    Inherits SubMenuPanel

    ''' <summary>
    ''' Mode set by ShowMode; the draw, click, hover and execute handlers all branch on it.
    ''' </summary>
    Dim _action As ActionType
    ''' <summary>
    ''' Staff entries for the current mode: the trainable list, the hireable list, or (while the
    ''' leader picker is open) the candidates. Each entry is an ExtendedInventory whose First is the
    ''' staff id and whose indexer 0–4 gives the five ability values drawn beside the ability icons.
    ''' </summary>
    Dim _items As ArrayList
    ''' <summary>
    ''' Separate picture box at (240, 620) that holds up to four hint lines and sits on top of the
    ''' panel image.
    ''' </summary>
    Dim _messageBox As PictureBox
    Const MessageWidth As Integer = 800
    Const MessageLeft As Integer = 240
    Const MessageTop As Integer = 620
    Const MessageHeight As Integer = 90

    ''' <summary>
    ''' Meaning depends on mode. In hiring it is the chosen staff id. In training it is the duty
    ''' type index picked through the cTeaching picker. In leader mode it holds the duty slot whose
    ''' button was clicked, until Menu_SelectionChanged uses it and sets it back to 0.
    ''' </summary>
    Dim _selected As Integer
    ''' <summary>
    ''' Number of staff marked for training; UpdateExecuteState records it and execute passes it to
    ''' ApplyStaffTraining.
    ''' </summary>
    Dim _selectedCount As Integer
    Dim _selectedMana As Integer
    ''' <summary>
    ''' Grid of 3 rows by 5 columns with 210×130 cells and 20-pixel gaps, starting at x=75, y=120.
    ''' Column c therefore starts at 75+230c and row r at 120+150r. Drawing and hit-testing both use
    ''' this layout.
    ''' </summary>
    Const GridRows As Integer = 3
    Const GridColumns As Integer = 5
    Const ButtonWidth As Integer = 120
    Const CellGap As Integer = 20
    Const CellWidth As Integer = 210
    Const CellHeight As Integer = 130
    Const RowGap As Integer = 20
    Const GridLeft As Integer = 75

    ''' <summary>
    ''' One-based: 0 means the cursor is over no item, and n means _items(n-1).
    ''' </summary>
    Dim _hoverIndex As Integer
    ''' <summary>
    ''' One change button per duty type, placed at y=120+70i beside the matching leader row; each
    ''' button's Tag holds its duty index.
    ''' </summary>
    Dim _leaderButtons() As PictureBox
    ''' <summary>
    ''' _leaders(i) is the staff id chosen to lead duty type i, with 0 meaning none. Edits stay in
    ''' this array until execute copies it into Facilities.
    ''' </summary>
    Dim _leaders() As Integer

    Private WithEvents cTeaching As PictureBox '「変更する」ボタン
    Private WithEvents cAllChecked As PictureBox '「全選択」ボタン
    ''' <summary>
    ''' Training result text and total gain, both handed to ApplyStaffTraining at execute and read
    ''' back by DrawTrainingResult when the dialog paints.
    ''' </summary>
    Dim _trainingResult As String
    Dim _trainingGain As Integer

    ''' <summary>
    ''' Rebuilds the panel image from scratch for the current action: title, mode body and status
    ''' bar, then the buttons and the hint box. The leader and top buttons copy their background
    ''' from this image, so it must run before those buttons are painted.
    ''' </summary>
    Private Sub RedrawScreen()
        '概要説明を表示
        Dim cemsg As String = ""
        Dim ctmsg As String = ""
        Dim csmsg As String = ""

        Using dh = RenderBackground(True, 0)
            ' The title strip is 400 wide and centred on the 1280-pixel screen: (1280-400)\2 =
            ' 440.
            Dim gap As Integer = 400
            Dim gx As Integer = (1280 - gap) \ 2
            Dim gy As Integer = 60
            DrawIconSized(dh, "calcmsg", gx, gy, gap, 50)
            ' Base title for the action; the training case prefixes it with the chosen duty type
            ' below.
            Dim gtmsg As String = Guilds.ActionTypeText(_action) '項目名の文字列
            Select Case _action
                Case ActionType.リーダー任命
                    cemsg = "リーダーに任命すると、その能力を二倍にします"
                    ctmsg = "リーダーは給料が二倍になります"
                    csmsg = "リーダーを兼任することはできません"

                    Dim gwidth As Integer = 720
                    Dim gx2 As Integer = 340
                    ' One slot per duty type, filled with the current skill totals so the summary
                    ' can show old → new.
                    Dim oldValues As Integer() = New Integer(_leaders.Count - 1) {}

                    ' Each duty row sits 70 pixels below the previous one, level with the change
                    ' button the constructor placed for that slot.
                    For i = Guilds.DutyTypeMin() To Guilds.DutyTypeMax()
                        GraphicsHelper.xa(dh, Images.GetBitmap("枠透明大"), gx2, 120 + i * 70, gwidth, 50, 20, 20)
                        DrawIcon(dh, "ability" & i, gx2 + 20, 120 + i * 70 + 10, 30)

                        GraphicsHelper.wx(dh, Guilds.DutyTypeText(i) & "リーダー", Fonts.Meiryo14Regular,
                                        New RectangleF(gx2 + 50, 120 + i * 70, 200, 50), Color.White,
                                        StringAlignment.Near, StringAlignment.Center, False)

                        Dim ntmsg As String = Facilities.GetStaffName(_leaders(i))
                        ' An empty name means the slot has no leader. Otherwise the row shows the
                        ' leader's skill in that duty and its doubled value, for example 12 → 24.
                        If ntmsg = "" Then
                            ntmsg = "未設定"
                        Else
                            ' nb(i) is the leader's ability value in this row's duty type.
                            Dim nb = Facilities.FindStaff(_leaders(i), True)
                            ntmsg &= " " & nb(i) & " → " & (nb(i) * 2)
                        End If

                        GraphicsHelper.wx(dh, ntmsg, Fonts.Meiryo14Regular,
                                        New RectangleF(gx2 + 200, 120 + i * 70, 500, 50), Color.White,
                                        StringAlignment.Near, StringAlignment.Center, False)

                        ' The current totals come from Facilities.SumStaffSkill, not from the
                        ' pending _leaders edits, so they form the "before" side.
                        oldValues(i) = Facilities.SumStaffSkill(i)
                    Next

                    '合計値
                    GraphicsHelper.xa(dh, Images.GetBitmap("枠透明大"), 20, 120, 270, 180, 20, 20) '枠
                    ' Projected totals. Every staff member's skill is added once, and added a
                    ' second time for the duty they lead, so a leader with 8 in that duty adds 16.
                    ' A member's wage is doubled if they lead any duty, and the sum becomes the
                    ' projected payroll in newgold.
                    Dim newValues(oldValues.Count - 1) As Integer
                    Dim newgold As Integer = 0
                    For Each item As ExtendedInventory In Facilities.ListStaffToReset()
                        Dim wage = Facilities.CalculateStaffOutput(item.First, False)
                        Dim isLeader As Boolean = False
                        For i = 0 To Guilds.DutyTypeMax()
                            newValues(i) += item(i)
                            If _leaders(i) = item.First Then
                                newValues(i) += item(i)
                                isLeader = True
                            End If
                        Next
                        If isLeader Then wage *= 2
                        newgold += wage
                    Next

                    GraphicsHelper.wx(dh, "合計値", Fonts.Meiryo12,
                                  New Rectangle(50, 135, 190, 20), Color.White,
                                  StringAlignment.Center, StringAlignment.Center, False)

                    GraphicsHelper.wx(dh, "必要値", Fonts.Meiryo12,
                                  New Rectangle(170, 135, 100, 20), Color.White,
                                  StringAlignment.Far, StringAlignment.Center, False)

                    For i = 0 To Guilds.DutyTypeMax()
                        Dim twk As String = Guilds.DutyTypeText(i) & " " & oldValues(i) & " → " & newValues(i)
                        GraphicsHelper.wx(dh, twk, Fonts.Meiryo12,
                                  New Rectangle(40, 120 + i * 25 + 35, 250, 20), Color.White,
                                  StringAlignment.Near, StringAlignment.Center, False)
                    Next

                    ' Current payroll from Facilities, shown against the projected total computed
                    ' above.
                    GraphicsHelper.wx(dh, "給料 " & Facilities.CalculateStaffIncome() & " → " & newgold, Fonts.Meiryo12,
                                  New RectangleF(40, 240 + 35, 250, 20), Color.White,
                                  StringAlignment.Near, StringAlignment.Center, False)


                    ' Comparison values for the five duty rows, filled by array index. They come
                    ' from the same Facilities calls the training summary picks per DutyType.
                    Dim allowance(4) As String
                    allowance(4) = Facilities.CalculateSecurityLevel(InnPart.易リーダー, ServiceTier.給料)
                    allowance(0) = Facilities.SumRoomCost()
                    allowance(3) = Facilities.FindPeakDayDemand()
                    allowance(2) = Facilities.GetMinZoneCost() * 2
                    allowance(1) = Facilities.GetMaxZoneValue()
                    For i = 0 To Guilds.DutyTypeMax()
                        GraphicsHelper.wx(dh, allowance(i), Fonts.Meiryo12,
                                   New Rectangle(170, 120 + i * 25 + 35, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                    Next
                Case ActionType.仲間指導
                    cemsg = "指導する人数が多いほど、消費マナが増えます"
                    ctmsg = "能力が高くなるほど給料が上がります"
                    csmsg = ""

                    ' The title becomes "<duty>の指導" for the chosen duty type. Right after
                    ' ShowMode, _selected is 0, so duty type 0 is shown until another is picked.
                    gtmsg = Guilds.DutyTypeText(_selected) & "の" & gtmsg

                    ' im numbers the cells in draw order: column im Mod 5, row im \ 5. For
                    ' example, im=7 gives x=75+2·230=535 and y=120+1·150=270, the same layout
                    ' StaffPanel_MouseMove tests against.
                    Dim im As Integer = 0 '通し番号

                    Dim ox As Integer = GridLeft
                    For Each item As ExtendedInventory In _items
                        Dim dwx As Integer = ox + ((im Mod GridColumns) * (CellWidth + CellGap))
                        Dim dwy As Integer = 120 + ((im \ GridColumns) * (CellHeight + RowGap))

                        With item
                            '項目枠
                            GraphicsHelper.FillTranslucent(dh, New Point(dwx, dwy), New Size(CellWidth, CellHeight), Color.Black, 50)
                            '顔画像と名前枠
                            GraphicsHelper.FillTranslucent(dh, New Point(dwx, dwy), New Size(50, 50), Color.White, 50)

                            ' The face image name is "st" plus the two-digit staff id (id 7 gives
                            ' "st07"); the 150×150 source is scaled into a 50×50 box.
                            dh.DrawImage(Images.GetBitmap("st" & .First.ToString("00")),
                                     New Rectangle(dwx, dwy, 50, 50),
                                     New Rectangle(0, 0, 150, 150), GraphicsUnit.Pixel)

                            GraphicsHelper.wx(dh, Facilities.GetStaffName(.First), Fonts.Meiryo12,
                                          New RectangleF(dwx + 50, dwy + 2, 100, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)

                            dh.DrawImage(Images.GetBitmap("coin"),
                                      New Rectangle(dwx + 50, dwy + 30, 20, 20),
                                      New Rectangle(0, 0, 30, 30), GraphicsUnit.Pixel)
                            GraphicsHelper.wx(dh, Facilities.CalculateStaffOutput(.First, True), Fonts.Meiryo12,
                                          New RectangleF(dwx + 70, dwy + 30 + 2, 80, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)
                            '能力
                            Dim ieny As Integer = 70
                            ' Five abilities, three per line: i3 Mod 3 picks the column (70 px
                            ' apart) and i3 \ 3 the line (30 px apart), so abilities 3 and 4 sit
                            ' on the second line.
                            For i3 = 0 To 4
                                DrawIcon(dh, "ability" & i3, dwx + ((i3 Mod 3) * ieny), dwy + 50 + ((i3 \ 3) * 30), 30)
                                GraphicsHelper.wx(dh, item(i3), Fonts.Meiryo12,
                                              New RectangleF(dwx + 30 + ((i3 Mod 3) * ieny), dwy + 50 + 5 + ((i3 \ 3) * 30), ieny - 30, 20), Color.White,
                                              StringAlignment.Near, StringAlignment.Center, False)
                            Next
                            GraphicsHelper.wx(dh, Facilities.GetLeaderTitle(.First), Fonts.Meiryo12,
                                          New RectangleF(dwx + 10, dwy + 50 + 60, 120, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)

                            ' IsDisabled serves as the "chosen for training" flag, toggled by grid
                            ' clicks and set by the select-all button; chosen cells get a white
                            ' outline.
                            If .IsDisabled Then
                                dh.DrawRectangle(Pens.White, New Rectangle(dwx, dwy, CellWidth, CellHeight))
                            End If
                        End With
                        im += 1
                    Next

                    '合計値
                    Dim twidth As Integer = 300
                    ' The summary box is anchored 20 px from the right edge: 1280-300-20 = 960.
                    Dim x1 As Integer = 1280 - twidth - 20
                    Dim y1 As Integer = 440
                    Dim y2 As Integer = y1 + 20

                    GraphicsHelper.xa(dh, Images.GetBitmap("枠透明大"), x1, y1, twidth, 160, 20, 20)

                    GraphicsHelper.wx(dh, "合計値", Fonts.Meiryo12,
                                  New RectangleF(x1 + 80, y1 + 5, 80, 20), Color.White,
                                  StringAlignment.Far, StringAlignment.Center, False)

                    GraphicsHelper.wx(dh, "必要値", Fonts.Meiryo12,
                                  New RectangleF(x1 + 160, y1 + 5, 100, 20), Color.White,
                                  StringAlignment.Far, StringAlignment.Center, False)

                    ' Each duty row shows the current total and, by DutyType, the value it is
                    ' compared with. A type with no listed case gets a generic hint instead.
                    For i = Guilds.DutyTypeMin() To Guilds.DutyTypeMax()

                        Dim aty As DutyType = i
                        Dim twk As String = Facilities.SumStaffSkill(i)

                        GraphicsHelper.wx(dh, Guilds.DutyTypeText(i), Fonts.Meiryo12,
                                   New RectangleF(x1 + 10, y2 + i * 20 + 10, 80, 20), Color.White,
                                   StringAlignment.Near, StringAlignment.Center, False)

                        GraphicsHelper.wx(dh, twk, Fonts.Meiryo12,
                                   New RectangleF(x1 + 80, y2 + i * 20 + 10, 80, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)

                        Select Case aty
                            Case DutyType.戦力 : GraphicsHelper.wx(dh, Facilities.CalculateSecurityLevel(InnPart.易リーダー, ServiceTier.給料), Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                            Case DutyType.生産 : GraphicsHelper.wx(dh, Facilities.SumRoomCost(), Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                            Case DutyType.訓練 : GraphicsHelper.wx(dh, Facilities.FindPeakDayDemand(), Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                            Case DutyType.雑務 : GraphicsHelper.wx(dh, Facilities.GetMinZoneCost() * 2, Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                            Case DutyType.給料 : GraphicsHelper.wx(dh, Facilities.GetMaxZoneValue(), Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 100, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)
                            Case Else : GraphicsHelper.wx(dh, "高いほど効果的", Fonts.Meiryo12,
                                   New RectangleF(x1 + 160, y2 + i * 20 + 10, 140, 20), Color.White,
                                   StringAlignment.Far, StringAlignment.Center, False)

                        End Select

                    Next
                    '給料の表示
                    GraphicsHelper.wx(dh, "給料 ", Fonts.Meiryo12,
                                                  New RectangleF(x1 + 10, y2 + 100 + 10, 250, 20), Color.White,
                                                  StringAlignment.Near, StringAlignment.Center, False)
                    ' The current payroll goes in the same column as the totals above it.
                    GraphicsHelper.wx(dh, Facilities.CalculateStaffIncome(), Fonts.Meiryo12,
                                                  New RectangleF(x1 + 80, y2 + 100 + 10, 80, 20), Color.White,
                                                  StringAlignment.Far, StringAlignment.Center, False)

                Case ActionType.仲間雇用
                    cemsg = "雇用する人物を選択してください"
                    ctmsg = ""
                    csmsg = ""

                    Dim im As Integer = 0 '通し番号
                    Dim ox As Integer = GridLeft

                    For Each item As ExtendedInventory In _items
                        Dim dwx As Integer = ox + ((im Mod GridColumns) * (CellWidth + CellGap))
                        ' Same cell geometry as the training grid, so StaffPanel_MouseMove serves
                        ' both modes.
                        Dim dwy As Integer = 120 + ((im \ GridColumns) * (CellHeight + RowGap))

                        With item
                            '項目枠
                            GraphicsHelper.FillTranslucent(dh, New Point(dwx, dwy), New Size(CellWidth, CellHeight), Color.Black, 50)
                            '顔画像と名前枠
                            GraphicsHelper.FillTranslucent(dh, New Point(dwx, dwy), New Size(50, 50), Color.White, 50)

                            dh.DrawImage(Images.GetBitmap("st" & .First.ToString("00")),
                                     New Rectangle(dwx, dwy, 50, 50),
                                     New Rectangle(0, 0, 150, 150), GraphicsUnit.Pixel)

                            GraphicsHelper.wx(dh, Facilities.GetStaffName(.First), Fonts.Meiryo12,
                                          New RectangleF(dwx + 50, dwy + 2, 100, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)

                            dh.DrawImage(Images.GetBitmap("coin"),
                                      New Rectangle(dwx + 50, dwy + 30, 20, 20),
                                      New Rectangle(0, 0, 30, 30), GraphicsUnit.Pixel)
                            GraphicsHelper.wx(dh, Facilities.CalculateStaffOutput(.First, True), Fonts.Meiryo12,
                                          New RectangleF(dwx + 70, dwy + 30 + 2, 80, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)
                            '能力
                            Dim ieny As Integer = 70
                            For i3 = 0 To 4
                                DrawIcon(dh, "ability" & i3, dwx + ((i3 Mod 3) * ieny), dwy + 50 + ((i3 \ 3) * 30), 30)
                                GraphicsHelper.wx(dh, item(i3), Fonts.Meiryo12,
                                          New RectangleF(dwx + 30 + ((i3 Mod 3) * ieny), dwy + 50 + 5 + ((i3 \ 3) * 30), ieny - 30, 20), Color.White,
                                          StringAlignment.Near, StringAlignment.Center, False)
                            Next

                            ' The candidate whose staff id equals _selected is outlined, marking
                            ' the current hire choice.
                            If .First = _selected Then
                                dh.DrawRectangle(Pens.White, New Rectangle(dwx, dwy, CellWidth, CellHeight))
                            End If
                        End With
                        im += 1
                    Next
            End Select

            ' Drawn after the Select so gtmsg already carries the duty prefix added in training
            ' mode.
            GraphicsHelper.DrawOutlinedText(dh, gtmsg, Fonts.Meiryo18Bold, 1, gx, gy, gap, 50,
                          Color.White, Color.Gold,
                          StringAlignment.Center, StringAlignment.Center)

            DrawStatusBar(dh)
        End Using

        ' Buttons and the hint box are refreshed only after the new panel image exists.
        RefreshButtons()

        ShowMessage(cemsg, ctmsg, csmsg)

    End Sub

    ''' <summary>
    ''' Entry point for each mode. It clears selection, hover and leader state, hides every mode
    ''' button and loads the item list. It then resets the base menu, sizes the Menu picker and
    ''' paints only the buttons this mode uses.
    ''' </summary>
    Public Sub ShowMode(aty As ActionType)
        _action = aty

        Menu.Visible = False
        _selected = 0 '選択した人物
        _selectedCount = 0 '選択した人数
        _selectedMana = 0 '選択したときのマナ
        _hoverIndex = 0 'マウスカーソル位置にある項目番号

        cTeaching.Visible = False
        cAllChecked.Visible = False
        Dim i As Integer
        For i = 0 To _leaderButtons.Count - 1
            _leaderButtons(i).Visible = False
            ' Leader slots are zeroed in every mode and reloaded from Facilities only in leader
            ' mode below.
            _leaders(i) = 0
        Next

        ' In leader mode _items is left empty here; a leader button fetches the candidates when
        ' clicked.
        If IsNothing(_items) = False Then _items.Clear()
        Select Case _action
            Case ActionType.仲間指導
                _items = Facilities.ListStaffToReset() '指導出来る項目
                RedrawScreen()
            Case ActionType.仲間雇用
                _items = Facilities.ListAvailableStaff() '雇入れ出来る項目
                RedrawScreen()
        End Select

        Reset()

        With Menu
            If _action = ActionType.リーダー任命 Then
                ' The leader picker shows 3×4 candidate cards of 210×130, the same card size as
                ' the grid.
                .Rows = 4
                .Columns = 3
                .ItemWidth = 210
                .ItemHeight = 130
                'リーダーに以前指定された人物を選択しなおす
                For i = 0 To _leaders.Count - 1
                    ' Current leaders are loaded and the screen redrawn first, because each button
                    ' then copies the panel image under its own rectangle as its background.
                    _leaders(i) = Facilities.GetStaffRoleLevel(i)
                Next
                RedrawScreen()
                For i2 = 0 To _leaders.Count - 1
                    Using dh = Graphics.FromImage(_leaderButtons(i2).Image)
                        dh.DrawImage(Image, 0, 0, New Rectangle(_leaderButtons(i2).Left, _leaderButtons(i2).Top, _leaderButtons(i2).Width, _leaderButtons(i2).Height), GraphicsUnit.Pixel)
                        DrawIconSized(dh, "button", 0, 0, 120, 50)
                        GraphicsHelper.wx(dh, "変更する", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
                    End Using

                    _leaderButtons(i2).Refresh()
                    _leaderButtons(i2).Visible = True

                Next
            ElseIf _action = ActionType.仲間指導 Then
                ' The training picker lists duty types as a 1×5 set of 240×50 bars.
                .Rows = 1
                .Columns = 5
                .ItemWidth = 240
                .ItemHeight = 50
                Using dh = Graphics.FromImage(cTeaching.Image)
                    dh.DrawImage(Image, 0, 0, New Rectangle(cTeaching.Left, cTeaching.Top, cTeaching.Width, cTeaching.Height), GraphicsUnit.Pixel)
                    DrawIconSized(dh, "button", 0, 0, 120, 50)
                    GraphicsHelper.wx(dh, "変更する", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
                End Using
                cTeaching.Refresh()
                cTeaching.Visible = True
                Using dh = Graphics.FromImage(cAllChecked.Image)
                    dh.DrawImage(Image, 0, 0, New Rectangle(cAllChecked.Left, cAllChecked.Top, cAllChecked.Width, cAllChecked.Height), GraphicsUnit.Pixel)
                    DrawIconSized(dh, "button", 0, 0, 120, 50)
                    GraphicsHelper.wx(dh, "全選択", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
                End Using
                cAllChecked.Refresh()
                cAllChecked.Visible = True
            End If
            ' Scrolling moves one full row of the picker at a time.
            .ScrollStep = .Columns
            .Location = New Point((1280 - (.Rows * .ItemWidth) - ((.Rows - 1) * .HorizontalGap)) \ 2, 120)
            .BorderWidth = 50
            .LockSelection = True
        End With
    End Sub

    ''' <summary>
    ''' Builds the fixed child controls once: the message box, five leader buttons (ReDim (4) gives
    ''' indices 0–4), and the change and select-all buttons. All mode buttons start hidden; ShowMode
    ''' decides which to show.
    ''' </summary>
    Public Sub New(bx As PictureBox)
        MyBase.New(bx, "", "")

        _selected = 0 '選択した人物
        _selectedCount = 0 '選択した人数
        _selectedMana = 0 '選択したときのマナ

        _hoverIndex = 0
        ReDim _leaderButtons(4)
        ReDim _leaders(4)

        _trainingResult = ""
        _trainingGain = 0

        _keyEnabled = False
        ImageName = "front"

        _titlePanel.Location = New Point(490, 50)
        ResizeTitlePanel(400, 50)

        '文書枠
        _messageBox = New PictureBox
        With _messageBox
            .Location = New Point(MessageLeft, MessageTop)
            Dim bm As Bitmap = GraphicsHelper.vi(MessageWidth, MessageHeight)
            .Image = bm
            .Size = bm.Size
            .Visible = True
        End With
        Me.Controls.Add(_messageBox)

        For i = 0 To _leaderButtons.Count - 1
            _leaderButtons(i) = New PictureBox
            With _leaderButtons(i)
                .Location = New Point(1100, 120 + i * 70)
                Dim bm As Bitmap = GraphicsHelper.vi(120, 50)
                .Image = bm
                .Size = bm.Size
                .Visible = False
                .Tag = i
                ' All five buttons share one handler, which reads the duty slot back from Tag.
                AddHandler .MouseClick, AddressOf LeaderButton_MouseClick
            End With
            Me.Controls.Add(_leaderButtons(i))
        Next

        cTeaching = New PictureBox
        With cTeaching
            .Location = New Point(860, 60)
            Dim bm As Bitmap = GraphicsHelper.vi(120, 50)
            .Image = bm
            .Size = bm.Size
            .Visible = False
        End With
        Me.Controls.Add(cTeaching)
        cAllChecked = New PictureBox
        With cAllChecked
            .Location = New Point(1000, 60)
            Dim bm As Bitmap = GraphicsHelper.vi(120, 50)
            .Image = bm
            .Size = bm.Size
            .Visible = False
        End With
        Me.Controls.Add(cAllChecked)
    End Sub

#Region "文章描画"
    ''' <summary>
    '''  概要説明を表示
    ''' </summary>
    ''' <param name="cemsg">改行前(主に行動の説明)</param>
    ''' <param name="ctmsg">改行後(主に項目の変化)</param>
    ''' <param name="csmsg">棄戻理由や他の注意説明</param>
    Private Sub ShowMessage(cemsg As String, Optional ctmsg As String = "", Optional csmsg As String = "", Optional ccmsg As String = "")

        ' The panel image under the box's screen rectangle is copied first, so the translucent
        ' frame blends with the scene. Lines are drawn 20 px apart at y=10, 30, 50 and 70, and an
        ' empty string leaves its line blank.
        Using dh = Graphics.FromImage(_messageBox.Image)
            dh.DrawImage(Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, MessageHeight), GraphicsUnit.Pixel)

            GraphicsHelper.xa(dh, Images.GetBitmap("枠透明大"), 0, 0, 800, 90, 20, 20)
            If cemsg <> "" Then GraphicsHelper.wx(dh, cemsg, Fonts.Meiryo14Regular, New RectangleF(25, 10, 790, 20),
                                              Color.White,
                                              StringAlignment.Near,
                                              StringAlignment.Center, False)
            If ctmsg <> "" Then GraphicsHelper.wx(dh, ctmsg, Fonts.Meiryo14Regular, New RectangleF(25, 30, 790, 20),
                                              Color.White,
                                              StringAlignment.Near,
                                              StringAlignment.Center, False)
            If csmsg <> "" Then GraphicsHelper.wx(dh, csmsg, Fonts.Meiryo14Regular, New RectangleF(25, 50, 790, 20),
                                              Color.White,
                                              StringAlignment.Near,
                                              StringAlignment.Center, False)
            If ccmsg <> "" Then GraphicsHelper.wx(dh, ccmsg, Fonts.Meiryo14Regular, New RectangleF(25, 70, 790, 20),
                                              Color.White,
                                              StringAlignment.Near,
                                              StringAlignment.Center, False)

        End Using
        _messageBox.Refresh()

    End Sub
#End Region

#Region "マウス操作"
    ''' <summary>
    ''' Opens the picker for one duty slot. It records the slot in _selected, reloads candidates
    ''' from Facilities and passes their ids to Show; the choice comes back through
    ''' Menu_SelectionChanged.
    ''' </summary>
    Private Sub LeaderButton_MouseClick(sender As Object, e As MouseEventArgs)
        Dim i As Integer = CType(sender, PictureBox).Tag

        'リーダーに任命、選択した人を任命する
        _selected = i
        _items = Facilities.ListStaffToReset()
        Dim noneItem As ExtendedInventory
        'リーダー解任の為デフォルトの項目追加
        If _leaders(i) > 0 Then
            noneItem = New ExtendedInventory("体験版　王国裏街道の宿場街") '「なし」項目に仮登録
            _items.Insert(0, noneItem)
        End If
        Dim ids(_items.Count - 1) As Integer
        Dim i2 As Integer = 0
        For Each item As ExtendedInventory In _items
            ids(i2) = item.First
            i2 += 1
        Next

        '任命する従業員選択
        _isOpen = True
        Show(ids, Guilds.DutyTypeText(i) & "リーダーを任命してください")

    End Sub

    ''' <summary>
    ''' 選択項目を描画するとき
    ''' </summary>
    Private Sub Menu_ItemDraw(ByRef gr As Graphics, index As Integer, itemId As Integer, selected As Boolean, x As Integer, y As Integer, width As Integer, height As Integer) Handles MyBase.ItemDraw
        ' Draws one card of the Menu picker. In leader mode a candidate card mirrors the grid
        ' cards; in training mode each entry's id is a duty type index.
        Select Case _action
            Case ActionType.リーダー任命
                GraphicsHelper.FillTranslucent(gr, New Point(x, y), New Size(width, height), Color.Black, 50)

                'リーダー顔グラ表示枠
                GraphicsHelper.FillTranslucent(gr, New Point(x, y), New Size(50, 50), Color.White, 50)

                If itemId > 0 Then
                    gr.DrawImage(Images.GetBitmap("st" & itemId.ToString("00")),
                                     New Rectangle(x, y, 50, 50),
                                     New Rectangle(0, 0, 150, 150), GraphicsUnit.Pixel)

                    GraphicsHelper.wx(gr, Facilities.GetStaffName(itemId), Fonts.Meiryo12,
                                    New RectangleF(x + 50, y + 2, 100, 20),
                                    Color.White,
                                    StringAlignment.Near,
                                    StringAlignment.Center, False)

                    gr.DrawImage(Images.GetBitmap("coin"),
                                    New Rectangle(x + 50, y + 30, 20, 20),
                                    New Rectangle(0, 0, 30, 30), GraphicsUnit.Pixel)
                    ' The displayed wage is doubled when the candidate already leads any duty,
                    ' matching the doubling in RedrawScreen's projected payroll.
                    Dim igw As Integer = Facilities.CalculateStaffOutput(itemId, True)
                    Dim lmsg As String = ""
                    For i4 = Guilds.DutyTypeMin() To Guilds.DutyTypeMax()
                        If _leaders(i4) = itemId Then
                            lmsg = Guilds.DutyTypeText(i4) & "リーダー"
                            Exit For
                        End If
                    Next

                    If lmsg <> "" Then igw *= 2

                    GraphicsHelper.wx(gr, igw, Fonts.Meiryo12,
                                    New RectangleF(x + 70, y + 30 + 2, 80, 20),
                                    Color.White,
                                    StringAlignment.Near,
                                    StringAlignment.Center, False)

                    ' Ability values come from Facilities.FindStaff by id, not from _items.
                    Dim df As ExtendedInventory = Facilities.FindStaff(itemId, True)

                    Dim ieny As Integer = 70
                    For i3 = 0 To 4
                        DrawIcon(gr, "ability" & i3, x + ((i3 Mod 3) * ieny), y + 50 + ((i3 \ 3) * 30), 30)

                        GraphicsHelper.wx(gr, df(i3), Fonts.Meiryo12,
                                    New RectangleF(x + 30 + ((i3 Mod 3) * ieny), y + 50 + 5 + ((i3 \ 3) * 30), ieny - 30, 20),
                                    Color.White,
                                    StringAlignment.Near,
                                    StringAlignment.Center, False)
                    Next

                    'リーダーであることを明示
                    GraphicsHelper.wx(gr, lmsg, Fonts.Meiryo12,
                                 New RectangleF(x + 10, y + 110 + 0, 120, 20),
                                 Color.White,
                                 StringAlignment.Near, StringAlignment.Center, False)


                Else
                    GraphicsHelper.wx(gr, "解任する", Fonts.Meiryo12,
                                    New RectangleF(x + 50, y + 2, 100, 20),
                                    Color.White,
                                    StringAlignment.Near,
                                    StringAlignment.Center, False)
                End If


            Case ActionType.仲間指導
                GraphicsHelper.xa(gr, Images.GetBitmap("枠透明大"), x, y, width, height, 20, 20)
                '選択欄
                GraphicsHelper.wx(gr, Guilds.DutyTypeText(itemId) & "の指導", Fonts.Meiryo14Regular,
                            New RectangleF(x, y, width, height),
                            Color.White,
                            StringAlignment.Near,
                            StringAlignment.Center, False)

        End Select
    End Sub

    ''' <summary>
    ''' 独自描写をクリックしたとき
    ''' </summary>
    Private Sub Menu_SelectionChanged(index As Integer, v As Boolean) Handles MyBase.SelectionChanged
        ' In leader mode the picked id is first cleared from every slot, so one person never leads
        ' two duties, and then stored in the slot recorded by LeaderButton_MouseClick. For
        ' example, moving a leader from slot 1 to slot 3 leaves slot 1 at 0. In training mode the
        ' picked id becomes the duty type.
        Select Case _action
            Case ActionType.リーダー任命
                'リーダーに任命、以前に指定した人物を解任する
                Dim i2 As Integer = Menu.ItemAt(index)
                For i = 0 To _leaders.Count - 1
                    If _leaders(i) = i2 Then
                        _leaders(i) = 0
                    End If
                Next
                _leaders(_selected) = i2
                _selected = 0
            Case ActionType.仲間指導
                _selected = Menu.ItemAt(index)
        End Select
        fgd()
        ' Both the summary and the cost text depend on the choice just made, so both are rebuilt
        ' before the dialog flag is cleared.
        RedrawScreen()

        UpdateExecuteState()
        IsDialogOpen = False
    End Sub

    ''' <summary>
    ''' 通常描画項目をクリックしたとき
    ''' </summary>
    Private Sub Menu_ItemClick(index As Integer) Handles MyBase.ItemClick
    End Sub

    ''' <summary>
    ''' 項目にマウスを載せたとき
    ''' </summary>
    Private Sub Menu_ItemHover(index As Integer) Handles MyBase.ItemHover
    End Sub

    Private Sub StaffPanel_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' Grid clicks count only when no picker is open; _hoverIndex, kept current by
        ' StaffPanel_MouseMove, decides which item was hit.
        If _isOpen = False AndAlso e.Button = MouseButtons.Left Then
            Select Case _action
                Case ActionType.仲間指導
                    If 0 < _hoverIndex Then
                        Dim bx As ExtendedInventory = _items(_hoverIndex - 1)
                        ' Clicking a trainee toggles it, so a second click removes it from the
                        ' selection.
                        bx.IsDisabled = Not bx.IsDisabled

                        RedrawScreen()
                        UpdateExecuteState()

                    End If
                Case ActionType.仲間雇用
                    If 0 < _hoverIndex Then
                        Dim bx As ExtendedInventory = _items(_hoverIndex - 1)
                        ' Hiring allows a single choice: the clicked staff id replaces any earlier
                        ' one.
                        _selected = bx.First

                        RedrawScreen()
                        UpdateExecuteState()

                    End If

            End Select
        ElseIf e.Button = MouseButtons.Left Then
            fgd()
        End If
    End Sub

    Private Sub StaffPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Select Case _action
            Case ActionType.仲間指導, ActionType.仲間雇用
                Dim current As Integer = 0

                ' Each cell is tested with the same geometry RedrawScreen uses. For example, a
                ' cursor at (320, 280) falls in column 1 (x 305–515) and row 1 (y 270–400), giving
                ' 1·5+1+1 = 7, which is _items(6). A point in a gap leaves current at 0.
                For iy = 0 To GridRows - 1
                    For ix = 0 To GridColumns - 1
                        Dim x As Integer = GridLeft + ((CellWidth + CellGap) * ix)
                        Dim y As Integer = 120 + ((CellHeight + RowGap) * iy)

                        If x <= e.X AndAlso e.X <= x + CellWidth AndAlso
                           y <= e.Y AndAlso e.Y <= y + CellHeight Then
                            current = (iy * GridColumns) + ix + 1
                            ' Exit For leaves only the inner loop, but cells do not overlap, so no
                            ' later cell can also match.
                            Exit For
                        End If
                    Next
                Next

                ' A cell past the end of _items counts as empty space, so a click there does
                ' nothing.
                If current > _items.Count Then
                    current = 0
                End If

                If _hoverIndex <> current Then
                    _hoverIndex = current
                End If

        End Select

    End Sub
#End Region

    ''' <summary>
    ''' Computes the mana cost for the current mode, writes the hint and cost lines, and sets ra
    ''' when execute may run. bljudge stays True only for hiring, so only there does an enabled
    ''' execute button pull the cursor onto itself.
    ''' </summary>
    Private Sub UpdateExecuteState()
        Dim ra As Boolean = False
        Dim cfmsg As String = ""
        Dim cbmsg As String = ""
        Dim cdmsg As String = ""
        Dim ccmsg As String = ""
        Dim bljudge As Boolean = True
        Select Case _action
            Case ActionType.リーダー任命
                ' Execute is enabled in leader mode only if some slot differs from what Facilities
                ' stores and the balance covers the cost.
                Dim im2 As Integer = Finance.ComputeActionCost(_action, Facilities.CountAssignedStaff(), 0, 0, 0)
                Dim newlead As Boolean = False
                For i = Guilds.DutyTypeMin() To Guilds.DutyTypeMax()
                    If Facilities.GetStaffRoleLevel(i) <> _leaders(i) Then
                        newlead = True
                        Exit For
                    End If
                Next

                cfmsg = "リーダーに任命すると、その能力を二倍にします"
                ccmsg = "消費マナ" & im2
                bljudge = False
                If newlead Then
                    If Finance.gcu >= im2 Then
                        ra = True
                    Else
                        ' The shortfall is cost minus Finance.gcu: a cost of 30 against 18 shows
                        ' (不足12).
                        ccmsg &= " (不足" & im2 - Finance.gcu & ")"
                    End If
                End If
            Case ActionType.仲間雇用
                Dim im2 As Integer = Finance.ComputeActionCost(_action, Facilities.CountAssignedStaff(), 0, 0, 0)
                cfmsg = "雇用する人物を選択してください"
                ccmsg = "消費マナ" & im2

                Dim biemp As Boolean = False '空き枠がある？
                ' A free place exists while the assigned staff count is below GetMaxFoodSlots.
                ' Without one, the message says whether the dorm must be built or upgraded.
                If Facilities.CountAssignedStaff() < Facilities.GetMaxFoodSlots() Then
                    biemp = True
                End If
                ' Both conditions must hold. If mana covers the cost but no place is free, no
                ' shortfall is shown and only the dorm message explains the block.
                If Finance.gcu >= im2 AndAlso biemp Then
                    ra = True
                ElseIf im2 > Finance.gcu Then
                    ccmsg &= " (不足" & im2 - Finance.gcu & ")"
                End If

                If biemp = False Then
                    If Facilities.HasRoomKind(BuildingWing.宿_従業員寮) = False Then
                        cbmsg = "裏庭に従業員寮を設置してください"
                    Else
                        cbmsg = "従業員寮に入れないので、強化してください"
                    End If
                End If
            Case ActionType.仲間指導
                Dim tk As Integer = 0 '消費のマナ、選択したキャラと項目から算出
                Dim ts As Integer = 0 '指導対象効果
                ' The cost inputs are the number of chosen staff and the sum of their skill in the
                ' selected duty. For example, three trainees with 4, 6 and 5 give tk=3 and ts=15.
                For Each item As ExtendedInventory In _items
                    If item.IsDisabled Then
                        tk += 1
                        ts += item(_selected)
                    End If
                Next
                Dim im2 As Integer = Finance.ComputeActionCost(_action, tk, ts, 0, 0)

                cfmsg = tk & "人に指導、合計" & Guilds.DutyTypeText(_selected) & "能力 " & ts

                ccmsg = "消費マナ" & im2
                bljudge = False
                ' Training also needs at least one trainee, so with nothing chosen execute stays
                ' disabled even when the cost is covered.
                If Finance.gcu >= im2 AndAlso tk > 0 Then
                    ra = True
                ElseIf Finance.gcu < im2 Then
                    ccmsg &= " (不足" & im2 - Finance.gcu & ")"
                End If
                ' Kept for execute, which trains this many staff.
                _selectedCount = tk
        End Select

        ShowMessage(cfmsg, ccmsg, cbmsg, cdmsg)
        ExecuteButton.fxo = ra

        If ra Then
            If bljudge Then
                CenterCursorOnExecute()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Commits the current mode. Leader slots are written into Facilities by index and the cost
    ''' spent; hiring assigns _selected; training applies the change and shows a result dialog.
    ''' HideAndConfirm runs for every mode.
    ''' </summary>
    Private Sub StaffPanel_ExecuteRequested() Handles MyBase.ExecuteRequested
        Select Case _action
            Case ActionType.リーダー任命
                Rooms.PlayByName("other")
                '選択したものをリーダーにする
                For i = 0 To _leaders.Count - 1
                    Facilities(i) = _leaders(i)
                Next
                ' The cost is recomputed with the same arguments UpdateExecuteState used for the
                ' displayed amount.
                Finance.UseEnergy(Finance.ComputeActionCost(_action, Facilities.CountAssignedStaff(), 0, 0, 0))
            Case ActionType.仲間雇用
                Rooms.PlayByName("other")
                Facilities.AssignStaff(_selected)
            Case ActionType.仲間指導
                Rooms.PlayByName("指導")

                ' The result is stored in a field because the dialog paints later, through the
                ' callback, and DrawTrainingResult reads it then.
                _trainingResult = Facilities.ApplyStaffTraining(_selected, _selectedCount, _trainingGain)
                Dim pl As New PaintCallback(AddressOf DrawTrainingResult)

                Dialog.ShowDialog("", False, pl)
        End Select
        HideAndConfirm()
    End Sub

    ''' <summary>
    ''' Paints the training result dialog: a heading, the result text one line per row, and a total
    ''' line.
    ''' </summary>
    Private Sub DrawTrainingResult(eby As Graphics)
        Dim t1 As Integer = 60
        Dim t2 As Integer = 60
        Dim imff As Font = Fonts.Meiryo16
        Dim t3 As Integer = (Dialog.gce \ 2) + t1

        Select Case _action
            Case ActionType.仲間指導

                GraphicsHelper.wx(eby, Guilds.DutyTypeText(_selected) & "の指導の結果", Fonts.Meiryo18,
                            New RectangleF(0, t2, Dialog.gce, 30),
                           Color.White,
                           StringAlignment.Center,
                           StringAlignment.Center, False)

                ' CRLF is turned into CR first so both separators split the same way; "A" &
                ' vbNewLine & "B" yields two lines, not an extra empty one.
                Dim stw() As String = _trainingResult.Replace(vbNewLine, vbCr).Split(vbCr)

                For i3 = 0 To stw.Count - 1
                    Dim rx As Integer = t1
                    If i3 >= 7 Then rx = t3
                    GraphicsHelper.wx(eby, stw(i3), imff,
                                   New RectangleF(rx, t2 + 50 + ((i3 Mod 7) * 30), 300, 30),
                                   Color.White,
                                   StringAlignment.Near,
                                   StringAlignment.Center, False)
                Next

                ' The total line sits at y=330, just below the seventh row, which ends at 320.
                Dim scrx As String = Guilds.DutyTypeText(_selected) & "が合計" & _trainingGain & "アップ"
                GraphicsHelper.wx(eby, scrx, imff,
                            New RectangleF(0, t2 + 50 + 220, Dialog.gce, 30),
                           Color.White,
                           StringAlignment.Center,
                           StringAlignment.Center, False)

        End Select


    End Sub

    ''' <summary>
    ''' Opens the Menu picker over the duty types; the one chosen arrives in Menu_SelectionChanged
    ''' as the new _selected.
    ''' </summary>
    Private Sub cTeaching_MouseClick(sender As Object, e As MouseEventArgs) Handles cTeaching.MouseClick
        Dim ai() As Integer
        ai = GraphicsHelper.vq(0, 4)
        Show(ai, "")
    End Sub

    ''' <summary>
    ''' Marks every listed staff member for training, then moves the cursor onto execute if that
    ''' enabled it, because UpdateExecuteState does not do so in training mode.
    ''' </summary>
    Private Sub cAllChecked_MouseClick(sender As Object, e As MouseEventArgs) Handles cAllChecked.MouseClick
        For Each item As ExtendedInventory In _items
            item.IsDisabled = True
        Next
        RedrawScreen()
        UpdateExecuteState()
        If ExecuteButton.fxo = True Then
            CenterCursorOnExecute()
        End If
    End Sub
End Class
