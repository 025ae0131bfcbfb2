''' <summary>
''' Overlays a selectable grid menu on a screen panel, with an image panel and an optional title
''' bar. Show disables every control whose Tag is not "submenu", loads and reveals the grid, and
''' paints the title over a capture of the parent. CloseMenu undoes this. _isOpen and IsDialogOpen
''' are true between Show and CloseMenu, and _flagged carries the execute button's state across that
''' span. Grid events are re-raised as this class's protected events, so derived screens can draw
''' items and react to them.
''' </summary>
Public Class SubMenuPanel : Inherits ScreenPanel
#Region "部品"
    Protected WithEvents Menu As SelectableGrid
    Protected _imagePanel As PictureBox
    Protected _titlePanel As PictureBox
#End Region

#Region "拡張プロパティ"
    Protected _isOpen As Boolean
#End Region

#Region "メッセージ部"
    Protected _titleKey As String = "calcmsg"
    Protected _itemTextPadding As Integer = 20
    Protected _imageWidth As Integer = 400
    Protected _imageHeight As Integer = 100

    ''' <summary>
    ''' The image is centred on a 1280-pixel width using the initial width: (1280 - 400) \ 2 = 440.
    ''' The value is set once when the fields initialize.
    ''' </summary>
    Protected _imageLeft As Integer = (1280 - _imageWidth) \ 2
    Protected _imageTop As Integer = 100
#End Region

