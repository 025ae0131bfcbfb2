''' <summary>
''' Lets the player set up a dish menu for each of the four seasons. A grid of kitchen slots shows
''' the dishes of the season currently loaded, and clicking a slot opens a sortable list of
''' candidate dishes for it. Enter picks the current season. LoadMenu copies that season's stored
''' slot assignments into _menu, and DrawScreen repaints everything from _menu and _season. Choosing
''' a list item writes into _menu through _editSlot, which Panel_MouseClick takes from the slot that
''' Panel_MouseMove found under the cursor. Edits stay in _menu until a save button writes every
''' kitchen slot to the chosen season.
''' </summary>
Public Class SeasonMenuPanel
	Inherits SubMenuPanel

	''' <summary>
	''' Set from the argument of Enter.
	''' </summary>
	Private _action As TextCatalog.ActionType

	'食事一覧
	Private _menuEntries As ArrayList
	'説明欄
	Private _messagePanel As PictureBox
	'説明欄の位置とサイズ
	Private Const MessageWidth As Integer = 840
	''' <summary>
	''' MessageLeft and MessageTop both place the message panel and select the region of the base
	''' image that ShowMessage copies in as its background, so the two stay aligned.
	''' </summary>
	Private Const MessageLeft As Integer = 220
	Private Const MessageTop As Integer = 650
	Private Const MessageHeight As Integer = 60
	'編集中のメニュー枠(1~)
	Private _editSlot As Integer
	'食事一覧の先頭要素インデックス(0~)
	Private _topIndex As Integer
	'食事一覧１列に表示する要素数
	Private _itemsPerColumn As Integer


	''' <summary>
	''' 食事一覧　列数
	''' </summary>
	Private Const ListColumns As Integer = 4
	''' <summary>
	''' 食事一覧　表示行数
	''' </summary>
	Private Const ListRows As Integer = 5
	''' <summary>
	''' 食事一覧項目の横幅
	''' </summary>
	Private Const ListItemWidth As Integer = 120
	''' <summary>
	''' 食事一覧項目の高さ
	''' </summary>
	Private Const ListItemHeight As Integer = 20
	''' <summary>
	''' 食事枠の横幅
	''' </summary>
	Private Const CellWidth As Integer = 170
	''' <summary>
	''' 食事枠の高さ
	''' </summary>
	Private Const CellHeight As Integer = 110
	''' <summary>
	''' 呼び出しボタンの横位置
	''' </summary>
	Private Const LoadButtonLeft As Integer = 20
	''' <summary>
	''' 食事一覧項目の縦開始位置
	''' </summary>
	Private Const ListTop As Integer = 300
	''' <summary>
	''' 保存ボタンの横位置
	''' </summary>
	Private Const SaveButtonLeft As Integer = 160
	'マウスがのっている食事要素インデックス
	Private _hoverSlot As Integer
	'メニュー一覧ボタン上
	Private _loadButtons() As PictureBox
	'メニュー一覧ボタン下
	Private _saveButtons() As PictureBox
	'選択しているメニュー
	Private _season As Integer
	'各メニュー
	Private _menu() As Integer
	'メニュー名
	Private _seasonNames() As String
	'食事のソート選択
	Private _sortButtons() As PictureBox
	'ソートのチェックボックス
	Private _sortIcons() As PictureBox
	''' <summary>
	''' 食事ソート枠横幅
	''' </summary>
	Private Const SortLeft As Integer = 1040
	''' <summary>
	''' ソートボタン列の縦開始位置
	''' </summary>
	Private Const SortTop As Integer = 120

	'現在表示されているリスト
	Private _shownList As ArrayList

	'初期化ボタン
	Private WithEvents AllClearButton As PictureBox


	''' <summary>
	''' Repaints the screen from _season and _menu: title, slot grid, legend and cost totals. The
	''' child buttons are drawn after the background block, and each copies its own area of
	''' MyBase.Image as a backdrop.
	''' </summary>
	Private Sub DrawScreen()
		Dim exp1 As String = ""
		Dim exp2 As String = ""
		Dim exp3 As String = ""

		Dim wd As Integer
		Dim wx As Integer
		Dim wy As Integer
		Dim name As String
		Dim i As Integer
		Dim ct As Integer
		Dim values As String()
		Dim caps As String()
		Dim gap As Integer

		Using bgp As Graphics = RenderBackground(True, 0)
			'描画場所
			wd = 400
			' Centres the 400-wide title box on the 1280-wide screen: (1280 - 400) \ 2 = 440.
			wx = (1280 - wd) \ 2
			wy = 60

			Call SceneRenderer.DrawIconSized(bgp, "calcmsg", wx, wy, wd, 50)
			' For example, _season = 2 gives 秋のメニュ.
			name = _seasonNames(_season) & "のメニュ"
			Call GraphicsHelper.DrawOutlinedText(bgp, name, Fonts.Meiryo18Bold, 1, wx, wy, wd, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

			' Headers above the load and save button columns, at the same x positions as
			' LoadButtonLeft and SaveButtonLeft.
			Call GraphicsHelper.xa(bgp, SceneRenderer.Images.GetBitmap(""), 20, wy, 120, 50, 20, 20)
			Call GraphicsHelper.DrawOutlinedText(bgp, "呼び出す", Fonts.Meiryo18Bold, 1, 20, wy, 120, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)
			Call GraphicsHelper.xa(bgp, SceneRenderer.Images.GetBitmap(""), 160, wy, 120, 50, 20, 20)
			Call GraphicsHelper.DrawOutlinedText(bgp, "保存", Fonts.Meiryo18Bold, 1, 160, wy, 120, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

			' One cell per kitchen slot, five per row, on the same 190 by 130 pitch that
			' Panel_MouseMove hit-tests. Slot index 7, for example, lands at column 2, row 1, so x
			' = 680 and y = 250.
			For i = 0 To SceneRenderer.Facilities.GetKitchenCapacity - 1
				wx = 300 + (CellWidth + 20) * (i Mod 5)
				wy = 120 + (CellHeight + 20) * (i \ 5)
				Call GraphicsHelper.FillTranslucent(bgp, New Point(wx, wy), New Size(CellWidth, CellHeight), Color.Black, 50)
				Call DrawDish(bgp, wx, wy, _menu(i))

				bgp.DrawRectangle(Pens.White, wx, wy, CellWidth, CellHeight)
			Next

			'春夏秋冬　季節ごとの需要
			wx = 400
			' In the legend below, wx serves as the vertical start (400), wy as the row width
			' (260) and gap as the left edge.
			wy = 260
			gap = 40
			Call GraphicsHelper.xa(bgp, SceneRenderer.Images.GetBitmap(""), 20, wx, wy, 240, 20, 20)
			For i = 1 To 4
				' The four season icons sit side by side, 20 pixels apart, starting at x = 40.
				Call SceneRenderer.DrawIconRegion(bgp, "season" & i, gap + (i - 1) * 20, wx + 10, 20, 40)
			Next
			Call GraphicsHelper.wx(bgp, "季節の需要", Fonts.Meiryo12, New RectangleF(gap + 80, wx + 10, wy, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

			' These four icons and captions match the four value icons that DrawDish draws in each
			' cell.
			values = {"coin", "pay", "ability3", "dish"}
			caps = {"値段", "材料費", "料理コスト", "販売数"}
			ct = 25
			For i = 0 To values.Count - 1
				Call SceneRenderer.DrawIconRegion(bgp, values(i), gap, wx + 30 + i * ct, ct, 30)
				Call GraphicsHelper.wx(bgp, caps(i), Fonts.Meiryo12, New RectangleF(gap + ct, wx + 30 + (i * ct) + 5, wy, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Next

			caps = {"合計材料費", "合計料理コスト", "従業員料理コスト"}
			Dim total(caps.Count - 1) As Integer
			' Sums .git and .giu over the filled slots within kitchen capacity. Empty slots (0)
			' are skipped, so FindScene is only called with nonzero ids here.
			For i = 0 To SceneRenderer.Facilities.GetKitchenCapacity - 1
				If _menu(i) > 0 Then
					With SceneRenderer.Cities.FindScene(_menu(i))
						total(0) += .git
						total(1) += .giu
					End With
				End If
			Next

			' Moves below the legend rows: 400 + 30 + 25 * 4 + 20 = 550, so the three total rows
			' sit at y = 550, 570 and 590.
			wx += 30 + (ct * values.Count) + 20
			' The third total is the staff skill sum from Facilities, not a sum over the menu.
			total(2) = SceneRenderer.Facilities.SumStaffSkill(TextCatalog.DutyType.従業員)
			For i = 0 To caps.Count - 1
				Call GraphicsHelper.wx(bgp, caps(i), Fonts.Meiryo12, New RectangleF(gap, wx + (i * 20), wy, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
				' The value shares the row with its caption but is right-aligned in a box 40
				' pixels narrower (220).
				Call GraphicsHelper.wx(bgp, total(i), Fonts.Meiryo12, New RectangleF(gap, wx + (i * 20), wy - 40, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)
			Next

			Call SceneRenderer.DrawStatusBar(bgp)
		End Using

		With Me.AllClearButton
			' Copies the screen area behind the button into its own image before drawing the face,
			' so the button blends with the fresh background.
			Using bgp As Graphics = System.Drawing.Graphics.FromImage(.Image)
				bgp.DrawImage(MyBase.Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
				Call SceneRenderer.DrawIconSized(bgp, "button", 0, 0, 120, 50)
				Call GraphicsHelper.wx(bgp, "初期化", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
			End Using
			.Refresh()
			.Visible = True
		End With

		Call RefreshButtons()

		exp1 = "メニュ変更はマナを消費しません。また進行しません"
		exp2 = "季節が変わると対応する季節のメニュになります。メニュを変更したら、保存してください"
		exp3 = ""
		' Only the first two message lines carry text; ShowMessage skips empty ones.
		Call ShowMessage(exp1, exp2, exp3)


		' Load and save buttons share index i, which is also the season index kept in their Tag,
		' and both get the same season label.
		For i = 0 To _loadButtons.Count - 1
			With _loadButtons(i)
				Using bgp As Graphics = System.Drawing.Graphics.FromImage(.Image)
					bgp.DrawImage(MyBase.Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
					Call SceneRenderer.DrawIconSized(bgp, "button", 0, 0, 120, 50)
					Call GraphicsHelper.wx(bgp, _seasonNames(i) & "のメニュ", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
				End Using
				.Refresh()
			End With

			With _saveButtons(i)
				Using bgp As Graphics = System.Drawing.Graphics.FromImage(.Image)
					bgp.DrawImage(MyBase.Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
					Call SceneRenderer.DrawIconSized(bgp, "button", 0, 0, 120, 50)
					Call GraphicsHelper.wx(bgp, _seasonNames(i) & "のメニュ", Fonts.Meiryo14BoldAlt, New RectangleF(0, 0, 120, 50), Color.Black, StringAlignment.Center, StringAlignment.Center, False)
				End Using
				.Refresh()
			End With
		Next
	End Sub


	''' <summary>
	''' メニュー画面を開く
	''' </summary>
	''' <param name="e"></param>
	Public Sub Enter(ByVal e As TextCatalog.ActionType)
		Me._action = e

		Me.Menu.Visible = False

		'メニュー変更
		Me._editSlot = 0
		Me._topIndex = 0
		Me._itemsPerColumn = 0
		Me._hoverSlot = 0

		' The menu shown on entry is the one for the current season index.
		Me._season = SceneRenderer.Finance.GetSeasonIndex

		' LoadMenu already redraws; the final DrawScreen repaints again after Reset.
		Call LoadMenu()

		Call Reset()

		Call DrawScreen()
	End Sub

	''' <summary>
	''' Builds every child control once. Later code redraws their images and toggles their
	''' visibility rather than recreating them.
	''' </summary>
	Public Sub New(ByVal exObjectCanvas As PictureBox)
		MyBase.New(exObjectCanvas, "", "")

		Me._editSlot = 0
		Me._topIndex = 0
		Me._itemsPerColumn = 0
		Me._hoverSlot = 0

		' One load and one save button per season, indexed 0 to 3 like _seasonNames.
		ReDim _loadButtons(ListColumns - 1)
		ReDim _saveButtons(ListColumns - 1)

		' Twenty slots, matching the 4 by 5 grid that Panel_MouseMove hit-tests. Only the first
		' GetKitchenCapacity of them are drawn, loaded and saved.
		ReDim _menu(19)
		Me._seasonNames = {"春", "夏", "秋", "冬"}

		' Two sort buttons for each of the eight sort header icons.
		ReDim _sortButtons(15)
		ReDim _sortIcons(7)

		Me._shownList = New ArrayList

		_keyEnabled = False
		ImageName = "front"

		Me.ExecuteButton.Visible = False

		Me._titlePanel.Location = New Point(490, 50)

		ResizeTitlePanel(400, 50)


		'説明欄設定
		Me._messagePanel = New PictureBox
		With _messagePanel
			.Location = New Point(MessageLeft, MessageTop)
			Dim bmp As Bitmap = GraphicsHelper.vi(MessageWidth, MessageHeight)
			.Image = bmp
			.Size = bmp.Size
			.Visible = True
		End With
		Me.Controls.Add(Me._messagePanel)

		'メニューボタン
		For i As Integer = 0 To Me._loadButtons.Count - 1
			Me._loadButtons(i) = New PictureBox
			With Me._loadButtons(i)
				' Buttons stack every 70 pixels (ListItemHeight + 50): y = 120, 190, 260, 330.
				.Location = New Point(LoadButtonLeft, 120 + ((ListItemHeight + 50) * i))
				Dim bmp As Bitmap = GraphicsHelper.vi(ListItemWidth, 50)
				.Image = bmp
				.Size = bmp.Size
				.Visible = True

				' Tag holds the season index that the click handlers read back.
				.Tag = i
				AddHandler .MouseClick, AddressOf Me.LoadButton_MouseClick
			End With
			Me.Controls.Add(Me._loadButtons(i))
		Next

		For i As Integer = 0 To Me._saveButtons.Count - 1
			Me._saveButtons(i) = New PictureBox
			With Me._saveButtons(i)
				.Location = New Point(SaveButtonLeft, 120 + ((ListItemHeight + 50) * i))
				Dim bmp As Bitmap = GraphicsHelper.vi(ListItemWidth, 50)
				.Image = bmp
				.Size = bmp.Size
				.Visible = True

				.Tag = i
				AddHandler .MouseClick, AddressOf Me.SaveButton_MouseClick
			End With
			Me.Controls.Add(Me._saveButtons(i))
		Next

		With Me.Menu
			.Rows = ListColumns
			.Columns = ListColumns
			.ItemWidth = CellWidth
			.ItemHeight = CellHeight
			' Centres the list horizontally, using Rows for the width; Rows equals Columns here
			' since both are ListColumns.
			.Location = New Point((1280 - (.Rows * .ItemWidth) - ((.Rows - 1) * .HorizontalGap)) \ 2, 120)
			.BorderWidth = 75
			.LockSelection = True

			.ScrollStep = .Columns
		End With

		'食事一覧ソート
		For i As Integer = 0 To Me._sortButtons.Count - 1
			Me._sortButtons(i) = New PictureBox
			With Me._sortButtons(i)
				' Even tags go in the left column and odd tags in the right, two per row, so tag i
				' sits beside sort icon i \ 2. For example, tag 5 lands at (1160, 200), level with
				' icon 2.
				.Location = New Point(SortLeft + 40 + ((i Mod 2) * 80), SortTop + ((i \ 2) * 40))
				Dim bmp As Bitmap = GraphicsHelper.vi(60, 30)
				.Size = bmp.Size
				.Image = bmp
				.Tag = i
				.Visible = False

				AddHandler .MouseClick, AddressOf Me.SortButton_MouseClick
			End With
			Me.Controls.Add(Me._sortButtons(i))
		Next

		For i As Integer = 0 To Me._sortIcons.Count - 1
			Me._sortIcons(i) = New PictureBox
			With Me._sortIcons(i)
				.Location = New Point(SortLeft, SortTop + (i * 40))
				Dim bmp As Bitmap = GraphicsHelper.vi(30, 30)
				.Size = bmp.Size
				.Image = bmp
				.Tag = i

				.Visible = False
			End With
			Me.Controls.Add(Me._sortIcons(i))
		Next


		'初期化ボタン
		Me.AllClearButton = New PictureBox
		With Me.AllClearButton
			.Location = New Point(860, 60)
			Dim bmp As Bitmap = GraphicsHelper.vi(120, 50)
			.Image = bmp
			.Size = bmp.Size

			' Stays hidden until DrawScreen paints it and makes it visible.
			.Visible = False
		End With
		Me.Controls.Add(Me.AllClearButton)
	End Sub

	''' <summary>
	''' ソートボタン押下時
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="ex"></param>
	Private Sub SortButton_MouseClick(ByVal sender As Object, ByVal ex As MouseEventArgs)
		' The Tag, 0 to 15, is the sort button id that SortList splits into key and direction.
		Dim fx As Integer
		fx = CInt(CType(sender, PictureBox).Tag)

		Call SortList(fx)
	End Sub

	''' <summary>
	''' Repaints the message panel: the base image behind it, a frame, then each non-empty line at
	''' 20-pixel steps from y = 10.
	''' </summary>
	Private Sub ShowMessage(ByVal exp1 As String, Optional ByVal exp2 As String = "",
				Optional ByVal exp3 As String = "", Optional ByVal exp4 As String = "")

		With Me._messagePanel
			Using bgp As Graphics = Graphics.FromImage(.Image)
				bgp.DrawImage(MyBase.Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, MessageHeight), GraphicsUnit.Pixel)
				Call GraphicsHelper.xa(bgp, SceneRenderer.Images.GetBitmap(""), 0, 0, MessageWidth, MessageHeight, 20, 20)
				If exp1 <> "" Then
					Call GraphicsHelper.wx(bgp, exp1, Fonts.Meiryo14Regular, New RectangleF(25, 10, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
				End If
				If exp2 <> "" Then
					Call GraphicsHelper.wx(bgp, exp2, Fonts.Meiryo14Regular, New RectangleF(25, 30, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
				End If
				If exp3 <> "" Then
					Call GraphicsHelper.wx(bgp, exp3, Fonts.Meiryo14Regular, New RectangleF(25, 50, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
				End If
				If exp4 <> "" Then
					Call GraphicsHelper.wx(bgp, exp4, Fonts.Meiryo14Regular, New RectangleF(25, 70, MessageWidth - 10, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
				End If
			End Using

			Me._messagePanel.Refresh()
		End With
	End Sub


	''' <summary>
	''' 食事をメニュー一覧に表示
	''' </summary>
	''' <param name="bgp"></param>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <param name="dishid">食事id　1000の場合メニュからの除外表示</param>
	Private Sub DrawDish(ByVal bgp As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal dishid As Integer)
		Dim d As DishData
		Dim caps As Integer()
		Dim ct As Integer

		Dim name As String
		' Ids 1 to 999 get the full dish card and 1000 gets the removal label. 0 and ids above
		' 1000 leave the cell blank.
		If dishid > 0 AndAlso dishid < 1000 Then
			d = SceneRenderer.Cities.FindScene(dishid)

			' The icon name is c plus the id padded to three digits, so id 7 draws c007.
			Call SceneRenderer.DrawIcon(bgp, "c" & dishid.ToString("000"), x, y + 10, 50)
			Call GraphicsHelper.wx(bgp, d.gir, Fonts.Meiryo12, New RectangleF(x + 0, y + 2, CellWidth, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)

			caps = {d.gix, d.giy, d.giz, d.gja}
			' Season values form a 2 by 2 block right of the icon: i = 0 and 1 on the first row, 2
			' and 3 twenty pixels lower.
			For i As Integer = 0 To 3
				Call SceneRenderer.DrawIconRegion(bgp, "season" & (i + 1), x + 50 + (i Mod 2) * 60, y + 20 + (i \ 2) * 20, 20, 40)
				Call GraphicsHelper.wx(bgp, caps(i), Fonts.Meiryo12, New RectangleF(x + 70 + (i Mod 2) * 60, y + 20 + (i \ 2) * 20 + 1, 40, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Next

			' The lower two rows hold price and ingredient cost, then cooking cost and the value
			' from Facilities.dok. Each value has its icon at the left of an 85-pixel half.
			ct = 25
			Call SceneRenderer.DrawIconRegion(bgp, "coin", x + 0, y + 60, ct, 30)
			Call SceneRenderer.DrawIconRegion(bgp, "pay", x + 85, y + 60, ct, 30)
			Call SceneRenderer.DrawIconRegion(bgp, "ability3", x + 0, y + 85, ct, 30)
			Call SceneRenderer.DrawIconRegion(bgp, "dish", x + 85, y + 85, ct, 30)
			Call GraphicsHelper.wx(bgp, d.gis, Fonts.Meiryo12, New RectangleF(x + ct, y + 60 + 5, 85 - ct, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Call GraphicsHelper.wx(bgp, d.git, Fonts.Meiryo12, New RectangleF(x + ct + 85, y + 60 + 5, 85 - ct, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Call GraphicsHelper.wx(bgp, d.giu, Fonts.Meiryo12, New RectangleF(x + ct, y + 60 + ct + 5, 85 - ct, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
			Call GraphicsHelper.wx(bgp, SceneRenderer.Facilities.dok(dishid), Fonts.Meiryo12, New RectangleF(x + ct + 85, y + 85 + 5, 85 - ct, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
		ElseIf dishid = 1000 Then
			name = "メニュから外す"
			Call GraphicsHelper.wx(bgp, name, Fonts.Meiryo12, New RectangleF(x + 0, y + 2, CellWidth, 20), Color.White, StringAlignment.Center, StringAlignment.Center, False)
		End If
	End Sub

	''' <summary>
	''' Fills each slot within kitchen capacity from the first stored entry whose SecondValue is the
	''' season and whose ThirdValue is the 1-based slot number, taking FourthValue as the dish id.
	''' Slots with no entry become 0, and slots beyond the capacity keep whatever they held.
	''' </summary>
	Private Sub LoadMenu()
		Me._menuEntries = SceneRenderer.Facilities.dor(_season)

		For i As Integer = 0 To SceneRenderer.Facilities.GetKitchenCapacity - 1
			_menu(i) = 0
			For Each bt As StatSet In Me._menuEntries
				If bt.SecondValue = _season AndAlso bt.ThirdValue = i + 1 Then
					_menu(i) = bt.FourthValue
					Exit For
				End If
			Next
		Next

		Call DrawScreen()
	End Sub

	''' <summary>
	''' 保存するメニューを選択する
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="ex"></param>
	Private Sub LoadButton_MouseClick(ByVal sender As Object, ByVal ex As MouseEventArgs)
		Dim id As Integer
		id = CInt(CType(sender, PictureBox).Tag)

		' Switching season discards unsaved edits, since LoadMenu overwrites the slots from
		' storage.
		_season = id
		LoadMenu()
	End Sub

	''' <summary>
	'''  現在のメニューを変更先のメニューに適用する.選択されていない場合は
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="ex"></param>
	Private Sub SaveButton_MouseClick(ByVal sender As Object, ByVal ex As MouseEventArgs)
		Dim id As Integer
		id = CInt(CType(sender, PictureBox).Tag)


		'commit any alert value ?
		Dim commit As Boolean
		commit = False
		For i As Integer = 0 To Me._menu.Count - 1
			If _menu(i) > 0 Then
				commit = True
				Exit For
			End If
		Next

		If commit Then
			'add confirm
			Dim flag As Boolean
			flag = True
			' Confirmation is asked only when saving into a season other than the one loaded;
			' Cancel skips the write.
			If _season <> id Then
				' Controls not tagged msg are disabled while the dialog is up, and EnableControls
				' restores them afterwards.
				Call DisableControlsExceptTag("msg")
				Dim re As DialogResult
				Dim text As String
				text = _seasonNames(id) & "のメニュに保存していいですか?"
				re = Me.ShowDialog(text, True, Nothing)
				If re = DialogResult.Cancel Then
					flag = False
				End If
			End If

			If flag Then
				'set commit
				For i As Integer = 0 To SceneRenderer.Facilities.GetKitchenCapacity - 1
					SceneRenderer.Facilities.SetLodgingLevel(id, i + 1, Me._menu(i))
				Next

				SceneRenderer.Rooms.PlayByName("other")

				Call DisableControlsExceptTag("msg")
				Call Dialog.ShowDialog(_seasonNames(id) & "のメニュに登録しました", False, Nothing)
			End If

			'set msg
			Call EnableControls()



		Else
			'no commit
			Call DisableControlsExceptTag("msg")
			' With nothing to save, an empty-text dialog is shown and storage is left unchanged.
			Call Dialog.ShowDialog("", False, Nothing)

			Call EnableControls()
		End If
	End Sub



	''' <summary>
	''' A left click on a hovered slot while no list is open opens the candidate list for that slot.
	''' Any click while the list is open closes it instead.
	''' </summary>
	Private Sub Panel_MouseClick(ByVal sender As Object, ByVal ex As MouseEventArgs) Handles Me.MouseClick
		If ex.Button = Windows.Forms.MouseButtons.Left AndAlso Me._hoverSlot > 0 AndAlso Not _isOpen Then
			'メニュー呼び出し
			Me._editSlot = Me._hoverSlot
			' Candidates come from Facilities.dor, given the current menu, the slot and the
			' season. An empty result shows a dialog and opens nothing.
			Dim list As ArrayList = SceneRenderer.Facilities.dor(_menu, Me._editSlot, _season)
			If 0 < list.Count Then
				Dim temp As ListItem
				Me._shownList.Clear()
				Dim ids(-1 + list.Count) As Integer
				Dim idx As Integer
				idx = 0
				Dim bmp As Bitmap
				' The screen is captured before Show draws the list, and this snapshot backs the
				' sort buttons and icons.
				bmp = GraphicsHelper.CaptureImage(Me)
				Dim id As Integer
				For Each temp In list
					id = CInt(temp.uo(0))
					' ids keeps the candidate order passed to Show. _shownList holds one ListItem
					' per candidate in the same order, for SortList to reorder.
					ids(idx) = CInt(temp.uo(0))
					idx += 1

					Dim rt As New ListItem(10, False)
					' ftd receives the id and then eight values in the order of the sort header
					' icons: price, ingredient cost, cooking cost, sales limit and the four season
					' values.
					rt.ftd = id
					If id < 1000 Then
						Dim d As DishData = SceneRenderer.Cities.FindScene(id)
						Dim d2 As CounterRecord = SceneRenderer.Facilities.FindRecipe(id, True)

						rt.ftd = d.gis	'coin
						rt.ftd = d.git	'pay
						rt.ftd = d.giu	'ability
						rt.ftd = d2.Limit	'sales

						rt.ftd = d.gix	'スプリング人気
						rt.ftd = d.giy	'サマー人気
						rt.ftd = d.giz	'オータム人気
						rt.ftd = d.gja	'ウィンター人気
					Else
						' Non-dish entries such as 1000 get zeros for all eight values.
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
						rt.ftd = 0
					End If

					Me._shownList.Add(rt)
				Next
				'メニュー一覧更新中
				_isOpen = True

				Call Show(ids, "")

				For i As Integer = 0 To Me._sortButtons.Count - 1
					With Me._sortButtons(i)
						Using bgp As Graphics = System.Drawing.Graphics.FromImage(.Image)
							bgp.DrawImage(bmp, 0, 0, New Rectangle(.Left, .Top, .Width, .Height),
											  GraphicsUnit.Pixel)
							' Odd-numbered buttons show sortask and even ones sortdesk, in step
							' with the extra yc call that SortList makes for odd ids.
							If i Mod 2 = 1 Then
								Call SceneRenderer.DrawIconSized(bgp, "sortask", 0, 0, 60, 30)
							Else
								Call SceneRenderer.DrawIconSized(bgp, "sortdesk", 0, 0, 60, 30)
							End If
						End Using

						.Enabled = True
						.Refresh()
						.Visible = True
					End With
				Next

				Dim caps() As String
				Dim caph() As Integer
				caps = {"coin", "pay", "ability3", "dish", "season1", "season2", "season3", "season4"}
				' Season icons use a source height of 40 and the others 30, as in DrawDish.
				caph = {30, 30, 30, 30, 40, 40, 40, 40}


				'header
				For i As Integer = 0 To Me._sortIcons.Count - 1
					With Me._sortIcons(i)
						Using bgp As Graphics = Graphics.FromImage(.Image)
							bgp.DrawImage(bmp, 0, 0, New Rectangle(.Left, .Top, .Width, .Height),
										  GraphicsUnit.Pixel)
							Call SceneRenderer.DrawIconRegion(bgp, caps(i), 0, 0, 30, caph(i))
						End Using

						.Refresh()
						.Visible = True
					End With
				Next

				' The snapshot is only needed for these backdrops, so it is disposed here.
				bmp.Dispose()

			Else
				Call Dialog.ShowDialog("", False, Nothing)
			End If
		ElseIf _isOpen Then
			'一覧編集
			_isOpen = False
			Call Me.CloseList()
			IsDialogOpen = False
		End If
	End Sub

	''' <summary>
	''' メニュー選択
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="ex"></param>
	Private Sub Panel_MouseMove(ByVal sender As Object, ByVal ex As MouseEventArgs) Handles Me.MouseMove
		' Hit-tests the 5 by 4 grid that DrawScreen draws, edges inclusive, giving a 1-based slot
		' number. For example, a point at (500, 260) falls in column 1, row 1, so hovr = 1 * 5 + 1
		' + 1 = 7.
		Dim hovr As Integer

		hovr = 0

		Dim i, k As Integer
		For k = 0 To 3
			For i = 0 To 4
				Dim x, y As Integer
				x = 300 + i * 190
				y = 120 + k * 130

				If x <= ex.X AndAlso ex.X <= x + 170 AndAlso y <= ex.Y AndAlso ex.Y <= y + 110 Then
					hovr = k * 5 + i + 1
					' Exit For leaves only the inner loop. The rows do not overlap, so no later
					' row can match again.
					Exit For
				End If
			Next
		Next

		'any product ?
		If hovr > SceneRenderer.Facilities.GetKitchenCapacity Then
			hovr = 0
		End If

		If Me._hoverSlot <> hovr Then
			Me._hoverSlot = hovr
		End If
	End Sub

	''' <summary>
	''' 対象のメニューを変更
	''' </summary>
	Private Sub Menu_SelectionChanged(ByVal rec As Integer, ByVal ctrl As Boolean) Handles MyBase.SelectionChanged
		Dim i As Integer

		' _editSlot is 1-based, hence the -1. Choosing 1000 empties the slot, and ids above 1000
		' leave it unchanged.
		i = Me.Menu.ItemAt(rec)
		If i < 1000 Then
			Me._menu(Me._editSlot - 1) = i
		ElseIf i = 1000 Then
			Me._menu(Me._editSlot - 1) = 0
		End If

		'編集中フラグをOFF
		IsDialogOpen = False

		Call Me.CloseList()

		Call DrawScreen()
	End Sub

	''' <summary>
	''' List entries are drawn with the same card as the grid cells.
	''' </summary>
	Private Sub Menu_ItemDraw(ByRef bgp As Graphics, ByVal rec As Integer, ByVal dishid As Integer, ByVal flag As Boolean,
						ByVal mpx As Integer, ByVal mpy As Integer, ByVal r As Integer, ByVal dt As Integer) Handles MyBase.ItemDraw
		Call DrawDish(bgp, mpx, mpy, dishid)
	End Sub

	''' <summary>
	''' Closes the list through fgd and hides the sort controls that were shown with it.
	''' </summary>
	Private Sub CloseList()
		Call fgd()
		For i As Integer = 0 To Me._sortButtons.Count - 1
			Me._sortButtons(i).Visible = False
		Next
		For i As Integer = 0 To Me._sortIcons.Count - 1
			Me._sortIcons(i).Visible = False
		Next
	End Sub

	Private Sub SortList(ByVal id As Integer)
		'move sort data
		Dim sortType As Integer

		' Buttons map in pairs to eight sort keys. For example, id 5 gives key 5 \ 2 + 1 = 3, and
		' because 5 is odd, yc is called a second time with the same key.
		sortType = id \ 2 + 1
		Dim sort As ActionRequest

		sort = New ActionRequest()
		sort.yc(sortType)
		'if odd,desc
		If id Mod 2 = 1 Then
			sort.yc(sortType)
		End If

		' After sorting, the menu items are rebuilt from the first uo value of each ListItem, so
		' the list shows the new order.
		Call GraphicsHelper.SortItems(Me._shownList, sort)

		Dim ji() As Integer
		ReDim ji(Me._shownList.Count - 1)
		Dim i As Integer
		i = 0

		For Each eb As ListItem In Me._shownList
			ji(i) = CInt(eb.uo(0))
			i = i + 1
		Next

		Me.Menu.SetItems(ji)

		' While a slot is being edited, the item that IndexOfItem returns for _editSlot is
		' selected again.
		If _editSlot > 0 Then
			Dim h As Integer
			h = Me.Menu.IndexOfItem(_editSlot)
			Me.Menu.SetSelected(h, True)
		End If
	End Sub

	''' <summary>
	''' メニュー初期化ボタン押下時
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="ex"></param>
	Private Sub AllClearButton_MouseClick(ByVal sender As Object, ByVal ex As MouseEventArgs) Handles AllClearButton.MouseClick
		' Clears all twenty slots, including any beyond kitchen capacity. Storage is untouched
		' until a save.
		For i As Integer = 0 To Me._menu.Count - 1
			Me._menu(i) = 0
		Next

		Call DrawScreen()
	End Sub
End Class
