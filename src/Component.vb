''' <summary>
''' Draws two controls that sit on a parent PictureBox and paint into their own bitmap. One is a
''' button built in layers: a slice of the parent's picture, an optional translucent fill, one state
''' image and centred text. The other is a horizontal value slider with optional arrow ends. Both
''' copy the part of the parent's Image lying under them as their first layer, so the parent must be
''' a PictureBox holding an image. The button needs CanvasSize set to create its bitmap; the slider
''' builds its bitmap on each resize. Most appearance setters store a value only and show nothing
''' until the next Redraw, hover change or value change.
''' </summary>
Public Class OverlayPictureBox
    Inherits PictureBox

#Region "   Private    "
    ''' <summary>
    ''' Checked, hover, unchecked and disabled bitmaps are only referenced here and are never
    ''' disposed by this class, so the caller must keep them alive for as long as the button may
    ''' redraw.
    ''' </summary>
    Private _checkedImage As Bitmap                     ' ボタンが押された時の画像
    Private _hoverImage As Bitmap                       ' マウスが重なった時の画像
    Private _uncheckedImage As Bitmap                   ' ボタンが押されていない時の画像
    ''' <summary>
    ''' The offset picks where the control-sized slice is taken from inside each state bitmap. With
    ''' offset (40, 0) and a 40×30 button, pixels 40–79 across and 0–29 down are drawn. The same
    ''' offset applies to all four state images.
    ''' </summary>
    Private _offsetX As Integer = 0                     ' 透過画像時の切り出しX位置
    Private _offsetY As Integer = 0                     ' 透過画像時の切り出しY位置
    Private _secondaryText As String = ""               ' ボタンに表示する文字列
    ''' <summary>
    ''' Chooses between the checked and unchecked image in DrawButton; changing it does not repaint,
    ''' so call Redraw afterwards.
    ''' </summary>
    Private _useCheckedImage As Boolean = True          ' True:ボタンが押された時の画像を描画する
    Private _disabledImage As Bitmap                    ' Enabled = Falseの時に使う
    ''' <summary>
    ''' Zero sends the text through GraphicsHelper.wx; any other value, including a negative one, is
    ''' passed to DrawOutlinedText as its outline width.
    ''' </summary>
    Private _textOutlineWidth As Integer = 1            ' 文字の出力方法 0:DrawString 1:WriteString(多重枠で出力)
    Private _textFont As Font = Control.DefaultFont     ' フォント
    Private _overlayText As String = ""                 ' 表示するテキスト
    Private _textColor As Color = Color.White           ' テキストの外周の色
    Private _outlineColor As Color = Color.Gold         ' テキストの内部を塗りつぶす色
    ''' <summary>
    ''' When True, DrawButton takes the checked/unchecked branch even while disabled with a disabled
    ''' image set, so the disabled image is never shown.
    ''' </summary>
    Private _forceOverlay As Boolean = False            ' テキスト以外をマウスオーバー時の背景で描画する
    ''' <summary>
    ''' Above zero, a FillTranslucent layer in BackColor is drawn over the parent slice before the
    ''' state image; zero or below skips it.
    ''' </summary>
    Private _shadowSize As Integer = 0                  ' フェードイン、フェードアウト用

    Public Property ShadowSize As Integer
        Get
            ShadowSize = _shadowSize
        End Get
        Set(value As Integer)
            _shadowSize = value
        End Set
    End Property

    Public Property ForceOverlay As Boolean
        Get
            ForceOverlay = _forceOverlay
        End Get
        Set(value As Boolean)
            _forceOverlay = value
        End Set
    End Property
    Public Property TextColor As Color
        Get
            TextColor = _textColor
        End Get
        Set(value As Color)
            _textColor = value
        End Set
    End Property
    Public Property OutlineColor As Color
        Get
            OutlineColor = _outlineColor
        End Get
        Set(value As Color)
            _outlineColor = value
        End Set
    End Property
    Public Property TextOutlineWidth As Integer
        Get
            TextOutlineWidth = _textOutlineWidth
        End Get
        Set(value As Integer)
            _textOutlineWidth = value
        End Set
    End Property
    Public WriteOnly Property TextFont As Font
        Set(value As Font)
            _textFont = value
        End Set
    End Property
    Public Property OverlayText As String
        Get
            OverlayText = _overlayText
        End Get
        Set(value As String)
            _overlayText = value
        End Set
    End Property
    Public Property UseCheckedImage As Boolean
        Get
            UseCheckedImage = _useCheckedImage
        End Get
        Set(value As Boolean)
            _useCheckedImage = value
        End Set
    End Property
    Public Property SecondaryText As String
        Get
            SecondaryText = _secondaryText
        End Get
        Set(value As String)
            _secondaryText = value
        End Set
    End Property
    Public Sub SetUncheckedImage(ByRef img As Bitmap)
        _uncheckedImage = img
    End Sub
    Public Sub SetCheckedImage(ByRef img As Bitmap)
        _checkedImage = img
    End Sub
    Public Sub SetHoverImage(ByRef img As Bitmap)
        _hoverImage = img
    End Sub
    Public Sub SetDisabledImage(ByRef img As Bitmap)
        _disabledImage = img
    End Sub
    ''' <summary>
    ''' Write-only; the new offset takes effect at the next draw.
    ''' </summary>
    Public WriteOnly Property ImageOffset As Point
        Set(value As Point)
            _offsetX = value.X
            _offsetY = value.Y
        End Set
    End Property
    Public Property CanvasSize As Size
        Get
            CanvasSize = Me.Size
        End Get
        Set(value As Size)
            ' The old Image is detached before Dispose, so the control is never left holding a
            ' disposed bitmap.
            If IsNothing(Image) = False Then
                Dim oldImage As Drawing.Image = Image
                Image = Nothing
                oldImage.Dispose()
            End If
            ' The first block always leaves Image as Nothing, so this block runs on every set.
            ' Nothing is painted into the new bitmap here; the button appears only after Redraw,
            ' Active or a mouse event draws into it.
            If IsNothing(Image) Then
                Dim bm As Bitmap = GraphicsHelper.vi(value.Width, value.Height)
                Image = bm
                ' Size follows the bitmap's size, so the Width and Height that DrawButton uses for
                ' its rectangles match the canvas.
                Me.Size = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Use Active rather than Enabled to toggle the button: this setter repaints. Assigning Enabled
    ''' directly leaves the old state image on screen until the next draw.
    ''' </summary>
    Public Property Active As Boolean
        Get
            Active = Me.Enabled
        End Get
        Set(value As Boolean)
            Me.Enabled = value
            DrawButton()
        End Set
    End Property
    ''' <summary>
    ''' Callers use this after changing images, text or colours, because those setters do not
    ''' repaint.
    ''' </summary>
    Public Sub Redraw()
        DrawButton()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole bitmap layer by layer, each layer drawn over the last. It does nothing
    ''' while Image is Nothing, that is, before CanvasSize is set.
    ''' </summary>
    Private Sub DrawButton()
        If IsNothing(Image) = False Then
            Using gr As Graphics = Graphics.FromImage(Image)
                Dim parentBox As PictureBox
                ' 背景画像セット
                parentBox = CType(Me.Parent, PictureBox)
                ' Copies the parent's pixels at this control's Left, Top, Width and Height, so the
                ' button appears to sit on the parent's picture. A button at (100, 50) sized 40×30
                ' copies parent pixels 100–139 across and 50–79 down. The cast requires Parent to
                ' be a PictureBox with an Image.
                gr.DrawImage(parentBox.Image,
                             0, 0,
                             New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height),
                             GraphicsUnit.Pixel)
                ' フェードイン、アウト用フィルタ
                If _shadowSize > 0 Then
                    GraphicsHelper.FillTranslucent(gr, New Point(0, 0), New Size(Me.Width, Me.Height), BackColor, _shadowSize)
                End If
                ' 図描画
                If Me.Enabled = True OrElse IsNothing(_disabledImage) OrElse _forceOverlay = True Then
                    ' 通常
                    If _useCheckedImage Then
                        ' This normal branch runs unless Enabled is False, a disabled image is set
                        ' and ForceOverlay is False. A disabled button without a disabled image
                        ' therefore still shows its checked or unchecked image.
                        If IsNothing(_checkedImage) = False Then
                            gr.DrawImage(_checkedImage,
                                         0, 0,
                                         New Rectangle(_offsetX, _offsetY, Me.Width, Me.Height),
                                         GraphicsUnit.Pixel)
                        Else
                            ' A missing state image is replaced by solid white over the whole
                            ' control, which hides the parent slice and any translucent layer.
                            gr.FillRectangle(Brushes.White, New Rectangle(0, 0, Me.Width, Me.Height))
                        End If
                    Else
                        If IsNothing(_uncheckedImage) = False Then
                            gr.DrawImage(_uncheckedImage,
                                         0, 0,
                                         New Rectangle(_offsetX, _offsetY, Me.Width, Me.Height),
                                         GraphicsUnit.Pixel)
                        Else
                            gr.FillRectangle(Brushes.White, New Rectangle(0, 0, Me.Width, Me.Height))
                        End If
                    End If
                Else
                    ' Disableの時に（Imageをセットしていれば）
                    If IsNothing(_disabledImage) = False Then
                        ' This point is reached only with Enabled False, ForceOverlay False and a
                        ' disabled image set, so the check above it always passes.
                        gr.DrawImage(_disabledImage,
                                     0, 0,
                                     New Rectangle(_offsetX, _offsetY, Me.Width, Me.Height),
                                     GraphicsUnit.Pixel)
                    End If
                End If
                ' 文字描画
                If _overlayText <> "" Then
                    If _textOutlineWidth = 0 Then
                        ' Both text routes centre the text horizontally and vertically in the full
                        ' control rectangle and draw it last, on top of every image layer.
                        GraphicsHelper.wx(gr, _overlayText, _textFont, New RectangleF(0, 0, Me.Width, Me.Height), _textColor, StringAlignment.Center, StringAlignment.Center, False)
                    Else
                        ' Both TextColor and OutlineColor go to DrawOutlinedText together with the
                        ' width; the zero-width route above receives only TextColor.
                        GraphicsHelper.DrawOutlinedText(gr, _overlayText, _textFont, _textOutlineWidth, 0, 0, Me.Width, Me.Height, _textColor, _outlineColor, StringAlignment.Center, StringAlignment.Center)
                    End If
                End If
            End Using
            ' Drawing into the Image bitmap in place does not make the PictureBox repaint by
            ' itself, so Refresh is needed.
            Me.Refresh()
        End If
    End Sub
