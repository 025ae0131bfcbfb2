''' <summary>
''' Two screen panels that draw onto bitmaps: ReportPanel runs one day's settlement and paints a
''' report of it, and RoomPricePanel offers six price levels to pick from. RunDailySettlement
''' empties the shared _items collection and lets the finance, facility and progress objects fill it
''' in a fixed order. It then compares SumDailyCounts with gcs before DrawReport lays the entries
''' out in three columns. Each column keeps a running row counter that DrawSection and DrawLine
''' advance, so later boxes stack below earlier ones. RoomPricePanel's Open draws the list and
''' paints six buttons whose Tag carries the level stored on click.
''' </summary>
Public Class ReportPanel
    Inherits ScreenPanel
    Public Event Closed As CloseHandler
    Public Event Confirmed As ConfirmHandler
    Public Event StateChanged As StateHandler

    ''' <summary>
    ''' Picks one of three fixed columns: Guild at left 20, Hotel at 440, Shop at 860, each 400
    ''' wide.
    ''' </summary>
    Private Enum ReportCategory
        Guild
        Hotel
        Shop
    End Enum

    ''' <summary>
    ''' Draws one text line in the column at the row its counter points to, then advances that
    ''' counter by one, so consecutive calls stack 20 pixels apart from y 120; e.g. with _hotelRows
    ''' at 2 the line lands at y 160.
    ''' </summary>
    Private Sub DrawLine(ByRef canvas As Graphics, category As ReportCategory, key As String, text As String, textColor As Color)

        'まず座標を算出
        Dim x As Integer = 120
        Dim px As Integer = 0
        Dim sx As Integer = 0

        Select Case category
            Case ReportCategory.Hotel
                px = 440
                sx = 400
                ' x is the top coordinate passed to DrawOutlinedText; the counter is read before
                ' it is incremented.
                x = 120 + _hotelRows * 20
                _hotelRows += 1
            Case ReportCategory.Shop
                px = 860
                sx = 400
                x = 120 + _shopRows * 20
                _shopRows += 1
            Case ReportCategory.Guild
                px = 20
                sx = 400
                x = 120 + _guildRows * 20
                _guildRows += 1
        End Select

        GraphicsHelper.DrawOutlinedText(canvas, text, Fonts.MsUiGothic13, 0, px, x, sx, 22, textColor, Color.Aqua, StringAlignment.Near, StringAlignment.Near)

    End Sub

    ''' <summary>指定した項目のコレクション数を返す</summary>
    ''' <param name="key">項目名</param>
    Private Function CountRows(ByVal key As String) As Integer

        Dim count As Integer = 0
        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso CBool(item.uo(3)) Then
                count += 1
            End If
        Next
        Return count

    End Function

    ''' <summary>指定した項目のチェックを返す</summary>
    ''' <param name="key">項目名</param>
    ''' <param name="index">番号(1から)</param>
    Private Function GetRowLabel(ByVal key As String, index As Integer) As String

        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso CBool(item.uo(3)) AndAlso CInt(item.uo(1)) = index Then
                Return item.uo(2)
            End If
        Next
        Return ""

    End Function

    ''' <summary>指定した項目のベースを返す</summary>
    ''' <param name="key">項目名</param>
    Private Function GetBase(ByVal key As String) As Integer

        For Each item As ListItem In _items
            If item.uo(0) = key Then
                Return CInt(item.uo(1))
            End If
        Next
        Return 0

    End Function

    ''' <summary>指定した項目のベース番号を返す</summary>
    ''' <param name="key">項目名</param>
    ''' <param name="index">番号(1から)</param>
    Private Function GetBaseValue(ByVal key As String, ByVal index As Integer) As String

        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso Not CBool(item.uo(3)) Then
                Return CStr(CInt(item.uo(index)))
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Element 2 of the key's header entry, drawn centred at the top of its section box; empty when
    ''' there is none.
    ''' </summary>
    Private Function GetHeader(ByVal key As String) As String

        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso Not CBool(item.uo(3)) Then
                Return item.uo(2)
            End If
        Next
        Return ""

    End Function
    ''' <summary>
    ''' Prefixes "#" to element 5 of the first entry for key, so element 5 must be a hex code such
    ''' as FF0000 (red); White when key is absent.
    ''' </summary>
    Private Function GetColor(ByVal key As String) As Color

        For Each item As ListItem In _items
            If item.uo(0) = key Then
                Return ColorTranslator.FromHtml("#" & item.uo(5))
            End If
        Next
        Return Color.White

    End Function

    ''' <summary>
    ''' Element 4 of the matching row entry, matched like GetRowLabel; DrawSection right-aligns it
    ''' and skips it when empty.
    ''' </summary>
    Private Function GetRowValue(ByVal key As String, ByVal index As Integer) As String

        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso CBool(item.uo(3)) AndAlso CInt(item.uo(1)) = index Then
                Return item.uo(4)
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Element 6 of the matching row entry; DrawSection draws it only when non-empty.
    ''' </summary>
    Private Function GetRowNote(ByVal key As String, ByVal index As Integer) As String

        For Each item As ListItem In _items
            If item.uo(0) = key AndAlso CBool(item.uo(3)) AndAlso CInt(item.uo(1)) = index Then
                Return item.uo(6)
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Draws a framed section for key in the chosen column: a header, then rows numbered from 1
    ''' with label, optional note and value. The box is 20*(count+2) high and the counter advances
    ''' by count+3, leaving one blank line; e.g. 4 rows give a 120-pixel box and move the counter by
    ''' 7. A key with no rows draws nothing and leaves the counter alone.
    ''' </summary>
    Private Sub DrawSection(canvas As Graphics, ByVal key As String, ByVal category As ReportCategory, Optional ByVal maxRows As Integer = 26, Optional ByVal noteAlign As StringAlignment = StringAlignment.Far, Optional ByVal noteOffset As Integer = 50, Optional ByVal noteWidth As Integer = 200)

        Dim count As Integer = CountRows(key)

        ' Only indices 1 to maxRows are looked up, so row entries with a larger index are never
        ' drawn.
        If count > maxRows Then
            count = maxRows
        End If

        If count > 0 Then

            Dim boxTop As Integer = 0
            Dim boxLeft As Integer = 0
            Dim boxWidth As Integer = 0
            Dim boxHeight As Integer = 20 * (count + 2)

            Select Case category
                Case ReportCategory.Hotel
                    boxLeft = 440
                    boxWidth = 400
                    ' Top is taken before the counter moves, so call order within a column fixes
                    ' vertical order.
                    boxTop = 120 + _hotelRows * 20
                    _hotelRows += (3 + count)
                Case ReportCategory.Shop
                    boxLeft = 860
                    boxWidth = 400
                    boxTop = 120 + _shopRows * 20
                    _shopRows += (3 + count)
                Case ReportCategory.Guild
                    boxLeft = 20
                    boxWidth = 400
                    boxTop = 120 + _guildRows * 20
                    _guildRows += (3 + count)
            End Select

            GraphicsHelper.xa(canvas, SceneRenderer.Images.GetBitmap(""), boxLeft, boxTop, boxWidth, boxHeight, 20, 20)

            Dim header As String = GetHeader(key)
            GraphicsHelper.wx(canvas, header, Fonts.Meiryo14Regular, New RectangleF(boxLeft, boxTop + 10, boxWidth, 25), Color.White, StringAlignment.Center, StringAlignment.Center, False)

            ' Row i sits 32 + 20*i below the box top, beneath the 25-pixel header band that starts
            ' at +10.
            For i As Integer = 0 To count - 1

                Dim label As String = GetRowLabel(key, i + 1)
                GraphicsHelper.wx(canvas, label, Fonts.Meiryo12, New RectangleF(boxLeft + 20, boxTop + 32 + i * 20, boxWidth, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)

                Dim note As String = GetRowNote(key, i + 1)
                If note <> "" Then
                    ' The note starts noteOffset right of the box edge and is noteWidth wide,
                    ' letting each caller place it per section.
                    GraphicsHelper.wx(canvas, note, Fonts.Meiryo12, New RectangleF(boxLeft + noteOffset, boxTop + 32 + i * 20, noteWidth, 20), Color.White, noteAlign, StringAlignment.Center, False)
                End If

                Dim value As String = GetRowValue(key, i + 1)
                If value <> "" Then
                    ' The value rectangle is inset 20 on both sides with far alignment, so it sits
                    ' against the right edge of the box.
                    GraphicsHelper.wx(canvas, value, Fonts.Meiryo12, New RectangleF(boxLeft + 20, boxTop + 32 + i * 20, boxWidth - 40, 20), Color.White, StringAlignment.Far, StringAlignment.Center, False)
                End If
            Next
        End If

    End Sub

    Private Const BaseY As Integer = 120
    Private Const LineHeight As Integer = 20
    Private Const GuildColumnX As Integer = 20
    Private Const HotelColumnX As Integer = 440
    Private Const ShopColumnX As Integer = 860
    Private Const GuildColumnWidth As Integer = 400
    Private Const HotelColumnWidth As Integer = 400
    Private Const ShopColumnWidth As Integer = 400

    ''' <summary>
    ''' Per-column row counts, zeroed in DrawReport and advanced by DrawLine and DrawSection.
    ''' </summary>
    Private _guildRows As Integer
    Private _hotelRows As Integer
    Private _shopRows As Integer
    Private _title As String
    Private _picture As PictureBox

    ''' <summary>
    ''' Paints the report: a centred title banner, then either five sections and the status bar when
    ''' _solvent is True, or the bankruptcy text with one button labelled for returning to the
    ''' title. Needs RunDailySettlement to have filled _items and set _solvent first.
    ''' </summary>
    Private Sub DrawReport()

        Dim messages As String() = New String(4) {}

        Const p0 = 400
        ' Centres the 400-wide banner in 1280 pixels: (1280 - 400) \ 2 = 440.
        Const x0 = (1280 - p0) \ 2
        Const y0 = 60

        ' Zeroing here keeps a redrawn report from starting below the previous one's rows.
        _guildRows = 0
        _hotelRows = 0
        _shopRows = 0

        Using gr As Graphics = RenderBackground(True, 0)

            With gr
                'x0座標
                'y0座標
                'p0幅

                SceneRenderer.DrawIconSized(gr, "calcmsg", x0, y0, p0, 50)
                Dim title As String = "業務報告"
                GraphicsHelper.DrawOutlinedText(gr, title, Fonts.Meiryo18Bold, 1, x0, y0, p0, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

                If _solvent Then
                    ' Guild and city share the left column, influence and shop share the right, so
                    ' each pair stacks in call order; e.g. city starts below the guild box.
                    DrawSection(gr, "guild", ReportCategory.Guild, 26, StringAlignment.Far, 120, 120)
                    DrawSection(gr, "influence", ReportCategory.Shop, 26, StringAlignment.Center, 100, 300)
                    DrawSection(gr, "hotel", ReportCategory.Hotel, 26, StringAlignment.Far, 120, 120)
                    DrawSection(gr, "shop", ReportCategory.Shop)
                    DrawSection(gr, "city", ReportCategory.Guild, 26, StringAlignment.Far, 50, 200)

                    SceneRenderer.DrawStatusBar(gr)
                    Dim button As OverlayPictureBox = BackButton
                    ' Moves the mouse pointer to the centre of the back button.
                    System.Windows.Forms.Cursor.Position = button.PointToScreen(New Point(button.Width \ 2, button.Height \ 2))
                Else
                    ' The back button is hidden and the execute button relabelled and activated;
                    ' OnRightClicked also ignores right clicks here because _solvent is False.
                    BackButton.Visible = False
                    Dim btn As OverlayPictureBox = ExecuteButton
                    btn.Text = "タイトルへ戻る"
                    btn.Visible = True
                    btn.Active = True

                    With gr
                        GraphicsHelper.DrawOutlinedText(gr, "資金不足で、宿屋は破産しました", Fonts.MsUiGothic26Bold, 0, 20, 120, 600, 30, Color.Red, Color.Aqua, StringAlignment.Near, StringAlignment.Near)
                    End With
                End If

            End With

        End Using

        ' Re-enables the panel that RunDailySettlement disabled.
        Me.Enabled = True
        RefreshButtons()

    End Sub

    ''' <summary>
    ''' Runs one day. It disables the panel, clears the screen and _items, hides both buttons and
    ''' pumps messages so the blank screen shows. The daily steps then run in a fixed order, each
    ''' receiving _items. Only when SumDailyCounts is at most gcs is that sum passed to SpendGold
    ''' and _solvent set.
    ''' </summary>
    Public Sub RunDailySettlement()

        Me.Enabled = False

        ResetScreen()

        Using canvas As Graphics = RenderBackground(True, 0)

        End Using

        _items.Clear()
        ExecuteButton.Visible = False
        BackButton.Visible = False
        ' DoEvents lets the cleared screen repaint before the daily steps run.
        Application.DoEvents()

        ' Reset each day so an earlier result never carries over.
        _solvent = False
        SceneRenderer.Finance.ResetDailyCounts()
        SceneRenderer.Facilities.SimulateDay(_items)
        SceneRenderer.Finance.AdvanceQuestsAndMissions(_items)
        SceneRenderer.Progress.ApplyShopTurn(_items)
        SceneRenderer.Facilities.ProcessDailyEvents(_items)
        SceneRenderer.Progress.ApplyGuildTurn(_items)
        SceneRenderer.Finance.AdvanceDay(_items)

        ' A sum exactly equal to gcs still counts as solvent.
        If SceneRenderer.Finance.SumDailyCounts() <= SceneRenderer.Finance.gcs Then
            SceneRenderer.Finance.SpendGold(SceneRenderer.Finance.SumDailyCounts())
            _solvent = True
            BackButton.Visible = True
        End If

        DrawReport()

        BackButton.Redraw()

    End Sub

    ''' <summary>
    ''' Passes 確認 to the base panel, turns keys off and cancel on, and creates the collection the
    ''' daily steps fill.
    ''' </summary>
    Public Sub New(e As PictureBox)
        MyBase.New(e, "", "確認")

        Me._keyEnabled = False
        Me._cancelEnabled = True
        Me.ImageName = "front"
        _items = New Microsoft.VisualBasic.Collection
    End Sub

    Public Delegate Sub CloseHandler()
    Public Delegate Sub ConfirmHandler()
    Public Delegate Sub StateHandler()

    ''' <summary>
    ''' Closed listeners run before the panel hides.
    ''' </summary>
    Private Sub OnExecuteRequested() Handles MyBase.ExecuteRequested
        RaiseEvent Closed()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Right clicks cancel only after a solvent day, so the bankruptcy screen is left only through
    ''' the execute button.
    ''' </summary>
    Private Sub OnRightClicked() Handles MyBase.RightClicked
        If _solvent Then
            CancelAndHide()
        End If
    End Sub

    ''' <summary>
    ''' Set by RunDailySettlement, read by DrawReport and OnRightClicked.
    ''' </summary>
    Private _solvent As Boolean

    Private _counter As Integer
    Private _flag As Boolean

    ''' <summary>
    ''' Iterated as ListItem everywhere, so any entry of another type throws in the For Each loops.
    ''' </summary>
    Private _items As Microsoft.VisualBasic.Collection

