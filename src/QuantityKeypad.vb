' Shows a modal on-screen keypad over a parent PictureBox and lets the user pick a whole-number
' quantity with mouse clicks; Confirm accepts no value above the caller's limit. The constructor
' builds the hidden panel, ten digit buttons and four command buttons, and attaches one click
' handler for each kind. AskQuantity paints the panel's background and labels, shows it, and then
' spins a DoEvents loop until isOpen turns False. The click handlers run inside that loop: they
' edit currentValue, repaint the value strip through DrawValue, and end the loop by clearing
' isOpen, while confirmed records whether Confirm did it. CancelEntry ends the loop from outside,
' while Hide only hides the panel.
Imports System.Runtime.InteropServices

''' <summary>
''' The layout fields assume a 1280 by 720 parent: totalWidth is 20+150+30+300+20 = 520 and
''' panelHeight is 50+10+150+30+50+20 = 310, so the panel sits at (380, 205). Field initializers run
''' in declaration order, so each layout field must stay below the fields it reads.
''' </summary>
Public Class QuantityKeypad
    Private Const NumberRows As Integer = 4 '数字行数
    Private Const CommandRows As Integer = 2    'コマンド行数
    Private Const NumberItemCount As Integer = 16 '数字項目数
    Private Const CommandItemCount As Integer = 8 'コマンド項目数
    'Calc全体
    Private calcPanel As PictureBox
    'Calc全体
    Private imagePrefix As String = "calc"
    '数字のサイズ
    Private numberSize As New Size(50, 50)
    '計算記号のサイズ
    Private commandSize As New Size(100, 50)
    'メッセージ枠のサイズ
    Private messageSize As New Size(300, 50)
    '全体の横幅
    Private totalWidth As Integer = 20 + numberSize.Width * 3 + 30 + messageSize.Width + 20
    '全体のサイズ
    Private headerSize As New Size(totalWidth, 50)
    'メッセージ枠の座標
    Private headerLocation As New Point((totalWidth - headerSize.Width) \ 2, 0)
    'messageBackImage
    Private messageBackImage As String = "calcmsg"
    '計算記号
    Private commandImages() As String = New String() {"calcback", "calcall", "calcok", "calcclear"}
    '枠全体X
    Private panelX As Integer = (1280 - totalWidth) \ 2
    '全体の高さ
    Private panelHeight As Integer = headerLocation.Y + headerSize.Height + 10 + numberSize.Height * 3 + 30 + commandSize.Height + 20
    '枠全体Y
    Private panelY As Integer = (720 - panelHeight) \ 2
    'フラグ
    Private isOpen As Boolean = False
    'フラグ
    Private confirmed As Boolean
    '数字
    Private numberButtons(9) As OverlayPictureBox
    '計算
    Private commandButtons(commandImages.Count - 1) As OverlayPictureBox
    '最大値サイズ
    Private maxSize As New Size(400, 50)
    '最大値座標
    Private maxLocation As New Point(numberSize.Width * 3 + 50, headerSize.Height + 20)
    '入力数
    Private currentValue As Integer = 0
    '最大数
    Private maxValue As Integer = 0
    '入力数メッセージ
    Private valueLabel As String = ""
    '入力中のフラグ
    Private inputEnabled As Boolean = False
    Private maxDisplay As PictureBox
    '現在値表示用
    Private valueDisplay As PictureBox

    ''' <summary>マウス操作</summary>
    ''' <param name="dwFlags">動き</param>
    ''' <param name="dx">X座標</param>
    ''' <param name="dy">Y座標</param>
    ''' <param name="cButtons">0</param>
    ''' <param name="dwExtraInfo">0</param>
    <DllImport("USER32.DLL")>
    Private Shared Sub mouse_event(ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)
    End Sub

    ''' <summary>
    ''' Each value is the index of a command button and of its entry in commandImages, because
    ''' button Tags hold that index and the click handler casts them to this enum; reordering either
    ''' list changes which action a button fires.
    ''' </summary>
    Private Enum KeypadAction
        Cancel = 0
        Max = 1
        Confirm = 2
        Clear = 3
    End Enum

    ''' <summary>
    ''' Everything built here is reused by each AskQuantity call; only the painted images and the
    ''' values change between calls.
    ''' </summary>
    Public Sub New(ByVal parent As PictureBox)
        ' The panel is 520 by 310 at (380, 205) and starts hidden; AskQuantity paints its Image
        ' and shows it.
        calcPanel = New PictureBox With {.Tag = imagePrefix, .Image = GraphicsHelper.vi(totalWidth, panelHeight), .Location = New Point(panelX, panelY), .Size = New Size(totalWidth, panelHeight), .Visible = False}
        parent.Controls.Add(calcPanel)
        '数字-------------------------------------------------------------------------------------------------------------------------------------------------

        For i As Integer = 1 To 9
            ' Keys 1 to 9 form a 3 by 3 grid with 60-pixel steps, and the rows are flipped so that
            ' 1 to 3 sit lowest: key 1 lands at (0, 180), key 5 at (60, 120) and key 9 at (120,
            ' 60). Each Tag holds the digit that the click handler appends.
            numberButtons(i) = New OverlayPictureBox(calcPanel) With _
         {
         .Location = New Point((numberSize.Width + 10) * ((i - 1) Mod 3), headerLocation.Y + headerSize.Height + 10 + (numberSize.Height + 10) * 2 - ((i - 1) \ 3) * 60),
         .CanvasSize = numberSize
         }
            numberButtons(i).SetCheckedImage(SceneRenderer.Images.GetBitmap(imagePrefix & i))
            numberButtons(i).SetHoverImage(SceneRenderer.Images.GetBitmap(imagePrefix & i & "on"))
            numberButtons(i).Tag = i
            AddHandler numberButtons(i).MouseClick, AddressOf NumberButton_MouseClick
            numberButtons(i).BackColor = Color.Black
            numberButtons(i).ShadowSize = 100
            calcPanel.Controls.Add(numberButtons(i))

        Next


        ' Key 0 takes a fourth column at (180, 180), beside key 3, and uses array slot 0 so that
        ' its index matches its Tag.
        numberButtons(0) =
            New OverlayPictureBox(calcPanel) With _
         {
         .Location = New Point((numberSize.Width + 10) * 3, headerLocation.Y + headerSize.Height + 10 + (numberSize.Height + 10) * 2),
         .CanvasSize = numberSize
         }
        numberButtons(0).SetCheckedImage(SceneRenderer.Images.GetBitmap(imagePrefix & "0"))
        numberButtons(0).SetHoverImage(SceneRenderer.Images.GetBitmap(imagePrefix & "0on"))
        AddHandler numberButtons(0).MouseClick, AddressOf NumberButton_MouseClick
        numberButtons(0).Tag = 0
        numberButtons(0).BackColor = Color.Black
        numberButtons(0).ShadowSize = 100
        calcPanel.Controls.Add(numberButtons(0))
        '計算------------------------------------------------------------------------------------------------------------------------------------------------
        For i As Integer = 0 To commandImages.Count - 1
            ' Command buttons run in one row at y 250 with 120-pixel steps, so Cancel, Max,
            ' Confirm and Clear start at x 0, 120, 240 and 360.
            commandButtons(i) = New OverlayPictureBox(calcPanel) With _
         {
         .Location = New Point((commandSize.Width + 20) * ((i - 0) Mod 4), headerLocation.Y + headerSize.Height + 50 + numberSize.Height * 3),
         .CanvasSize = commandSize
         }
            commandButtons(i).SetCheckedImage(SceneRenderer.Images.GetBitmap(commandImages(i)))
            commandButtons(i).SetHoverImage(SceneRenderer.Images.GetBitmap(commandImages(i) & "on"))
            commandButtons(i).Tag = i
            commandButtons(i).BackColor = Color.Black
            commandButtons(i).ShadowSize = 100
            AddHandler commandButtons(i).MouseClick, AddressOf CommandButton_MouseClick
            calcPanel.Controls.Add(commandButtons(i))
        Next

        ' The value strip shares Confirm's left edge, x 240, and sits at y 120, between the
        ' maximum strip at y 60 and the item strip at y 180 that AskQuantity paints.
        valueDisplay = New PictureBox With {.Image = GraphicsHelper.vi(messageSize.Width, messageSize.Height), .Size = (messageSize), .Location = New Point(commandButtons(2).Left, headerLocation.Y + headerSize.Height + 70)}
        calcPanel.Controls.Add(valueDisplay)

    End Sub

    Private Sub NumberButton_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Clicks are dropped until AskQuantity's wait loop has run five passes.
        If Not inputEnabled Then Return

        Dim digit As Integer = CType(CType(sender, PictureBox).Tag, Integer)
        ' The first digit replaces a zero value, so pressing 0 first keeps the value at 0. Later
        ' digits are appended in decimal and clamped to maxValue, so with a limit of 250, 25
        ' followed by 7 becomes 257 and then 250.
        If currentValue = 0 Then
            ' A first digit is not clamped: 9 with a limit of 5 is kept and drawn in red by
            ' DrawValue.
            currentValue = digit
        Else
            currentValue = CInt(currentValue.ToString & digit.ToString)
            If currentValue > maxValue Then currentValue = maxValue
        End If
        DrawValue()
    End Sub

    Private Sub CommandButton_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not inputEnabled Then Return
        Select Case CType(CType(sender, PictureBox).Tag, KeypadAction)
            Case KeypadAction.Cancel
                ' Cancel ends AskQuantity's loop with confirmed still False, so the call returns
                ' False.
                isOpen = False
            Case KeypadAction.Confirm
                ' Confirm does nothing and the keypad stays open when the value is 999999 or more
                ' or above maxValue, as with an unclamped first digit over a small limit.
                If 999999 <= currentValue OrElse maxValue < currentValue Then Return
                confirmed = True
                isOpen = False
            Case KeypadAction.Max
                ' Max fills in the limit and moves the pointer to the centre of the Confirm
                ' button, (290, 275) in panel coordinates, so one more click accepts it.
                currentValue = maxValue
                DrawValue()
                Cursor.Position = commandButtons(KeypadAction.Confirm).PointToScreen(New Point(commandButtons(KeypadAction.Confirm).Width \ 2, commandButtons(KeypadAction.Confirm).Height \ 2))
            Case KeypadAction.Clear
                currentValue = 0
                DrawValue()
        End Select
    End Sub
    ''' <summary>
    ''' Repaints the value strip from scratch: copying the panel's own pixels under the strip first
    ''' erases the previous number, and then the frame, the label on the left and the value on the
    ''' right are drawn on top.
    ''' </summary>
    Private Sub DrawValue()
        Using g As Graphics = Graphics.FromImage(valueDisplay.Image)
            g.DrawImage(calcPanel.Image, 0, 0, New Rectangle(valueDisplay.Left, valueDisplay.Top, messageSize.Width, messageSize.Height), GraphicsUnit.Pixel)
            If messageBackImage <> "" Then
                ' The frame's 400 by 50 source area is scaled into the 300 by 50 strip.
                g.DrawImage(SceneRenderer.Images.GetBitmap(messageBackImage), New Rectangle(0, 0, messageSize.Width, messageSize.Height), New Rectangle(0, 0, 400, 50), GraphicsUnit.Pixel)
            End If
            GraphicsHelper.wx(g, valueLabel, Fonts.Meiryo16, New RectangleF(20, 0, messageSize.Width, messageSize.Height), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            ' A value above maxValue, such as an unclamped first digit, is drawn in red.
            If currentValue <= maxValue Then
                GraphicsHelper.wx(g, currentValue & "個", Fonts.Meiryo16, New RectangleF(20, 0, messageSize.Width - 40, messageSize.Height), Color.White, StringAlignment.Far, StringAlignment.Center, False)
            Else
                GraphicsHelper.wx(g, currentValue & "個", Fonts.Meiryo16, New RectangleF(20, 0, messageSize.Width - 40, messageSize.Height), Color.Red, StringAlignment.Far, StringAlignment.Center, False)
            End If
        End Using
        ' Refresh repaints the strip at once instead of waiting for a paint message.
        valueDisplay.Refresh()
    End Sub

    ''' <summary>
    ''' Stays in its loop, pumping messages, until the keypad closes. It returns True only when
    ''' Confirm closed it, and quantity receives the entered value in either case. label names the
    ''' value strip; itemName and itemCount fill an extra strip only when itemName is not empty.
    ''' </summary>
    Public Function AskQuantity(ByVal title As String, ByVal limit As Integer, ByRef quantity As Integer, Optional ByVal label As String = "購入数", Optional ByVal itemName As String = "", Optional ByVal itemCount As Integer = 0) As Boolean
        ' Both flags are reset first, so a previous call's Confirm cannot carry over and clicks
        ' stay ignored until the wait loop enables them.
        confirmed = False
        inputEnabled = False


        Dim mpos = calcPanel.PointToScreen(New Point(0, 0))
        ' &H2 and &H4 are the Win32 left-button-down and left-button-up flags; with no move flag,
        ' dx and dy are not applied, so the click is injected at the pointer's current position.
        mouse_event(&H2, mpos.X, mpos.Y, 0, 0)
        mouse_event(&H4, mpos.X, mpos.Y, 0, 0)
        quantity = 0
        calcPanel.Enabled = True
        maxValue = limit
        valueLabel = label
        currentValue = 0

        ' The bitmap from GraphicsHelper.CaptureImage is cropped at (panelX, panelY), so the panel
        ' background matches what lies behind it. The bitmap is disposed once drawn.
        Using calc As Graphics = Graphics.FromImage(calcPanel.Image)
            Dim background As Bitmap = GraphicsHelper.CaptureImage(calcPanel.Parent)
            calc.DrawImage(background, 0, 0, New Rectangle(panelX, panelY, totalWidth, panelHeight), GraphicsUnit.Pixel)
            background.Dispose()
            ' With messageBackImage empty, no frames are drawn, but the maximum and title text
            ' still are.
            If messageBackImage <> "" Then
                Dim frameImage As Bitmap = SceneRenderer.Images.GetBitmap(messageBackImage)
                '上の枠
                calc.DrawImage(frameImage, New Rectangle(headerLocation.X, headerLocation.Y, headerSize.Width, headerSize.Height), New Rectangle(0, 0, frameImage.Width, frameImage.Height), GraphicsUnit.Pixel)
                '左の枠
                calc.DrawImage(SceneRenderer.Images.GetBitmap(messageBackImage), New Rectangle(commandButtons(2).Left, headerLocation.Y + headerSize.Height + 10, messageSize.Width, messageSize.Height), New Rectangle(0, 0, frameImage.Width, frameImage.Height), GraphicsUnit.Pixel)
                '選択品
                If itemName <> "" Then
                    ' The item strip sits at y 180 and shows itemCount as given; it has no effect
                    ' on maxValue.
                    calc.DrawImage(SceneRenderer.Images.GetBitmap(messageBackImage), New Rectangle(commandButtons(2).Left, headerLocation.Y + headerSize.Height + 130, messageSize.Width, messageSize.Height), New Rectangle(0, 0, frameImage.Width, frameImage.Height), GraphicsUnit.Pixel)
                    GraphicsHelper.wx(calc, itemName, Fonts.Meiryo16, New RectangleF(commandButtons(2).Left + 20, headerLocation.Y + headerSize.Height + 130, messageSize.Width, messageSize.Height), Color.White, StringAlignment.Near, StringAlignment.Center, False)
                    GraphicsHelper.wx(calc, itemCount & "個", Fonts.Meiryo16, New RectangleF(commandButtons(2).Left + 20, headerLocation.Y + headerSize.Height + 130, messageSize.Width - 40, messageSize.Height), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                End If
            End If
            '最大値---------------------------------------------------------------------------------------------------------------------
            GraphicsHelper.wx(calc, "最大値", Fonts.Meiryo16, New RectangleF(commandButtons(2).Left + 20, headerLocation.Y + headerSize.Height + 10, messageSize.Width, messageSize.Height), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            ' The maximum strip at y 60 shows maxValue on the right with the same 20-pixel margins
            ' that DrawValue uses.
            GraphicsHelper.wx(calc, maxValue & "個", Fonts.Meiryo16, New RectangleF(commandButtons(2).Left + 20, headerLocation.Y + headerSize.Height + 10, messageSize.Width - 40, messageSize.Height), Color.White, StringAlignment.Far, StringAlignment.Center, False)
            'タイトル
            GraphicsHelper.wx(calc, title, Fonts.Meiryo16, New RectangleF(headerLocation.X, headerLocation.Y, headerSize.Width, headerSize.Height), Color.White, StringAlignment.Center, StringAlignment.Center, False)

        End Using
        DrawValue()
        ' Both button arrays are redrawn over the newly painted background: numberButtons has 10
        ' slots and commandButtons has 4.
        For i As Integer = 0 To numberButtons.Count - 1
            numberButtons(i).Redraw()
        Next
        For i As Integer = 0 To commandButtons.Count - 1
            commandButtons(i).Redraw()
        Next


        With calcPanel
            .Refresh()
            .Visible = True
            .BringToFront()
            ' The pointer starts at the centre of the Max button, (170, 275) in panel coordinates.
            Cursor.Position = commandButtons(KeypadAction.Max).PointToScreen(New Point(commandButtons(KeypadAction.Max).Width \ 2, commandButtons(KeypadAction.Max).Height \ 2))
            isOpen = True
            currentValue = 0
            Dim waitCount As Integer = 0
            Dim waitLimit As Integer = 5
            ' waitCount reaches 5 on the fifth pass, so inputEnabled turns True just before that
            ' pass's DoEvents; clicks handled in the first four passes, about 400 ms, are dropped
            ' by the handlers.
            Do
                If waitCount < waitLimit Then
                    waitCount += 1
                    If waitCount = waitLimit Then
                        inputEnabled = True
                    End If
                End If
                ' The click handlers run inside DoEvents on this thread, which is how isOpen can
                ' change between passes.
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Loop While isOpen
        End With
        Dim result = confirmed
        ' quantity is set even after Cancel or CancelEntry; only the return value says whether to
        ' use it.
        quantity = currentValue
        ' The panel is hidden and the parent repainted only while the panel still has a parent.
        If Not IsNothing(calcPanel.Parent) Then
            calcPanel.Visible = False
            calcPanel.Parent.Refresh()
        End If



        Return result
    End Function

    ''' <summary>
    ''' Hiding does not end a running AskQuantity loop; only Cancel, Confirm or CancelEntry clears
    ''' isOpen.
    ''' </summary>
    Public Sub Hide()
        calcPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Ends AskQuantity's wait loop from outside the keypad and leaves confirmed as it is, so the
    ''' call returns False unless Confirm had already closed it.
    ''' </summary>
    Public Sub CancelEntry()
        isOpen = False
    End Sub
End Class
