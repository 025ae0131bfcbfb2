' Hosts the game window. On Load it restores or defaults the settings from setting.xml, then runs
' loading steps that are reported on the TitleScreen, each one only while lbOK stays True, and
' finally creates the TavernScreen. The title screen and the main screen talk through events: the
' title's two choices hand control to TavernScreen, its Closed event brings the title back, and
' volume changes are written both to the settings store and to SceneRenderer.Rooms. On close, the
' window position is saved and the sound library started in Load is ended.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '画面設定
    Private WithEvents fTitle As TitleScreen
    ''' <summary>
    ''' Stays Nothing when a loading step fails, which is why FormClosing tests it before use.
    ''' </summary>
    Private WithEvents cMain As TavernScreen

    'メインフォームロード
    Private Sub cSub_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '画面サイズ指定
        Me.ClientSize = New System.Drawing.Size(1280, 720)

        SceneRenderer.MainForm = Me
        Application.AddMessageFilter(New ClickFilter)

        'STパラメータ初期化

        SoundToolsNative.STInit(Me.Handle, 0)

        'タイトル
        Me.Text = "体験版　王国裏街道の宿場街 " & ProgramVersion.VersionText(False, True)

        Me.ImeMode = System.Windows.Forms.ImeMode.Off

        '設定ファイル
        SceneRenderer.Staff = New SettingsStore
        ' When Load succeeds, the window position comes from the file. Otherwise the defaults
        ' below exist only in memory until FormClosed calls Save.
        If SceneRenderer.Staff.Load(System.Windows.Forms.Application.StartupPath & "\setting.xml") = True Then
            '設定ファイル読み込み
            Me.Left = SceneRenderer.Staff("left")
            Me.Top = SceneRenderer.Staff("top")
        Else
            '設定ファイル作成
            With SceneRenderer.Staff
                ' Position is stored as text here, while the volumes and flags are numbers or
                ' booleans. Both volumes start at 50.
                .Item("left") = "100"
                .Item("top") = "100"
                .Item("bgm") = 50
                .Item("se") = 50
                .Item("autosave") = True
                .Item("autosaveswitch") = 0
                .Item("savelist") = 0
            End With
        End If

        ' Once a step sets this to False, every later step is skipped and the form closes with the
        ' missing-file message.
        Dim lbOK As Boolean = True

        ' Created first so that each loading step below can be reported on it. It receives the
        ' stored bgm and se values.
        fTitle = New TitleScreen(Me, False, True, SceneRenderer.Staff("bgm"), SceneRenderer.Staff("se"), Color.White, Color.Gold)

        'ゲームデータ読み込み
        If lbOK = True Then
            fTitle.AddLoadingStep("ゲームデータ読み込み")
            SceneRenderer.Cities.dvv("体験版　王国裏街道の宿場街")
        End If

        '画像データ取得
        If lbOK = True Then
            fTitle.AddLoadingStep("画像データ読み込み")
            lbOK = New ImageLoader().LoadImages()
        End If

        'サウンド初期化
        If lbOK = True Then
            fTitle.AddLoadingStep("サウンドデータ読み込み")
            lbOK = New SoundLoader().LoadSounds()
            ' Copied into Rooms only after the sounds are loaded. The two volume handlers below
            ' keep these values in step with the settings.
            SceneRenderer.Rooms.fso = SceneRenderer.Staff("bgm")
            SceneRenderer.Rooms.fsn = SceneRenderer.Staff("se")
        End If

        '各画面作成
        If lbOK = True Then
            fTitle.AddLoadingStep("画面構築")
            SceneRenderer.Buildings.fey()
            TextLoader.LoadTexts()

            fTitle.AppendToLoadingStep("メイン画面")
            ' Built only after the images, sounds and texts are loaded.
            cMain = New TavernScreen(Me)

        End If

        ' Colour depth is tested only after loading, so on a screen that is not 32-bit everything
        ' is loaded and then the form closes.
        If lbOK = True AndAlso System.Windows.Forms.Screen.PrimaryScreen.BitsPerPixel = 32 Then

            SceneRenderer.Rooms.PlayByName("city")

            'フェード開始
            fTitle.FadeIn()

        Else
            ' When both checks fail, the colour-depth message is the one shown.
            If System.Windows.Forms.Screen.PrimaryScreen.BitsPerPixel <> 32 Then

                MsgBox("画面の色が32bitでないため、アプリケーションを終了します")

            Else

                MsgBox("ファイルがないため、アプリケーションを終了します")
            End If
            ' Closing from Load still raises FormClosing and FormClosed, so the settings are saved
            ' and STEnd runs even after a failed start.
            Me.Close()

        End If

    End Sub

    '閉じる時
    Private Sub cSub_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Covers the case where Load closed the form before TavernScreen was created.
        If cMain IsNot Nothing Then
            cMain.ReloadPanels()
        End If
    End Sub

    'フォームクローズ後
    Private Sub cSub_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'ライブラリ終了
        Fonts.tz()

        '設定ファイル保存
        SceneRenderer.Staff("left") = Me.Left
        ' Written back before Save so that the next Load restores the same position.
        SceneRenderer.Staff("top") = Me.Top
        SceneRenderer.Staff.Save()

        'STパラメータ終了
        SoundToolsNative.STEnd()

    End Sub

    'フェード開始フラグ

    Private Sub fTitle_ShowDisplay() Handles fTitle.NewGameChosen
        ' Both title events are forwarded to TavernScreen and rely on cMain having been created in
        ' Load.
        cMain.ShowDisplay()
    End Sub

    Private Sub fTitle_ShowTitle() Handles fTitle.ContinueChosen
        cMain.ShowTitle()
    End Sub

    ''' <summary>
    ''' The main screen's Closed (タイトルへ in the save list, the bankrupt inn's タイトルへ戻る, the
    ''' trial's last day in TavernScreen.updateMes): the game ends and the title comes back.
    ''' </summary>
    Private Sub cMain_Closed() Handles cMain.Closed
        ' Passes the current volumes, which may have changed since the title was built, before the
        ' title is shown again.
        fTitle.SetVolumes(SceneRenderer.Staff("bgm"), SceneRenderer.Staff("se"))
        fTitle.Visible = True
        fTitle.BringToFront()
        fTitle.FadeIn()
    End Sub

    Private Sub fTitle_BgmVolumeChanged(ByVal xiValue As Integer) Handles fTitle.BgmVolumeChanged
        ' Updates both the stored setting, saved on close, and the live value in Rooms. The se
        ' handler below does the same.
        SceneRenderer.Staff("bgm") = xiValue
        SceneRenderer.Rooms.fso = xiValue
    End Sub

    Private Sub fTitle_SeVolumeChanged(ByVal xiValue As Integer) Handles fTitle.SeVolumeChanged
        SceneRenderer.Staff("se") = xiValue
        SceneRenderer.Rooms.fsn = xiValue
    End Sub

    'キーダウン
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'ゲーム内
        cMain.HandleKeyDown(sender, e)
    End Sub

End Class
