''' <summary>
''' Runs the main tavern screen on one full-window picture box, Disp. The constructor gives Disp a
''' black background image and adds as its children nine menu buttons, six view buttons, a hidden
''' submenu grid, a message dialog, a keypad and every sub panel. Clicking a menu button asks the
''' finance object for that category's actions, puts them in contmoon and shows them in the submenu.
''' Choosing one either opens a sub panel or runs a confirmed action directly, with the other child
''' controls disabled until enableEx turns them back on. Actions that end the turn, and most panel
''' close events, call musicMenuAct to start the daily settlement, and the report panel's events
''' then lead to autosave, follow-up scenes or the Closed event.
''' </summary>
Public Class TavernScreen 'メインフォーム

    'ウィンドウオブジェクト
    Private WithEvents Disp As PictureBox '常駐背景用
    ''' <summary>
    ''' Holds the actions of the chosen category. Its Tag is "submenu", so the disable loops leave
    ''' it enabled while everything else is locked.
    ''' </summary>
    Private WithEvents plSubMenu As SelectableGrid 'サブメニュー用

    ''' <summary>
    ''' 選択肢
    ''' </summary>
    Private sm() As String = {"改築", "改装", "裏庭", "店舗", "料理", "アイテム", "仕事", "休息", "システム"}

    'ここでの行動
    Private arEvent(sm.Count - 1) As PictureBox
    ''' <summary>
    ''' Six view buttons whose Tags run 1 to 6, matching the DrawMode values.
    ''' </summary>
    Private arSystem(5) As PictureBox
    ''' <summary>
    ''' Refilled by BuildActions on each menu click and read later by the submenu click and paint
    ''' handlers. Each item's uo(0) is the action code and uo(1) is its label.
    ''' </summary>
    Private contmoon As Collection = New Collection
    ''' <summary>
    ''' True while the submenu is shown, so a click on the bare background knows to close it.
    ''' </summary>
    Private smflag As Boolean = False
    ''' <summary>
    ''' Set only while mainScene is inside ShowScene, which gates HandleKeyDown.
    ''' </summary>
    Private flaginput As Boolean = False

    '拡張フォーム
    Private WithEvents fRebuild As RoomRebuildPanel
    Private WithEvents fRenovation As ThumbnailPanel
    Private WithEvents fItem As ItemShopPanel
    Private WithEvents fBackyard As FacilitySelectPanel
    Private WithEvents fStaff As StaffPanel
    Private WithEvents fCook As CookingScreen
    Private WithEvents fMenu As SeasonMenuPanel
    Private WithEvents fGuild As MeetingRoom
    Private WithEvents fStore As ShopPanel
    Private WithEvents fContract As ContractPanel
    Private WithEvents fSaveLoad As SaveLoadMenu
    Private WithEvents fResult As ReportPanel
    Private WithEvents fChangePrice As RoomPricePanel
    Private WithEvents fSetting As VolumePanel
    Private WithEvents fInfomation As TownPanel
    Private WithEvents fScene As ScenePlayer

