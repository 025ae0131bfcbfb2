' Builds a full-screen 1280×720 picture-box screen that sits over a parent PictureBox and carries
' a back button, an execute button, a modal MessageDialog and a QuantityKeypad. Hosts drive it
' with ResetScreen to show it and listen to its events to learn how it closed or what the user
' asked for. RenderBackground paints the backdrop, shade and Entries labels onto the screen's own
' bitmap. ShowDialog and ShowInput lock every child control and mark IsDialogOpen while a modal
' prompt runs. The mouse handler reads those flags to decide whether a click cancels the screen,
' raises RightClicked or moves the cursor.
Partial Public Class ScreenPanel
    Inherits System.Windows.Forms.PictureBox

    Private Const ScreenWidth As Integer = 1280
    Private Const ScreenHeight As Integer = 720

    Protected Const PaddingSmall As Integer = 4
    Protected Const PaddingTiny As Integer = 2
    Protected Const PaddingLarge As Integer = 16
    Protected Const PaddingMedium As Integer = 8

    Public Event CancelRequested As CancelHandler
    Public Event ContextRequested As ContextHandler
    Public Event ResetRequested As ResetHandler
    Public Event ExecuteRequested As ExecuteHandler
    Public Event LoadRequested As LoadHandler
    Public Event RightClicked As RightClickHandler
    Public Event ConfirmRequested As ConfirmHandler
    Public Event CloseRequested As CloseHandler
    Public Event ClearRequested As ClearHandler
    Public Event BackRequested As BackHandler

    '一般
    Protected Declare Sub mouse_event Lib "USER32.DLL" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByVal p4 As Integer)

    Protected WithEvents ExecuteButton As OverlayPictureBox
    Protected WithEvents BackButton As OverlayPictureBox

    Protected ImageName As String = ""
    ''' <summary>
    ''' Shadows hides the inherited BackgroundImage member, so code that reaches it through a
    ''' PictureBox or Control reference gets the base property instead of this field.
    ''' </summary>
    Protected Shadows BackgroundImage As Drawing.Bitmap
    Private _state As ScreenState
    ''' <summary>
    ''' Each item must be a GraphicsHelpers.LabelSpec, because RenderBackground casts every element
    ''' to that type while drawing.
    ''' </summary>
    Protected Entries As New Collection
    Protected Results As New Collection
    Protected _cancelEnabled As Boolean = False
    Protected _clickEnabled As Boolean = True
    Protected _keyEnabled As Boolean = True
    Protected _flagged As Boolean
    ''' <summary>
    ''' Set only for the length of ShowDialog or ShowInput; while it is True, MouseDown ignores
    ''' right-clicks.
    ''' </summary>
    Protected IsDialogOpen As Boolean = False
    Protected Dialog As MessageDialog
    Protected Panel As QuantityKeypad

    Protected Sub HideAndNotifyBack()
        Me.Visible = False
        RaiseEvent BackRequested()
    End Sub
    ''' <summary>
    ''' Hides the keypad first, so it is not left showing once the screen disappears.
    ''' </summary>
    Protected Sub CancelAndHide()
        Panel.Hide()
        Me.Visible = False
        RaiseEvent CancelRequested()
    End Sub
    ''' <summary>
    ''' Raises CloseRequested, not ConfirmRequested.
    ''' </summary>
    Protected Sub HideAndConfirm()
        Me.Visible = False
        RaiseEvent CloseRequested()
    End Sub
    Protected Sub RaiseLoad()
        RaiseEvent LoadRequested()
    End Sub
    Public Sub RefreshButtons()
        Me.Refresh()
        BackButton.Redraw()
        ExecuteButton.Redraw()
    End Sub

    ''' <summary>
    ''' Runs in this order: re-enable children, clear Results, clear the dialog flag, disable
    ''' execute, redraw, then show and raise the screen and activate the back button.
    ''' </summary>
    Public Sub ResetScreen()
        PrepareScreen()

        Results.Clear()
        IsDialogOpen = False

        ExecuteButton.Active = False
        RefreshButtons()

        Me.Visible = True
        Me.BringToFront()
        BackButton.Active = True
    End Sub

    Public Sub New(ByVal oPar As PictureBox, Optional ByVal cMeta As String = "", Optional ByVal cHead As String = "")

        'ピクチャーボックス設定
        Dim oBmp As Bitmap = GraphicsHelper.CreateBitmap(ScreenWidth, ScreenHeight)
        Me.Location = New Point(0, 0)
        Me.Size = New Size(ScreenWidth, ScreenHeight)
        Me.Image = oBmp
        Me.Visible = False
        ' The screen is added at the parent's origin but stays hidden until ResetScreen makes it
        ' visible.
        oPar.Controls.Add(Me)
        ImageName = cMeta

        '戻るボタン
        BackButton = New OverlayPictureBox(Me)
        With BackButton
            .Location = New Point(20, 660)
            .CanvasSize = New Size(120, 50)
            .TextFont = Fonts.Meiryo18
            .OverlayText = "戻る"
            Dim oIBmp As Bitmap = SceneRenderer.Images.GetImage("button")
            .SetCheckedImage(oIBmp)
            oIBmp = SceneRenderer.Images.GetImage("buttonf")
            .SetDisabledImage(oIBmp)
            .TextColor = Color.Black
            .OutlineColor = Color.Blue
            .Active = True
            .ForceOverlay = True
        End With

        '実行ボタン
        ExecuteButton = New OverlayPictureBox(Me)
        With ExecuteButton
            ' 1280 - 140 = 1140, so the 120-wide button ends at 1260, leaving the same 20-pixel
            ' margin as the back button on the left.
            .Location = New Point(ScreenWidth - 140, 660)
            .CanvasSize = New Size(120, 50)
            .TextFont = Fonts.Meiryo18
            .OverlayText = "実行する"
            Dim oIBmp As Bitmap = SceneRenderer.Images.GetImage("button")
            .SetCheckedImage(oIBmp)
            oIBmp = SceneRenderer.Images.GetImage("buttonf")
            .SetDisabledImage(oIBmp)
            .Active = False
            .TextColor = Color.Black
            .OutlineColor = Color.Blue
            .Tag = "okcmd"
        End With

        Dialog = New MessageDialog(Me)
        Dialog.Resize(680, 480)
        ' Width is already 1280 here, so the 680-wide dialog starts at x = (1280 - 680) \ 2 = 300
        ' and is centred.
        Dialog.SetPosition((Me.Width - 680) \ 2, 100)
        Dialog.SetMargins(70, 70)
        Dialog.SetButtonY(400)
        Dialog.SetYesButtonX(450)
        Dialog.SetNoButtonX(530)

        Panel = New QuantityKeypad(Me)

    End Sub

    ''' <summary>
    ''' Returns a Graphics made by Graphics.FromImage, which the caller owns and must dispose. If
    ''' oReverse is False, nothing is drawn and the Graphics is returned as is. The backdrop comes
    ''' from the named image when ImageName is set, otherwise from a capture of the parent. oDrak is
    ''' passed to DrawShade, and zero or less skips shading.
    ''' </summary>
    Protected Function RenderBackground(Optional ByVal oReverse As Boolean = True, Optional ByVal oDrak As Integer = 50) As Graphics

        Dim oImg As Graphics = Graphics.FromImage(Me.Image)

        If oReverse = True Then

            If ImageName <> "" Then
                ' Draws the top-left Width×Height region of the source image at the screen's
                ' origin.
                oImg.DrawImage(SceneRenderer.Images.GetImage(ImageName), 0, 0, New Rectangle(0, 0, Width, Height), GraphicsUnit.Pixel)
            Else
                If Me.Parent IsNot Nothing Then
                    Dim oPBmp As Bitmap = GraphicsHelpers.CaptureControlImage(Me.Parent, "")
                    oImg.DrawImage(oPBmp, 0, 0, New Rectangle(0, 0, Width, Height), GraphicsUnit.Pixel)
                    oPBmp.Dispose()
                End If
            End If

            If oDrak > 0 Then
                GraphicsHelper.DrawShade(oImg, New Point(0, 0), New Drawing.Size(Width, Height), Color.Black, oDrak)
            End If

            For Each oLoopTask As GraphicsHelpers.LabelSpec In Entries
                GraphicsHelpers.DrawTextLines(oImg, oLoopTask.BuildText, oLoopTask.GetFont, oLoopTask.GetBounds, oLoopTask.GetColor, oLoopTask.Alignment, True)
            Next

        End If

        Return oImg

    End Function
    Protected Sub RefreshView()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reports through the callback whether cTarget contains any of SceneRenderer.PathSeparators.
    ''' An empty string reports False without checking.
    ''' </summary>
    Protected Sub ValidateInput(ByVal cTarget As String, ByVal oAns As CallbackDelegates.BoolCallback)

        Dim xLvl As Boolean = False

        If cTarget <> "" Then
            xLvl = GraphicsHelper.ContainsAny(cTarget, SceneRenderer.PathSeparators)
        End If

        oAns.Invoke(xLvl)

    End Sub
    Protected Sub CenterCursorOnExecute()
        With ExecuteButton
            System.Windows.Forms.Cursor.Position = .PointToScreen(New System.Drawing.Point(.Width \ 2, .Height \ 2))
        End With
    End Sub

    Public Delegate Sub CancelHandler()
    Public Delegate Sub ContextHandler()
    Public Delegate Sub ResetHandler()
    Public Delegate Sub LoadHandler()
    Public Delegate Sub ClearHandler()
    Public Delegate Sub BackHandler()
    Public Delegate Sub RightClickHandler()
    Public Delegate Sub ExecuteHandler()
    Public Delegate Sub ConfirmHandler()
    Public Delegate Sub CloseHandler()

    ''' <summary>
    ''' The checks run in order. While a dialog is open, right-clicks do nothing. If _cancelEnabled
    ''' is False, a right-click cancels and hides the screen. Otherwise a right-click raises
    ''' RightClicked. A left click with _keyEnabled set moves the cursor onto an execute button that
    ''' is visible and active.
    ''' </summary>
    Private Sub ScreenPanel_MouseDown(oSender As Object, oEvent As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        If IsDialogOpen = True Then
            If oEvent.Button = System.Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
        End If

        If _cancelEnabled = False Then
            If oEvent.Button = System.Windows.Forms.MouseButtons.Right Then
                CancelAndHide()
                Exit Sub
            End If
        End If

        If oEvent.Button = System.Windows.Forms.MouseButtons.Right Then
            RaiseEvent RightClicked()
        Else
            If _keyEnabled = True Then
                If oEvent.Button = System.Windows.Forms.MouseButtons.Left Then
                    If ExecuteButton.Visible = True Then
                        If ExecuteButton.Active = True Then
                            CenterCursorOnExecute()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ScreenPanel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

    End Sub

    ''' <summary>
    ''' Closes the message dialog and cancels any keypad entry in progress.
    ''' </summary>
    Public Sub ShowPanels()
        Dialog.Close()
        Panel.CancelEntry()
    End Sub

    ''' <summary>
    ''' Saves the execute button's Active state and disables every child control for the modal call,
    ''' then re-enables all children and restores that state. A child disabled before the call is
    ''' therefore enabled afterwards.
    ''' </summary>
    Protected Function ShowDialog(ByVal cTool As String, Optional ByVal xFlag As Boolean = False, Optional ByVal oPaint As PaintCallback = Nothing) As DialogResult

        Dim xPush As Boolean = ExecuteButton.Active
        IsDialogOpen = True

        For Each oPanel As Control In Me.Controls
            oPanel.Enabled = False
        Next

        ShowDialog = Dialog.ShowDialog(cTool, xFlag, oPaint)

        For Each oPanel As Control In Me.Controls
            oPanel.Enabled = True
        Next

        ExecuteButton.Active = xPush
        IsDialogOpen = False

    End Function
    Protected Sub EnableControls()

        For Each oPanel As Control In Me.Controls
            oPanel.Enabled = True
        Next

    End Sub

    Protected Function ShowInput(ByVal cTool As String, ByVal iActive As Integer, ByRef iSel As Integer, Optional ByVal cUQ As String = "", Optional ByVal iUA As Integer = 0, Optional ByVal cUS As String = "") As Boolean

        Dim xPush As Boolean = ExecuteButton.Active
        IsDialogOpen = True

        For Each oPanel As Control In Me.Controls
            oPanel.Enabled = False
        Next

        ' Passes the optional arguments to AskQuantity as cUQ, cUS, iUA, which is not the order
        ' this method declares them in.
        ShowInput = Panel.AskQuantity(cTool, iActive, iSel, cUQ, cUS, iUA)

        For Each oPanel As Control In Me.Controls
            oPanel.Enabled = True
        Next

        ExecuteButton.Active = xPush
        IsDialogOpen = False

    End Function

    Private Sub OnBackButtonClick(oSender As Object, oEvent As System.Windows.Forms.MouseEventArgs) Handles BackButton.MouseClick

        CancelAndHide()

    End Sub

    Private Sub OnExecuteButtonClick(oSender As Object, oEvent As System.Windows.Forms.MouseEventArgs) Handles ExecuteButton.MouseClick

        ' Active is cleared before the event, so the left-click cursor jump in MouseDown stops
        ' until the host or ShowDialog/ShowInput sets it again.
        ExecuteButton.Active = False
        RaiseEvent ExecuteRequested()

    End Sub

    ''' <summary>
    ''' A control with no Tag is always disabled. Passing "okcmd" leaves the execute button, and any
    ''' other control tagged "okcmd", enabled.
    ''' </summary>
    Protected Sub DisableControlsExceptTag(ByVal cName As String)
        For Each oItem As Control In Me.Controls
            If oItem.Tag Is Nothing OrElse oItem.Tag.ToString <> cName Then
                oItem.Enabled = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs first in ResetScreen. A previous visit may have left child controls locked (an open
    ''' submenu, or DisableControlsExceptTag before a host's dialog), so every child is enabled
    ''' again before the screen is shown anew.
    ''' </summary>
    Private Sub PrepareScreen()
        EnableControls()
    End Sub

    ' Names the callers use
    ''' <summary>
    ''' The back button, which every screen shows (ThumbnailPanel and GuildPanel set and redraw it
    ''' under this name, as the other screens do with BackButton).
    ''' </summary>
    Protected ReadOnly Property AppState As OverlayPictureBox
        Get
            Return BackButton
        End Get
    End Property

End Class
