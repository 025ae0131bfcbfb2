''' <summary>
''' Gathers the drawing and bookkeeping helpers a WinForms UI shares: tallies kept in Collections of
''' ListItem, integer scaling by a percent with a limit, icons built from bitmaps, and flattening a
''' PictureBox with its visible child pictures and labels into one bitmap. MeasureTextWidth and
''' DrawTextLines both take segments from GraphicsHelper.wy and walk them left to right: a segment
''' with an empty ftj is plain text, and an "image" segment takes its picture from
''' SceneRenderer.Images. LabelSpec holds one label's text, value, colours and box, AddLabel builds
''' one and appends it to a collection, and BuildText folds the value into the text with
''' &lt;color&gt; tags. The Fonts module holds shared Font instances, one of which every LabelSpec
''' starts with.
''' </summary>
Module GraphicsHelpers
    ''' <summary>
    ''' Win32 DestroyIcon from User32, which frees an icon handle; once freed, the handle must not
    ''' be drawn with or freed again.
    ''' </summary>
    Public Declare Function DestroyIcon Lib "User32" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Adds amount to the tally for id in items, or appends a new entry for id holding amount.
    ''' Matching goes through CInt(uo(0)), so every item in the collection must be a ListItem whose
    ''' uo(0) converts to an integer.
    ''' </summary>
    Public Sub AddOrIncrementCount(ByRef items As Collection, ByVal id As Integer, Optional ByVal amount As Integer = 1)
        Dim found As Boolean = False
        ' Only the first match is updated, so any duplicate ids already in the collection keep
        ' their own counts.
        For Each item As ListItem In items
            If CInt(item.uo(0)) = id Then
                item.up(1, CInt(item.uo(1)) + amount)
                found = True
                Exit For
            End If
        Next
        If Not found Then
            ' A new entry is written at indexes 0 and 1 only, the same slots the update branch
            ' reads.
            Dim newItem As New ListItem(1, False)
            newItem.up(0, id)
            newItem.up(1, amount)
            items.Add(newItem)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as AddOrIncrementCount, but it matches on a string key and adds to one chosen
    ''' column of the matching item.
    ''' </summary>
    Public Sub AddOrIncrementColumn(ByRef items As Collection, ByVal key As String, ByVal column As Integer, Optional ByVal amount As Integer = 1)
        Dim found As Boolean = False
        For Each item As ListItem In items
            If (item.uo(0) = key) Then
                ' An empty or non-numeric cell is replaced rather than added to: a cell "3" with
                ' amount 2 becomes 5, while a cell "abc" becomes 2.
                If item.uo(column) <> "" AndAlso IsNumeric(item.uo(column)) Then
                    item.up(column, CInt(item.uo(column)) + amount)
                Else
                    item.up(column, amount)
                End If
                found = True
                Exit For
            End If
        Next
        If Not found Then
            ' Only column 0 and the given column are written; the other columns keep whatever the
            ' ListItem constructor gave them.
            Dim newItem As New ListItem(10, True)
            newItem.up(0, key)
            newItem.up(column, amount)
            items.Add(newItem)
        End If
    End Sub

    ''' <summary>
    ''' Subtracts from baseValue either limit or percent of baseValue. With useLarger the larger of
    ''' the two is taken, otherwise the smaller. Example with baseValue 200 and percent 10, so
    ''' change is 20: useLarger with limit 30 gives 170 and with limit 5 gives 180; without
    ''' useLarger, limit 5 gives 195 and limit 30 gives 180.
    ''' </summary>
    Public Function ShrinkByPercent(ByVal baseValue As Integer, ByVal limit As Integer, ByVal percent As Integer, Optional ByVal useLarger As Boolean = True) As Integer
        ' Fix truncates toward zero (155 at 10% gives 15, not 16), and Math.Abs makes a negative
        ' percent count the same as a positive one.
        Dim change As Integer = CInt(Fix(baseValue * (Math.Abs(percent) / 100.0R)))
        If useLarger Then
            If limit > change Then
                Return baseValue - limit
            End If
            Return baseValue - change
        End If
        ' On a tie (limit equal to change) both branches subtract the same amount.
        If limit < change Then
            Return baseValue - limit
        End If
        Return baseValue - change
    End Function

    ''' <summary>
    ''' Mirrors ShrinkByPercent but adds: baseValue 200, percent 10, limit 30 gives 230 with
    ''' useLarger and 220 without.
    ''' </summary>
    Public Function GrowByPercent(ByVal baseValue As Integer, ByVal limit As Integer, ByVal percent As Integer, Optional ByVal useLarger As Boolean = True) As Integer
        Dim change As Integer = CInt(Fix(baseValue * (CType(percent, Double) / 100.0R)))
        If useLarger Then
            If limit > change Then
                Return baseValue + limit
            End If
            Return baseValue + change
        End If
        If limit < change Then
            Return baseValue + limit
        End If
        Return baseValue + change
    End Function

    ''' <summary>
    ''' Draws source onto a square canvas of iconSize pixels, optionally adds a mark, and wraps the
    ''' canvas's icon handle in an Icon. By default the source bitmap is disposed, so a caller that
    ''' still needs it must pass disposeSource False.
    ''' </summary>
    Public Function CreateIcon(ByRef source As Bitmap, ByVal overlay As Integer, Optional ByVal iconSize As Integer = 48, Optional ByVal stretch As Boolean = False, Optional ByVal disposeSource As Boolean = True) As Icon
        Dim canvas As Bitmap = New Bitmap(iconSize, iconSize)
        Using g As Graphics = Graphics.FromImage(canvas)
            ' Without stretch the source is drawn at its own size from the top-left corner;
            ' anything beyond iconSize is cut off and a smaller source leaves the rest of the
            ' canvas transparent.
            If Not stretch Then
                g.DrawImage(source, 0, 0, New Rectangle(0, 0, source.Width, source.Height), GraphicsUnit.Pixel)
            Else
                g.DrawImage(source, 0, 0, iconSize, iconSize)
            End If
            ' Overlay 1 adds a blue circle and 2 a red cross, both inset 5 pixels; any other value
            ' adds no mark. At iconSize 48 the circle spans 5 to 44 and the cross runs from (5,5)
            ' to (42,42).
            Select Case (overlay)
                Case 1
                    Dim markPen As Pen = New Pen(Color.Blue, 3.0F)
                    g.DrawEllipse(markPen, 5, 5, iconSize - 9, iconSize - 9)
                    markPen.Dispose()
                Case 2
                    Dim markPen As Pen = New Pen(Color.Red, 3.0F)
                    g.DrawLine(markPen, 5, 5, iconSize - 6, iconSize - 6)
                    g.DrawLine(markPen, iconSize - 6, 5, 5, iconSize - 6)
                    markPen.Dispose()
            End Select
        End Using
        ' The handle is taken only after the Using block has disposed the Graphics, so all drawing
        ' is already on the canvas; the canvas itself can then be disposed because the icon is
        ' built from the handle.
        Dim result As Icon = Icon.FromHandle(canvas.GetHicon())
        canvas.Dispose()
        If disposeSource Then
            source.Dispose()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Renders container and its visible PictureBox and Label children into a new bitmap the size
    ''' of the container, which the caller then owns. Other control types are skipped, and a child
    ''' whose Name equals excludeName is left out.
    ''' </summary>
    Public Function CaptureControlImage(ByVal container As PictureBox, Optional ByVal excludeName As String = "") As Bitmap
        Dim result As Bitmap = New Bitmap(container.Width, container.Height)
        Using g As Graphics = Graphics.FromImage(result)
            ' container.Image must be set, since DrawImage throws on a null image; only the part
            ' inside the container's size is copied.
            g.DrawImage(container.Image, 0, 0, New Rectangle(0, 0, container.Width, container.Height), GraphicsUnit.Pixel)
            ' Each child is painted over the ones before it, in reverse Controls order. WinForms
            ' keeps the front-most control at index 0, so it is painted last.
            For ctrlIndex As Integer = container.Controls.Count - 1 To 0 Step -1
                Dim ctrl As Control = container.Controls(ctrlIndex)
                If ctrl.Visible Then
                    Dim drawIt As Boolean = True
                    ' With the default empty excludeName no child is excluded, even one whose Name
                    ' is empty.
                    If excludeName <> "" AndAlso ctrl.Name = excludeName Then
                        drawIt = False
                    End If
                    If (ctrl.GetType() Is GetType(PictureBox) OrElse ctrl.Name = "PictureBox") AndAlso drawIt Then
                        Dim picture As PictureBox = CType(ctrl, PictureBox)
                        ' A picture without a Region is copied as a plain rectangle of its size at
                        ' its Left and Top.
                        If IsNothing(picture.Region) Then
                            If picture.Image IsNot Nothing Then g.DrawImage(picture.Image, picture.Left, picture.Top, New Rectangle(0, 0, picture.Width, picture.Height), GraphicsUnit.Pixel)
                            ' Only one level of nesting is drawn, and only PictureBox
                            ' grandchildren; labels or deeper controls inside a picture are not
                            ' included.
                            If picture.HasChildren Then
                                For childIndex As Integer = picture.Controls.Count - 1 To 0 Step -1
                                    Dim child As Control = picture.Controls(childIndex)
                                    If child.Visible Then
                                        If child.GetType() Is GetType(PictureBox) Then
                                            Dim childPicture As PictureBox = CType(child, PictureBox)
                                            ' Child positions are relative to their parent
                                            ' picture, so the parent's offset is added: a child at
                                            ' (10,4) inside a picture at (100,50) lands at
                                            ' (110,54).
                                            If childPicture.Image IsNot Nothing Then g.DrawImage(childPicture.Image, childPicture.Left + picture.Left, childPicture.Top + picture.Top, New Rectangle(0, 0, childPicture.Width, childPicture.Height), GraphicsUnit.Pixel)
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' A picture with a Region is drawn through that shape: its image is
                            ' clipped to the region on a transparent bitmap, which is then
                            ' composited so the pixels outside the shape leave what is beneath
                            ' visible.
                            Dim masked As Bitmap = New Bitmap(picture.Width, picture.Height)
                            Using fillGraphics As Graphics = Graphics.FromImage(CType(masked, Image))
                                fillGraphics.FillRectangle(Brushes.Black, New Rectangle(0, 0, picture.Width, picture.Height))
                            End Using
                            ' Filling with black and then making black transparent leaves the
                            ' whole bitmap transparent before the clipped image goes on.
                            masked.MakeTransparent(Color.Black)
                            Using clipGraphics As Graphics = Graphics.FromImage(CType(masked, Image))
                                ' The region is in the picture's own client coordinates, which
                                ' match the origin of the masked bitmap.
                                clipGraphics.Clip = picture.Region
                                If picture.Image IsNot Nothing Then clipGraphics.DrawImage(picture.Image, New Rectangle(0, 0, picture.Width, picture.Height), New Rectangle(0, 0, picture.Width, picture.Height), GraphicsUnit.Pixel)
                            End Using
                            g.DrawImage(CType(masked, Image), picture.Left, picture.Top, New Rectangle(0, 0, picture.Width, picture.Height), GraphicsUnit.Pixel)
                            masked.Dispose()
                        End If
                    ElseIf ctrl.GetType() Is GetType(Label) OrElse ctrl.Name = "Label" Then
                        Dim textLabel As Label = CType(ctrl, Label)
                        ' Labels are captured through DrawToBitmap, so their text, font and
                        ' background come out as the label itself paints them.
                        Dim labelImage As Bitmap = New Bitmap(textLabel.Width, textLabel.Height)
                        textLabel.DrawToBitmap(labelImage, New Rectangle(0, 0, textLabel.Width, textLabel.Height))
                        g.DrawImage(labelImage, textLabel.Left, textLabel.Top, New Rectangle(0, 0, textLabel.Width, textLabel.Height), GraphicsUnit.Pixel)
                        labelImage.Dispose()
                    End If
                End If
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Returns the pixel width of one line of markup text as the sum of its segment widths, with no
    ''' wrapping and no padding.
    ''' </summary>
    Public Function MeasureTextWidth(ByVal text As String, ByRef textFont As Font) As Integer
        Dim result As Integer = 0
        Dim segments As Collection = GraphicsHelper.wy(text)
        Dim totalWidth As Integer = 0
        For Each segment As MarkupSegment In segments
            With segment
                If .ftj <> "" Then
                    Select Case .ftj.ToLower()
                        Case "image"
                            Dim imageWidth As Integer = 0
                            ' An image segment whose key is not in SceneRenderer.Images adds
                            ' nothing to the width.
                            If SceneRenderer.Images.ContainsKey(.vb(0)) Then
                                Dim mode As Integer = .vc()
                                ' With vc() equal to 1 the bitmap's own width is used; any other
                                ' value takes the width from vd().
                                If mode = 1 Then
                                    imageWidth = SceneRenderer.Images.GetBitmap(.vb(0)).Width
                                Else
                                    imageWidth = .vd()
                                End If
                                totalWidth += imageWidth
                            End If
                        Case Else
                            ' Non-image tagged segments, such as colour segments, are measured by
                            ' their ftk text just like plain text.
                            Dim textSize As Size = TextRenderer.MeasureText(segment.ftk, textFont, New Size(1000, 1000), TextFormatFlags.NoPadding)
                            totalWidth += textSize.Width
                    End Select
                ElseIf (.ftk <> "") Then
                    Dim textSize As Size = TextRenderer.MeasureText(segment.ftk, textFont, New Size(1000, 1000), TextFormatFlags.NoPadding)
                    totalWidth += textSize.Width
                End If
            End With
        Next
        result = totalWidth
        Return result
    End Function

    ''' <summary>
    ''' Builds a LabelSpec from the arguments and appends it to labels. Value -10000 and empty
    ''' strings act as "not given" and leave the LabelSpec defaults in place, while Alignment and
    ''' Tag are always written.
    ''' </summary>
    Public Sub AddLabel(ByRef labels As Collection, ByVal text As String, Optional ByVal value As Integer = -10000, Optional ByVal colorHex As String = "", Optional ByVal valueColor As String = "", Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0, Optional ByVal width As Integer = 300, Optional ByVal height As Integer = 20, Optional ByVal alignment As StringAlignment = StringAlignment.Near, Optional ByVal labelFont As Font = Nothing, Optional ByVal tag As String = "")
        Dim spec As LabelSpec = New LabelSpec(text, x, y, width, height)
        With spec
            ' -10000 is only a marker for "no value"; the label then keeps Value -1, which
            ' BuildText treats as having no number.
            If value <> -10000 Then .Value = value
            If valueColor <> "" Then .ValueColor = valueColor
            .Alignment = alignment
            If colorHex <> "" Then .ColorHex = colorHex
            If (labelFont IsNot Nothing) Then .SetFont(labelFont)
            .Tag = tag
        End With
        labels.Add(spec)
    End Sub

    ''' <summary>
    ''' Draws text line by line into bounds, where bounds.Height is the height of one line, not of
    ''' the whole block. Each line is cut into segments, measured, positioned by alignment and drawn
    ''' segment by segment, with colour segments in their own colour and image segments from
    ''' SceneRenderer.Images.
    ''' </summary>
    Public Function DrawTextLines(ByRef g As Graphics, ByVal text As String, ByRef textFont As Font, ByVal bounds As RectangleF, ByVal textColor As Color, Optional ByVal alignment As StringAlignment = StringAlignment.Near, Optional ByVal allowOverflow As Boolean = True) As Integer
        Dim result As Integer = 1
        If text <> "" Then
            ' CRLF is first turned into CR so both line-ending forms split the same way; a lone LF
            ' is not a break and stays inside its line.
            Dim lines() As String = text.Replace(vbCrLf, vbCr).Split(CChar(vbCr))
            For lineIndex As Integer = 0 To lines.Count - 1
                Dim segments As Collection = GraphicsHelper.wy(CStr(lines(lineIndex)))
                Dim lineWidth As Integer = 0
                ' widths is indexed from 0 while the segments Collection is indexed from 1, which
                ' the drawing loop bridges with segmentIndex - 1.
                Dim widths(CInt(segments.Count)) As Integer
                Dim index As Integer = 0
                For Each segment As MarkupSegment In segments
                    With segment
                        If .ftj <> "" Then
                            Select Case .ftj.ToLower()
                                Case "image"
                                    Dim segmentWidth As Integer = 0
                                    ' A missing image leaves its width at 0, so it neither takes
                                    ' up space nor is drawn.
                                    If SceneRenderer.Images.ContainsKey(.vb(0)) Then
                                        ' Modes 2 and 3 take the width from vb(1) and modes 4 and
                                        ' 5 from vb(3); any other mode gives width 0.
                                        Select Case .vc()
                                            Case 1
                                                segmentWidth = SceneRenderer.Images.GetBitmap(.vb(0)).Width
                                            Case 2
                                                segmentWidth = CInt(.vb(1))
                                            Case 3
                                                segmentWidth = CInt(.vb(1))
                                            Case 4
                                                segmentWidth = CInt(.vb(3))
                                            Case 5
                                                segmentWidth = CInt(.vb(3))
                                        End Select
                                        widths(index) = segmentWidth
                                        lineWidth += segmentWidth
                                    End If
                                Case Else
                                    Dim textSize As Size = TextRenderer.MeasureText(g, segment.ftk, textFont, New Size(1000, 1000), TextFormatFlags.NoPadding)
                                    widths(index) = textSize.Width
                                    lineWidth += textSize.Width
                            End Select
                        Else
                            Dim textSize As Size = TextRenderer.MeasureText(g, segment.ftk, textFont, New Size(1000, 1000), TextFormatFlags.NoPadding)
                            lineWidth += textSize.Width
                            widths(index) = textSize.Width
                        End If
                    End With
                    index += 1
                Next
                Dim lineFormat As StringFormat = New StringFormat() With {
                    .Alignment = StringAlignment.Near,
                    .LineAlignment = StringAlignment.Center,
                    .FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                }
                ' With allowOverflow False a line wider than bounds is skipped entirely, but the
                ' next line still lands at its own slot because top depends on lineIndex.
                If allowOverflow OrElse bounds.Width >= lineWidth Then
                    Dim offsetX As Integer = 0
                    If alignment = StringAlignment.Center Then
                        offsetX = CInt((bounds.Width - lineWidth) \ 2)
                    ElseIf alignment = StringAlignment.Far Then
                        offsetX = CInt((bounds.Width - lineWidth))
                    End If
                    Dim top As Integer = CInt((bounds.Top + lineIndex * bounds.Height))
                    For segmentIndex As Integer = 1 To segments.Count
                        Dim item As MarkupSegment = CType(segments(segmentIndex), MarkupSegment)
                        If (item.ftj = "") Then
                            TextRenderer.DrawText(g, item.ftk, textFont, New Point(CInt((bounds.Left + offsetX)), top), textColor, TextFormatFlags.NoPadding)
                        Else
                            ' A segment whose ftj is neither "color" nor "image" still advances
                            ' offsetX by its measured width, so it leaves a gap, but nothing is
                            ' drawn for it.
                            Select Case item.ftj.ToLower()
                                Case "color"
                                    ' The colour is given as hex digits with a "0x" prefix added
                                    ' here, the same form LabelSpec.GetColor uses.
                                    Dim segmentColor As Color = System.Drawing.ColorTranslator.FromHtml("0x" & item.ftl)
                                    TextRenderer.DrawText(g, item.ftk, textFont, New Point(CInt((bounds.Left + offsetX)), top), segmentColor, TextFormatFlags.NoPadding)
                                Case "image"
                                    If SceneRenderer.Images.ContainsKey(item.vb(0)) Then
                                        Dim drawWidth As Integer = 0
                                        Dim drawHeight As Integer = 0
                                        Dim sourceX As Integer = 0
                                        Dim sourceY As Integer = 0
                                        Dim sourceRect As Rectangle
                                        Dim picture As Bitmap = SceneRenderer.Images.GetBitmap(item.vb(0))
                                        ' Mode 1 draws the whole image at its own size; 2 scales
                                        ' it into a square vb(1) wide; 3 scales it to vb(1) by
                                        ' vb(2); 4 copies the square at (vb(1), vb(2)) with side
                                        ' vb(3) unscaled; 5 copies a vb(3) by vb(4) area at
                                        ' (vb(1), vb(2)) unscaled.
                                        Select Case item.vc()
                                            Case 1
                                                sourceRect = New Rectangle(0, 0, picture.Width, picture.Height)
                                                g.DrawImage(picture, CType(bounds.Left + offsetX, Single), top, sourceRect, GraphicsUnit.Pixel)
                                            Case 2
                                                drawWidth = CInt(item.vb(1))
                                                sourceRect = New Rectangle(0, 0, picture.Width, picture.Height)
                                                g.DrawImage(picture, New Rectangle(CInt((bounds.Left + offsetX)), top, drawWidth, drawWidth), sourceRect, GraphicsUnit.Pixel)
                                            Case 3
                                                drawWidth = CInt(item.vb(1))
                                                drawHeight = CInt(item.vb(2))
                                                sourceRect = New Rectangle(0, 0, picture.Width, picture.Height)
                                                g.DrawImage(picture, New Rectangle(CInt((bounds.Left + offsetX)), top, drawWidth, drawHeight), sourceRect, GraphicsUnit.Pixel)
                                            Case 4
                                                drawWidth = CInt(item.vb(3))
                                                sourceX = CInt(item.vb(1))
                                                sourceY = CInt(item.vb(2))
                                                sourceRect = New Rectangle(sourceX, sourceY, drawWidth, drawWidth)
                                                g.DrawImage(picture, New Rectangle(CInt((bounds.Left + offsetX)), top, drawWidth, drawWidth), sourceRect, GraphicsUnit.Pixel)
                                            Case 5
                                                drawWidth = CInt(item.vb(3))
                                                drawHeight = CInt(item.vb(4))
                                                sourceX = CInt(item.vb(1))
                                                sourceY = CInt(item.vb(2))
                                                sourceRect = New Rectangle(sourceX, sourceY, drawWidth, drawHeight)
                                                g.DrawImage(picture, New Rectangle(CInt((bounds.Left + offsetX)), top, drawWidth, drawHeight), sourceRect, GraphicsUnit.Pixel)
                                        End Select
                                    End If
                            End Select
                        End If
                        ' Every segment advances the pen by the width measured for it earlier, so
                        ' drawing positions match the measurement used for alignment.
                        offsetX += widths(segmentIndex - 1)
                    Next
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' One label's settings, kept so that a caller can build its text with BuildText, its colour
    ''' with GetColor and its box with GetBounds.
    ''' </summary>
    Public Class LabelSpec
        Private _text As String
        Private _colorHex As String = "ffffff"
        ''' <summary>
        ''' -1 means "no value": BuildText only shows values of zero or more.
        ''' </summary>
        Private _value As Integer = -1
        Private _valueColor As String = "ffffff"
        Private _x As Integer
        Private _y As Integer
        Private _width As Integer
        Private _height As Integer
        ''' <summary>
        ''' All labels start with the same shared Font instance, not a copy, so disposing that font
        ''' affects every label still using it.
        ''' </summary>
        Private _font As Font = Fonts.MsUiGothic12
        Private _alignment As StringAlignment = StringAlignment.Near
        Public Tag As String = ""

        Public Property Alignment() As StringAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As StringAlignment)
                _alignment = value
            End Set
        End Property

        ''' <summary>
        ''' The label keeps a reference to the given font, so the caller must keep that font alive
        ''' for as long as the label is drawn.
        ''' </summary>
        Public Sub SetFont(ByRef newFont As Font)
            _font = newFont
        End Sub

        Public Sub New(ByVal labelText As String)
            _text = labelText
            _x = 0
            _y = 0
            _width = 200
            _height = 20
        End Sub

        Public Sub New(ByVal labelText As String, ByVal labelValue As Integer)
            _text = labelText
            _x = 0
            _y = 0
            _width = 200
            _height = 20
            _value = labelValue
        End Sub

        Public Sub New(ByVal labelText As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
            _text = labelText
            _x = x
            _y = y
            _width = width
            _height = height
        End Sub

        Public Sub New(ByVal labelText As String, ByVal labelValue As Integer, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
            _text = labelText
            _value = labelValue
            _x = x
            _y = y
            _width = width
            _height = height
        End Sub

        Public Function GetBounds() As Rectangle
            Return New Rectangle(_x, _y, _width, _height)
        End Function

        ''' <summary>
        ''' Moves the stored box by an offset, for example to place it relative to a panel; the size
        ''' stays the stored width and height.
        ''' </summary>
        Public Function GetBounds(ByVal offsetX As Integer, ByVal offsetY As Integer) As Rectangle
            Return New Rectangle(_x + offsetX, _y + offsetY, _width, _height)
        End Function

        ''' <summary>
        ''' Only the position comes from the label; the stored width and height are replaced by the
        ''' given size.
        ''' </summary>
        Public Function GetBounds(ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal boundsWidth As Integer, ByVal boundsHeight As Integer) As Rectangle
            Return New Rectangle(_x + offsetX, _y + offsetY, boundsWidth, boundsHeight)
        End Function

        ''' <summary>
        ''' Puts the value into the text when it is zero or more: it replaces every occurrence of
        ''' "value" if there is one, otherwise it appends the value. For example "HP: value" with
        ''' value 5 and ValueColor "ff0000" gives "HP: &lt;color ff0000&gt;5&lt;/color&gt;".
        ''' </summary>
        Public Function BuildText() As String
            If (_value >= 0) AndAlso _valueColor <> "" Then
                ' The search is case-sensitive, so "Value" in the text is not replaced and the
                ' number is appended instead.
                If _text.IndexOf("value") >= 0 Then
                    Return _text.Replace("value", "<color " & _valueColor & ">" & CStr(_value) & "</color>")
                End If
                Return _text & "<color " & _valueColor & ">" & CStr(_value) & "</color>"
            ElseIf (_value >= 0) Then
                If _text.IndexOf("value") >= 0 Then
                    Return _text.Replace("value", CStr(_value))
                End If
                Return _text & CStr(_value)
            End If
            Return _text
        End Function

        Public Function GetColor() As Color
            ' ColorHex is stored as bare hex digits; the "0x" prefix is added here.
            Return System.Drawing.ColorTranslator.FromHtml("0x" & _colorHex)
        End Function

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        Public Property ColorHex() As String
            Get
                Return _colorHex
            End Get
            Set(ByVal value As String)
                _colorHex = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return _value
            End Get
            Set(ByVal value As Integer)
                _value = value
            End Set
        End Property

        Public Property ValueColor() As String
            Get
                Return _valueColor
            End Get
            Set(ByVal value As String)
                _valueColor = value
            End Set
        End Property

        Public Property X() As Integer
            Get
                Return _x
            End Get
            Set(ByVal value As Integer)
                _x = value
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return _y
            End Get
            Set(ByVal value As Integer)
                _y = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves every field at its initializer, so Text stays Nothing and the box is empty until
        ''' the properties are set.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The font the label is drawn with: the shared default unless SetFont gave another.
        ''' </summary>
        Public Function GetFont() As Font
            Return _font
        End Function
    End Class
End Module

''' <summary>
''' Shared Font instances created once when the module is first used, so callers reuse the same
''' objects rather than creating fonts per draw.
''' </summary>
Module Fonts
    Public MsUiGothic9 As Font = New Font("MS UI Gothic", 9.0F)
    Public MsUiGothic10 As Font = New Font("MS UI Gothic", 10.0F)
    Public MsUiGothic11 As Font = New Font("MS UI Gothic", 11.0F)
    Public MsUiGothic12 As Font = New Font("MS UI Gothic", 12.0F)
    Public MsUiGothic13 As Font = New Font("MS UI Gothic", 13.0F)
    Public MsUiGothic14 As Font = New Font("MS UI Gothic", 14.0F)
    Public MsUiGothic14Bold As Font = New Font("MS UI Gothic", 14.0F, FontStyle.Bold)
    Public MsUiGothic16 As Font = New Font("MS UI Gothic", 16.0F)
    Public MsUiGothic16Bold As Font = New Font("MS UI Gothic", 16.0F, FontStyle.Bold)
    Public MsUiGothic18 As Font = New Font("MS UI Gothic", 18.0F)
    Public MsUiGothic18Bold As Font = New Font("MS UI Gothic", 18.0F, FontStyle.Bold)
    Public MsUiGothic20 As Font = New Font("MS UI Gothic", 20.0F)
    Public MsUiGothic20Bold As Font = New Font("MS UI Gothic", 20.0F, FontStyle.Bold)
    Public MsUiGothic22 As Font = New Font("MS UI Gothic", 22.0F)
    Public MsUiGothic22Bold As Font = New Font("MS UI Gothic", 22.0F, FontStyle.Bold)
    Public MsUiGothic24 As Font = New Font("MS UI Gothic", 24.0F)
    Public MsUiGothic24Bold As Font = New Font("MS UI Gothic", 24.0F, FontStyle.Bold)
    Public MsUiGothic26 As Font = New Font("MS UI Gothic", 26.0F)
    Public MsUiGothic26Bold As Font = New Font("MS UI Gothic", 26.0F, FontStyle.Bold)
    Public Meiryo14 As Font = New Font("Meiryo", 14.0F)
    Public Meiryo14Bold As Font = New Font("Meiryo", 14.0F, FontStyle.Bold)
    Public Meiryo9 As Font = New Font("Meiryo", 9.0F)
    Public Meiryo10 As Font = New Font("Meiryo", 10.0F)
    Public Meiryo11 As Font = New Font("Meiryo", 11.0F)
    Public Meiryo12 As Font = New Font("Meiryo", 12.0F)
    Public Meiryo13 As Font = New Font("Meiryo", 13.0F)
    Public Meiryo14Regular As Font = New Font("Meiryo", 14.0F)
    Public Meiryo14BoldAlt As Font = New Font("Meiryo", 14.0F, FontStyle.Bold)
    Public Meiryo16 As Font = New Font("Meiryo", 16.0F)
    Public Meiryo16Bold As Font = New Font("Meiryo", 16.0F, FontStyle.Bold)
    Public Meiryo18 As Font = New Font("Meiryo", 18.0F)
    Public Meiryo18Bold As Font = New Font("Meiryo", 18.0F, FontStyle.Bold)
    Public Meiryo20 As Font = New Font("Meiryo", 20.0F)
    Public Meiryo20Bold As Font = New Font("Meiryo", 20.0F, FontStyle.Bold)
    Public Meiryo22 As Font = New Font("Meiryo", 22.0F)
    Public Meiryo22Bold As Font = New Font("Meiryo", 22.0F, FontStyle.Bold)
    Public Meiryo24 As Font = New Font("Meiryo", 24.0F)
    Public Meiryo24Bold As Font = New Font("Meiryo", 24.0F, FontStyle.Bold)
    Public Meiryo26 As Font = New Font("Meiryo", 26.0F)
    Public Meiryo26Bold As Font = New Font("Meiryo", 26.0F, FontStyle.Bold)

    ''' <summary>
    ''' Releases every font above, for the end of the program: after this none of them may be
    ''' drawn with. A second call does nothing more.
    ''' </summary>
    Public Sub tz()
        ' Reflection finds every public shared field of the module, so a font added to the list
        ' above is released by this loop without changing it.
        For Each field As System.Reflection.FieldInfo In GetType(Fonts).GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static)
            ' TryCast gives Nothing for any field that is not a Font, so such fields are passed
            ' over.
            Dim held As Font = TryCast(field.GetValue(Nothing), Font)
            If held IsNot Nothing Then held.Dispose()
        Next
    End Sub
End Module