#Region "描画"

    ''' <summary>
    ''' Size of each menu button bitmap.
    ''' </summary>
    Const btw = 200
    Const bth = 50
    Const subw As Integer = 200
    Const subh As Integer = 50
    Const subtitle As Integer = 50

    Public Event Closed()

    Private smv As MessageDialog
    Private keypad As QuantityKeypad

    ''' <summary>
    ''' The values 1 to 6 equal the view buttons' Tags, so MouseClickSystemBtn can assign a Tag
    ''' straight to view. Each value picks a different renderer in mainView.
    ''' </summary>
    Private Enum DrawMode As Integer
        [Default] = 1
        Overlay = 2
        Shade = 3
        Sepia = 4
        Night = 5
        Festive = 6
    End Enum

    Private view As DrawMode = DrawMode.Default

    Const titleX As Integer = 380
    Const titleY As Integer = 520

    ''' <summary>
    ''' メイン画面描画
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mainView()

        ' Draws into Disp's own bitmap, so nothing appears until Disp.Refresh runs.
        Using gr As Graphics = Graphics.FromImage(Disp.Image)

            Select Case view
                Case DrawMode.Default
                    Call SceneRenderer.DrawRoomGrid(gr, titleX, titleY, True)
                Case DrawMode.Sepia
                    Call SceneRenderer.DrawCityMap(gr)
                Case DrawMode.Night
                    Call SceneRenderer.DrawCityArea(gr)
                Case DrawMode.Festive
                    Call SceneRenderer.DrawMap(gr)
                Case DrawMode.Overlay
                    Call SceneRenderer.DrawBackyard(gr)
                Case DrawMode.Shade
                    Call SceneRenderer.DrawStoreList(gr)
            End Select
            Call SceneRenderer.DrawStatusBar(gr) 'メッセージ
        End Using

        Disp.Refresh()

        '------------------------
        '選択していない項目を表示
        For f As Integer = 0 To arSystem.Count - 1

            ' The button bitmaps are opaque, so each one first copies the 50x50 patch of
            ' background under its own location and then draws its "view" icon on top, making it
            ' look see-through. For example, button 4 sits at (80, 660), copies that area and
            ' draws "view5".
            Using gr As Graphics = Graphics.FromImage(arSystem(f).Image)
                gr.DrawImage(Disp.Image, 0, 0, New Rectangle(arSystem(f).Left, arSystem(f).Top, 50, 50), GraphicsUnit.Pixel)
                gr.DrawImage(SceneRenderer.Images.GetBitmap("view" & (f + 1)), 0, 0, New Rectangle(0, 0, 50, 50), GraphicsUnit.Pixel)
            End Using
            arSystem(f).Refresh()

        Next f
    End Sub

    ''' <summary>
    ''' Keys reach the scene player only while flaginput is set by mainScene.
    ''' </summary>
    Public Sub HandleKeyDown(sender As Object, e As KeyEventArgs)
        If flaginput Then
            Call fScene.HandleKey(e)
        End If
    End Sub

    Private Sub mainScene(scene As Integer) 'シーン(字幕ウィンドウのみ)
        flaginput = True
        ' Records the milestone before the scene plays.
        SceneRenderer.Finance.AddMilestone(scene)
        Call fScene.ShowScene(scene)
        flaginput = False
    End Sub

    ''' <summary>
    ''' Ends the turn by running the daily settlement in the report panel. That panel's Confirmed,
    ''' CancelRequested, CloseRequested and Closed events are handled near the end of the class.
    ''' </summary>
    Private Sub musicMenuAct()
        fResult.RunDailySettlement()
    End Sub

    Public Sub DrawMenuButtons()
        For f As Integer = 0 To arEvent.Count - 1
            Dim img As PictureBox = arEvent(f)
            Using gr As Graphics = Graphics.FromImage(img.Image)
                ' Uses the same background-copy technique over a 200x50 area. For example, button
                ' 3 sits at (20, 230) and copies that rectangle before the frame bitmap goes on
                ' top.
                gr.DrawImage(Disp.Image, 0, 0, New Rectangle(img.Left, img.Top, 200, 50), GraphicsUnit.Pixel)
                gr.DrawImage(SceneRenderer.Images.GetBitmap("MainMenu1"), 0, 0, New Rectangle(0, 0, 200, 50), GraphicsUnit.Pixel)
                ' The label is centred in gold with a black outline over the button width minus 20
                ' pixels.
                Call GraphicsHelper.DrawOutlinedText(gr, sm(f), Fonts.Meiryo20Bold, 2, 2, 0, img.Width - 20, img.Height, Color.Gold, Color.Black, StringAlignment.Center, StringAlignment.Center)
            End Using
            img.Refresh()
            img = Nothing
        Next f
    End Sub

    Private Sub gauge()
        SceneRenderer.Facilities.dlb()
        SceneRenderer.Progress.InitializeFactions()
        Call SceneRenderer.Finance.dgs()
    End Sub
#End Region

#Region "外部から操作"

    ''' <summary>
    ''' Starts play by refreshing the gauges, resetting to the default view and showing an empty
    ''' dialog while the children are disabled.
    ''' </summary>
    Public Sub ShowDisplay()

        Call gauge()

        view = DrawMode.Default

        mainView()
        DrawMenuButtons()

        Disp.Visible = True
        Disp.BringToFront()

        For Each o As Control In Disp.Controls
            o.Enabled = False
        Next
        ' Milestone 1 is recorded on both branches: mainScene adds it before the scene, and Cancel
        ' adds it without the scene.
        If smv.ShowDialog("", True, Nothing) = DialogResult.OK Then
            Call mainScene(1)
        Else
            Call SceneRenderer.Finance.AddMilestone(1)
        End If
        Disp.Enabled = True

        enableEx()
    End Sub

    Public Sub ShowTitle()
        Disp.Enabled = True
        Disp.BringToFront()
        fSaveLoad.Open("title")
    End Sub

    Public Sub ResumeDisplay()
        Dim point As Point = Me.Disp.Location
        Me.Disp.PointToScreen(point)

        Call mainView()

        Disp.Enabled = True
        Disp.BringToFront()
        Disp.Focus()
        DrawMenuButtons()
    End Sub

