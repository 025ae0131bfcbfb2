''' <summary>
''' タイトル画面. While MainForm loads, AddLoadingStep shows each loading step and
''' AppendToLoadingStep the part of it under way; FadeIn fades the title in and then offers the
''' menu: new game (NewGameChosen), continue (ContinueChosen), and the BGM and SE volumes
''' (BgmVolumeChanged, SeVolumeChanged with the new value, 0 to 100 in steps of 10).
''' </summary>
Public Class TitleScreen
    Inherits PictureBox

    Public Event NewGameChosen()
    Public Event ContinueChosen()
    Public Event BgmVolumeChanged(ByVal value As Integer)
    Public Event SeVolumeChanged(ByVal value As Integer)

    Private Const VolumeStep As Integer = 10
    Private ReadOnly _skipFade As Boolean
    Private ReadOnly _showSteps As Boolean
    Private ReadOnly _textColor As Color
    Private ReadOnly _choiceColor As Color
    Private _bgm As Integer
    Private _se As Integer
    Private ReadOnly _steps As New List(Of String)
    Private _fade As Integer = 255
    Private WithEvents _fadeTimer As New Timer With {.Interval = 30}
    Private ReadOnly _menu As New List(Of Label)

    Public Sub New(ByVal form As Form, ByVal skipFade As Boolean, ByVal showSteps As Boolean, ByVal bgm As Integer, ByVal se As Integer, ByVal textColor As Color, ByVal choiceColor As Color)
        _skipFade = skipFade
        _showSteps = showSteps
        _bgm = bgm
        _se = se
        _textColor = textColor
        _choiceColor = choiceColor
        Location = New Point(0, 0)
        Size = form.ClientSize
        BackColor = Color.Black
        form.Controls.Add(Me)
        BringToFront()
        For Each caption As String In {"はじめから", "つづきから", "", ""}
            Dim item As New Label With {.AutoSize = False, .Size = New Size(360, 40), .Font = Fonts.Meiryo18, .ForeColor = textColor,
                .BackColor = Color.Black, .TextAlign = ContentAlignment.MiddleCenter, .Visible = False, .Text = caption}
            item.Location = New Point((Width - item.Width) \ 2, 420 + _menu.Count * 50)
            AddHandler item.MouseEnter, Sub(s, e) CType(s, Label).ForeColor = _choiceColor
            AddHandler item.MouseLeave, Sub(s, e) CType(s, Label).ForeColor = _textColor
            AddHandler item.MouseClick, AddressOf MenuClick
            _menu.Add(item)
            Controls.Add(item)
        Next
        ShowVolumes()
        Redraw()
    End Sub

    ''' <summary>Shows a new loading step.</summary>
    Public Sub AddLoadingStep(ByVal text As String)
        _steps.Add(text)
        Redraw()
    End Sub

    ''' <summary>Shows the part of the current step that is under way.</summary>
    Public Sub AppendToLoadingStep(ByVal text As String)
        If _steps.Count = 0 Then _steps.Add("")
        _steps(_steps.Count - 1) &= "　" & text
        Redraw()
    End Sub

    ''' <summary>Clears the loading steps and fades the title in; the menu follows.</summary>
    Public Sub FadeIn()
        _steps.Clear()
        _fade = If(_skipFade, 0, 255)
        Redraw()
        If _skipFade Then ShowMenu() Else _fadeTimer.Start()
    End Sub

    ''' <summary>The volumes the menu shows, when the title comes back after a game changed them.</summary>
    Public Sub SetVolumes(ByVal bgm As Integer, ByVal se As Integer)
        _bgm = bgm
        _se = se
        ShowVolumes()
    End Sub

    Private Sub FadeTick(ByVal sender As Object, ByVal e As EventArgs) Handles _fadeTimer.Tick
        _fade = Math.Max(0, _fade - 15)
        Redraw()
        If _fade = 0 Then
            _fadeTimer.Stop()
            ShowMenu()
        End If
    End Sub

    Private Sub ShowMenu()
        For Each item In _menu
            item.Visible = True
        Next
    End Sub

    Private Sub ShowVolumes()
        _menu(2).Text = "◀　BGM 音量 " & _bgm & "　▶"
        _menu(3).Text = "◀　SE 音量 " & _se & "　▶"
    End Sub

    ''' <summary>The left half of a volume line lowers it, the right half raises it.</summary>
    Private Sub MenuClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim index = _menu.IndexOf(CType(sender, Label))
        Dim change = If(e.X < CType(sender, Label).Width \ 2, -VolumeStep, VolumeStep)
        Select Case index
            Case 0, 1
                Visible = False
                If index = 0 Then RaiseEvent NewGameChosen() Else RaiseEvent ContinueChosen()
            Case 2
                _bgm = Math.Max(0, Math.Min(100, _bgm + change))
                RaiseEvent BgmVolumeChanged(_bgm)
            Case 3
                _se = Math.Max(0, Math.Min(100, _se + change))
                RaiseEvent SeVolumeChanged(_se)
        End Select
        ShowVolumes()
    End Sub

    Private Sub Redraw()
        Dim canvas As New Bitmap(Width, Height)
        Using g As Graphics = Graphics.FromImage(canvas)
            g.Clear(Color.Black)
            Using title As New Font(Fonts.Meiryo18.FontFamily, 40, FontStyle.Bold), brush As New SolidBrush(_textColor)
                Dim format As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(SceneRenderer.TitleText, title, brush, New RectangleF(0, 200, Width, 80), format)
                If _showSteps Then
                    For i = 0 To _steps.Count - 1
                        g.DrawString(_steps(i) & "…", Fonts.Meiryo12, brush, 40, Height - 40 - (_steps.Count - i) * 24)
                    Next
                End If
            End Using
            Using shade As New SolidBrush(Color.FromArgb(_fade, Color.Black))
                If _steps.Count = 0 Then g.FillRectangle(shade, 0, 0, Width, Height)
            End Using
        End Using
        Dim old = Image
        Image = canvas
        If old IsNot Nothing Then old.Dispose()
        Refresh()
    End Sub
End Class
