' Settings panel for music and sound-effect volume, with two sliders, a value label for each and a
' test-sound button. New builds the controls once. LoadVolumes redraws the background and title,
' then loads the saved volumes into the sliders. Each slider change updates its label, writes back
' to SceneRenderer.Staff and passes the value to a SceneRenderer.Rooms member at once.
Partial Public Class VolumePanel
	Inherits ScreenPanel

	Private WithEvents cBGM As ValueSlider
	Private WithEvents cSE As ValueSlider
	Private WithEvents cPlay As MessageButton
	Private lblBgm As Label
	Private lblSe As Label

	Private Sub DrawScreen(Optional ByVal value As Integer = 0)
		Dim offsetY As Integer = 30
		Dim offsetX As Integer = 20
		Dim titleWidth As Integer = 400
		' With a width of 1280, titleX = (1280 - 400) \ 2 = 440, which centres the 400-wide title
		' box. The caption is then drawn into the same box, centred both ways.
		Dim titleX As Integer = (1280 - titleWidth) \ 2
		Dim titleY As Integer = 10

		Using g As Graphics = RenderBackground(True, 50)
			SceneRenderer.DrawIconSized(g, "calcmsg", titleX, titleY, titleWidth, 50)

			Dim title As String = "設定"
			GraphicsHelper.DrawOutlinedText(g, title, Fonts.Meiryo18Bold, 1, titleX, titleY, titleWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

			' The captions sit at x 20–70 and y 80 and 130, left of the sliders that New places at
			' x 70 with the same y, so the offsets in both methods must change together.
			GraphicsHelper.DrawOutlinedText(g, "BGM", Fonts.Meiryo14Regular, 1, offsetX, offsetY + 50, 50, 25, Color.White, Color.Black, StringAlignment.Center, StringAlignment.Center)
			GraphicsHelper.DrawOutlinedText(g, "SE", Fonts.Meiryo14Regular, 1, offsetX, offsetY + 100, 50, 25, Color.White, Color.Black, StringAlignment.Center, StringAlignment.Center)
		End Using

		RefreshButtons()
	End Sub
	Public Sub LoadVolumes()
		ResetScreen()

		DrawScreen()
		cPlay.aby()

		' The sliders are set after drawing. The labels change only through the ValueChanged
		' handlers, so they keep their initial "0" unless setting Value raises that event.
		cSE.Value = SceneRenderer.Staff("se")
		cBGM.Value = SceneRenderer.Staff("bgm")
	End Sub

	Sub New(ByVal screen As PictureBox)
		MyBase.New(screen, "", "")
		Me._keyEnabled = False
		ImageName = "front"

		ExecuteButton.Visible = False

		Dim foreColor As Color = Color.White
		Dim hoverColor As Color = Color.Gold
		Dim offsetY As Integer = 30
		Dim offsetX As Integer = 20

		' Each slider is 250 wide from x 70 and ends at x 320, where its value label begins.
		cBGM = New ValueSlider
		With cBGM
			.Location = New Point(50 + offsetX, 50 + offsetY)
			.Size = New Size(250, 20)
			.BackgroundColor = foreColor
			.Visible = True
			Me.Controls.Add(cBGM)
		End With

		cSE = New ValueSlider
		With cSE
			.Location = New Point(50 + offsetX, 100 + offsetY)
			.Size = New Size(250, 20)
			.BackgroundColor = foreColor
			.Visible = True
			Me.Controls.Add(cSE)
		End With

		cPlay = New MessageButton
		With cPlay
			' The play button sits on the SE row at x 370, just past the SE label (320–370).
			.Location = New Point(350 + offsetX, 100 + offsetY)
			.Size = New Size(25, 25)
			.Font = Fonts.Meiryo14Regular
			.BackColor = Color.Transparent
			.ftz = foreColor
			.fty = hoverColor
			.Text = "♪"
			.Visible = True
			Me.Controls.Add(cPlay)
		End With

		lblBgm = New Label
		With lblBgm
			.Location = New Point(300 + offsetX, 50 + offsetY)
			.Size = New Size(50, 25)
			.Font = Fonts.Meiryo14Regular
			.TextAlign = ContentAlignment.TopCenter
			.BackColor = Color.Transparent
			.ForeColor = foreColor
			.Text = "0"
			.Visible = True
			Me.Controls.Add(lblBgm)
		End With

		lblSe = New Label
		With lblSe
			.Location = New Point(300 + offsetX, 100 + offsetY)
			.Size = New Size(50, 25)
			.Font = Fonts.Meiryo14Regular
			.TextAlign = ContentAlignment.TopCenter
			.BackColor = Color.Transparent
			.ForeColor = foreColor
			.Text = "0"
			.Visible = True
			Me.Controls.Add(lblSe)
		End With

		' Without this line, moving the BGM slider would neither update lblBgm nor save the value.
		AddHandler cBGM.ValueChanged, AddressOf cBGM_ValueChanged
	End Sub
	''' <summary>
	''' The value is stored under "se" in SceneRenderer.Staff, which LoadVolumes reads back, and is
	''' also passed to Rooms.eob.
	''' </summary>
	Private Sub cSE_ValueChanged(ByRef value As Integer) Handles cSE.ValueChanged
		lblSe.Text = CStr(value)
		SceneRenderer.Staff("se") = value
		SceneRenderer.Rooms.eob = value
	End Sub
	''' <summary>
	''' Joined to cBGM.ValueChanged by AddHandler in New. Like the SE slider, each change is saved
	''' to the settings and applied to the music volume at once (Rooms.fso, as MainForm sets it).
	''' </summary>
	Private Sub cBGM_ValueChanged(ByRef value As Integer)
		lblBgm.Text = CStr(value)
		SceneRenderer.Staff("bgm") = value
		SceneRenderer.Rooms.fso = value
	End Sub
	Private Sub PlayTestSound() Handles cPlay.Click
		SceneRenderer.Rooms.PlayByName("お金")
	End Sub

End Class