#End Region
#Region "   Public     "
    ''' <summary>
    ''' The button adds itself to grp's Controls, which makes grp its Parent. DrawButton and the
    ''' hover handler later cast that Parent to PictureBox and read its Image.
    ''' </summary>
    Public Sub New(ByVal grp As PictureBox)
        MyBase.New()
        Me.Name = "PictureBox"
        ' BackColor is also the colour FillTranslucent receives when ShadowSize is above zero.
        Me.BackColor = Color.Transparent
        grp.Controls.Add(Me)
    End Sub

    ''' <summary>
    ''' The hover look is drawn only when both the bitmap and a hover image exist; otherwise
    ''' entering leaves the current drawing untouched. It ignores Enabled, UseCheckedImage and
    ''' ForceOverlay, so a disabled button also shows the hover image.
    ''' </summary>
    Private Sub OverlayPictureBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' フォーカスセットされた時
        If IsNothing(Image) = False AndAlso IsNothing(_hoverImage) = False Then
            Using gr As Graphics = Graphics.FromImage(Image)
                Dim parentBox As PictureBox
                ' 背景画像セット
                parentBox = CType(Me.Parent, PictureBox)
                ' Uses the same layer order as DrawButton: parent slice, optional fill, image,
                ' text. Only the middle image differs between the hover look and the normal look.
                gr.DrawImage(parentBox.Image,
                             0, 0,
                             New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height),
                             GraphicsUnit.Pixel)
                ' フェードイン、アウト用フィルタ
                If _shadowSize > 0 Then
                    GraphicsHelper.FillTranslucent(gr, New Point(0, 0), New Size(Me.Width, Me.Height), BackColor, _shadowSize)
                End If

                If IsNothing(_hoverImage) = False Then
                    gr.DrawImage(_hoverImage,
                                 0, 0,
                                 New Rectangle(_offsetX, _offsetY, Me.Width, Me.Height),
                                 GraphicsUnit.Pixel)
                Else
                    gr.FillRectangle(Brushes.White, New Rectangle(0, 0, Me.Width, Me.Height))
                End If
                ' 文字描画
                If _overlayText <> "" Then
                    If _textOutlineWidth = 0 Then
                        GraphicsHelper.wx(gr, _overlayText, _textFont, New RectangleF(0, 0, Me.Width, Me.Height), _textColor, StringAlignment.Center, StringAlignment.Center, False)
                    Else
                        GraphicsHelper.DrawOutlinedText(gr, _overlayText, _textFont, _textOutlineWidth, 0, 0, Me.Width, Me.Height, _textColor, _outlineColor, StringAlignment.Center, StringAlignment.Center)
                    End If
                End If

            End Using
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' DrawButton repaints from Enabled, UseCheckedImage and ForceOverlay, which restores whichever
    ''' image applied before the hover.
    ''' </summary>
    Private Sub OverlayPictureBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' フォーカスリリース時
        DrawButton()
    End Sub
    ''' <summary>
    ''' Runs the Click handlers through OnClick as a real click would, without mouse events or a
    ''' redraw.
    ''' </summary>
    Public Sub SimulateClick()
        Me.OnClick(New System.EventArgs)
    End Sub
#End Region

    ' Names the callers use
    Public Property fxo As Boolean
        Get
            ' fxo, IsActive and IsEnabled all forward to Active, so setting any of them changes
            ' Enabled and repaints.
            Return Me.Active
        End Get
        Set(value As Boolean)
            Me.Active = value
        End Set
    End Property
    Public Property IsActive As Boolean
        Get
            Return Me.Active
        End Get
        Set(value As Boolean)
            Me.Active = value
        End Set
    End Property
    Public Property IsEnabled As Boolean
        Get
            Return Me.Active
        End Get
        Set(value As Boolean)
            Me.Active = value
        End Set
    End Property
    Public Sub aqg()
        Redraw()
    End Sub

End Class
Partial Public Class ValueSlider
    Inherits PictureBox
    Public Delegate Sub ValueChangedHandler(ByRef Value As Integer)
    ''' <summary>
    ''' Handlers receive the stored value after clamping; the event is raised before the bar is
    ''' redrawn.
    ''' </summary>
    Public Event ValueChanged As ValueChangedHandler
    Private Enum HitArea
        None = 1
        LeftArrow = 2
        RightArrow = 3
        Thumb = 4
    End Enum
    ''' <summary>
    ''' Updated only by MouseMove while no button is held, and reset by MouseLeave. During a press
    ''' it keeps the area last seen before the press, and that area decides what each timer tick
    ''' does.
    ''' </summary>
    Private _hoverArea As HitArea = HitArea.None

