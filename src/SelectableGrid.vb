''' <summary>
''' A PictureBox that paints a scrollable grid of integer item IDs onto its own bitmap and keeps,
''' for each item, a selected flag and its place in the selection order. SetItems must run first: it
''' allocates the 1-based arrays, sizes the bitmap and the scroll thumb, and calls DrawPage, which
''' paints the visible cells and leaves each cell's content to ItemPaint handlers. MouseMove works
''' out the hovered item index, and MouseClick toggles that item after an ItemSelecting handler has
''' had the chance to cancel. The wheel, clicks on the track, thumb dragging and CurrentPage all
''' move mPageOffset, a count of scrolled lines, then redraw; all but CurrentPage also raise
''' PageChanged. In the layout code, mRows counts the cells placed side by side on one line and
''' mColumns counts the lines visible at once.
''' </summary>
Public Class SelectableGrid
  Inherits PictureBox

  ''' <summary>
  ''' GetItemOrigin, the hit test and ImageMX/ImageMY all treat this as the number of visible lines,
  ''' while mRows is the number of cells across one line.
  ''' </summary>
  Private mColumns As Integer
  Private mRows As Integer

  Private mItemWidth As Integer
  Private mItemHeight As Integer

  Private mHorizontalGap As Integer
  Private mVerticalGap As Integer

  Private mShowFrames As Boolean

  ''' <summary>
  ''' Number of whole lines scrolled past, so the first visible item index is mPageOffset * mRows +
  ''' 1; with mRows 4 and offset 2 the first cell shows item 9.
  ''' </summary>
  Private mPageOffset As Integer

  Private mCompactSelection As Boolean

  ''' <summary>
  ''' Only a value above zero makes DrawPage and both RedrawItem overloads call FillTranslucent
  ''' under each cell, with this value as the last argument.
  ''' </summary>
  Private mBorderWidth As Integer
  ''' <summary>
  ''' Number of lines the wheel handler moves per event.
  ''' </summary>
  Private mScrollStep As Integer

  Private mLockSelection As Boolean
  Private mTransparentBackground As Boolean
  Private mShowNames As Boolean

  Private mHighlightColor As Color
  Private mFrameColor As Color

  Private mSelectedFrameColor As Color
  Private mBorderColor As Color

  Private mThumbColor As Color
  Private mThumbHoverColor As Color
  Private mTrackColor As Color

  ''' <summary>
  ''' 1-based index of the item under the cursor, or 0 when there is none; MouseClick acts on this
  ''' value, not on the click coordinates.
  ''' </summary>
  Private mHoverIndex As Integer
  ''' <summary>
  ''' AllocItem sizes these arrays to count + 1. Slot 0 is never filled by SetItems, so items live
  ''' at 1..count.
  ''' </summary>
  Private mItems() As Integer
  Private mSelected() As Boolean

  Private mSelectionOrder() As Integer
  Private mItemCount As Integer

  ''' <summary>
  ''' Child control drawn over the scroll bar column; its Top tracks mPageOffset.
  ''' </summary>
  Private WithEvents ScrollThumb As PictureBox
  Private mScrollBarWidth As Integer
  Private mDragging As Boolean
  Private mDragOffset As Integer
  ''' <summary>
  ''' Pixels of thumb travel per line of offset, computed by SetItems and used to place the thumb
  ''' from an offset.
  ''' </summary>
  Private mScrollRatio As Double

  ''' <summary>
  ''' Screens needed for all items, ceil(count / (mColumns * mRows)); it is set only by SetItems.
  ''' </summary>
  Private mPageCount As Integer
  Private mCurrentPage As Integer

  Public Event ItemPaint As ItemPaintHandler
  Public Event ItemHovered As ItemHoveredHandler
  Public Event ItemUnhovered As ItemUnhoveredHandler
  Public Event ItemClicked As ItemClickedHandler
  Public Event ItemRightClicked As ItemRightClickedHandler
  Public Event ItemSelecting As ItemSelectingHandler
  Public Event BackgroundRightClick As BackgroundRightClickHandler 'アイテムのないところを右クリック
  Public Event BackgroundClick As BackgroundClickHandler 'アイテムのないところを左クリック
  Public Event PageChanged As PageChangedHandler

  ''' <summary>
  ''' ReDim without Preserve recreates each array with CC + 1 zeroed elements, so loading a new list
  ''' also clears every selection and resets scrolling to the top.
  ''' </summary>
  Private Sub AllocItem(CC As Integer)

    ReDim mSelected(CC)
    ReDim mSelectionOrder(CC)

    ReDim mItems(CC)

    mItemCount = CC
    mPageOffset = 0

    mCurrentPage = 1

  End Sub
  ''' <summary>
  ''' Counts from index 1 because element 0 never belongs to an item.
  ''' </summary>
  Public Function SelectedCount() As Integer

    Dim CT As Integer = 0

    For i As Integer = 1 To mSelected.Count - 1

      If mSelected(i) = True Then
        CT = CT + 1
      End If

    Next

    Return CT

  End Function
  ''' <summary>
  ''' Returns the first 1-based index holding ID, so duplicates resolve to the earliest one, and 0
  ''' when ID is absent.
  ''' </summary>
  Public Function IndexOfItem(ID As Integer) As Integer

    Dim CT As Integer = 0

    For i As Integer = 1 To mItems.Count - 1

      If mItems(i) = ID Then
        CT = i
        Exit For
      End If

    Next

    Return CT

  End Function

  ''' <summary>
  ''' Returns the selection-order slot whose item carries ID, or 0 if that ID is not selected. Empty
  ''' slots hold 0 and are skipped before mItems is read.
  ''' </summary>
  Public Function FindSelectionSlot(ID As Integer) As Integer

    Dim CT As Integer = 0

    For i As Integer = 1 To mSelectionOrder.Count - 1

      If mSelectionOrder(i) > 0 Then

        If mItems(mSelectionOrder(i)) = ID Then
          CT = i
          Exit For
        End If

      End If

    Next

    Return CT

  End Function

  ''' <summary>
  ''' Maps a selection-order slot to an item ID. Out-of-range slots return 0, and so does an empty
  ''' slot, because it reads mItems(0), which SetItems leaves at 0.
  ''' </summary>
  Public Function SelectedItemAt(Index As Integer) As Integer

    Dim CT As Integer = 0

    If Index > 0 AndAlso mSelectionOrder.Count - 1 >= Index Then
      CT = mItems(mSelectionOrder(Index))
    End If

    Return CT

  End Function

  ''' <summary>
  ''' Returns 0 for an index outside 1..count, so an ID of 0 and a missing item look the same.
  ''' </summary>
  Public Function ItemAt(Index As Integer) As Integer

    Dim CT As Integer = 0

    If Index > 0 AndAlso mItems.Count - 1 >= Index Then
      CT = mItems(Index)
    End If

    Return CT

  End Function

  'ページの最大数
  Public ReadOnly Property PageCount As Integer
    Get
      Return mPageCount
    End Get

  End Property

  Public Property ShowNames As Boolean
    Get
      Return mShowNames
    End Get
    Set(ByVal Value As Boolean)
      mShowNames = Value
    End Set
  End Property

  'アクティブページ
  Public Property CurrentPage As Integer
    Get
      Return mCurrentPage
    End Get
    Set(ByVal Value As Integer)

      ' Pages outside 1..PageCount are ignored, and so is the current page, so NextPage on the
      ' last page and PreviousPage on the first do nothing. This setter repaints but raises no
      ' PageChanged.
      If Value > 0 AndAlso Value <= Me.PageCount Then

        If Value <> mCurrentPage Then

          mCurrentPage = Value

          ' The thumb top follows the offset at 1 + ratio * offset, pinned to the ends of the
          ' track. With ratio 33, offset 3 gives 100.
          mPageOffset = PageToOffset(mCurrentPage)

          Dim CT As Integer = 1 + Fix(mScrollRatio * mPageOffset)

          If mPageOffset = 0 Then
            CT = 1
          ElseIf mPageOffset = Me.MaxPage Then
            CT = Me.Height - Me.ScrollThumb.Height - 1
          End If

          Me.ScrollThumb.Location = New Point(ScrollThumb.Left, CT)

          DrawPage(mPageOffset)

        End If

      End If

    End Set
  End Property

  '先頭ページへSCROLL
  Public Sub FirstPage()
    CurrentPage = 1
    If mPageOffset > 0 Then
      CurrentPage = 1
    End If
  End Sub

  'ラストページへSCROLL
  Public Sub LastPage()
    CurrentPage = Me.PageCount
  End Sub

  '次ページへSCROLL
  Public Sub NextPage()
    CurrentPage = mCurrentPage + 1
  End Sub

  'ペーヂをもどす
  Public Sub PreviousPage()
    CurrentPage = mCurrentPage - 1
  End Sub

  ''' <summary>
  ''' Largest line offset, ceil(count / mRows) - mColumns. For 30 items, mRows 4 and mColumns 3 this
  ''' is 8 - 3 = 5. It is zero or negative when every item fits on one screen.
  ''' </summary>
  Public Function MaxPage() As Integer
    Dim CT As Integer = CInt(Math.Ceiling((mItemCount / mRows)) - mColumns)
    Return CT
  End Function

  ''' <summary>
  ''' Page p starts (p - 1) * mColumns lines down, clamped to MaxPage so the final page still fills
  ''' the screen. In the 30-item example, page 3 gives 6, which is clamped to 5.
  ''' </summary>
  Public Function PageToOffset(Activepage As Integer) As Integer

    Dim CT As Integer = (Activepage - 1) * mColumns
    Dim CT2 As Integer = MaxPage()

    If CT2 < CT Then
      CT = CT2
    End If

    Return CT

  End Function

  ''' <summary>
  ''' Turns a line offset back into a page with integer division: with mColumns 3, offset 5 gives
  ''' page 2 and offset 6 gives page 3.
  ''' </summary>
  Public Function OffsetToPage(ShowItem As Integer) As Integer
    Dim CT As Integer = (1 + (ShowItem \ mColumns))
    Return CT
  End Function
  Public Property ScrollBarWidth As Integer
    Get
      Return mScrollBarWidth
    End Get

    Set(ByVal Value As Integer)
      mScrollBarWidth = Value
    End Set
  End Property

  '列数
  Public Property Columns As Integer
    Get
      Return mColumns
    End Get
    Set(ByVal Value As Integer)
      mColumns = Value
    End Set
  End Property

  '行数
  Public Property Rows As Integer
    Get
      Return mRows
    End Get
    Set(ByVal Value As Integer)
      mRows = Value

    End Set
  End Property

  '幅
  Public Property ItemWidth As Integer
    Get
      Return mItemWidth
    End Get
    Set(ByVal Value As Integer)
      mItemWidth = Value

    End Set
  End Property

  '高さ
  Public Property ItemHeight As Integer
    Get
      Return mItemHeight
    End Get
    Set(ByVal Value As Integer)
      mItemHeight = Value
    End Set
  End Property

  '横のマージン
  Public Property HorizontalGap As Integer
    Get
      Return mHorizontalGap
    End Get
    Set(ByVal Value As Integer)
      mHorizontalGap = Value
    End Set
  End Property

  '縦のマージン
  Public Property VerticalGap As Integer
    Get
      Return mVerticalGap
    End Get
    Set(ByVal Value As Integer)
      mVerticalGap = Value
    End Set
  End Property

  '枠を表示するか
  Public Property ShowFrames As Boolean
    Get
      Return mShowFrames
    End Get
    Set(ByVal Value As Boolean)
      mShowFrames = Value
    End Set
  End Property

  'ページ
  Public Property PageOffset As Integer
    Get
      Return mPageOffset
    End Get
    Set(ByVal Value As Integer)
      mPageOffset = Value
    End Set
  End Property

  Public Property CompactSelection As Boolean
    Get
      Return mCompactSelection
    End Get
    Set(ByVal Value As Boolean)
      mCompactSelection = Value
    End Set
  End Property

  Public Property BorderWidth As Integer
    Get
      Return mBorderWidth
    End Get
    Set(ByVal Value As Integer)
      mBorderWidth = Value
    End Set
  End Property

  Public Property ScrollStep As Integer
    Get
      Return mScrollStep
    End Get
    Set(ByVal Value As Integer)
      mScrollStep = Value
    End Set
  End Property

  'クリックしてもデータを変更しない
  Public Property LockSelection As Boolean
    Get
      Return mLockSelection
    End Get
    Set(ByVal Value As Boolean)
      mLockSelection = Value
    End Set
  End Property

  Public Property TransparentBackground As Boolean
    Get
      Return mTransparentBackground
    End Get
    Set(ByVal Value As Boolean)
      mTransparentBackground = Value
    End Set
  End Property

  '名前
  Public Property ControlName As String
    Get
      Return Me.Name
    End Get
    Set(ByVal Value As String)
      Me.Name = Value
    End Set
  End Property

  Public Property HighlightColor As Color
    Get
      Return mHighlightColor
    End Get
    Set(ByVal Value As Color)
      mHighlightColor = Value
    End Set
  End Property

  Public Property FrameColor As Color
    Get
      Return mFrameColor
    End Get
    Set(ByVal Value As Color)
      mFrameColor = Value
    End Set
  End Property

  '選択色
  Public Property SelectedFrameColor As Color
    Get
      Return mSelectedFrameColor
    End Get
    Set(ByVal Value As Color)
      mSelectedFrameColor = Value
    End Set
  End Property

  '枠色
  Public Property BorderColor As Color
    Get
      Return mBorderColor
    End Get
    Set(ByVal Value As Color)
      mBorderColor = Value
    End Set
  End Property

  Public Property ThumbColor As Color
    Get
      Return mThumbColor
    End Get
    Set(ByVal Value As Color)
      mThumbColor = Value
    End Set
  End Property

  'ボタンフォーカス
  Public Property ThumbHoverColor As Color
    Get
      Return mThumbHoverColor
    End Get
    Set(ByVal Value As Color)
      mThumbHoverColor = Value
    End Set
  End Property

  Public Property TrackColor As Color
    Get
      Return mTrackColor
    End Get
    Set(ByVal Value As Color)
      mTrackColor = Value
    End Set
  End Property

  ''' <summary>
  ''' Keeps the grid hidden until SetItems provides items, and adds the thumb as a child so it is
  ''' drawn over the scroll bar column. It then builds the first bitmap from the layout fields, so
  ''' constructors must set those fields before calling it.
  ''' </summary>
  Private Sub Initialize()

    Name = "Panel"

    If IsNothing(mItems) Then

      Visible = False

    End If

    ScrollThumb = New PictureBox()

    ScrollThumb.Visible = False

    Controls.Add(ScrollThumb)

    mPageOffset = 0

    CreateImages()

  End Sub
  ''' <summary>
  ''' Defaults lay out four cells across and three lines, each 80 by 80 with 5-pixel gaps.
  ''' </summary>
  Public Sub New()

    mColumns = 3

    mRows = 4

    mItemWidth = 80
    mItemHeight = 80

    mHorizontalGap = 5
    mVerticalGap = 5

    mShowFrames = True

    mPageOffset = 0

    mCompactSelection = False

    mBorderWidth = 50
    mScrollStep = 1

    mLockSelection = False
    mTransparentBackground = False

    mShowNames = False

    mHighlightColor = Color.Gold
    mFrameColor = Color.White

    mSelectedFrameColor = Color.Aqua
    mBorderColor = Color.Black

    mThumbColor = Color.Goldenrod

    mThumbHoverColor = Color.Gold
    mTrackColor = Color.White

    mHoverIndex = 0

    mItemCount = 0

    mScrollBarWidth = 20

    mDragging = False
    mDragOffset = 0
    mScrollRatio = 0

    mPageCount = 0

    mCurrentPage = 1

    Initialize()

  End Sub
  ''' <summary>
  ''' SC goes to mColumns (visible lines) and SR to mRows (cells per line). Both are assigned after
  ''' the defaults and before Initialize sizes the bitmap.
  ''' </summary>
  Public Sub New(SC As Integer, SR As Integer)

    mColumns = 3

    mRows = 4

    mItemWidth = 80
    mItemHeight = 80

    mHorizontalGap = 5
    mVerticalGap = 5

    mShowFrames = True

    mPageOffset = 0

    mCompactSelection = False

    mBorderWidth = 50
    mScrollStep = 1

    mLockSelection = False
    mTransparentBackground = False

    mShowNames = False

    mHighlightColor = Color.Gold
    mFrameColor = Color.White

    mSelectedFrameColor = Color.Aqua
    mBorderColor = Color.Black

    mThumbColor = Color.Goldenrod

    mThumbHoverColor = Color.Gold
    mTrackColor = Color.White

    mHoverIndex = 0

    mItemCount = 0

    mScrollBarWidth = 20

    mDragging = False
    mDragOffset = 0
    mScrollRatio = 0

    mPageCount = 0

    mCurrentPage = 1

    mRows = SR
    mColumns = SC

    Initialize()

  End Sub
  ''' <summary>
  ''' Adds item width and height to the two-argument form, again assigned before Initialize.
  ''' </summary>
  Public Sub New(SC As Integer, SR As Integer, IW As Integer, IH As Integer)

    mColumns = 3

    mRows = 4

    mItemWidth = 80
    mItemHeight = 80

    mHorizontalGap = 5
    mVerticalGap = 5

    mShowFrames = True

    mPageOffset = 0

    mCompactSelection = False

    mBorderWidth = 50
    mScrollStep = 1

    mLockSelection = False
    mTransparentBackground = False

    mShowNames = False

    mHighlightColor = Color.Gold
    mFrameColor = Color.White

    mSelectedFrameColor = Color.Aqua
    mBorderColor = Color.Black

    mThumbColor = Color.Goldenrod

    mThumbHoverColor = Color.Gold
    mTrackColor = Color.White

    mHoverIndex = 0

    mItemCount = 0

    mScrollBarWidth = 20

    mDragging = False
    mDragOffset = 0
    mScrollRatio = 0

    mPageCount = 0

    mCurrentPage = 1

    mRows = SR
    mColumns = SC

    mItemWidth = IW
    mItemHeight = IH

    Initialize()

  End Sub
  ''' <summary>
  ''' Width is mRows cells, the gaps between them, one more gap before the scroll bar, and the bar
  ''' itself. With the defaults: 4 * 80 + 3 * 5 + 5 + 20 = 360.
  ''' </summary>
  Private Function ImageMX() As Integer

    Dim CT As Integer = (mRows * mItemWidth + mHorizontalGap * (mRows - 1) + HorizontalGap + mScrollBarWidth)

    Return CT
  End Function
  ''' <summary>
  ''' Height covers mColumns lines, or fewer when the items fill fewer lines. With 5 items and mRows
  ''' 4, ceil(1.25) = 2 &lt; 3 gives 2 * 80 + 5 = 165. With no items the full 3 * 80 + 10 = 250 is
  ''' used.
  ''' </summary>
  Private Function ImageMY() As Integer

    Dim CT As Integer

    If mItemCount > 0 AndAlso Math.Ceiling(mItemCount / mRows) < mColumns Then
      CT = (Math.Ceiling(mItemCount / mRows) * mItemHeight + mVerticalGap * (Math.Ceiling(mItemCount / mRows) - 1))
    Else
      CT = mColumns * mItemHeight + mVerticalGap * (mColumns - 1)
    End If

    Return CT

  End Function

  ''' <summary>
  ''' Detaches each old bitmap before disposing it so neither control is left showing a disposed
  ''' image. The control is resized to match the new bitmap. The thumb bitmap is filled with
  ''' ThumbColor at nearly full height; SetItems resizes the thumb afterwards.
  ''' </summary>
  Private Sub CreateImages()

    Dim OldImage As System.Drawing.Image = Image
    If IsNothing(Image) = False Then Image = Nothing
    If IsNothing(OldImage) = False Then OldImage.Dispose()

    Dim CT As New Bitmap(ImageMX(), ImageMY())

    CT.SetResolution(96.012F, 96.012F)
    Image = CT

    Me.Size = New Size((CT.Width), CT.Height)

    Dim OldThumb As System.Drawing.Image = ScrollThumb.Image
    If IsNothing(ScrollThumb.Image) = False Then ScrollThumb.Image = Nothing
    If IsNothing(OldThumb) = False Then OldThumb.Dispose()

    Dim CT2 As New Bitmap(mScrollBarWidth - 2, CT.Height - 2)

    Using G As Graphics = Graphics.FromImage(CT2)

      Dim SB As New SolidBrush(mThumbColor)

      G.FillRectangle(SB, New Rectangle(0, 0, CT2.Width, CT2.Height))
      SB.Dispose()

    End Using

    ScrollThumb.Image = CT2
    ScrollThumb.Size = New Size(mScrollBarWidth - 2, CT.Height - 2)

  End Sub

  ''' <summary>
  ''' Any index outside the array, including the case where mItems was never allocated, ends in the
  ''' swallowed exception and returns -1. Index 0 returns the unused element 0.
  ''' </summary>
  Public Function ItemValueOrDefault(GI As Integer) As Integer
    Dim CT As Integer = -1
    Try
      CT = mItems(GI)
    Catch ex As Exception
    End Try
    Return CT
  End Function

  ''' <summary>
  ''' Order matters here. AllocItem sets the count that ImageMY needs, so CreateImages comes after
  ''' it, and the thumb is sized from the new Height before DrawPage paints. IDs are copied shifted
  ''' up by one to keep slot 0 empty.
  ''' </summary>
  Public Sub SetItems(GET_NAME As Integer())

    Me.Visible = True

    AllocItem(GET_NAME.Count)

    mItemCount = GET_NAME.Count

    ' For 30 items in a 3 by 4 grid: ceil(30 / 12) = 3 pages.
    mPageCount = (Math.Ceiling(GET_NAME.Count / (Columns * Rows)))

    CreateImages()

    For GI As Integer = 0 To GET_NAME.Count - 1

      mItems(GI + 1) = GET_NAME(GI)
      mSelected(GI + 1) = False

      mSelectionOrder(GI + 1) = 0

    Next

    Me.Visible = True

    ' The thumb is shown only when there are more items than one screen holds.
    If mItemCount > (mRows * mColumns) Then

      ' Thumb height is the visible share mColumns / (lines + 1) of the track, with a 10-pixel
      ' minimum. With 30 items: 8 lines, 3 / 9 of 248 gives 83 px. The ratio is then (248 - 83) /
      ' 5 = 33 px per line.
      Dim CT As Integer = CInt((Math.Ceiling(mItemCount / mRows)))
      Dim ST As Single = ((mColumns / (CT + 1)))

      With Me.ScrollThumb

        .Location = (New Point(Me.Width - mScrollBarWidth + 1, 1))

        If (Me.Height - 2) * ST < 10 Then

          .Size = (New Size((mScrollBarWidth - 2), 10))

          mScrollRatio = (((Me.Height - 2 - .Height) / (CT - mColumns)))

        Else
          .Size = (New Size(((mScrollBarWidth - 2)), CInt(((Me.Height - 2) * ST))))
          mScrollRatio = (((Me.Height - 2 - .Height) / (CT + 0 - mColumns + 0)))
        End If

        .Visible = True

      End With

    Else
      ScrollThumb.Visible = False

    End If

    DrawPage(mPageOffset)

  End Sub

  ''' <summary>
  ''' Replaces the ID at a 1-based index and repaints it only if it is on screen. With offset 2 and
  ''' mRows 4, that means items 9 through 20.
  ''' </summary>
  Public Sub SetItem(Index As Integer, TO_NAME As Integer)

    If Index > 0 AndAlso Index < mItems.Count Then

      mItems(Index) = TO_NAME

      If mPageOffset * mRows + 1 <= Index AndAlso Index <= mPageOffset * mRows + mColumns * mRows Then

        RedrawItem(Index - mPageOffset * mRows, mItems(Index), mSelected(Index))

        Refresh()

      End If

    End If

  End Sub

  Public Sub GetItemOrigin(Index As Integer, ByRef ShowX As Integer, ByRef ShowY As Integer)

    Dim CT As Integer = (Index - 1) Mod mRows

    ShowX = (CT * mItemWidth + CT * mHorizontalGap)

    CT = (Index - 1) \ mRows

    ShowY = (CT * mItemHeight + CT * mVerticalGap)

  End Sub
  ''' <summary>
  ''' Starts each cell from the parent's image under the control's Left/Top, so cells sit over the
  ''' parent's picture; the cast requires the parent to be a PictureBox. With TransparentBackground,
  ''' the image comes from GraphicsHelpers.CaptureControlImage instead, which receives this
  ''' control's Name only when ShowNames is off.
  ''' </summary>
  Private Sub DrawPage(Offset As Integer)

    Dim ImageX As Integer
    Dim ImageY As Integer

    Using G As Graphics = Graphics.FromImage(Image)

      If IsNothing(Me.Parent) = False Then

        Dim PB As PictureBox = CType(Me.Parent, PictureBox)

        If TransparentBackground = False Then
          G.DrawImage(PB.Image, 0, 0, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
        Else

          Dim CT As String = ""

          If mShowNames = False Then
            CT = Me.Name
          End If

          Dim BMP As Bitmap = GraphicsHelpers.CaptureControlImage(PB, CT)

          G.DrawImage(BMP, 0, 0, New Rectangle(Left, Top, Width, Height), GraphicsUnit.Pixel)
          BMP.Dispose()
        End If

      End If

      ' Paints a full screen or only the remaining items. With 30 items, offset 5 and mRows 4, 30
      ' - 20 = 10 cells are drawn, and the last two slots keep the background.
      Dim SI As Integer = (mColumns * mRows)

      If SI > mItemCount - (Offset * mRows) Then SI = (mItemCount - Offset * mRows)

      For i As Integer = 1 To SI

        Dim GetID As Integer = Offset * mRows + i

        GetItemOrigin(i, ImageX, ImageY)

        If mBorderWidth > 0 Then GraphicsHelper.FillTranslucent(G, New Point(ImageX, ImageY), New Size(mItemWidth, mItemHeight), mBorderColor, mBorderWidth)

        ' Handlers receive the 1-based item index, the ID and the cell rectangle. They draw after
        ' the translucent fill and before the frame.
        RaiseEvent ItemPaint(G, GetID, mItems(GetID), mSelected(GetID), ImageX, ImageY, mItemWidth, mItemHeight)

        If mShowFrames Then DrawItemFrame(G, ImageX, ImageY, mSelected(GetID))

      Next

      ' The track outline starts just past the last cell's trailing gap and spans the full height.
      If ScrollThumb.Visible Then GraphicsHelper.DrawFrame(G, New Rectangle((mItemWidth + mHorizontalGap) * mRows, 0, mScrollBarWidth, Me.Height), 1, mTrackColor)

    End Using

    ' Drawing into Image does not invalidate the control, so Refresh makes the new bitmap appear.
    Refresh()

  End Sub
  ''' <summary>
  ''' Restores only the background and translucent fill of one screen slot; it raises no ItemPaint
  ''' and draws no frame.
  ''' </summary>
  Private Sub RedrawItem(ByRef G As Graphics, ShowItem As Integer)

    Dim ImageX As Integer
    Dim ImageY As Integer

    GetItemOrigin(ShowItem, ImageX, ImageY)


    If IsNothing(Me.Parent) = False Then

      Dim PB As PictureBox = CType(Me.Parent, PictureBox)

      G.DrawImage(PB.Image, ImageX, ImageY, New Rectangle(Left + ImageX, Top + ImageY, mItemWidth, mItemHeight), GraphicsUnit.Pixel)

    End If


    If mBorderWidth > 0 Then GraphicsHelper.FillTranslucent(G, New Point(ImageX, ImageY), New Size(mItemWidth, mItemHeight), mBorderColor, mBorderWidth)

  End Sub
  ''' <summary>
  ''' Draws a 1-pixel frame in the selected or unselected colour; the ShowFrames check here also
  ''' covers callers that do not test it.
  ''' </summary>
  Private Sub DrawItemFrame(ByRef G As Graphics, TrueX As Integer, TrueY As Integer, Selected As Boolean)

    If mShowFrames = False Then Exit Sub

    If Selected Then
      GraphicsHelper.DrawFrame(G, New Rectangle(TrueX, TrueY, mItemWidth, mItemHeight), 1, mSelectedFrameColor)
    Else
      GraphicsHelper.DrawFrame(G, New Rectangle(TrueX, TrueY, mItemWidth, mItemHeight), 1, mFrameColor)
    End If

  End Sub
  ''' <summary>
  ''' ItemSelecting receives the item's ID and the proposed new state. Setting Cancel (RR) skips the
  ''' toggle, the repaint and the click events; clearing ReDraw (WW) skips only the repaint.
  ''' </summary>
  Private Sub FormItemCanvas_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    If mHoverIndex > 0 Then

      Dim RR As Boolean = False
      Dim WW As Boolean = True

      RaiseEvent ItemSelecting(mItems(mHoverIndex), Not (mSelected(mHoverIndex)), RR, WW)

      If RR = False Then

        ' The right side compares the flag with False, so the assignment inverts it. With
        ' LockSelection on, the flag stays as it is, but the repaint and click events still run.
        If mLockSelection = False Then mSelected(mHoverIndex) = mSelected(mHoverIndex) = False

        ' mSelectionOrder holds item indexes in the order they were selected; 0 marks an empty
        ' slot. Without compaction a deselect leaves a hole and the next selection fills the first
        ' hole. Example: [3,7,9], deselect 7 gives [3,0,9], and selecting 5 then gives [3,5,9].
        ' Compact mode shifts later entries down one place instead: [3,7,9] minus 7 gives [3,9,0].
        If mLockSelection = False Then UpdateSelectionOrder(mHoverIndex, mSelected(mHoverIndex))

        If WW Then
          ' Converts the item index to its screen slot: item 11 with offset 2 and mRows 4 becomes
          ' slot 3.
          Dim CT As Integer = mHoverIndex - (mRows * mPageOffset)
          RedrawItem(CT, mItems(mHoverIndex), mSelected(mHoverIndex))
        End If

        If mHoverIndex > 0 AndAlso mItems.Count > mHoverIndex Then

          If e.Button = MouseButtons.Left Then
            ' Click events pass the 1-based index and the new state, not the ID that ItemSelecting
            ' received.
            RaiseEvent ItemClicked(mHoverIndex, mSelected(mHoverIndex))
          ElseIf e.Button = MouseButtons.Right Then
            RaiseEvent ItemRightClicked(mHoverIndex, mSelected(mHoverIndex))
          End If

        End If

        Refresh()
      End If
    Else
      If e.Button = MouseButtons.Right Then
        RaiseEvent BackgroundRightClick()

      ElseIf e.Button = MouseButtons.Left Then

        Dim AB As Boolean = False

        ' When the thumb is showing, a click right of the cells lands on the track. The offset is
        ' Y divided by (travel / (max offset + 1)): with travel 165 and max 5, each line takes
        ' 27.5 px, so Y 100 gives 3, capped at the max.
        If ScrollThumb.Visible AndAlso e.X > (mRows * mItemWidth + (mRows - 1) * mHorizontalGap) Then

          Dim CT As Integer = CInt(Fix(e.Y / ((Me.Height - 2 - ScrollThumb.Height) / ((Math.Ceiling(mItemCount / mRows) - mColumns + 1)))))

          If CT > (Math.Ceiling(mItemCount / mRows) - mColumns) Then

            CT = (Math.Ceiling(mItemCount / mRows) - mColumns)
          End If

          If Not (mPageOffset = CT) Then

            mPageOffset = CT

            DrawPage(mPageOffset)

            Dim CT2 As Integer = OffsetToPage(mPageOffset)

            If Not (mCurrentPage = CT2) Then
              mCurrentPage = CT2
              RaiseEvent PageChanged(mCurrentPage)
            End If

          End If

          ' Puts the thumb top at the click, pinned to 1 at offset 0 and to the bottom at the max
          ' offset.
          Dim CT3 As Integer = e.Y

          If CT3 < 1 OrElse mPageOffset = 0 Then
            CT3 = 1

          ElseIf CT3 > Me.Height - ScrollThumb.Height - 1 OrElse mPageOffset = (Math.Ceiling(mItemCount / mRows) - mColumns) Then
            CT3 = (Me.Height - ScrollThumb.Height - 1)
          End If

          ScrollThumb.Location = New Point(ScrollThumb.Left, CT3)
          AB = True
        End If


        ' BackgroundClick is raised only when the click was not taken by the track.
        If Not (AB) Then
          RaiseEvent BackgroundClick()
        End If

      End If
    End If

  End Sub

  ''' <summary>
  ''' Returns the 1-based screen slot of an item, or 0 when it is scrolled out. With offset 2 and
  ''' mRows 4, item 9 gives 1 and item 21 gives 0.
  ''' </summary>
  Private Function VisibleSlot(Index As Integer) As Integer

    Dim CT As Integer = 0

    If mPageOffset * mRows < Index AndAlso Index <= (mPageOffset * mRows) + (mRows * mColumns) Then
      CT = Index - mPageOffset * mRows
    End If

    Return CT

  End Function

  ''' <summary>
  ''' On select it looks for the first empty slot (value 0); on deselect it looks for the item's own
  ''' index. The search starts at slot 1, and if nothing matches, the order is left unchanged.
  ''' </summary>
  Private Sub UpdateSelectionOrder(Index As Integer, Selected As Boolean)

    Dim CT As Integer = Array.IndexOf(mSelectionOrder, If(Selected, 0, Index), 1)

    If CT < 1 Then Exit Sub

    If Selected OrElse mCompactSelection = False Then
      mSelectionOrder(CT) = If(Selected, Index, 0)
      Exit Sub
    End If

    ' Compact mode only: later entries move down one place and the last slot is cleared, keeping
    ' the filled slots contiguous.
    For i As Integer = CT To mSelectionOrder.Count - 2
      mSelectionOrder(i) = mSelectionOrder(i + 1)
    Next

    mSelectionOrder(mSelectionOrder.Count - 1) = 0

  End Sub

  ''' <summary>
  ''' Sets a selection from code without ItemSelecting and regardless of LockSelection. The order is
  ''' updated only on a real change, so repeating the call adds no duplicate slot. It repaints only
  ''' when the item is visible.
  ''' </summary>
  Public Sub SetSelected(Index As Integer, Selected As Boolean)

    If mSelected(Index) <> Selected Then UpdateSelectionOrder(Index, Selected)

    mSelected(Index) = Selected

    Dim CT As Integer = VisibleSlot(Index)

    If CT > 0 Then

      RedrawItem(CT, mItems(Index), Selected)

      Me.Refresh()

    End If

  End Sub

  ''' <summary>
  ''' GI is a screen slot, and GI + offset * mRows recovers the item index for ItemPaint. The steps
  ''' match one cell of DrawPage, so a single cell can be refreshed without repainting the page.
  ''' </summary>
  Private Sub RedrawItem(GI As Integer, TI As Integer, Selected As Boolean)

    Using G As Graphics = Graphics.FromImage(Image)

      Dim ImageX As Integer
      Dim ImageY As Integer

      GetItemOrigin(GI, ImageX, ImageY)

      If IsNothing(Me.Parent) = False Then

        Dim PB As PictureBox = CType(Me.Parent, PictureBox)

        G.DrawImage(PB.Image, ImageX, ImageY, New Rectangle(Left + ImageX, Top + ImageY, mItemWidth, mItemHeight), GraphicsUnit.Pixel)

      End If

      If mBorderWidth > 0 Then GraphicsHelper.FillTranslucent(G, New Point(ImageX, ImageY), New Size(mItemWidth, mItemHeight), mBorderColor, mBorderWidth)

      RaiseEvent ItemPaint(G, GI + mPageOffset * mRows, TI, Selected, ImageX, ImageY, mItemWidth, mItemHeight)

      If mShowFrames Then DrawItemFrame(G, ImageX, ImageY, Selected)

    End Using

  End Sub

  ''' <summary>
  ''' WinForms delivers wheel events to the focused control, so taking focus on entry lets the wheel
  ''' scroll this grid.
  ''' </summary>
  Private Sub Me_MOUSEVISIBLE(sender As Object, e As EventArgs) Handles Me.MouseEnter

    Me.Focus()

  End Sub

  ''' <summary>
  ''' Clearing the index on leave means a click can no longer act on the last hovered item.
  ''' </summary>
  Private Sub Me_MOUSELAVEVISIBLE(sender As Object, e As EventArgs) Handles Me.MouseLeave

    If mHoverIndex > 0 Then
      RaiseEvent ItemUnhovered(mHoverIndex)
      mHoverIndex = 0
    End If

  End Sub

  ''' <summary>
  ''' A cell spans from (size + gap) * n, exclusive, to its far edge, inclusive, so points in the
  ''' gaps match nothing. With width 80 and gap 5, x = 90 falls in column 1 (85 &lt; 90 &lt;= 165).
  ''' Cells past the last item give 0.
  ''' </summary>
  Private Sub Me_MOUSEHOVER(sender As Object, e As MouseEventArgs) Handles Me.MouseMove


    Dim MOUSE As Integer = 0

    For I As Integer = 0 To mColumns - 1

      For J As Integer = 0 To mRows - 1

        If (mItemWidth + mHorizontalGap) * J < e.X AndAlso mItemWidth * (J + 1) + mHorizontalGap * (J) >= e.X AndAlso
           (mItemHeight + mVerticalGap) * I < e.Y AndAlso mItemHeight * (I + 1) + mVerticalGap * (I) >= e.Y Then

          MOUSE = I * mRows + J + mPageOffset * mRows + 1

          If MOUSE <= mItemCount Then
            Exit For
          End If

          MOUSE = 0
          Exit For

        End If

      Next

    Next

    If Not (MOUSE = mHoverIndex) Then

      ' Moving straight from one item to another raises only ItemHovered for the new index;
      ' ItemUnhovered fires only when the cursor reaches no item.
      If MOUSE = 0 AndAlso mHoverIndex > 0 Then

        RaiseEvent ItemUnhovered(mHoverIndex)

      Else

        RaiseEvent ItemHovered(MOUSE)

      End If

      mHoverIndex = MOUSE

    End If

  End Sub

  ''' <summary>
  ''' A positive delta scrolls up by mScrollStep lines and a negative one scrolls down, clamped to 0
  ''' and the max offset. The thumb is pinned at either end and otherwise placed at 1 + ratio *
  ''' offset; ratio 33 and offset 2 give 67.
  ''' </summary>
  Private Sub EVENTDELTA(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

    Dim SETV As Boolean = False

    If mItemCount > (mRows * mColumns) Then

      Dim CT As Integer = (ScrollThumb.Top)

      If e.Delta > 0 Then

        If mPageOffset = 0 Then
        Else

          If mPageOffset - mScrollStep <= 0 Then
            mPageOffset = 0
            SETV = True
            CT = 1
          Else
            mPageOffset -= mScrollStep
            SETV = True

            CT = ((1 + Fix((mScrollRatio * mPageOffset))))
          End If

        End If

      Else
        If mPageOffset = (Math.Ceiling(mItemCount / mRows) - mColumns) Then
        Else

          If mPageOffset + mScrollStep >= (Math.Ceiling(mItemCount / mRows) - mColumns) Then
            mPageOffset = Fix((Math.Ceiling(mItemCount / mRows) - mColumns))
            SETV = True
            CT = (Me.Height - ScrollThumb.Height - 1)

          Else
            mPageOffset += mScrollStep
            SETV = True

            CT = ((1 + Fix((mScrollRatio * mPageOffset))))
          End If
        End If
      End If

      If SETV Then

        ScrollThumb.Location = New Point(ScrollThumb.Left, CT)

        DrawPage(mPageOffset)

        ' The item under the cursor changes with the offset, so the hover index is taken again.
        Dim MP As Point = PointToClient(Cursor.Position)
        Me_MOUSEHOVER(Me, New MouseEventArgs(MouseButtons.None, 0, MP.X, MP.Y, 0))

        Dim CT2 As Integer = OffsetToPage(mPageOffset)

        If Not (mCurrentPage = CT2) Then
          mCurrentPage = CT2
          RaiseEvent PageChanged(mCurrentPage)
        End If

      End If

    End If

  End Sub

  ''' <summary>
  ''' Records where inside the thumb it was grabbed, so the thumb keeps that point under the cursor
  ''' while dragging.
  ''' </summary>
  Private Sub ScrollThumb_MouseDown(sender As Object, e As MouseEventArgs) Handles ScrollThumb.MouseDown
    mDragging = True
    mDragOffset = e.Y
  End Sub
  ''' <summary>
  ''' The thumb follows the cursor only while its top stays inside the track. The offset is then
  ''' computed from the thumb top with the same formula as a track click, and the page repaints only
  ''' when the offset changes.
  ''' </summary>
  Private Sub ScrollThumb_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ScrollThumb.MouseMove

    If mDragging = False Then Exit Sub

    Dim CT As Point = PointToClient(Cursor.Position)

    If CT.Y - mDragOffset > 1 AndAlso CT.Y - mDragOffset <= Me.Height - ScrollThumb.Height - 2 Then

      ScrollThumb.Location = New Point(ScrollThumb.Left, CT.Y - mDragOffset)

      Dim CT2 As Integer = CInt(Fix(ScrollThumb.Top / ((Me.Height - 2 - ScrollThumb.Height) / ((Math.Ceiling(mItemCount / mRows) - mColumns + 1)))))

      If CT2 > (Math.Ceiling(mItemCount / mRows) - mColumns) Then
        CT2 = (Math.Ceiling(mItemCount / mRows) - mColumns)
      End If

      If mPageOffset <> CT2 Then

        mPageOffset = CT2

        DrawPage(mPageOffset)

        Dim CT3 As Integer = OffsetToPage(mPageOffset)

        If mCurrentPage <> CT3 Then
          mCurrentPage = CT3
          RaiseEvent PageChanged(mCurrentPage)
        End If

      End If

    End If

  End Sub

  ''' <summary>
  ''' After a drag the thumb snaps flush to an end if the offset reached 0 or the max; otherwise it
  ''' stays where it was dropped.
  ''' </summary>
  Private Sub ScrollThumb_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ScrollThumb.MouseUp

    mDragging = False

    Dim CT As Integer = ScrollThumb.Top

    If mPageOffset = 0 Then
      CT = 1
    ElseIf mPageOffset = (Math.Ceiling(mItemCount / mRows) - mColumns) Then
      CT = (Me.Height - ScrollThumb.Height - 1)
    End If

    If Not (ScrollThumb.Top = CT) Then
      ScrollThumb.Location = New Point(ScrollThumb.Left, CT)
    End If

  End Sub

  ''' <summary>
  ''' Repaints the existing thumb bitmap in place, so its size is unchanged; MouseLeave restores
  ''' ThumbColor the same way.
  ''' </summary>
  Private Sub ScrollThumb_MouseEnter(sender As Object, e As EventArgs) Handles ScrollThumb.MouseEnter
    Using G As Graphics = Graphics.FromImage(ScrollThumb.Image)

      Dim SB As New SolidBrush(mThumbHoverColor)

      G.FillRectangle(SB, New Rectangle(0, 0, ScrollThumb.Width, ScrollThumb.Height))
      SB.Dispose()

    End Using
    ScrollThumb.Refresh()
  End Sub

  Private Sub ScrollThumb_MouseLeave(sender As Object, e As EventArgs) Handles ScrollThumb.MouseLeave


    Using G As Graphics = Graphics.FromImage(ScrollThumb.Image)

      Dim SB As New SolidBrush(mThumbColor)

      G.FillRectangle(SB, New Rectangle(0, 0, ScrollThumb.Width, ScrollThumb.Height))
      SB.Dispose()

    End Using
    ScrollThumb.Refresh()
  End Sub

  ''' <summary>
  ''' ItemPaint passes the Graphics for the control's bitmap; the cell rectangle tells the handler
  ''' where it may draw.
  ''' </summary>
  Public Delegate Sub ItemPaintHandler(ByRef g As Graphics, Index As Integer, ID As Integer, Selected As Boolean, Left As Integer, Top As Integer, Width As Integer, Height As Integer)
  Public Delegate Sub ItemHoveredHandler(Index As Integer)
  Public Delegate Sub ItemUnhoveredHandler(Index As Integer)
  Public Delegate Sub ItemRightClickedHandler(Index As Integer, Selected As Boolean)
  Public Delegate Sub PageChangedHandler(Index As Integer)
  ''' <summary>
  ''' Cancel and ReDraw are outputs that MouseClick reads after raising the event; they start as
  ''' False and True.
  ''' </summary>
  Public Delegate Sub ItemSelectingHandler(Index As Integer, Selected As Boolean, ByRef Cancel As Boolean, ByRef ReDraw As Boolean)
  Public Delegate Sub ItemClickedHandler(Index As Integer, Selected As Boolean)
  Public Delegate Sub BackgroundRightClickHandler()
  Public Delegate Sub BackgroundClickHandler()
End Class
