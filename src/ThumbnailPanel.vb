' Shows a screen for raising the service tiers of one inn part. SetCurrentItem stores the part,
' clears the screen and calls cde, which draws four tier rows with their costs and places the four
' picture-box buttons beside them. Clicking a button turns its Tag back into a tier, checks it
' with CanUpgradeZone, and on confirmation calls Rooms.PlayByName and UpgradeZone, then
' HideAndConfirm. SetCurrentItem sets AppState.fxo before drawing and calls AppState.aqg after.
Partial Public Class ThumbnailPanel
    Inherits ScreenPanel
    Private _currentPart As TextCatalog.InnPart
    Public Sub SetCurrentItem(e As TextCatalog.InnPart)
        AppState.fxo = True

        ' This must be set before cde runs, because cde reads it for the title and for every row.
        _currentPart = e
        ResetScreen()
        cde()

        AppState.aqg()
    End Sub

    ''' <summary>
    ''' A VB array declared with upper bound 3 has four elements, indices 0 to 3, one per service
    ''' tier.
    ''' </summary>
    Private _pictureBoxes(3) As PictureBox

    Public Sub New(target As PictureBox)
        MyBase.New(target, "", "")

        _keyEnabled = False
        ImageName = "front"
        Me.ExecuteButton.Visible = False

        ' Each box's size is taken from its bitmap, so every button is 120 by 50.
        For index = 0 To _pictureBoxes.Count - 1
            Dim bm = GraphicsHelper.vi(120, 50)

            _pictureBoxes(index) = New PictureBox
            With _pictureBoxes(index)
                .Image = bm
                .Size = bm.Size
                ' The tier is stored one above the index because tiers start at 1: index 0 gets
                ' Tag 1, index 3 gets Tag 4.
                .Tag = index + 1

                AddHandler .MouseClick, AddressOf OnPictureBoxMouseClick
            End With

            Me.Controls.Add(_pictureBoxes(index))
        Next index
    End Sub

    Private Sub OnPictureBoxMouseClick(sender As Object, e As MouseEventArgs)
        ' For example, the third box has Tag 3, which is cast to ServiceTier value 3.
        Dim tier As Integer = CInt(DirectCast(sender, PictureBox).Tag)
        Dim tx = ""
        If SceneRenderer.ImageResolver.CanUpgradeZone(_currentPart, CType(tier, TextCatalog.ServiceTier), tx) Then
            ' tx is CanUpgradeZone's question: on yes the tier is raised and paid, and the turn ends.
            If ShowDialog(tx, True, Nothing) = DialogResult.OK Then
                SceneRenderer.Rooms.PlayByName("建設")
                SceneRenderer.Facilities.UpgradeZone(_currentPart, CType(tier, TextCatalog.ServiceTier))
                HideAndConfirm()
            End If
        Else
            ' When CanUpgradeZone returns False, the text it left in tx is still shown, and the
            ' dialog result is ignored.
            ShowDialog(tx, False, Nothing)
        End If
    End Sub

    Private Sub OnMouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
    End Sub

    ''' <summary>
    ''' Draws the screen for _currentPart after ResetScreen: the title, one row per service tier
    ''' (Upper, Middle, Lower, then Durability, the tiers the picture boxes' Tags 1 to 4 stand for)
    ''' with its level and what the next step costs, and each row's button to the right of it. A
    ''' row that cannot be raised, or that costs more than there is, gets the dimmed button.
    ''' </summary>
    Private Sub cde()
        Const RowLeft As Integer = 240
        Const RowTop As Integer = 140
        Const RowWidth As Integer = 620
        Const RowHeight As Integer = 100
        Dim titleWidth As Integer = 400
        ' Integer division centres the title on a 1280-wide screen: (1280 - 400) \ 2 = 440.
        Dim titleLeft As Integer = (1280 - titleWidth) \ 2
        Dim titleTop As Integer = 60
        ' Every entry starts False. It becomes True only when GetUpgradeCost succeeds and all
        ' three costs fit, so a row already at its limit still gets the dimmed button.
        Dim usable(_pictureBoxes.Count - 1) As Boolean

        Using g As Graphics = RenderBackground(True, 0)
            SceneRenderer.DrawIconSized(g, "calcmsg", titleLeft, titleTop, titleWidth, 50)
            GraphicsHelper.DrawOutlinedText(g, SceneRenderer.Guilds.InnPartText(_currentPart) & "の改装", Fonts.Meiryo18Bold, 1, titleLeft, titleTop, titleWidth, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

            For index = 0 To _pictureBoxes.Count - 1
                Dim tier As TextCatalog.ServiceTier = CType(index + 1, TextCatalog.ServiceTier)
                ' The rows start at tops of 140, 240, 340 and 440.
                Dim top As Integer = RowTop + index * RowHeight
                Dim level As Integer = SceneRenderer.Facilities.GetZoneStat(_currentPart, tier)
                Dim money As Integer = 0
                Dim mana As Integer = 0
                Dim durability As Integer = 0
                Dim costText As String
                Dim costColor As Color = Color.White

                If SceneRenderer.Facilities.GetUpgradeCost(_currentPart, tier, money, mana, durability, -1) Then
                    costText = "費用 金" & money & "　消費マナ" & mana
                    If durability > 0 Then costText &= "　耐久" & durability
                    ' The durability cost is checked against the part's current Durability stat.
                    ' For example, money 500 against gcs 400 makes the row unusable and turns its
                    ' cost text red.
                    usable(index) = money <= SceneRenderer.Finance.gcs AndAlso mana <= SceneRenderer.Finance.gcu AndAlso durability <= SceneRenderer.Facilities.GetZoneStat(_currentPart, TextCatalog.ServiceTier.Durability)
                    If Not usable(index) Then costColor = Color.Red
                Else
                    costText = "これ以上強化できません"
                End If

                GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(""), RowLeft, top, RowWidth, 80, 20, 20)
                GraphicsHelper.DrawOutlinedText(g, SceneRenderer.Guilds.ServiceTierText(tier) & "　" & level, Fonts.Meiryo16, 1, RowLeft + 20, top + 5, RowWidth - 40, 35, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)
                GraphicsHelper.wx(g, costText, Fonts.Meiryo12, New RectangleF(RowLeft + 20, top + 45, RowWidth - 40, 20), costColor, StringAlignment.Near, StringAlignment.Center, False)
            Next

            SceneRenderer.DrawStatusBar(g)
        End Using

        RefreshButtons()

        For index = 0 To _pictureBoxes.Count - 1
            With _pictureBoxes(index)
                ' Each button sits 20 pixels right of its row, at x = 240 + 620 + 20 = 880, and 15
                ' pixels below the row top, so the first button is at y = 155.
                .Location = New Point(RowLeft + RowWidth + 20, RowTop + index * RowHeight + 15)
                Dim buttonName As String = "button"
                If Not usable(index) Then buttonName &= "f"
                Using g As Graphics = Graphics.FromImage(.Image)
                    ' This copies the part of the panel image that lies under the box into the
                    ' box's own bitmap. It relies on the Location set just above and on the
                    ' background drawn earlier.
                    g.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                    SceneRenderer.DrawIconSized(g, buttonName, 0, 0, 120, 50)
                    GraphicsHelper.DrawOutlinedText(g, "強化する", Fonts.Meiryo16Bold, 1, 0, 0, .Width, .Height, Color.Black, Color.Pink, StringAlignment.Center, StringAlignment.Center)
                End Using
                ' The bitmap was changed in place, so the box has to be refreshed to show it.
                .Refresh()
                .Visible = True
            End With
        Next index
    End Sub

End Class