#Region " バーの設定 "
    Private _maximum As Integer = 100                       ' バーの最大範囲
    Private _minimum As Integer = 0                         ' バーの基本範囲
    Private _currentValue As Integer = 0                    ' 現在の位置
    Private _backgroundColor As Color = Color.White         ' バーの内部色
    Private _glowColor As Color = Color.Black               ' バーの外枠色
    ''' <summary>
    ''' Passed with GlowColor to FillTranslucent over the whole control on every draw.
    ''' </summary>
    Private _glowSize As Integer = 50                       ' 外枠透明度
    ''' <summary>
    ''' Affects layout only while ShowArrows is True: it moves BarStart right and shortens BarLength
    ''' by two arrow widths.
    ''' </summary>
    Private _arrowWidth As Integer = 20                     ' 両端の矢印ボタン幅
    Private _thumbWidth As Integer = 20                     ' バーの幅
    Private _showArrows As Boolean = True                   ' 左右に矢印ボタンを表示
    Private _arrowColor As Color = Color.Green              ' 矢印バーの色
    ''' <summary>
    ''' Step is used for each wheel notch and for each timer tick held on an arrow. LargeStep caps
    ''' each tick's move toward the pointer on the track.
    ''' </summary>
    Private _step As Integer = 1                            ' ロールホイール移動値
    Private _largeStep As Integer = 10                      ' クリック時のバー移動値
    ''' <summary>
    ''' True from MouseDown to MouseUp. While it is set, MouseMove sets Value from the pointer and
    ''' wheel input is ignored.
    ''' </summary>
    Private _isDragging As Boolean = False                  ' バーをドラッグ中？
    Private _arrowHighlightColor As Color = Color.Aqua      ' イベントで変更された時の色 背景透過度
    Private _arrowHighlightAlpha As Integer = 0             ' イベントで変更された時の色 アルファ値
    Private _thumbColor As Color = Color.Gold               ' バーの現在位置を示す色
    Private _thumbAlpha As Integer = 0                      ' バーの現在位置を示す色 透明度

    ' 色設定関連
    Public Property BackgroundColor As Color
        Get
            ' The colour, size and step setters in this region only store the value; call Redraw
            ' to show a visual change.
            BackgroundColor = _backgroundColor
        End Get
        Set(value As Color)
            _backgroundColor = value
        End Set
    End Property
    Public Property GlowColor As Color
        Get
            GlowColor = _glowColor
        End Get
        Set(value As Color)
            _glowColor = value
        End Set
    End Property
    Public Property GlowSize As Integer
        Get
            GlowSize = _glowSize
        End Get
        Set(value As Integer)
            _glowSize = value
        End Set
    End Property
    Public Property ArrowWidth As Integer
        Get
            ArrowWidth = _arrowWidth
        End Get
        Set(value As Integer)
            _arrowWidth = value
        End Set
    End Property
    Public Property ThumbWidth As Integer
        Get
            ThumbWidth = _thumbWidth
        End Get
        Set(value As Integer)
            _thumbWidth = value
        End Set
    End Property
    Public Property ShowArrows As Boolean
        Get
            ShowArrows = _showArrows
        End Get
        Set(value As Boolean)
            _showArrows = value
        End Set
    End Property
    Public Property ArrowColor As Color
        Get
            ArrowColor = _arrowColor
        End Get
        Set(value As Color)
            _arrowColor = value
        End Set
    End Property
    Public Property [Step] As Integer
        Get
            [Step] = _step
        End Get
        Set(value As Integer)
            _step = value
        End Set
    End Property
    Public Property LargeStep As Integer
        Get
            LargeStep = _largeStep
        End Get
        Set(value As Integer)
            _largeStep = value
        End Set
    End Property
    Public Property ArrowHighlightColor As Color
        Get
            ArrowHighlightColor = _arrowHighlightColor
        End Get
        Set(value As Color)
            _arrowHighlightColor = value
        End Set
    End Property
    Public Property ThumbColor As Color
        Get
            ThumbColor = _thumbColor
        End Get
        Set(value As Color)
            _thumbColor = value
        End Set
    End Property

#End Region

#Region " プロパティ "
    ''' <summary>
    ''' バーの最大値（この値での制限はあるが、実際の値としての制限を行うのはValueプロパティとなる)
    ''' </summary>
    Public Property Maximum As Integer
        Get
            Maximum = _maximum
        End Get
        Set(value As Integer)
            ' A new maximum is accepted only when it is above Minimum; otherwise it is ignored,
            ' though the bar still redraws. Clamping the value here raises no ValueChanged. With
            ' minimum 0 and value 80, Maximum = 50 gives value 50 with no event, and Maximum = 0
            ' is ignored.
            If _minimum < value Then
                _maximum = value
                If _currentValue > _maximum Then
                    _currentValue = _maximum
                End If
            End If
            DrawBar()
        End Set
    End Property
    ''' <summary>
    ''' バーの最小値
    ''' </summary>
    Public Property Minimum As Integer
        Get
            Minimum = _minimum
        End Get
        Set(value As Integer)
            ' Mirrors Maximum: a new minimum is accepted only below Maximum, and a value pushed up
            ' to it raises no event.
            If _maximum > value Then
                _minimum = value
                If _currentValue < _minimum Then
                    _currentValue = _minimum
                End If
            End If
            DrawBar()
        End Set
    End Property
    ''' <summary>
    ''' バーの現在の値
    ''' </summary>
    Public Property Value(Optional ByVal alwaysOnValueChange As Boolean = False) As Integer
        Get
            Value = _currentValue
        End Get
        Set(value As Integer)
            ' Out-of-range input is clamped, so with 0..100 setting 150 stores 100. The event and
            ' redraw follow only if the stored value changed, unless Value(True) = x is used,
            ' which forces both.
            Dim before As Integer = _currentValue
            If _minimum > value Then
                _currentValue = _minimum
            ElseIf _maximum < value Then
                _currentValue = _maximum
            Else
                _currentValue = value
            End If
            If before <> _currentValue Then
                RaiseEvent ValueChanged(_currentValue)
                DrawBar()
            Else
                If alwaysOnValueChange = True Then
                    RaiseEvent ValueChanged(_currentValue)
                    DrawBar()
                End If
            End If
        End Set
    End Property
