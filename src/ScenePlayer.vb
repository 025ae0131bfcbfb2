' Plays a scene as a run of captioned levels drawn full-screen on its own PictureBox, waiting for
' a click or Enter between captions. ShowScene reads the scene's levels through
' SceneRenderer.Calendar and treats some labels as background commands. For every other level it
' draws the background, a translucent panel, an optional portrait with a name, the caption and a
' prompt. It then pumps messages until kekkacyoufug is cleared. Mouse presses and HandleKey clear
' that flag, and Skip also sets kz_MouseDown so the level loop stops after the current wait.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Public Class ScenePlayer

    Public Delegate Sub SceneSelectedHandler(ByVal SceneID As Integer)
    Public Delegate Sub StartedHandler()
    Public Delegate Sub FinishedHandler()
    Public Delegate Sub ImageRequestHandler(ByVal cmd As String, ByRef bm As Bitmap)
    Public Delegate Sub SkippedHandler()

    Public Event SceneSelected As SceneSelectedHandler

    Private Const lp_temp_Margin_Left As Integer = 4
    Private Const lp_temp_Margin_Top As Integer = 2
    Private Const lp_temp_Offset_Left As Integer = 16
    Private Const lp_temp_Offset_Top As Integer = 8

    WithEvents Disp As PictureBox

    ''''''''''''''''''''''''''''''''''''''
    'スキップ用イベント
    Public Event Skipped As SkippedHandler

    Public Event Started As StartedHandler

    Public Event Finished As FinishedHandler

    '画像の取得要求
    Public Event ImageRequested As ImageRequestHandler

    ''''''''''''''''''''''''''''''''''''''

    '表示中のシーン
    Private KekkaSS_SceneID As Integer

    '継続フラグ
    Private kekkacyoufug As Boolean

    Private KekkaSS_title_Rect As Rectangle 'タイトル枠
    ''' <summary>
    ''' Relative to KekkaSS_title_Rect, as is KekkaSS_text_Rect, so the panel origin positions the
    ''' portrait and caption.
    ''' </summary>
    Private KekkaSS_titleimg_Rect As Rectangle '立ち絵枠
    Private KekkaSS_text_Rect As Rectangle 'タイトル文字枠
    Private KekkaSS_Font As Font

    Const ckyLeft As Integer = 0
    Const ckyTop As Integer = 520

    ''' <summary>
    ''' Set by Skip and checked after each level to leave the level loop; ShowScene resets it at the
    ''' start.
    ''' </summary>
    Private kz_MouseDown As Boolean
    ''' <summary>
    ''' Selects the background source: False draws the named bitmap, True draws kekkatitleimg as
    ''' filled by ImageRequested.
    ''' </summary>
    Private pkz_MouseDown As Boolean

    'タイトルで表示するイメージ
    Private kekkatitleimg As Bitmap


    <DllImport("USER32.DLL")>
    Private Shared Sub mouse_event(ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer)

    End Sub

    ''' <summary>
    ''' Clearing kekkacyoufug ends the current caption wait, and kz_MouseDown makes ShowScene leave
    ''' the level loop right after, so the remaining levels are not shown.
    ''' </summary>
    Public Sub Skip()

        kz_MouseDown = True
        kekkacyoufug = False

    End Sub

    '背景表示
    Private Sub KekkaTitleImage(ByRef g As Graphics, ByVal cmd As String)

        If pkz_MouseDown = False Then
            g.DrawImage(SceneRenderer.Images.GetBitmap(cmd), 0, 0, New Rectangle(0, 0, Disp.Width, Disp.Height), GraphicsUnit.Pixel)
        Else
            g.DrawImage(kekkatitleimg, 0, 0, New Rectangle(0, 0, Disp.Width, Disp.Height), GraphicsUnit.Pixel)
        End If


    End Sub

    Private Sub KekkaTitle_Win(ByRef g As Graphics)

        GraphicsHelper.FillTranslucent(g, KekkaSS_title_Rect.Location, KekkaSS_title_Rect.Size, Color.Black, 50)

    End Sub

    '立ち絵と名前の表示
    Private Sub KekkaHyoujiTitle_SKimage(ByRef g As Graphics, ByVal zkID As Integer)

        ' Index 0 means no portrait or name. With the default rects, the 150x150 portrait is taken
        ' from its bitmap's top-left and drawn at (4, 524), and the name goes in a 150x30 box
        ' beneath it at y 674.
        If zkID > 0 Then
            g.DrawImage(SceneRenderer.Images.GetBitmap(SceneRenderer.Calendar.GetNoteById(zkID)), KekkaSS_title_Rect.Left + KekkaSS_titleimg_Rect.Left,
                        KekkaSS_title_Rect.Top + KekkaSS_titleimg_Rect.Top,
                        New Rectangle(0, 0, KekkaSS_titleimg_Rect.Width, KekkaSS_titleimg_Rect.Height), GraphicsUnit.Pixel)

            'タイトル
            GraphicsHelper.DrawOutlinedText(g, SceneRenderer.Calendar.GetNameById(zkID), KekkaSS_Font, 1, KekkaSS_title_Rect.Left + KekkaSS_titleimg_Rect.Left,
               KekkaSS_title_Rect.Top + KekkaSS_titleimg_Rect.Top + KekkaSS_titleimg_Rect.Height, KekkaSS_titleimg_Rect.Width, 30, Color.White, Color.Black,
               StringAlignment.Center, StringAlignment.Center)
        End If

    End Sub

    'タイトル文字表示
    Private Sub KekkaHyoujiTitle_Moji(ByRef g As Graphics, ByVal mj As String)

        'タイトルテキスト
        GraphicsHelpers.DrawTextLines(g, mj, KekkaSS_Font, KekkaSS_title_Select_Rect(KekkaSS_text_Rect), Color.White, StringAlignment.Near, True)

        'クリックC
        GraphicsHelpers.DrawTextLines(g, "Click or Press Enter Key", Fonts.Meiryo12, New RectangleF(0, KekkaSS_title_Rect.Top + 170, 1260, 20), Color.White, StringAlignment.Far, True)

    End Sub

    ''' <summary>
    ''' Moves only the panel origin; the portrait, name and caption follow because their rects are
    ''' relative to it, while the click prompt keeps x 0 and follows only in y.
    ''' </summary>
    Private Sub set_kekkatitle_size(ByVal x As Integer, ByVal y As Integer)

        KekkaSS_title_Rect.Location = New Point(x, y)

    End Sub


    ''' <summary>
    ''' Offsets rect by the panel origin, so the default text rect (180, 55) becomes (180, 575) when
    ''' the panel is at y 520; the result is returned by assigning to the function name.
    ''' </summary>
    Private Function KekkaSS_title_Select_Rect(ByVal rect As Rectangle) As Rectangle

        KekkaSS_title_Select_Rect = New Rectangle(KekkaSS_title_Rect.Left + rect.Left, KekkaSS_title_Rect.Top + rect.Top, rect.Width, rect.Height)

    End Function

    Public Sub ShowScene(ByVal cmd2 As Integer)

        'スキップ
        RaiseEvent Skipped()

        ' Cleared so that a Skip or getimage from a previous scene does not affect this one.
        kz_MouseDown = False
        pkz_MouseDown = False
        KekkaSS_SceneID = cmd2

        Using g As Graphics = Graphics.FromImage(Me.Disp.Image)
            ' The first background is the scene's GetTextById value, the same name that an
            ' "image/init" label restores.
            g.DrawImage(SceneRenderer.Images.GetBitmap(SceneRenderer.Calendar.GetTextById(cmd2)), 0, 0, New Rectangle(0, 0, Disp.Width, Disp.Height), GraphicsUnit.Pixel)
        End Using

        Disp.Refresh()
        Disp.Visible = True
        Disp.Enabled = True

        '全面に描画
        Disp.BringToFront()
        ' Focus lets Disp receive KeyDown, so Enter can advance the captions.
        Disp.Focus()

        Using g As Graphics = Graphics.FromImage(Disp.Image)

            ' Levels are numbered from 1; a scene with zero levels skips the loop and goes
            ' straight to hiding and SceneSelected.
            Dim bfor As Integer = SceneRenderer.Calendar.CountLevels(cmd2)
            Dim bmd2 As String = SceneRenderer.Calendar.GetTextById(cmd2)
            Dim kq As LevelRecord

            For synm As Integer = 1 To bfor

                ' Set before every level, but non-display levels never wait on it, so it matters
                ' only for captions that are shown.
                kekkacyoufug = True

                kq = SceneRenderer.Calendar.FindLevel(KekkaSS_SceneID, synm)
                With kq
                    Dim hyouji As Boolean = True
                    ' Only Index 0 labels containing "/" are commands: "image/bg01" sets bmd2 to
                    ' "bg01", and "getimage/x" requests a bitmap. Any other prefix, such as
                    ' "note/x", falls through and is shown as caption text.
                    If .Index = 0 AndAlso .Label.IndexOf("/") >= 0 Then
                        Dim spritename() As String = .Label.Split(CChar("/"))

                        Select Case spritename(0)
                            Case "image"
                                '表示中の立ち絵を変更
                                hyouji = False
                                pkz_MouseDown = False
                                If spritename(1) = "init" Then
                                    bmd2 = SceneRenderer.Calendar.GetTextById(cmd2)
                                Else
                                    bmd2 = spritename(1)
                                End If

                            Case "getimage"
                                '表示する画像を取得
                                pkz_MouseDown = True
                                hyouji = False
                                ' The handler receives kekkatitleimg by reference and may replace
                                ' it; later captions draw it until an image command switches back.
                                RaiseEvent ImageRequested(spritename(1), kekkatitleimg)
                        End Select
                    End If

                    If hyouji Then  '表示テキスト
                        ' Draw order matters: background first, then the panel, the portrait and
                        ' name, and the text on top.
                        KekkaTitleImage(g, bmd2)
                        KekkaTitle_Win(g)
                        KekkaHyoujiTitle_SKimage(g, kq.Index)
                        KekkaHyoujiTitle_Moji(g, kq.Label)
                        Disp.Refresh()

                        ' Polls every 10 ms; a click or Enter clears kekkacyoufug through the
                        ' handlers run by DoEvents.
                        Do
                            'クリック待ち
                            Application.DoEvents()
                            Threading.Thread.Sleep(10)

                        Loop While kekkacyoufug = True
                    End If
                End With

                ' Checked only after a level finishes, so a Skip during a caption wait stops the
                ' loop once that wait ends.
                If kz_MouseDown Then
                    Exit For
                End If
            Next

        End Using

        Disp.Visible = False

        ' Raised with the played scene ID even when Skip cut the scene short.
        RaiseEvent SceneSelected(KekkaSS_SceneID)

    End Sub

    Public Sub OnPreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)

    End Sub

    Public Sub HandleKey(e As KeyEventArgs)

        ' Every key is marked handled and suppressed, but only Enter advances the caption.
        e.Handled = True
        e.SuppressKeyPress = True

        If e.KeyCode = Keys.Enter Then
            kekkacyoufug = False
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Public Sub New(ByVal bsc As PictureBox)

        kz_MouseDown = False
        pkz_MouseDown = False

        'ウィンドウ作成と登録
        Dim bm As Bitmap = GraphicsHelper.vi(bsc.Width, bsc.Height)

        'タイトル表示用
        kekkatitleimg = GraphicsHelper.vi(bsc.Width, bsc.Height)

        ' Disp covers bsc from (0, 0) at bsc's size; the panel geometry below is fixed and does
        ' not depend on that size.
        Disp = New PictureBox

        With Disp
            .Location = New Point(0, 0)
            .Size = New Size(bm.Width, bm.Height)
            .Image = bm
            .Visible = False
        End With

        bsc.Controls.Add(Disp)

        'タイトル用のフォント
        KekkaSS_Font = Fonts.Meiryo14BoldAlt

        'タイトル枠
        KekkaSS_title_Rect = New Rectangle(0, ckyTop, 1280, 200)
        '立ち絵表示用枠サイズ(空白部分含む)
        KekkaSS_titleimg_Rect = New Rectangle(4, 4, 150, 150)

        'タイトル文字枠
        KekkaSS_text_Rect = New Rectangle(180, 55, 1080, 30)
    End Sub

    'クリック
    Private Sub KokkaKeyDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Disp.MouseDown
        ' Any mouse button press ends the current caption wait but does not stop the scene.
        kekkacyoufug = False
    End Sub

    Private Sub _KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Disp.KeyDown
        HandleKey(e)
    End Sub

End Class
