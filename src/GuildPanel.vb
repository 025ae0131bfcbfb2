''' <summary>
''' Lets the player spend experience on six guidance rows of one guild record, preview the outcome,
''' then commit or revert it. LoadGuild must run first: it fetches _skills through FindGuild, passes
''' _skills(0) to _skills(5) and _skills.ThirdValue to the ys of the working Counters, then draws
''' the screen and the cost message. A row button click passes (_levels(n).yr + 1) * 2 to
''' _experience.yq and 1 to that row's yp, sets _changed and redraws. ReDrawMsgCheck then enables
''' execution only when something changed and Finance.gcu covers the action cost. ExecuteGuidance
''' pays that cost and writes the Counter values into _skills, while cInit reloads them from _skills
''' and clears _changed.
''' </summary>
Public Class GuildPanel
    Inherits ScreenPanel

    Private _actionType As TextCatalog.ActionType
    Private _pageIcons As ArrayList
    Private _messageBox As PictureBox
    Private Const MessageWidth As Integer = 800
    Private Const MessageLeft As Integer = 240
    Private Const MessageTop As Integer = 630
    Private Const RowHeight As Integer = 80
    Private ControlX As Integer = 0
    Private ControlY As Integer = 0
    Private IctlY As Integer = 0
    Private LctlY As Integer = 0
    Private Const GridColumns As Integer = 3
    Private Const GridRows As Integer = 4
    Private Const ButtonTop As Integer = 120
    Private Const ButtonGap As Integer = 20
    Private Const LabelWidth As Integer = 180
    Private Const ButtonWidth As Integer = 120
    Private Const ButtonMargin As Integer = 20
    Private Const PanelWidth As Integer = 250
    '確認フェーズ用
    Private _skills As SkillSet
    ''' <summary>
    ''' _levels and _buttons are declared with upper bound 5, so each holds six entries, one per row
    ''' 0 to 5; the fixed 0 To 5 loops and the loops over _buttons.Count rely on these sizes
    ''' matching.
    ''' </summary>
    Private _levels(5) As Counter
    Private _buttons(5) As PictureBox
    Private _experience As Counter
    ''' <summary>
    ''' Set only by an accepted row click and cleared by LoadGuild and cInit; ReDrawMsgCheck keeps
    ''' the execute button disabled while it is False.
    ''' </summary>
    Private _changed As Boolean
    Private WithEvents cInit As PictureBox

    Private Sub DrawScreen()
        '余計な装飾を消す
        Dim Msg(4) As String

        Dim smlX As Integer
        Dim smlY As Integer
        Dim smlW As Integer
        Dim smlH As Integer
        Dim fmlY As Integer
        Dim lrgX As Integer
        Dim ctlY As Integer
        smlX = 0
        smlY = 0
        smlW = 600
        ' smlH becomes (1280 - 600) \ 2 = 340, the left edge that centres the 600-wide title bar
        ' in a width of 1280.
        smlH = 1280 - smlW
        smlH = smlH \ 2
        fmlY = 60


        Using bm As Graphics = RenderBackground(True, 0)

            '船名
            smlX = 120
            lrgX = 750
            GraphicsHelper.xa(bm, SceneRenderer.Images.GetBitmap(""), smlH, fmlY, smlW, 50, 20, 20)
            SceneRenderer.Guilds.ActionTypeText(_actionType)
            Dim ship As CharacterRecord = SceneRenderer.Cities.FindCharacter(_skills.FirstValue)
            GraphicsHelper.DrawOutlinedText(bm, ship.Name & "へ指南", Fonts.Meiryo18Bold, 1, smlH, fmlY, smlW, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

            '経験値
            GraphicsHelper.xa(bm, SceneRenderer.Images.GetBitmap(""), smlX + lrgX + 160 + 0, fmlY, 160, 50, 20, 20)
            ' The experience box sits at x = 120 + 750 + 160 = 1030, the same column as each row's
            ' cost box below it.
            SceneRenderer.DrawIcon(bm, "exp", smlX + lrgX + 160 + 20 + 0, fmlY + 10, 30)
            GraphicsHelper.DrawOutlinedText(bm, _experience.yr, Fonts.Meiryo16, 1, smlX + lrgX + 160 + 20 + 30, fmlY, 120, 50, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)

            '秘書達の指南項目達
            smlY = 120

            Dim sMsg(5) As String
            sMsg(0) = "確率で、ギルド影響力と最大ギルド影響力アップ"
            sMsg(1) = "ギルド影響力が増えます"
            sMsg(2) = "レベルが上がりやすくなります"
            sMsg(3) = "レベルアップ時、最大ギルド影響力アップ"
            sMsg(4) = "商品の生産数アップ"
            sMsg(5) = "レベルアップ時、確率で経験値アップ"

            For ctlY = 0 To 5
                GraphicsHelper.xa(bm, SceneRenderer.Images.GetBitmap(""), smlX, smlY + ctlY * RowHeight, lrgX, 50, 20, 20)
                SceneRenderer.DrawIcon(bm, "ss" & ctlY, smlX + 20, smlY + ctlY * RowHeight + 10, 30)
                GraphicsHelper.DrawOutlinedText(bm, SceneRenderer.Guilds.AbilityText(ctlY), Fonts.Meiryo16, 1, smlX + 120 - 70, smlY + ctlY * RowHeight, 120, 50, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)

                For n As Integer = 0 To 9
                    Dim sName As String
                    sName = "star50"
                    ' Star n is drawn as "star50" only when _levels(ctlY).yr is at least n + 1, so
                    ' a yr of 3 shows three "star50" icons and seven "star50b".
                    If _levels(ctlY).yr < n + 1 Then sName &= "b"
                    SceneRenderer.DrawIcon(bm, sName, smlX + 120 + 10 + n * 60, smlY + ctlY * RowHeight, 50)
                Next

                GraphicsHelper.FillTranslucent(bm, New Point(smlX + 120 - 70, smlY + ctlY * RowHeight + 55), New Size(500, 20), Color.Black, 50)
                GraphicsHelper.wx(bm, sMsg(ctlY), Fonts.Meiryo12, New RectangleF(smlX + 120 - 70, smlY + ctlY * RowHeight + 55 + 1, 600, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                '値段
                GraphicsHelper.xa(bm, SceneRenderer.Images.GetBitmap(""), smlX + lrgX + 160, smlY + ctlY * RowHeight, 160, 50, 20, 20)
                SceneRenderer.DrawIcon(bm, "exp", smlX + lrgX + 160 + 20, smlY + ctlY * RowHeight + 10, 30)
                ' The shown cost matches what GuidanceButton_MouseClick charges: a yr of 0 costs 2
                ' and a yr of 9 costs 20.
                GraphicsHelper.DrawOutlinedText(bm, ((_levels(ctlY).yr + 1) * 2) & "消費", Fonts.Meiryo16, 1, smlX + lrgX + 160 + 50, smlY + ctlY * RowHeight + 2, 120, 50, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)

            Next

            SceneRenderer.DrawStatusBar(bm)

        End Using

        'ボタン
        Dim Lmt As Integer
        Dim btMsg As String
        For m As Integer = 0 To _buttons.Count - 1
            Lmt = (_levels(m).yr + 1) * 2
            btMsg = "button"
            ' The "buttonf" image uses the same test as GuidanceButton_MouseClick and
            ' ReDrawMsgCheck, so all three must change together or the button's look and its
            ' behaviour drift apart.
            If _experience.yr < (_levels(m).yr + 1) * 2 OrElse _levels(m).yr >= 10 Then
                btMsg &= "f"
            End If
            With _buttons(m)
                Using gg As Graphics = Graphics.FromImage(.Image)
                    ' Copies the part of the panel's Image that lies under the button into the
                    ' button's own bitmap before drawing the face, so the button shows the freshly
                    ' rendered background.
                    gg.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                    SceneRenderer.DrawIconSized(gg, btMsg, 0, 0, 120, 50)
                    GraphicsHelper.DrawOutlinedText(gg, "指南する", Fonts.Meiryo16Bold, 1, 0, 0, .Width, .Height, Color.Black, Color.Pink, StringAlignment.Center, StringAlignment.Center)
                End Using
                .Refresh()
            End With

        Next


        RefreshButtons()

        ' Msg holds only Nothing entries, which VB string comparison treats as equal to "", so
        ' this paints an empty message frame; ReDrawMsgCheck writes the text afterwards.
        ShowMessage(Msg)

    End Sub

    ''' <summary>
    ''' The background slice at (240, 630), sized 800 by 80, is repainted first so earlier text is
    ''' wiped; line n is drawn at y = 10 + n * 20, putting lines(2) at y 50.
    ''' </summary>
    Private Sub ShowMessage(lines As String())

        Using Graphics As Graphics = System.Drawing.Graphics.FromImage(_messageBox.Image)

            'グラフィック
            Graphics.DrawImage(Image, 0, 0, New Rectangle(MessageLeft, MessageTop, MessageWidth, RowHeight), GraphicsUnit.Pixel)

            'msg
            GraphicsHelper.xa(Graphics, SceneRenderer.Images.GetBitmap(""), 0, 0, MessageWidth, RowHeight, 20, 20)
            For n As Integer = 0 To lines.Count - 1
                If lines(n) <> "" Then
                    GraphicsHelper.wx(Graphics, lines(n), Fonts.Meiryo14Regular, New RectangleF(25, 10 + n * 20, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                End If

            Next n
        End Using

        '再描画
        _messageBox.Refresh()

    End Sub


    Private Sub GuidanceButton_MouseClick(sender As Object, e As MouseEventArgs)

        ' Tag was set to the row number 0 to 5 in New, so it indexes _levels directly; with a yr
        ' of 4 the click needs 10 and is ignored if _experience.yr is below that or if yr is
        ' already 10.
        Dim n As Integer = CType(sender, PictureBox).Tag
        Dim gldNeed As Integer
        gldNeed = ((_levels(n).yr + 1) * 2)
        If _experience.yr >= gldNeed AndAlso _levels(n).yr < 10 Then
            _experience.yq(gldNeed)
            _levels(n).yp(1)
            _changed = True
            ' DrawScreen rebuilds the stars, costs and button images, and ReDrawMsgCheck must
            ' follow because DrawScreen leaves the message box empty.
            Me.DrawScreen()
            Me.ReDrawMsgCheck()
        End If
    End Sub

    Private Sub ReDrawMsgCheck()
        Dim okEnble As Boolean = False
        Dim Msg(5) As String

        Dim kakuninEnd As Boolean = False

        Dim s As CharacterRecord = SceneRenderer.Cities.FindCharacter(_skills.FirstValue)
        ' The cost depends only on the action type and the character's EighthAttribute and
        ' SeventhAttribute, not on how many rows were bought.
        Dim HoutekiMana As Integer = SceneRenderer.Finance.ComputeActionCost(_actionType, s.EighthAttribute, s.SeventhAttribute, 0, 0)
        Msg(0) = "消費マナ" & HoutekiMana

        ' Execution is offered only when gcu covers the cost and a change was made. When gcu is
        ' short, the shortfall is appended: a cost of 12 with gcu 5 shows (不足7). With enough gcu
        ' but no change, only the cost is shown and the button stays off.
        If SceneRenderer.Finance.gcu >= HoutekiMana AndAlso _changed Then

            okEnble = True


            Dim enable As Boolean = False
            Dim NeedParamp As Integer
            For n As Integer = 0 To _buttons.Count - 1
                NeedParamp = (_levels(n).yr + 1) * 2
                ' Looks for any row that can still be bought; if none remains, kakuninEnd leads to
                ' CenterCursorOnExecute.
                If _experience.yr >= NeedParamp AndAlso _levels(n).yr < 10 Then
                    enable = True
                    Exit For
                End If
            Next n

            If enable = False Then
                kakuninEnd = True
            End If

        ElseIf HoutekiMana > SceneRenderer.Finance.gcu Then
            Msg(0) &= " (不足" & HoutekiMana - SceneRenderer.Finance.gcu & ")"
        End If
        ShowMessage(Msg)

        'OK
        Me.ExecuteButton.fxo = okEnble

        If okEnble Then
            If kakuninEnd Then
                CenterCursorOnExecute()
            End If
        End If

    End Sub

    Private Sub ExecuteGuidance() Handles MyBase.ExecuteRequested
        'OK
        '指南実行

        Dim ship As CharacterRecord = SceneRenderer.Cities.FindCharacter(_skills.FirstValue)
        ' The cost is computed again here because gcu can change between the message check and the
        ' execute request; if gcu is short, nothing is written back and HideAndConfirm is not
        ' called.
        Dim HoutekiMana As Integer = SceneRenderer.Finance.ComputeActionCost(_actionType, ship.EighthAttribute, ship.SeventhAttribute, 0, 0)

        SceneRenderer.Rooms.PlayByName("other")

        If SceneRenderer.Finance.gcu >= HoutekiMana Then
            SceneRenderer.Finance.UseEnergy(HoutekiMana)

            ' Writing back before HideAndConfirm puts the committed values in _skills, so a later
            ' cInit click restores these values, not the earlier ones.
            _skills.ThirdValue = _experience.yr
            For n As Integer = 0 To _levels.Count - 1
                _skills(n) = _levels(n).yr

            Next
            HideAndConfirm()

        End If

    End Sub


    Private Sub cInit_MouseClick(sender As Object, e As MouseEventArgs) Handles cInit.MouseClick
        '前に戻る

        For n As Integer = 0 To 5
            ' _skills still holds the values from LoadGuild or the last ExecuteGuidance, so this
            ' discards every unpaid click.
            _levels(n).ys(_skills(n))
        Next
        _experience.ys(_skills.ThirdValue)
        _changed = False
        Me.DrawScreen()
        Me.ReDrawMsgCheck()

    End Sub

    '初期化
    Public Sub LoadGuild(ByVal tPlayer As TextCatalog.ActionType, ByVal newWno As Integer)

        ' Must run before any redraw or click handler, since DrawScreen and ReDrawMsgCheck read
        ' _skills.FirstValue to find the character.
        _actionType = tPlayer

        ControlX = 0
        ControlY = 0
        IctlY = 0
        LctlY = 0

        _skills = SceneRenderer.Progress.FindGuild(newWno, True)

        _changed = False

        For n As Integer = 0 To 5
            _levels(n).ys(_skills(n))

        Next

        _experience.ys(_skills.ThirdValue)

        '画面を作る
        ImageName = SceneRenderer.GetCityImageName()

        'Grid
        ResetScreen()
        Me.DrawScreen()

        AppState.aqg()
        Me.ReDrawMsgCheck()

        'initボタンを仮描画
        With cInit
            ' cInit is drawn last so that it copies the background Image as rendered for this
            ' guild.
            Using bm As Graphics = System.Drawing.Graphics.FromImage(cInit.Image)
                bm.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)

                bm.DrawImage(SceneRenderer.Images.GetBitmap(""), 0, 0, New Rectangle(0, 0, 120, 50), GraphicsUnit.Pixel)
                GraphicsHelper.DrawOutlinedText(bm, "元に戻す", Fonts.Meiryo14Regular, 1, 0, 0, .Width, .Height, Color.Black, Color.Blue, StringAlignment.Center, StringAlignment.Center)

            End Using
            .Refresh()
        End With

    End Sub

    Public Sub New(ptr As PictureBox)

        MyBase.New(ptr, "", "")
        _keyEnabled = False
        ExecuteButton.Visible = True
        _messageBox = New PictureBox
        With _messageBox
            .Location = New Point(MessageLeft, MessageTop)
            Dim caW As Bitmap = GraphicsHelper.vi(MessageWidth, RowHeight)
            .Image = caW
            .Size = caW.Size
            .Visible = True
        End With
        Controls.Add(_messageBox)
        For n As Integer = 0 To _buttons.Count - 1
            _buttons(n) = New PictureBox
            With _buttons(n)
                ' x 890 equals smlX + lrgX + 20 in DrawScreen, and y 120 + n * 80 equals that
                ' row's top, so each button sits between its row bar and its cost box.
                .Location = New Point(890, ButtonTop + n * RowHeight)
                Dim caW2 As Bitmap = GraphicsHelper.vi(ButtonWidth, 50)
                .Image = caW2
                .Size = caW2.Size
                .Tag = n
            End With
            AddHandler _buttons(n).MouseClick, AddressOf Me.GuidanceButton_MouseClick
            Controls.Add(_buttons(n))
        Next
        For n As Integer = 0 To _levels.Count - 1

            ' Each row gets its own Counter here, so they exist before LoadGuild calls ys on them.
            _levels(n) = New Counter("体験版　王国裏街道の宿場街", 0, "")

        Next
        _experience = New Counter("体験版　王国裏街道の宿場街", 0, "")

        '初期化
        cInit = New PictureBox
        With cInit
            ' y = 630 - 50 = 580 puts the 50-high button directly above the message box at
            ' MessageTop 630.
            .Location = New Point(20, 630 - 50)
            Dim caW3 As Bitmap = GraphicsHelper.vi(ButtonWidth, 50)
            .Image = caW3
            .Size = caW3.Size
            .Visible = True
        End With
        Controls.Add(cInit)
    End Sub

End Class