#End Region

#Region " メソッド "
    ''' <summary>
    ''' バーの表示開始座標
    ''' </summary>
    Private ReadOnly Property BarStart As Integer
        Get
            ' Leftmost x of the thumb: one pixel in from the edge, plus one arrow width when
            ' arrows show. With ArrowWidth 20 this gives 21.
            Dim bx As Integer = 1
            If _showArrows = True Then bx += _arrowWidth
            BarStart = bx
        End Get
    End Property
    ''' <summary>
    ''' バーの長さ
    ''' </summary>
    Private ReadOnly Property BarLength As Integer
        Get
            ' How far the thumb's left edge can travel: the width less a pixel on each side, the
            ' thumb and both arrows. For 200 pixels with 20-pixel arrows and thumb, 200 − 2 − 20 −
            ' 40 = 138, so the left edge runs from x 21 to 159.
            Dim bs As Integer = Me.Width - 2 - _thumbWidth
            If _showArrows = True Then bs -= _arrowWidth * 2
            BarLength = bs
        End Get
    End Property

#End Region

#Region " Private"

    ''' <summary>
    ''' Draws into the bitmap created by the SizeChanged handler. The parent slice is copied only
    ''' when a Parent exists, and that Parent must be a PictureBox with an Image.
    ''' </summary>
    Private Sub DrawBar()
        Using gr As Graphics = Graphics.FromImage(Image)
            Dim bq As Integer
            Dim ar As SolidBrush
            Dim bm As PictureBox
            ' 背景セット
            If Me.Parent Is Nothing = False Then
                bm = CType(Me.Parent, PictureBox)
                gr.DrawImage(bm.Image,
                             0, 0,
                             New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height),
                             GraphicsUnit.Pixel)
            End If
            ' メイン枠
            GraphicsHelper.FillTranslucent(gr, New Point(0, 0), Me.Size, _glowColor, _glowSize)

            ' Without arrows, GraphicsHelper.ws gets the full control rectangle; with arrows, it
            ' gets the area between them, ArrowWidth in from each side.
            If _showArrows = False Then
                ' フル配置
                GraphicsHelper.ws(gr, New Rectangle(0, 0, Me.Width, Me.Height), 1, _backgroundColor)
            Else
                ' 両端配置
                ' メイン枠
                GraphicsHelper.ws(gr, New Rectangle(_arrowWidth, 0, Me.Width - _arrowWidth * 2, Me.Height), 1, _backgroundColor)
                ' 両端の矢印描画
                Dim brush As SolidBrush
                Dim PP1(2) As Point
                brush = New SolidBrush(_arrowColor)
                ' Triangle corners are placed in fifths of the arrow width and the height, using
                ' integer division. With ArrowWidth 20 and height 30, the left triangle is (4,15),
                ' (16,6), (16,24) and points left. At mr = Width − 20, the right one is (mr+4,6),
                ' (mr+4,24), (mr+16,15) and points right.
                PP1(0) = New Point(_arrowWidth \ 5, Me.Height \ 2)
                PP1(1) = New Point((_arrowWidth \ 5) * 4, Me.Height \ 5)
                PP1(2) = New Point((_arrowWidth \ 5) * 4, (Me.Height \ 5) * 4)
                gr.FillPolygon(brush, PP1, Drawing2D.FillMode.Winding)
                Dim mr As Integer = Me.Width - _arrowWidth
                PP1(0) = New Point(mr + +_arrowWidth \ 5, Me.Height \ 5)
                PP1(1) = New Point(mr + +_arrowWidth \ 5, (Me.Height \ 5) * 4)
                PP1(2) = New Point(mr + +(_arrowWidth \ 5) * 4, Me.Height \ 2)
                gr.FillPolygon(brush, PP1, Drawing2D.FillMode.Winding)
                brush.Dispose()

            End If
            ' バー左端位置生成
            bq = CInt(Fix((BarLength / (_maximum - _minimum + 1)) * (_currentValue - _minimum) + BarStart))
            ' The thumb's left edge is BarLength split into (maximum − minimum + 1) slots, times
            ' the value's offset, plus BarStart. For width 200, 0..100 and value 50: 138/101 × 50
            ' + 21 ≈ 89.3, truncated to 89. The ends are snapped: the minimum sits at BarStart,
            ' and the maximum at BarStart + BarLength, which is 159 rather than the computed 157,
            ' flush with the right arrow.
            If _currentValue = _minimum Then
                bq = BarStart
            ElseIf _currentValue = _maximum Then
                bq = BarStart + BarLength
            End If
            ' 現在位置描画
            ar = New SolidBrush(_thumbColor)
            ' Leaves a one-pixel margin above and below the thumb.
            gr.FillRectangle(ar, New Rectangle(bq, 1, _thumbWidth, Me.Height - 2))
            ar.Dispose()
            ' 両端の矢印にカーソルがあった場合の色(描画)
            If _hoverArea = HitArea.LeftArrow Then
                ' The hover highlight is drawn last, over both the arrow triangle and the glow.
                GraphicsHelper.ws(gr, New Rectangle(0, 0, _arrowWidth, Me.Height), 1, _arrowHighlightColor)
            ElseIf _hoverArea = HitArea.RightArrow Then
                GraphicsHelper.ws(gr, New Rectangle(Me.Width - _arrowWidth, 0, _arrowWidth, Me.Height), 1, _arrowHighlightColor)
            End If
        End Using
        Me.Refresh()

    End Sub