End Class

''' <summary>
''' Six price rows, each with a button to its right; a click stores the button's level in gdq and
''' confirms.
''' </summary>
Public Class RoomPricePanel
    Inherits ScreenPanel

    Private _actionType As TextCatalog.ActionType

    Dim _messagePicture As PictureBox

    Private Const MessageWidth As Integer = 800
    Private Const MessageLeft As Integer = 240
    Private Const MessageTop As Integer = 580

    Private Const MessageHeight As Integer = 130
    Private Const LineCount As Integer = 3
    Private Const LineStart As Integer = 1

    Private Const RowTop As Integer = 120
    Private Const RowMargin As Integer = 20

    Private Const RowWidth As Integer = 600
    Private Const RowHeight As Integer = 50
    Private Const CornerSize As Integer = 20

    Private Const RowLeft As Integer = 340
    Private Const ButtonWidth As Integer = 120

    Private Const ButtonLeft As Integer = 960

    ''' <summary>
    ''' Six buttons, indices 0 to 5; button i sits at y 120 + 70*i and carries Tag i + 1.
    ''' </summary>
    Dim _priceButtons(5) As PictureBox

    ''' <summary>
    ''' Draws the title, six framed rows 70 pixels apart from y 120 with level name and multiplier
    ''' text, and a star left of the row whose number equals gdq, then fills the message box.
    ''' </summary>
    Private Sub DrawPriceList()

        Const p0 = 400
        Const x0 = (1280 - p0) \ 2
        Const y0 = 60

        Using gr As Graphics = RenderBackground(True, 0)
            With gr

                SceneRenderer.DrawIconSized(gr, "calcmsg", x0, y0, p0, 50)
                Dim title As String = SceneRenderer.Guilds.ActionTypeText(_actionType)
                GraphicsHelper.DrawOutlinedText(gr, title, Fonts.Meiryo18Bold, 1, x0, y0, p0, 50, Color.White, Color.Gold, StringAlignment.Center, StringAlignment.Center)

                For row = 0 To 5
                    GraphicsHelper.xa(gr, SceneRenderer.Images.GetBitmap(""), RowLeft, RowTop + row * 70, RowWidth, RowHeight, CornerSize, CornerSize)
                    GraphicsHelper.DrawOutlinedText(gr, SceneRenderer.Guilds.PriceLevelText(CType(row + 1, TextCatalog.PriceLevel)), Fonts.Meiryo16Bold, 1, RowLeft + 20, RowTop + row * 70, RowWidth, RowHeight, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)
                    ' Text from dly for level row + 1, so levels run 1 to 6.
                    Dim strMsg As String = "宿泊料金を" & SceneRenderer.Facilities.dly(CType(row + 1, TextCatalog.PriceLevel)) & "倍にします"
                    GraphicsHelper.DrawOutlinedText(gr, strMsg, Fonts.Meiryo16Bold, 1, RowLeft + 120, RowTop + row * 70, RowWidth, RowHeight, Color.White, Color.Gold, StringAlignment.Near, StringAlignment.Center)
                    '現在設定
                    If (row + 1) = SceneRenderer.Facilities.gdq Then SceneRenderer.DrawIconSized(gr, "star50", RowLeft - 50, RowTop + row * 70, RowHeight, RowHeight)
                Next

                SceneRenderer.DrawStatusBar(gr)
            End With
        End Using

        ' Five slots with four filled; DrawMessages skips the empty fifth, since Nothing compares
        ' equal to "".
        Dim msg(4) As String
        '画面下部

        msg(0) = "料金変更はマナを消費しません"
        msg(1) = "料金が安いほど、宿泊客の満足度が高くなります"
        msg(2) = "現在の設定は、" & SceneRenderer.Guilds.PriceLevelText(CType(SceneRenderer.Facilities.gdq, TextCatalog.PriceLevel)) & "です"
        msg(3) = "料理の値段には影響を与えません"
        RefreshButtons()
        DrawMessages(msg)
    End Sub

    ''' <summary>
    ''' Stores the action type used for the title, draws the list and back button, then repaints
    ''' each price button. It copies the part of the panel Image under the button, overlays the
    ''' "button" bitmap and writes the label. This must follow DrawPriceList so the copy picks up
    ''' the fresh background.
    ''' </summary>
    Public Sub Open(e As TextCatalog.ActionType)
        _actionType = e
        ResetScreen()
        DrawPriceList()
        BackButton.Redraw()

        For i = 0 To System.Linq.Enumerable.Count(_priceButtons) - 1
            Using gr As Graphics = Graphics.FromImage(_priceButtons(i).Image)
                With _priceButtons(i)
                    ' Copies the panel Image at the button's bounds to the button's origin so its
                    ' corners match the background.
                    gr.DrawImage(Image, 0, 0, New Rectangle(.Left, .Top, .Width, .Height), GraphicsUnit.Pixel)
                    gr.DrawImage(image:=SceneRenderer.Images.GetBitmap("button"), x:=0, y:=0, srcRect:=New Rectangle(0, 0, .Width, .Height), srcUnit:=GraphicsUnit.Pixel)

                    GraphicsHelper.DrawOutlinedText(gr, "設定する", Fonts.Meiryo14BoldAlt, 1, 0, 0, 120, 50, Color.Black, Color.Pink, StringAlignment.Center, StringAlignment.Center)
                    .Refresh()
                End With
            End Using
        Next

    End Sub

    ''' <summary>
    ''' Builds an 800x130 message picture at (240, 580) and six 120x50 buttons at x 960, each wired
    ''' to OnPriceButtonClick.
    ''' </summary>
    Public Sub New(e As PictureBox)
        MyBase.New(e, "", "")

        Me._keyEnabled = False
        Me.ImageName = "front"
        ExecuteButton.Visible = False

        Me._messagePicture = New PictureBox
        With Me._messagePicture
            .Location = New Point(MessageLeft, MessageTop)
            Dim bmp As Bitmap = GraphicsHelper.vi(MessageWidth, MessageHeight)
            .Image = bmp
            .Size = bmp.Size
            .Visible = True
        End With
        Me.Controls.Add(_messagePicture)

        For i = 0 To _priceButtons.Count - 1

            _priceButtons(i) = New PictureBox
            With _priceButtons(i)
                Dim bmp As Bitmap = GraphicsHelper.vi(ButtonWidth, RowHeight)
                .Location = New Point(ButtonLeft, RowTop + i * 70)
                .Image = bmp
                .Size = bmp.Size
                ' The level is 1-based: button 0 gets 1, button 5 gets 6.
                .Tag = i + 1
            End With
            AddHandler _priceButtons(i).MouseClick, AddressOf OnPriceButtonClick
            Me.Controls.Add(_priceButtons(i))

        Next

    End Sub

    ''' <summary>
    ''' Takes the level from Tag, calls PlayByName("other"), stores the level in gdq, then
    ''' HideAndConfirm.
    ''' </summary>
    Private Sub OnPriceButtonClick(sender As Object, e As MouseEventArgs)
        Dim level As Integer = CInt(DirectCast(sender, PictureBox).Tag)
        SceneRenderer.Rooms.PlayByName("other")
        SceneRenderer.Facilities.gdq = level
        Me.HideAndConfirm()
    End Sub

    Private Sub DrawMessages(ByVal msg As String())

        Using gr As Graphics = Graphics.FromImage(_messagePicture.Image)
            ' These literals repeat MessageLeft, MessageTop, MessageWidth and MessageHeight, so
            ' changing the constants needs this rectangle changed too.
            gr.DrawImage(Image, 0, 0, New Rectangle(240, 580, 800, 130), GraphicsUnit.Pixel)

            GraphicsHelper.xa(gr, SceneRenderer.Images.GetBitmap(""), 0, 0, 800, 130, 20, 20)

            For i As Integer = 0 To System.Linq.Enumerable.Count(msg) - 1
                If msg(i) <> "" Then GraphicsHelper.wx(gr, msg(i), Fonts.Meiryo14Regular, New RectangleF(25, 10 + i * 20, 790, 20), Color.White, StringAlignment.Near, StringAlignment.Center, False)
            Next
        End Using

        _messagePicture.Refresh()

    End Sub

End Class
