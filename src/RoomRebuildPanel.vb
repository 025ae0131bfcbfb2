''' <summary>
''' Lets the player rebuild the ten room cells of one floor. ShowFloor loads the floor's slots and
''' draws them. A click on a cell then finds the first cell of the room there and counts the free
''' cells after it, and the inherited menu lists the facilities that fit that space. Each slot holds
''' a committed state (Stamina and IsVisible) and a pending state (Gold and IsMember), and only menu
''' picks change the pending state. After each edit, DrawScreen redraws the floor and its cost
''' panels, and UpdateConfirm prices the pending changes and sets whether the execute button is
''' enabled. Executing copies the pending state into the committed state and spends mana and gold,
''' and the undo button copies the committed state back.
''' </summary>
Public Class RoomRebuildPanel
	Inherits SubMenuPanel

	Private WithEvents cInit As PictureBox

	Public Event RoomClicked As RoomClickHandler

	Sub New(ByVal pb As PictureBox)
		' The message box below is placed at (240, 600) and sized 800x110. These must stay equal
		' to the smsg constants, because ShowMessage copies that rectangle of the panel image as
		' the box background.
		MyBase.New(pb, "", "")
		_keyEnabled = False

		'主に説明を表示させる
		_messageBox = New PictureBox
		With _messageBox
			.Location = New Point(240, 600)
			Dim b As Bitmap = GraphicsHelper.vi(800, 110)
			.Image = b
			.Size = b.Size
			.Visible = True
		End With
		Me.Controls.Add(_messageBox)

		'改築ボタンの子ウィンドウ作成
		With Menu
			.Rows = 3
			.Columns = 4
			' Scrolling moves one full row of four items at a time.
			.ScrollStep = .Columns
			.ItemWidth = 300
			.ItemHeight = 90
			' Centres the grid on a 1280x720 screen. With ItemWidth 300 and Rows 3, x is (1280 -
			' 900 - 2*HorizontalGap) \ 2.
			.Location = New Point _
			(
				(1280 - .ItemWidth * .Rows - .HorizontalGap * (.Rows - 1)) \ 2,
				(720 - .ItemHeight * .Columns - .VerticalGap * (.Columns - 1)) \ 2
			)
			.LockSelection = True
		End With
		_titlePanel.Location = New Point(20, 100)
		ResizeTitlePanel(400, 50)

		GraphicsHelpers.AddLabel(Entries, "改築", -10000, "", "", 20, 20, 300, 20, StringAlignment.Near, Fonts.MsUiGothic18Bold, "fix")

		'キャンセル
		cInit = New PictureBox
		With cInit
			.Location = New Point(20, 550)
			Dim b As Bitmap = GraphicsHelper.vi(120, 50)
			.Image = b
			.Size = b.Size
			.Visible = True
		End With
		Me.Controls.Add(cInit)

	End Sub

	'主に説明を表示させる
	Private _messageBox As PictureBox

	'1～10の部屋の設定
	Private Const rbstx As Integer = 290
	''' <summary>
	''' Left-column cells start at (290, 135) and are 300x90, so five stacked cells cover y 135 to
	''' 585. The right column uses the same sizes at x 690, after the 100-pixel corridor.
	''' </summary>
	Private Const rbsty As Integer = 135
	Private Const rbw As Integer = 300
	Private Const rbh As Integer = 90

	Private Const rbpptx As Integer = 100

	'新築・改築の選択時
	Private Const smsgw As Integer = 800
	''' <summary>
	''' ShowMessage copies this rectangle of the panel image, so it must match the message box
	''' placement set in the constructor.
	''' </summary>
	Private Const smsgx As Integer = 240
	Private Const smsgy As Integer = 600
	Private Const smsgh As Integer = 110

	''' <summary>
	''' Each slot's Health is its room number (1-10) and Gold is its pending room id, with 0 meaning
	''' empty. Stamina is the committed id. IsMember marks a cell covered by a larger room that
	''' starts above it, and IsVisible is the committed copy of that flag.
	''' </summary>
	Private _roomSlots As Collection 'フロアの部屋の一覧
	''' <summary>
	''' Holds 0 when the pointer is outside both columns. MouseMove writes it and the click handler
	''' reads it.
	''' </summary>
	Private _hoverRoom As Integer 'マウスの下にある部屋番号
	Private _floor As Integer 'フロア
	''' <summary>
	''' Set by the click handler to the first cell of the room being edited, then read by
	''' Menu_SelectionChanged.
	''' </summary>
	Private _startRoom As Integer '選択した部屋の先頭番号

	Private Sub DrawScreen(Optional ByVal layer As Integer = 0)

		Dim firstmsg1P As String = "改築したい部屋をクリックしてください"
		Dim firstmsg2P As String = ""
		Dim firstmsg3P As String = ""

		Dim cloossre As Integer

		Using g2 As Graphics = RenderBackground(False, 50)

			'基礎枠と固定説明
			g2.DrawImage(SceneRenderer.Images.GetBitmap("front"), 0, 0, New Rectangle(0, 0, 1280, 720), GraphicsUnit.Pixel)
			Dim ttlw As Integer = 400
			Dim ttlsx As Integer = (1280 - ttlw) \ 2
			Dim ttlsy As Integer = 60
			Dim grayCriaP As New Pen(Color.Black, 2)

			SceneRenderer.DrawIconSized(g2, "calcmsg", ttlsx, ttlsy, ttlw, 50)
			GraphicsHelper.DrawOutlinedText(g2, _floor & "Fの改築", Fonts.Meiryo18, 1, ttlsx, ttlsy, ttlw, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

			SceneRenderer.DrawIconSized(g2, "roombase", rbstx, rbsty, rbw, 450)
			g2.DrawImage(SceneRenderer.Images.GetBitmap("廊下"), 590, 135, New Rectangle(0, 0, 100, 450), GraphicsUnit.Pixel)
			SceneRenderer.DrawIconSized(g2, "roombase", 690, 135, rbw, 450)

			g2.DrawRectangle(grayCriaP, New Rectangle(rbstx, rbsty, rbw - rbstx + 690, 450))
			g2.DrawLine(grayCriaP, New Point(590, 135), New Point(590, 135 + 450))
			g2.DrawLine(grayCriaP, New Point(690, 135), New Point(690, 135 + 450))

			Dim expenses As Integer = 0
			Dim pays As Integer = 0
			Dim addstpy As Integer = 0

			' DrawRoom sets addstpy to a room's size and lowers it once per cell, so a divider is
			' drawn only where a room ends. For a size-3 room at cell 2, addstpy becomes 2 after
			' cell 2, 1 after cell 3 and 0 after cell 4. So no line appears under cells 2 or 3,
			' and one line appears under cell 4.
			For cloossre = 1 To 5
				Dim stpx As Integer = 290
				Dim stpy As Integer = 135 + ((cloossre - 1) * 90)

				DrawRoom(g2, cloossre, stpx, stpy, addstpy, expenses, pays)

				'左(1-4上)
				If cloossre < 5 AndAlso addstpy = 0 Then g2.DrawLine(grayCriaP, New Point(290, 135 + (cloossre * 90)), New Point(590, 135 + (cloossre * 90)))
			Next

			' Reset so a room ending at the bottom of the left column cannot suppress dividers in
			' the right column.
			addstpy = 0
			For cloossre = 6 To 10
				Dim stpx As Integer = 690
				Dim stpy As Integer = 135 + ((cloossre - 6) * 90)
				DrawRoom(g2, cloossre, stpx, stpy, addstpy, expenses, pays)
				'右(6-10上)
				If cloossre < 10 AndAlso addstpy = 0 Then g2.DrawLine(grayCriaP, New Point(stpx, 135 + (((cloossre - 5)) * 90)), New Point(stpx + 300, 135 + (((cloossre - 5)) * 90)))
			Next

			SceneRenderer.DrawStatusBar(g2)
			grayCriaP.Dispose()

			'目安表示
			Dim startx As Integer = 1010
			Dim panelWidth As Integer = 1280 - startx - 20
			Dim starty As Integer = 135
			Dim panelHeight As Integer = 170

			GraphicsHelper.xa(g2, SceneRenderer.Images.GetBitmap(""), startx, starty, panelWidth, panelHeight, 20, 20)

			Dim icons As String() = {"expense", "pay", "size", "ability0", "hummer"}
			Dim captions As String() = {"基本宿泊費", "一日の維持費", "部屋のサイズ", "清掃コスト", "設置費"}

			For i As Integer = 0 To icons.Count - 1
				SceneRenderer.DrawIcon(g2, icons(i), startx + 20, starty + 10 + (i * 30), 30)
				GraphicsHelper.wx(g2, captions(i), Fonts.Meiryo12, New RectangleF(startx + 50, starty + 15 + (i * 30), panelWidth - 30, 30), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Next

			'掃除費
			startx = 1010
			starty = 135 + 170 + 20
			panelWidth = 1280 - startx - 20
			panelHeight = 170

			GraphicsHelper.xa(g2, SceneRenderer.Images.GetBitmap(""), startx, starty, panelWidth, panelHeight, 20, 20)

			Dim costNames As String() = {"従業員の清掃コスト", _floor & "Fの清掃コスト", "全体の清掃コスト", _floor & "Fの維持費", "全体の維持費"}
			' Facility totals for the floor come from Facilities and are added to this floor's
			' pending totals collected by DrawRoom.
			Dim otherCleaning As Integer = SceneRenderer.Facilities.SumFacilityCost(_floor)
			Dim otherUpkeep As Integer = SceneRenderer.Facilities.SumFacilityValue(_floor)
			' Values follow the order of costNames: staff cleaning skill, pending cleaning on this
			' floor, cleaning overall, pending upkeep on this floor, upkeep overall.
			Dim costValues As Integer() = {SceneRenderer.Facilities.SumStaffSkill(TextCatalog.DutyType.Cleaning), expenses, expenses + otherCleaning, pays, pays + otherUpkeep}

			For i As Integer = 0 To costNames.Count - 1
				GraphicsHelper.wx(g2, costNames(i), Fonts.Meiryo12, New RectangleF(startx + 20, starty + 15 + (i * 30), panelWidth, 30), Color.White, StringAlignment.Near, StringAlignment.Center, False)

				GraphicsHelper.wx(g2, costValues(i), Fonts.Meiryo12, New RectangleF(startx + 0, starty + 15 + (i * 30), panelWidth - 20, 30), Color.White, StringAlignment.Far, StringAlignment.Center, False)
			Next

		End Using

		RefreshButtons()

		' Each redraw resets the box to the click prompt. UpdateConfirm replaces it afterwards
		' when it runs.
		ShowMessage(firstmsg1P, firstmsg2P, firstmsg3P)

	End Sub

	''' <summary>
	''' Draws one cell and adds its pending room's cleaning cost (Defense) to expenses and its
	''' upkeep (Cost) to pays. Covered cells draw nothing, so the room above them appears to span
	''' them. The label joins floor and two-digit room number, so floor 2, room 3 reads "203".
	''' </summary>
	Private Sub DrawRoom(ByVal g2 As Graphics, ByVal cloossre As Integer, ByVal stpx As Integer, ByVal stpy As Integer, ByRef addstpy As Integer, ByRef expenses As Integer, ByRef pays As Integer)
		Dim llv As PlayerProfile

		llv = FindRoom(cloossre)
		If llv.IsMember = False Then
			'部屋の名前
			GraphicsHelper.DrawOutlinedText(g2, _floor & cloossre.ToString("00"), Fonts.Meiryo14BoldAlt, 0, stpx, stpy + 2, rbw, rbh, Color.Blue, Color.White, StringAlignment.Near, StringAlignment.Near)

			If llv.Gold > 0 Then
				Dim asr As SummaryRecord = SceneRenderer.Cities.dxx(llv.Gold)
				GraphicsHelper.DrawOutlinedText(g2, asr.Title, Fonts.Meiryo14Regular, 0, stpx + 50, stpy + 2, rbw, rbh, Color.Blue, Color.Black, StringAlignment.Near, StringAlignment.Near)

				Dim itmary As String() = {"expense", "pay", "size", "ability0"}
				Dim itmvaluary As Integer() = {asr.Range, asr.Cost, asr.Level, asr.Defense}
				' Three stats per row: i Mod 3 gives column offsets 0, 100 and 200, and i \ 3
				' gives the row. The fourth stat therefore starts row two, and the hammer cost
				' fills that row's second column.
				For i As Integer = 0 To itmary.Count - 1 'hummer除く
					'View
					SceneRenderer.DrawIcon(g2, itmary(i), stpx + 2 + ((i Mod 3) * 100), stpy + 30 + ((i \ 3) * 30), 30)
					GraphicsHelper.wx(g2, itmvaluary(i), Fonts.Meiryo12, New RectangleF(stpx + 30 + ((i Mod 3) * 100), stpy + 35 + ((i \ 3) * 30), 70, 30), Color.Black, StringAlignment.Near, StringAlignment.Center, False)
				Next

				addstpy = asr.Level
				expenses += asr.Defense
				pays += asr.Cost

				' The installation cost is shown only for cells whose pending room differs from
				' the committed one.
				If llv.Stamina <> llv.Gold Then
					If llv.Gold > 0 Then 'ビフォーもアフターも存在する場合は金額次第です
						SceneRenderer.DrawIcon(g2, "hummer", stpx + 102, stpy + 60, 30)
						GraphicsHelper.wx(g2, CStr(asr.Power), Fonts.Meiryo12, New RectangleF(stpx + 130, stpy + 65, 70, 30), Color.Black, StringAlignment.Near, StringAlignment.Center, False)
					End If
				End If

			Else
				'ロックされていなければ空き部屋と表示する
				GraphicsHelper.DrawOutlinedText(g2, "未設置", Fonts.Meiryo14BoldAlt, 0, stpx + 50, stpy + 2, rbw, rbh, Color.Black, Color.Red, StringAlignment.Near, StringAlignment.Near)
			End If

		End If
		If addstpy > 0 Then
			addstpy -= 1
		End If
	End Sub

	''' <summary>
	''' Linear search on Health. A number with no slot, such as 0 or 11, returns a new PlayerProfile
	''' that is not in _roomSlots, so changes made to it are not kept.
	''' </summary>
	Private Function FindRoom(ByVal indx As Integer) As PlayerProfile

		Dim result As New PlayerProfile("体験版　王国裏街道の宿場街")
		For Each fddd As PlayerProfile In _roomSlots
			If fddd.Health = indx Then
				result = fddd
				Exit For
			End If
		Next
		Return result
	End Function

	''' <summary>
	''' Returns True only on floor 1, and only when no cell other than strtPP holds a pending room
	''' of this theme. On every other floor it returns False. Skipping strtPP lets the room being
	''' replaced keep its own theme.
	''' </summary>
	Private Function CanPlaceTheme(ByVal theme As TextCatalog.RoomTheme, ByVal strtPP As Integer) As Boolean

		Dim result As Boolean
		result = False

		If _floor = 1 Then
			Dim found As Boolean = False
			For Each gd2 As PlayerProfile In _roomSlots

				If gd2.Gold > 0 AndAlso SceneRenderer.Cities.dxx(gd2.Gold).Luck = theme AndAlso gd2.Health <> strtPP Then
					found = True
					Exit For
				End If
				gd2 = Nothing
			Next
			If found = False Then
				result = True
			End If
		End If
		Return result
	End Function

	Public Sub ShowFloor(ByVal stFoor As Integer)
		_floor = stFoor
		_startRoom = 0

		_roomSlots = SceneRenderer.Facilities.GetCellsOnFloor(_floor)

		Reset()
		DrawScreen()

		'キャンセルボタンを作成
		With cInit
			Using g2 As Graphics = Graphics.FromImage(cInit.Image)

				' Copies the panel image under the button's bounds first, so the button's
				' background matches what lies behind it.
				g2.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)

				g2.DrawImage(SceneRenderer.Images.GetBitmap("button"), 0, 0, New Rectangle(0, 0, 120, 50), GraphicsUnit.Pixel)
				GraphicsHelper.DrawOutlinedText(g2, "元に戻す", Fonts.Meiryo14Regular, 1, 0, 0, .Width, .Height, Color.Black, Color.Blue, StringAlignment.Center, StringAlignment.Center)

			End Using

			cInit.Refresh()
		End With
		_isOpen = False
	End Sub

	Private Sub RoomArea_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove

		' Hover tracking stops while the menu is open, so _hoverRoom keeps the cell that was
		' clicked.
		If _isOpen = True Then Return

		Dim inr As Integer = 0
		' Example: a point at x 400, y 320 gives (320 - 135) \ 90 + 1 = 3. The right column adds 6
		' instead, so the same y there gives room 8.
		If rbstx <= e.X AndAlso e.X <= rbstx + rbw AndAlso rbsty <= e.Y AndAlso e.Y < rbsty + (rbh * 5) Then
			inr = (e.Y - rbsty) \ rbh + 1
		ElseIf 690 <= e.X AndAlso e.X <= 990 AndAlso rbsty <= e.Y AndAlso e.Y < rbsty + (rbh * 5) Then
			inr = (e.Y - rbsty) \ rbh + 6
		End If

		If inr <> _hoverRoom Then
			_hoverRoom = inr
		End If
	End Sub

	''' <summary>
	''' First clears the room starting at _startRoom together with the cells it covered, using the
	''' old room's size. It then writes the picked id and marks the next size-1 cells as covered
	''' with Gold 0.
	''' </summary>
	Private Sub Menu_SelectionChanged(ByVal indx As Integer, ByVal addOn As Boolean) Handles MyBase.SelectionChanged
		Dim count As Integer = Menu.ItemAt(indx)

		Dim dlvpp As PlayerProfile = FindRoom(_startRoom)

		'既存の値をチェック
		If dlvpp.Gold > 0 Then
			Dim RiP = SceneRenderer.Cities.dxx(dlvpp.Gold)
			If RiP.Level > 1 Then
				For i As Integer = 1 To RiP.Level - 1
					Dim gvv2 As PlayerProfile
					gvv2 = FindRoom(_startRoom + i)
					gvv2.Gold = 0
					gvv2.IsMember = False
				Next
			End If
			dlvpp.IsMember = False
			dlvpp.Gold = 0
		End If

		' Id 1000 is the demolish entry that Menu_ItemDraw labels "解体する", so it leaves the start
		' cell empty.
		If count = 1000 Then
			dlvpp.Gold = 0
			dlvpp.IsMember = False
		Else
			Dim RiP = SceneRenderer.Cities.dxx(count)
			dlvpp.Gold = count

			'＊一マスの場合は何もしない
			If RiP.Level > 1 Then
				For i As Integer = 1 To RiP.Level - 1
					Dim gvv2 As PlayerProfile
					gvv2 = FindRoom(_startRoom + i)
					gvv2.IsMember = True
					gvv2.Gold = 0
				Next
			End If
		End If
		fgd()
		_isOpen = False

		DrawScreen()

		UpdateConfirm()

	End Sub

	Private Sub Menu_ItemDraw(ByRef g2 As Graphics, ByVal indx As Integer, ByVal count As Integer, ByVal selected As Boolean, ByVal itemX As Integer, ByVal itemY As Integer, ByVal itemWidth As Integer, ByVal itemHeight As Integer) Handles MyBase.ItemDraw

		' The demolish entry shows only its label and no stats.
		If count = 1000 Then
			GraphicsHelper.wx(g2, "解体する", Fonts.Meiryo12, New RectangleF(itemX + 2, itemY + 2, itemWidth, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Return
		End If

		Dim rec As SummaryRecord = SceneRenderer.Cities.dxx(count)
		GraphicsHelper.wx(g2, rec.Title, Fonts.Meiryo12, New RectangleF(itemX + 2, itemY + 2, itemWidth, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

		Dim itmary As String() = {"expense", "pay", "size", "ability0", "hummer"}
		Dim itmvaluary As Integer() = {rec.Range, rec.Cost, rec.Level, rec.Defense, rec.Power}
		' Same three-per-row layout as DrawRoom, plus the hammer installation cost as the fifth
		' stat.
		For i As Integer = 0 To itmary.Count - 1
			SceneRenderer.DrawIcon(g2, itmary(i), itemX + 2 + ((i Mod 3) * 100), itemY + 30 + ((i \ 3) * 30), 30)
			GraphicsHelper.wx(g2, itmvaluary(i), Fonts.Meiryo12, New RectangleF(itemX + 30 + ((i Mod 3) * 100), itemY + 35 + ((i \ 3) * 30), 70, 30), Color.White, StringAlignment.Near, StringAlignment.Center, False)
		Next
	End Sub

	Private Sub RoomArea_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick

		If _isOpen = False Then
			'設定をする

			If _hoverRoom <= 0 Then Return
			_isOpen = True

			Dim llv As PlayerProfile
			llv = FindRoom(_hoverRoom)

			Dim strtPP As Integer
			strtPP = llv.Health

			' A covered cell is mapped back to the start of its room. For a click on cell 4 when
			' cells 3 and 4 are covered, the loop checks 3 (covered) and then 2 (not covered),
			' giving strtPP = 4 - 2 = 2.
			If llv.IsMember = True Then
				'すでに含まれている場合は前のものから変更する
				Dim addFlag As Boolean
				addFlag = False

				Dim i As Integer = 1
				Do
					Dim ff As PlayerProfile
					ff = FindRoom(strtPP - i)
					If ff.IsMember = False Then
						addFlag = True
					Else
						i += 1
					End If
				Loop Until addFlag = True

				strtPP -= i
			End If

			'計算メイン
			Dim gdup As Integer
			gdup = 1 'これが含まれているため0ではない

			Dim rooms As Integer
			rooms = 5

			' The count stops at 5 or 10, so a room never crosses the corridor into the other
			' column.
			If _hoverRoom > 5 Then rooms = 10

			' Counts free cells from strtPP onward, stopping at the first cell that starts another
			' room. Cells covered by the current room count as free. For a size-3 room at cell 2
			' with cell 5 empty, gdup ends at 4.
			If strtPP < rooms Then
				For o As Integer = strtPP + 1 To rooms
					Dim ff As PlayerProfile
					ff = FindRoom(o)

					If (ff.Gold <> 0 OrElse ff.IsMember = True) AndAlso ff.IsMember = False Then
						Exit For
					End If
					gdup += 1
				Next
			End If

			'検索する
			_startRoom = strtPP

			llv = FindRoom(strtPP)

			Dim chk As Collection

			' Offers the facilities that fit gdup cells, given the current room id and whether
			' dining hall and kitchen themes are still allowed.
			chk = SceneRenderer.Facilities.GetFacilityOptions(_floor, gdup, llv.Gold, CanPlaceTheme(TextCatalog.RoomTheme.DiningHall, strtPP), CanPlaceTheme(TextCatalog.RoomTheme.Kitchen, strtPP))

			' If no option comes back, no menu is shown but _isOpen stays True, so the next click
			' on the panel takes the closing branch.
			If chk.Count > 0 Then
				Dim rmsp As Integer() = New Integer(chk.Count - 1) {}
				Dim i As Integer = 0

				For Each gv As ListItem In chk
					rmsp(i) = CType(gv.uo(0), Integer)
					i += 1
				Next

				Show(rmsp, "")
			End If

		Else
			' A click on the panel while the menu is open closes it without changing any slot.
			fgd()
			_isOpen = False
			IsDialogOpen = False
		End If
	End Sub

	Private Sub Menu_ItemClick(ByVal op As Integer) Handles MyBase.ItemClick

	End Sub

	Private Sub Menu_ItemHover(ByVal op As Integer) Handles MyBase.ItemHover

	End Sub

	Private Sub Menu_ItemActivate(ByVal op As Integer) Handles MyBase.ItemActivate

	End Sub

	''' <summary>
	''' Up to four lines are drawn at y 10, 30, 50 and 70, and any empty string is skipped.
	''' </summary>
	Private Sub ShowMessage(ByVal uesone As String, Optional ByVal usta As String = "", Optional ByVal urname As String = "", Optional ByVal Posione As String = "")

		Using g2 As Graphics = Graphics.FromImage(_messageBox.Image)
			' Restores the panel background under the box before drawing the frame, so old text
			' does not show through.
			g2.DrawImage(Image, 0, 0, New Rectangle(smsgx, smsgy, smsgw, smsgh), GraphicsUnit.Pixel)
			GraphicsHelper.xa(g2, SceneRenderer.Images.GetBitmap(""), 0, 0, smsgw, smsgh, 20, 20)

			If uesone <> "" Then
				GraphicsHelper.wx(g2, uesone, Fonts.Meiryo14Regular, New RectangleF(25, 10, smsgw - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			End If
			If usta <> "" Then
				GraphicsHelper.wx(g2, usta, Fonts.Meiryo14Regular, New RectangleF(25, 30, smsgw - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			End If
			If urname <> "" Then
				GraphicsHelper.wx(g2, urname, Fonts.Meiryo14Regular, New RectangleF(25, 50, smsgw - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			End If
			If Posione <> "" Then
				GraphicsHelper.wx(g2, Posione, Fonts.Meiryo14Regular, New RectangleF(25, 70, smsgw - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			End If
		End Using
		_messageBox.Refresh()
	End Sub

	''' <summary>
	''' Counts cells whose pending room differs from the committed one, ignoring covered cells, and
	''' sums the installation cost (Power) of the non-empty ones. The mana cost comes from
	''' ComputeActionCost.
	''' </summary>
	Private Sub UpdateConfirm()

		Dim sumexp As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.Rebuild, _floor, 0, 0, 0)
		Dim sumpayup As Integer = 0
		Dim bild As Integer = 0
		Dim naibuhantei As Boolean = True
		' Floor 1 starts as failing the requirement. It passes once any slot, changed or not,
		' holds a room with theme value 13, which the message names as required. Other floors
		' always pass.
		If _floor = 1 Then naibuhantei = False

		For Each itm As PlayerProfile In _roomSlots

			If itm.Stamina <> itm.Gold AndAlso itm.IsMember = False Then
				bild += 1

				If itm.Gold > 0 Then
					Dim er = SceneRenderer.Cities.dxx(itm.Gold)
					sumpayup += er.Power

					If _floor = 1 Then
						If er.Luck = 13 Then naibuhantei = True
					End If
				End If
			End If
			If _floor = 1 Then
				If itm.Gold > 0 Then
					If SceneRenderer.Cities.dxx(itm.Gold).Luck = 13 Then naibuhantei = True
				End If
			End If
			itm = Nothing
		Next

		Dim hantei = False
		Dim msg1P As String = "設置費 金" & sumpayup
		Dim msg2P As String = "消費マナ" & sumexp
		Dim msg3P As String = ""
		' Execution is allowed only when at least one cell changed, gcu covers the mana, gcs
		' covers the gold, and the floor-1 rule passes.
		If bild > 0 AndAlso SceneRenderer.Finance.gcu >= sumexp AndAlso SceneRenderer.Finance.gcs >= sumpayup AndAlso naibuhantei <> False Then
			hantei = True
		Else
			' Shortages are appended to the message. For example, a cost of 500 against a gcs of
			' 300 adds "(不足200)".
			If sumpayup > SceneRenderer.Finance.gcs Then msg1P &= "(不足" & sumpayup - SceneRenderer.Finance.gcs & ")"
			If sumexp > SceneRenderer.Finance.gcu Then msg2P &= " (不足" & sumexp - SceneRenderer.Finance.gcu & ")"
			If naibuhantei = False Then msg3P &= "1Fには食堂が必要です"
		End If
		ShowMessage(msg1P, msg2P, msg3P)
		ExecuteButton.fxo = hantei
	End Sub

	Private Sub Panel_ExecuteRequested() Handles MyBase.ExecuteRequested
		Dim sumexp As Integer = SceneRenderer.Finance.ComputeActionCost(TextCatalog.ActionType.Rebuild, _floor, 0, 0, 0)
		Dim sumpayup As Integer = 0
		SceneRenderer.Rooms.PlayByName("建設")
		' Each slot's cost is summed before its Stamina is overwritten. Reversing that order would
		' make every slot look unchanged and charge nothing.
		For Each itm As PlayerProfile In _roomSlots
			If itm.Stamina <> itm.Gold Then
				If itm.Gold > 0 Then
					Dim er = SceneRenderer.Cities.dxx(itm.Gold)
					sumpayup += er.Power
				End If
			End If
			' Commits the pending id and covered flag, which become the state the undo button
			' returns to.
			itm.Stamina = itm.Gold
			itm.IsVisible = itm.IsMember
			itm = Nothing
		Next

		SceneRenderer.Finance.UseEnergy(sumexp)
		SceneRenderer.Finance.SpendGold(sumpayup)
		HideAndConfirm()

	End Sub

	Private Sub cInit_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cInit.MouseClick

		' Discards every pending edit on the floor by copying the committed id and flag back, then
		' redraws and reprices.
		For Each itm As PlayerProfile In _roomSlots
			itm.IsMember = itm.IsVisible
			itm.Gold = itm.Stamina
		Next
		DrawScreen()
		UpdateConfirm()

	End Sub

	Public Delegate Sub RoomClickHandler(ByVal value As Integer)
End Class