#End Region
#Region " Public"
    Public Sub Redraw()
        DrawBar()
    End Sub
#End Region

#Region " クリックで動くタイマー King Crimson "

    ''' <summary>
    ''' Fires every 100 ms while a button is held. MouseDown enables it; MouseUp and MouseLeave
    ''' disable it.
    ''' </summary>
    Private WithEvents Timer1 As Timer

    ''' <summary>
    ''' The bitmap that DrawBar draws into is created in the SizeChanged handler, not here.
    ''' </summary>
    Public Sub New()
        Me.Name = "PictureBox"
        Timer1 = New Timer()
        With Timer1
            .Interval = 100                                    '1000分の1秒
            .Enabled = False
        End With
    End Sub

    ''' <summary>
    ''' Pixels left of ArrowWidth belong to the left arrow and those right of Width − ArrowWidth to
    ''' the right arrow; both boundary pixels count as track. With width 200 and 20-pixel arrows: x
    ''' 0–19 is left, 181–199 is right, 20–180 is track. Without arrows every x is track.
    ''' </summary>
    Private Function GetHitArea(ByVal x As Integer) As HitArea
        Dim tp As HitArea = HitArea.None
        If _showArrows = True Then
            If x < _arrowWidth Then
                tp = HitArea.LeftArrow
            ElseIf x > Me.Width - _arrowWidth Then
                tp = HitArea.RightArrow
            Else
                tp = HitArea.Thumb
            End If
        Else
            tp = HitArea.Thumb
        End If
        Return tp
    End Function
    Private Function PositionToValue(ByVal x As Integer) As Integer
        ' Inverse of DrawBar's thumb placement: (x − BarStart) divided by the slot width,
        ' truncated toward zero, plus Minimum. On the 138-pixel bar over 0..100, x = 90 gives 69 /
        ' 1.366 ≈ 50.5, so 50. Results past either end are not clamped here; Value clamps them.
        PositionToValue = CInt(Fix((x - BarStart) / (BarLength / (_maximum - _minimum + 1))) + _minimum)
    End Function

    Private Sub ValueSlider_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _isDragging = True
        Timer1.Enabled = True
    End Sub

    Private Sub ValueSlider_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim vl As Integer
        Dim cho As HitArea
        If _isDragging = True Then
            ' Uses the same mapping as PositionToValue, so while a button is held every move sets
            ' Value straight from the pointer x, whatever area the press began in.
            vl = CInt(Fix((e.X - BarStart) / (BarLength / (_maximum - _minimum + 1))) + _minimum)
            Me.Value = vl
        Else
            ' Only a change of area repaints; moving within one area does not redraw.
            cho = GetHitArea(e.X)
            If cho <> _hoverArea Then
                _hoverArea = cho
                DrawBar()
            End If
        End If
    End Sub

    Private Sub ValueSlider_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Timer1.Enabled = False
        _isDragging = False
    End Sub

    Private Sub ValueSlider_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' A negative Delta lowers the value by Step and any other Delta raises it; Value clamps
        ' the result.
        If _isDragging = True Then Return
        If e.Delta < 0 Then
            Me.Value = _currentValue - _step
        Else
            Me.Value = _currentValue + _step
        End If
    End Sub

    Private Sub ValueSlider_MouseLeave(sender As System.Object, e As System.EventArgs) Handles Me.MouseLeave
        ' Clearing the area removes any arrow highlight, and stopping the timer ends repeated
        ' steps when the pointer leaves during a press.
        _hoverArea = HitArea.None
        Timer1.Enabled = False
        DrawBar()
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Dim pt As Point
        ' On the track, each tick walks the value toward the pointer by at most LargeStep through
        ' MoveToValue. On an arrow, each tick changes the value by Step, so holding the left arrow
        ' with Step 1 lowers it by about ten per second.
        Select Case _hoverArea
            Case HitArea.Thumb
                pt = PointToClient(Cursor.Position)
                MoveToValue(PositionToValue(pt.X))
            Case HitArea.LeftArrow
                Me.Value = _currentValue - _step
            Case HitArea.RightArrow
                Me.Value = _currentValue + _step
        End Select
    End Sub
    Private Sub ValueSlider_SizeChanged(sender As System.Object, e As System.EventArgs) Handles Me.SizeChanged
        ' The old bitmap is detached before Dispose. A new bitmap matching the control's size is
        ' then built and drawn on each resize.
        If Image Is Nothing = False Then
            Dim oldImage As Drawing.Image = Image
            Image = Nothing
            oldImage.Dispose()
        End If
        Dim bm As Bitmap = New Bitmap(Me.Width, Me.Height)
        bm.SetResolution(96.012F, 96.012F)
        Image = bm
        DrawBar()
    End Sub

    ''' <summary>
    ''' Moves the value toward target by at most LargeStep per call, without passing it, so a held
    ''' press on the bar walks the thumb to the cursor. For example, value 20, target 50 and
    ''' LargeStep 10 give 30, then 40, then 50.
    ''' </summary>
    Private Sub MoveToValue(ByVal target As Integer)
        If target > _currentValue Then
            Me.Value = Math.Min(_currentValue + _largeStep, target)
        ElseIf target < _currentValue Then
            Me.Value = Math.Max(_currentValue - _largeStep, target)
        End If
    End Sub

#End Region

End Class