#Region "イベント宣言"
    Protected Delegate Sub SelectionChangedHandler(ByVal Index As Integer, ByVal Selected As Boolean)
    Protected Delegate Sub ItemDrawHandler(ByRef g As Graphics, ByVal Index As Integer, ByVal ID As Integer, ByVal Selected As Boolean, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
    Protected Delegate Sub ItemClickHandler(ByVal Index As Integer)
    Protected Delegate Sub ItemActivateHandler(ByVal Index As Integer)
    Protected Delegate Sub ItemHoverHandler(ByVal Index As Integer)

    ''' <summary>
    ''' Each of these events is raised only by the grid handlers at the end of the class, with the
    ''' grid's arguments passed through unchanged.
    ''' </summary>
    Protected Event SelectionChanged As SelectionChangedHandler
    Protected Event ItemDraw As ItemDrawHandler
    Protected Event ItemClick As ItemClickHandler
    Protected Event ItemHover As ItemHoverHandler
    Protected Event ItemActivate As ItemActivateHandler
#End Region

    ''' <summary>
    ''' All three child controls start hidden. The grid and the title panel are tagged "submenu" so
    ''' Show leaves them enabled. The image panel has no tag, so Show disables it.
    ''' </summary>
    Public Sub New(ByVal parentControl As PictureBox, Optional imposedId As String = "", Optional commandId As String = "")
        MyBase.New(parentControl, imposedId, commandId)

        Menu = New SelectableGrid
        With Menu
            .Visible = False
            .Tag = "submenu"
        End With
        Controls.Add(Menu)

        _imagePanel = New PictureBox
        Dim img As Bitmap = GraphicsHelper.vi(_imageWidth, _imageHeight)
        With _imagePanel
            .Image = img
            .Location = New Point(_imageLeft, _imageTop)
            .Size = img.Size
            .Visible = False
        End With
        Controls.Add(_imagePanel)

        _titlePanel = New PictureBox
        With _titlePanel
            .Visible = False
            .Tag = "submenu"
        End With
        Controls.Add(_titlePanel)
    End Sub

    Protected Sub RefreshImage()
        Dim back As PictureBox
        back = _imagePanel
        With back
            ' The old bitmap is disposed before it is replaced. This needs Image to be set, which
            ' the constructor guarantees for this panel.
            .Image.Dispose()
            Dim img As Bitmap = GraphicsHelper.vi(_imageWidth, _imageHeight)
            .Image = img
            .Size = img.Size
        End With
    End Sub
    Protected Sub ResizeTitlePanel(ByVal width As Integer, ByVal height As Integer)
        Dim msg As PictureBox
        msg = _titlePanel
        With msg
            ' The title panel has no image until the first call here, hence the check.
            If (.Image IsNot Nothing) Then .Image.Dispose()
            Dim img As Bitmap = GraphicsHelper.vi(width, height)
            .Image = img
            .Size = img.Size
            ' The panel is re-centred horizontally and its top is kept. For example, a width of
            ' 600 gives a left of (1280 - 600) \ 2 = 340.
            .Location = New Point((1280 - .Width) \ 2, .Top)
            msg = Nothing
        End With
    End Sub
    Protected Sub ResizeImage(ByVal width As Integer, ByVal height As Integer)
        ' The fields are written first because RefreshImage reads them to size the new bitmap.
        _imageHeight = height
        _imageWidth = width
        RefreshImage()
    End Sub
    Public Sub Reset()
        ResetScreen()
        BackButton.fxo = True
    End Sub
    ''' <summary>
    ''' A non-empty Message draws onto the title panel's image, so ResizeTitlePanel must have been
    ''' called before Show. Otherwise that image is Nothing.
    ''' </summary>
    Protected Overloads Sub Show(ByVal Everydots As Integer(), Optional ByVal Message As String = "")
        _flagged = ExecuteButton.fxo

        For Each ctrl As Control In Controls
            ' A control with no Tag, or any tag other than "submenu", is locked while the menu is
            ' open.
            If ctrl.Tag Is Nothing OrElse ctrl.Tag.ToString <> "submenu" Then
                ctrl.Enabled = False
            End If
        Next
        _isOpen = True
        IsDialogOpen = True
        With Menu
            .SetItems(Everydots)
            .BringToFront()
            .Visible = True
        End With
        If Message <> "" Then
            With _titlePanel
                Using g As Graphics = Graphics.FromImage(.Image)
                    Dim bmp As Bitmap
                    bmp = GraphicsHelpers.CaptureControlImage(.Parent, "")
                    ' The parent's pixels under the panel's own rectangle are copied in first, so
                    ' the title appears drawn over the screen behind it.
                    g.DrawImage(bmp, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                    bmp.Dispose()

                    ' An empty _titleKey skips the framed background image; the text is still
                    ' drawn.
                    If _titleKey <> "" Then GraphicsHelper.xa(g, SceneRenderer.Images.GetBitmap(_titleKey), 0, 0, .Width, .Height, _itemTextPadding, _itemTextPadding)
                    GraphicsHelper.DrawOutlinedText(g, Message, Fonts.Meiryo16, 1, 0, 0, .Width, .Height, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)
                End Using
                .Refresh()
                .Visible = True
            End With
        Else
            _titlePanel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Closes what Show opened: the grid and the title panel are hidden, the controls Show locked
    ''' are enabled again, and the execute button gets back the state Show saved in _flagged.
    ''' </summary>
    Protected Sub CloseMenu()
        Menu.Visible = False
        _titlePanel.Visible = False
        EnableControls()
        ExecuteButton.Active = _flagged
        _isOpen = False
        IsDialogOpen = False
    End Sub

#Region "部品イベント"
    Private Sub pl_event_BackgroundClick() Handles Menu.BackgroundClick
    End Sub
    ''' <summary>
    ''' Changing the grid's page is reported to subclasses as ItemActivate.
    ''' </summary>
    Private Sub pl_event_Cancel(ByVal Index As Integer) Handles Menu.PageChanged
        RaiseEvent ItemActivate(Index)
    End Sub
    Private Sub pl_event_DecideEventArgs(Index As Integer, Selected As Boolean) Handles Menu.ItemClicked
        RaiseEvent SelectionChanged(Index, Selected)
    End Sub
    Private Sub pl_event_DrawEventArgs(ByRef g As Graphics, Index As Integer, ID As Integer, Selected As Boolean, Left As Integer, Top As Integer, Width As Integer, Height As Integer) Handles Menu.ItemPaint
        RaiseEvent ItemDraw(g, Index, ID, Selected, Left, Top, Width, Height)
    End Sub
    Private Sub pl_event_Left(ByVal Index As Integer) Handles Menu.ItemHovered
        RaiseEvent ItemHover(Index)
    End Sub
    ''' <summary>
    ''' Leaving an item raises the same ItemHover event as entering one, so the event alone does not
    ''' tell the two apart.
    ''' </summary>
    Private Sub pl_event_Right(ByVal Index As Integer) Handles Menu.ItemUnhovered
        RaiseEvent ItemHover(Index)
    End Sub
#End Region

    ' Names the callers use
    Protected Sub fgd()
        ' Closing through this method has exactly the same effect as calling CloseMenu.
        CloseMenu()
    End Sub
End Class