#End Region

#Region "メニューコマンド"

    ''' <summary>
    ''' Every control is made a child of Disp, so the enable and disable loops over Disp.Controls
    ''' reach all of them. The panels are created after Disp is on the form.
    ''' </summary>
    Sub New(ByVal fm As Form)
        ''''''''''''''''''''''''''''''''''''''''''''
        'ベース画面用ピクチャー(常駐）
        Disp = New PictureBox

        ' The background bitmap matches the form's client size and fixes Disp's size.
        Dim imgBKG As Bitmap = GraphicsHelper.vi(fm.ClientSize)
        ''背景色設定'''''''''''''''''''''''''''''''''''''''''''
        Using gr As Graphics = Graphics.FromImage(imgBKG)
            gr.FillRectangle(Brushes.Black, New Rectangle(0, 0, imgBKG.Width, imgBKG.Height))
        End Using

        ''''''''''''''''''''''''''''''''''''''''
        'ピクチャーボックス

        With Disp
            .Location = New Point(0, 0)
            .Size = New Size(imgBKG.Width, imgBKG.Height)
            .Image = imgBKG
        End With
        ''''''''''''''''''''''''''''''''''''''''

        fm.Controls.Add(Disp)

        '---------------------------------------------------------------------------

        'サブメニュー
        For f As Integer = 0 To arEvent.Count - 1
            arEvent(f) = New PictureBox
            Dim img As Bitmap = GraphicsHelper.vi(btw, bth)

            With arEvent(f)
                .Image = img
                ' Buttons are 50 pixels tall on a 60-pixel pitch, leaving a 10-pixel gap. The
                ' ninth button, f = 8, lands at y = 530.
                .Location = New Point(20, 50 + (f * 60))

                .Size = New Size(img.Size)
                AddHandler .MouseEnter, AddressOf mouseent
                AddHandler .MouseLeave, AddressOf mouseleave
                AddHandler .MouseClick, AddressOf mouseclick
                ' The index stored here becomes the menu category in mouseclick.
                .Tag = f
                Disp.Controls.Add(arEvent(f))
            End With
        Next f
        '----------------------------------------------------------
        '常駐システムメニュー
        For f As Integer = 0 To arSystem.Count - 1
            arSystem(f) = New PictureBox
            With arSystem(f)
                Dim img As Bitmap = GraphicsHelper.vi(50, 50)
                .Image = img
                ' Laid out three per row. For example, f = 4 gives column 1 and row 1, which is
                ' (80, 660).
                .Location = New Point(20 + ((f Mod 3) * 60), 600 + ((f \ 3) * 60))
                .Size = New Size(img.Size)
                ' Tag is f + 1 so the value can be used directly as a DrawMode.
                .Tag = f + 1
                AddHandler .MouseEnter, AddressOf ent
                AddHandler .MouseLeave, AddressOf leave
                AddHandler .MouseClick, AddressOf MouseClickSystemBtn
            End With
            Disp.Controls.Add(arSystem(f))
        Next f

        'ボタン枠追加
        '---------------------------------------------------------------
        plSubMenu = New SelectableGrid

        With plSubMenu
            .Location = New Point(50, 70)
            .Rows = 1
            .Columns = 8
            .ItemWidth = 200
            .ItemHeight = 50
            .BorderWidth = 0
            .LockSelection = True
            .TransparentBackground = True
            .ShowFrames = False
            .Tag = "submenu"
        End With
        plSubMenu.Visible = False
        Disp.Controls.Add(plSubMenu)
        smv = New MessageDialog(Disp)  'メッセージオブジェクト作成
        smv.Resize(680, 480)
        ' Centres the 680-pixel dialog horizontally. On a 1280-pixel-wide Disp, x = (1280 - 680) \
        ' 2 = 300.
        smv.SetPosition((Disp.Width - 680) \ 2, 100)
        smv.SetMargins(70, 70)
        smv.SetButtonY(400)
        smv.SetYesButtonX(450)
        smv.SetNoButtonX(530)

        keypad = New QuantityKeypad(Disp)

        fRebuild = New RoomRebuildPanel(Disp)
        fRenovation = New ThumbnailPanel(Disp)
        fItem = New ItemShopPanel(Disp)
        fBackyard = New FacilitySelectPanel(Disp)
        fStaff = New StaffPanel(Disp)
        fCook = New CookingScreen(Disp)
        fMenu = New SeasonMenuPanel(Disp)
        fGuild = New MeetingRoom(Disp)
        fStore = New ShopPanel(Disp)
        fContract = New ContractPanel(Disp)
        ' The starting save slot comes from Staff("savelist"), which cver updates when a slot is
        ' chosen.
        fSaveLoad = New SaveLoadMenu(Disp, CInt(SceneRenderer.Staff("savelist")))
        fResult = New ReportPanel(Disp)
        fChangePrice = New RoomPricePanel(Disp)
        fSetting = New VolumePanel(Disp)
        fInfomation = New TownPanel(Disp)
        fScene = New ScenePlayer(Disp)
    End Sub

    Private Sub mouseent(sender As Object, e As EventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
    End Sub

    Private Sub mouseleave(sender As Object, e As EventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
    End Sub

    Private Sub mouseclick(sender As Object, e As MouseEventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
        ' Category 7 (rest) skips the submenu and asks for confirmation straight away.
        If cmdn = 7 Then
            For Each o As Control In Disp.Controls
                If o.Tag Is Nothing OrElse o.Tag.ToString <> "submenu" Then
                    o.Enabled = False
                End If
            Next
            Dim msg As String = "休息しますか？" & vbCrLf _
            & "最大マナの30％を回復します(上限" & 1000 & ")" & vbCrLf _
            & "(＋自然回復6+ランダム回復)"
            ' When Finance(2) is positive, the dialog gets an extra line saying mana will not
            ' recover.
            If SceneRenderer.Finance(2) > 0 Then
                msg = msg & vbCrLf & "中毒のためマナは回復しません"
            End If
            Dim NextScene As Boolean = False
            If smv.ShowDialog(msg, True, Nothing) = DialogResult.OK Then
                SceneRenderer.Rooms.PlayByName("rest")
                SceneRenderer.Finance.RestoreEnergy()
                NextScene = True
            End If
            ' Controls are re-enabled before the settlement starts, even when the player declines.
            Call enableEx()
            If NextScene Then
                Call musicMenuAct()
            End If
        Else
            Call mouseclickSub(cmdn)
        End If
    End Sub

    Private Sub ent(sender As Object, e As EventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
    End Sub

    Private Sub leave(sender As Object, e As EventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
    End Sub

    Private Sub MouseClickSystemBtn(sender As Object, e As MouseEventArgs)
        Dim cmdn As Integer = CType(sender, PictureBox).Tag
        ' Tag values 1 to 6 map directly onto DrawMode, then the background and both button sets
        ' are repainted.
        view = cmdn
        mainView()
        DrawMenuButtons()
    End Sub

#End Region

#Region "メニュー選択後フォームを表示したまま他を操作できないようにする"

    Private Sub disableExCept(ByVal t As String)
        For Each o As Control In Disp.Controls
            If o.Tag Is Nothing OrElse o.Tag.ToString <> t Then
                o.Enabled = False
            End If
        Next
    End Sub

    Private Sub enableEx()
        For Each o As Control In Disp.Controls
            o.Enabled = True
        Next
    End Sub

    ''' <summary>
    ''' Opens the submenu for category t, or shows a plain dialog when the category has no actions.
    ''' </summary>
    Private Sub mouseclickSub(ByVal t As Integer)

        For Each o As Control In Disp.Controls
            If o.Tag Is Nothing OrElse o.Tag.ToString <> "submenu" Then
                o.Enabled = False
            End If
        Next
        ' The integer index of the clicked button is cast to MenuCategory, so the sm order must
        ' follow that enum.
        SceneRenderer.Finance.BuildActions(CType(t, TextCatalog.MenuCategory), contmoon)
        If contmoon.Count > 0 Then
            ' Remembered so plSubMenu_MouseClick can tell the rebuild category apart from the
            ' others.
            slt = CType(t, TextCatalog.MenuCategory)
            Dim msg(contmoon.Count - 1) As Integer
            Dim cnt As Integer = 0
            For Each a As ListItem In contmoon
                ' The grid receives only the action codes; the labels are painted later from
                ' contmoon in plSubMenu_DrawActionBtn.
                msg(cnt) = a.uo(0)
                cnt += 1
            Next
            With plSubMenu
                .BringToFront()
                .SetItems(msg)
                .Visible = True
            End With
            smflag = True
            ' Moves the pointer to (100, 25), the middle of the first 200x50 item.
            Cursor.Position = plSubMenu.PointToScreen(New Point(100, 25))
        Else
            ' With no actions, an empty notice is shown and the controls are re-enabled right
            ' away.
            smv.ShowDialog("", False, Nothing) '通常メッセージ
            enableEx()
        End If
    End Sub

    Private slt As TextCatalog.MenuCategory

    Private Sub plSubMenu_MouseClick(ByVal id As Integer, ByVal enter As Boolean) Handles plSubMenu.ItemClicked
        submenuLeave()     'マウスリフレッシュ
        ' A VB Collection indexes from 1, so id must be 1-based. plSubMenu_DrawActionBtn relies on
        ' the same rule.
        Dim s As ListItem = contmoon.Item(id)
        Dim mustmove As Boolean = False   '再表示どうか
        Dim nextscene As Boolean = False  'シーンが変わるかどうか
        ' A non-empty reason blocks the action: it is shown, controls are re-enabled and nothing
        ' else runs.
        Dim skbak As String = SceneRenderer.Finance.GetBlockReason(CType(s.uo(0), TextCatalog.ActionType))
        If skbak <> "" Then
            smv.ShowDialog(skbak, False, Nothing)
            enableEx()
            Exit Sub
        End If
        Select Case slt
            ' Category 0 reads the action codes differently from every other category.
            Case 0
                Select Case CInt(s.uo(0))
                    ' Codes above 100 encode a floor number. For example, 103 opens floor 3 in the
                    ' rebuild panel.
                    Case Is > 100
                        Call fRebuild.ShowFloor(CInt(s.uo(0)) - 100)
                    Case 1
                        Dim err As String = ""
                        ' CanBuildFloor writes a message into err on both outcomes, used as the
                        ' confirmation text or as the refusal.
                        If SceneRenderer.Facilities.CanBuildFloor(err) Then
                            If smv.ShowDialog(err, True, Nothing) = DialogResult.OK Then
                                SceneRenderer.Rooms.PlayByName("建設")
                                SceneRenderer.Facilities.BuildFloor()
                                nextscene = True
                            End If
                        Else
                            smv.ShowDialog(err, False, Nothing)
                        End If

                End Select
            Case Else
                Dim act As TextCatalog.ActionType = CType(s.uo(0), TextCatalog.ActionType)
                Select Case act
                    ' Code 1 outside category 0 has no handling here.
                    Case 1
                    Case 4
                        ' Codes 4 to 8 select renovation items 1 to 5, each being the code minus
                        ' 3.
                        fRenovation.SetCurrentItem(1)
                    Case 5
                        fRenovation.SetCurrentItem(2)
                    Case 6
                        fRenovation.SetCurrentItem(3)
                    Case 7
                        fRenovation.SetCurrentItem(4)
                    Case 8
                        fRenovation.SetCurrentItem(5)
                    ' Repeats the rest confirmation used by the direct button in mouseclick.
                    Case 25

                        Dim msg As String = "休息しますか？" & vbCrLf _
                        & "最大マナの30％を回復します(上限" & 1000 & ")" & vbCrLf _
                        & "(＋自然回復6+ランダム回復)"
                        If SceneRenderer.Finance(2) > 0 Then
                            msg = msg & vbCrLf & "中毒のためマナは回復しません"
                        End If
                        If smv.ShowDialog(msg, True, Nothing) = DialogResult.OK Then
                            SceneRenderer.Rooms.PlayByName("rest")
                            SceneRenderer.Finance.RestoreEnergy()
                            nextscene = True
                        End If
                    Case 30
                        ' The item panel opens for code 30 only when gda is False; otherwise an
                        ' empty notice appears.
                        If Not SceneRenderer.Finance.gda Then
                            Call fItem.ShowMode(act)
                        Else
                            smv.ShowDialog("", False, Nothing)
                        End If
                    Case 17, 18, 19, 20
                        Call fItem.ShowMode(act)
                    Case 2
                        Dim err As String = ""
                        ' Like CanBuildFloor, CanExpandGarden fills err for both the confirmation
                        ' and the refusal.
                        If SceneRenderer.Facilities.CanExpandGarden(err) Then
                            If smv.ShowDialog(err, True, Nothing) = DialogResult.OK Then
                                SceneRenderer.Rooms.PlayByName("お金")
                                SceneRenderer.Facilities.dmh()
                                nextscene = True
                            End If

                        Else
                            smv.ShowDialog(err, False, Nothing)
                        End If
                    Case 33, 34, 35
                        Call fBackyard.BeginSelection(act)
                    Case 21, 22, 23
                        Call fStaff.ShowMode(act)
                    Case 12, 16
                        Call fCook.Open(act)
                    Case 13
                        Call fMenu.Enter(act)
                    Case 24, 32
                        Call fGuild.SetMode(act)
                    Case 11, 37
                        Call fStore.SetMode(act)
                    Case 9, 31
                        Call fContract.SetMode(act)
                    Case 28
                        Call fSaveLoad.Open("load")
                    Case 27
                        Call fSaveLoad.Open("save")
                    Case 38
                        Call fChangePrice.Open(act)
                    Case 26
                        Call fInfomation.Reset2()
                    Case 29
                        Call fSetting.LoadVolumes()
                End Select
        End Select
        If mustmove = False Then
            Call enableEx()
        End If
        ' The settlement runs only after the controls are enabled again.
        If nextscene Then Call musicMenuAct()
    End Sub

    ''' <summary>
    ''' Paints one grid item with the "MainMenu" frame and the uo(1) label in blue outlined with
    ''' gold.
    ''' </summary>
    Private Sub plSubMenu_DrawActionBtn(ByRef g As Graphics, ByVal id As Integer, ByVal idx As Integer, ByVal isselect As Boolean, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer) Handles plSubMenu.ItemPaint

        Dim s As ListItem = contmoon.Item(id)

        g.DrawImage(SceneRenderer.Images.GetBitmap("MainMenu"), left, top, New Rectangle(0, 0, 200, 50), GraphicsUnit.Pixel)
        Call GraphicsHelper.DrawOutlinedText(g, s.uo(1), Fonts.Meiryo16Bold, 2, left, top + 0, width - 20, height, Color.Blue, Color.Gold, StringAlignment.Center, StringAlignment.Center)
    End Sub

    ''' <summary>
    ''' A click on the bare background while the submenu is open closes it and unlocks the controls.
    ''' </summary>
    Private Sub Disp_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Disp.MouseClick

        If smflag = True Then
            submenuLeave()
            enableEx()
        End If
    End Sub

    Private Sub plSubMenu_BackgroundClick() Handles plSubMenu.BackgroundClick
        submenuLeave()
        Call enableEx()
    End Sub

    Private Sub submenuLeave()
        plSubMenu.Visible = False
        smflag = False
    End Sub

    Private Sub fRebuild_CancelRequested() Handles fRebuild.CancelRequested
        Call ResumeDisplay()
    End Sub

#End Region

#Region "コマンド"
    ''' <summary>
    ''' Closes the dialog, cancels keypad entry, calls ShowPanels on the sub panels, hides the save
    ''' confirmation and skips any running scene.
    ''' </summary>
    Public Sub ReloadPanels()
        smv.Close()
        keypad.CancelEntry()

        Call fRebuild.ShowPanels()
        Call fRenovation.ShowPanels()
        Call fItem.ShowPanels()
        Call fCook.ShowPanels()
        Call fBackyard.ShowPanels()
        Call fStaff.ShowPanels()
        Call fMenu.ShowPanels()
        Call fGuild.ShowPanels()
        Call fStore.ShowPanels()
        Call fContract.ShowPanels()
        Call fSaveLoad.HideConfirm()

        Call fScene.Skip()
    End Sub
#End Region

#Region "サブ画面から戻ったとき再描画"
    Private Sub fRenovation_CancelRequested() Handles fRenovation.CancelRequested
        Call ResumeDisplay()
    End Sub

    Private Sub fRenovation_CloseRequested() Handles fRenovation.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fItem_CloseRequested() Handles fItem.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fBackyard_CloseRequested() Handles fBackyard.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fStaff_CloseRequested() Handles fStaff.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fRebuild_CloseRequested() Handles fRebuild.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fCook_CloseRequested() Handles fCook.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fMenu_CloseRequested() Handles fMenu.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fGuild_CloseRequested() Handles fGuild.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fStore_CloseRequested() Handles fStore.CloseRequested
        Call musicMenuAct()
    End Sub

    Private Sub fContract_CloseRequested() Handles fContract.CloseRequested
        Call musicMenuAct()
    End Sub
#End Region

#Region "自動セーブ"
    ''' <summary>
    ''' Cycles the autosave slots auto1 to auto5. A stored 4 becomes 5 and saves to "auto5", then
    ''' the counter is stored as 0, so the next call saves to "auto1".
    ''' </summary>
    Public Sub AdvanceAutoSave()
        Dim saveMenuCount As Integer = CInt(SceneRenderer.Staff("autosaveswitch"))
        saveMenuCount += 1
        fSaveLoad.cqy("auto" & saveMenuCount)
        If saveMenuCount >= 5 Then
            saveMenuCount = 0
        End If
        SceneRenderer.Staff("autosaveswitch") = CStr(saveMenuCount)
    End Sub
#End Region

#Region "サブ画面から戻ったとき再描画"
    Private Sub fSaveLoad_Closed() Handles fSaveLoad.Closed
    End Sub

    ''' <summary>
    ''' After a load, the default view is restored and the whole screen is redrawn and brought
    ''' forward.
    ''' </summary>
    Private Sub fSaveLoad_Loaded() Handles fSaveLoad.Loaded
        view = DrawMode.Default
        Call mainView()
        DrawMenuButtons()
        Disp.Visible = True
        Disp.Enabled = True
        Disp.BringToFront()
    End Sub

    Private Sub fSaveLoad_TitleRequested() Handles fSaveLoad.TitleRequested
        RaiseEvent Closed()
    End Sub

    ''' <summary>
    ''' Persists the chosen slot so the next SaveLoadMenu construction starts from it.
    ''' </summary>
    Private Sub cver(ByVal id As Integer) Handles fSaveLoad.SlotChosen
        SceneRenderer.Staff("savelist") = CStr(id)
    End Sub

    Private Sub fResult_CloseRequested() Handles fResult.CloseRequested
        Call mainView()
    End Sub

    Private Sub fResult_Closed() Handles fResult.Closed
        RaiseEvent Closed()
    End Sub

    ''' <summary>
    ''' Each confirmed settlement advances the autosave rotation.
    ''' </summary>
    Private Sub fResult_Confirmed() Handles fResult.Confirmed
        Call AdvanceAutoSave()
    End Sub

    Private Sub fChangePrice_CloseRequested() Handles fChangePrice.CloseRequested
        Call mainView()
    End Sub

    ''' <summary>
    ''' Runs when the report panel is cancelled. Either play continues with hire scenes, an autosave
    ''' and a redraw, or the screen shows a final notice and raises Closed.
    ''' </summary>
    Private Sub updateMes() Handles fResult.CancelRequested
        If SceneRenderer.Finance.gct < SceneRenderer.Cities.dvw() Then
            Dim c As Collection = SceneRenderer.Finance.GetAvailableHires()
            If c.Count > 0 Then
                ' Each returned hire id is played through mainScene, which also records it as a
                ' milestone.
                For Each a As Integer In c
                    Call mainScene(a)
                Next
            End If

            Call AdvanceAutoSave()
            Call mainView()
        Else
            Call mainView()

            ' Locks everything except the submenu while the final notice is shown, then unlocks
            ' and raises Closed.
            For Each o As Control In Disp.Controls
                If o.Tag Is Nothing OrElse o.Tag.ToString <> "submenu" Then
                    o.Enabled = False
                End If
            Next

            smv.ShowDialog("", False, Nothing)
            enableEx()
            RaiseEvent Closed()
        End If
    End Sub

    Private Sub shs(ByVal mh As Integer) Handles fScene.SceneSelected
    End Sub

    Private Sub gib(ByVal ico As String, ByRef img As Bitmap) Handles fScene.ImageRequested
    End Sub

    Private Sub fItem_BackRequested() Handles fItem.BackRequested
        Call mainView()
    End Sub

    Private Sub fMenu_CancelRequested() Handles fMenu.CancelRequested
        Call mainView()
    End Sub

#End Region
End Class
