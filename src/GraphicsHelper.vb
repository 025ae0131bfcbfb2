Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Security.Cryptography

''' <summary>
''' Shared helpers the screens and the game state call: bitmaps, text and frame drawing, random
''' numbers, sorting of ListItem rows, small text helpers, and the cipher of the save and data
''' files. Every member is Shared; SceneRenderer imports the class to call wx, DrawOutlinedText and FillTranslucent without
''' the class name. The short names the callers use are grouped at the end.
''' </summary>
Public NotInheritable Class GraphicsHelper

    Private Sub New()
    End Sub

#Region "Bitmaps"

    ''' <summary>
    ''' A new 32-bit bitmap, fully transparent. A width or height below 1 is raised to 1, since a
    ''' Bitmap cannot be empty.
    ''' </summary>
    Public Shared Function CreateBitmap(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Return New Bitmap(Math.Max(1, width), Math.Max(1, height), Imaging.PixelFormat.Format32bppArgb)
    End Function

    ''' <summary>
    ''' The current look of a control as a new bitmap of its size (the caller disposes it). A
    ''' PictureBox with an image is flattened with its visible children by
    ''' GraphicsHelpers.CaptureControlImage; any other control paints itself through DrawToBitmap.
    ''' </summary>
    Public Shared Function CaptureImage(ByVal container As Control) As Bitmap
        If container Is Nothing Then Return CreateBitmap(1, 1)
        Dim picture As PictureBox = TryCast(container, PictureBox)
        If picture IsNot Nothing AndAlso picture.Image IsNot Nothing AndAlso picture.Width > 0 AndAlso picture.Height > 0 Then
            Return GraphicsHelpers.CaptureControlImage(picture, "")
        End If
        Dim result As Bitmap = CreateBitmap(container.Width, container.Height)
        If container.Width > 0 AndAlso container.Height > 0 Then
            container.DrawToBitmap(result, New Rectangle(0, 0, container.Width, container.Height))
        End If
        Return result
    End Function

#End Region

#Region "Drawing"

    ''' <summary>
    ''' Fills a rectangle with color at opacity percent (0 to 100; 50 is half see-through, 100
    ''' covers fully). The colour's own alpha is replaced.
    ''' </summary>
    Public Shared Sub FillTranslucent(ByVal g As Graphics, ByVal location As Point, ByVal size As Size, ByVal color As Color, ByVal percent As Integer)
        Dim alpha As Integer = CInt(Math.Round(Math.Max(0, Math.Min(100, percent)) * 255 / 100.0))
        If alpha = 0 OrElse size.Width <= 0 OrElse size.Height <= 0 Then Return
        Using brush As New SolidBrush(Color.FromArgb(alpha, color))
            g.FillRectangle(brush, New Rectangle(location, size))
        End Using
    End Sub

    ''' <summary>
    ''' Draws a border of the given width inside bounds, so nothing lands outside the rectangle.
    ''' </summary>
    Public Shared Sub DrawFrame(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal width As Integer, ByVal color As Color)
        If width <= 0 OrElse bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
        Dim w As Integer = Math.Min(width, Math.Min(bounds.Width, bounds.Height))
        Using brush As New SolidBrush(color)
            g.FillRectangle(brush, bounds.Left, bounds.Top, bounds.Width, w)
            g.FillRectangle(brush, bounds.Left, bounds.Bottom - w, bounds.Width, w)
            g.FillRectangle(brush, bounds.Left, bounds.Top + w, w, bounds.Height - w * 2)
            g.FillRectangle(brush, bounds.Right - w, bounds.Top + w, w, bounds.Height - w * 2)
        End Using
    End Sub

    ''' <summary>
    ''' Draws a window frame at (x, y, width, height) from frameImage, sliced in nine: the four
    ''' corners (cornerWidth x cornerHeight) are copied as they are, the edges and the middle are
    ''' stretched. The corners are cut down to half the image or half the window where either is
    ''' smaller. An image too small to slice (for example the 1x1 blank the image cache returns
    ''' for an unknown name) gives a plain rounded dark window with a light rim instead, so the
    ''' text on it stays readable.
    ''' </summary>
    Public Shared Sub DrawFrame(ByVal g As Graphics, ByVal frameImage As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal cornerWidth As Integer, ByVal cornerHeight As Integer)
        If width <= 0 OrElse height <= 0 Then Return
        If frameImage Is Nothing OrElse frameImage.Width < 3 OrElse frameImage.Height < 3 Then
            DrawPlainWindow(g, x, y, width, height, cornerWidth, cornerHeight)
            Return
        End If
        Dim srcW As Integer = Math.Max(0, Math.Min(cornerWidth, frameImage.Width \ 2))
        Dim srcH As Integer = Math.Max(0, Math.Min(cornerHeight, frameImage.Height \ 2))
        Dim dstW As Integer = Math.Max(0, Math.Min(cornerWidth, width \ 2))
        Dim dstH As Integer = Math.Max(0, Math.Min(cornerHeight, height \ 2))
        Dim srcX() As Integer = {0, srcW, frameImage.Width - srcW}
        Dim srcCol() As Integer = {srcW, frameImage.Width - srcW * 2, srcW}
        Dim srcY() As Integer = {0, srcH, frameImage.Height - srcH}
        Dim srcRow() As Integer = {srcH, frameImage.Height - srcH * 2, srcH}
        Dim dstX() As Integer = {x, x + dstW, x + width - dstW}
        Dim dstCol() As Integer = {dstW, width - dstW * 2, dstW}
        Dim dstY() As Integer = {y, y + dstH, y + height - dstH}
        Dim dstRow() As Integer = {dstH, height - dstH * 2, dstH}
        Dim oldInterpolation As InterpolationMode = g.InterpolationMode
        Dim oldOffset As PixelOffsetMode = g.PixelOffsetMode
        g.InterpolationMode = InterpolationMode.NearestNeighbor
        g.PixelOffsetMode = PixelOffsetMode.Half
        Try
            For row As Integer = 0 To 2
                For col As Integer = 0 To 2
                    If srcCol(col) > 0 AndAlso srcRow(row) > 0 AndAlso dstCol(col) > 0 AndAlso dstRow(row) > 0 Then
                        g.DrawImage(frameImage, New Rectangle(dstX(col), dstY(row), dstCol(col), dstRow(row)), New Rectangle(srcX(col), srcY(row), srcCol(col), srcRow(row)), GraphicsUnit.Pixel)
                    End If
                Next
            Next
        Finally
            g.InterpolationMode = oldInterpolation
            g.PixelOffsetMode = oldOffset
        End Try
    End Sub

    Private Shared Sub DrawPlainWindow(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal cornerWidth As Integer, ByVal cornerHeight As Integer)
        Dim radiusX As Integer = Math.Max(0, Math.Min(cornerWidth, width \ 2))
        Dim radiusY As Integer = Math.Max(0, Math.Min(cornerHeight, height \ 2))
        Dim oldSmoothing As SmoothingMode = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias
        Try
            Using path As GraphicsPath = RoundedRectangle(New Rectangle(x + 1, y + 1, width - 2, height - 2), radiusX, radiusY),
                  fill As New SolidBrush(Color.FromArgb(170, 0, 0, 0)),
                  rim As New Pen(Color.FromArgb(210, 255, 255, 255), 2.0F)
                g.FillPath(fill, path)
                g.DrawPath(rim, path)
            End Using
        Finally
            g.SmoothingMode = oldSmoothing
        End Try
    End Sub

    Private Shared Function RoundedRectangle(ByVal bounds As Rectangle, ByVal radiusX As Integer, ByVal radiusY As Integer) As GraphicsPath
        Dim path As New GraphicsPath()
        If radiusX <= 0 OrElse radiusY <= 0 OrElse bounds.Width <= radiusX * 2 OrElse bounds.Height <= radiusY * 2 Then
            path.AddRectangle(bounds)
            Return path
        End If
        Dim dx As Integer = radiusX * 2
        Dim dy As Integer = radiusY * 2
        path.AddArc(bounds.Left, bounds.Top, dx, dy, 180, 90)
        path.AddArc(bounds.Right - dx, bounds.Top, dx, dy, 270, 90)
        path.AddArc(bounds.Right - dx, bounds.Bottom - dy, dx, dy, 0, 90)
        path.AddArc(bounds.Left, bounds.Bottom - dy, dx, dy, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Draws text in bounds with the given horizontal and vertical alignment. Glyphs are not cut
    ''' at the edge of bounds (a 12 pt line is taller than the 20 px rows the screens use). With
    ''' wrap False a line longer than bounds runs on past it instead of breaking.
    ''' </summary>
    Public Shared Sub DrawText(ByVal g As Graphics, ByVal text As String, ByVal textFont As Font, ByVal bounds As RectangleF, ByVal textColor As Color, Optional ByVal alignment As StringAlignment = StringAlignment.Near, Optional ByVal lineAlignment As StringAlignment = StringAlignment.Near, Optional ByVal wrap As Boolean = True)
        If String.IsNullOrEmpty(text) Then Return
        Dim oldHint As TextRenderingHint = g.TextRenderingHint
        g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        Try
            Using format As New StringFormat(), brush As New SolidBrush(textColor)
                format.Alignment = alignment
                format.LineAlignment = lineAlignment
                format.FormatFlags = StringFormatFlags.NoClip
                If Not wrap Then format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
                g.DrawString(text, textFont, brush, bounds, format)
            End Using
        Finally
            g.TextRenderingHint = oldHint
        End Try
    End Sub

    ''' <summary>
    ''' Draws text with an outline: the outline (outlineWidth pixels on each side of the glyph
    ''' edge, in outlineColor) first, then the glyphs in textColor over it. An outlineWidth of 0 or
    ''' less draws the glyphs alone.
    ''' </summary>
    Public Shared Sub DrawOutlinedText(ByVal g As Graphics, ByVal text As String, ByVal textFont As Font, ByVal outlineWidth As Single, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal textColor As Color, ByVal outlineColor As Color, Optional ByVal alignment As StringAlignment = StringAlignment.Near, Optional ByVal lineAlignment As StringAlignment = StringAlignment.Near)
        If String.IsNullOrEmpty(text) Then Return
        ' AddString takes the em size in world units (pixels here), not in points.
        Dim emSize As Single = textFont.Size
        If textFont.Unit <> GraphicsUnit.Pixel Then emSize = textFont.SizeInPoints * g.DpiY / 72.0F
        Dim oldSmoothing As SmoothingMode = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias
        Try
            Using path As New GraphicsPath(), format As New StringFormat(), brush As New SolidBrush(textColor)
                format.Alignment = alignment
                format.LineAlignment = lineAlignment
                format.FormatFlags = StringFormatFlags.NoClip
                path.AddString(text, textFont.FontFamily, CInt(textFont.Style), emSize, New RectangleF(x, y, width, height), format)
                If outlineWidth > 0 Then
                    Using pen As New Pen(outlineColor, outlineWidth * 2)
                        pen.LineJoin = LineJoin.Round
                        g.DrawPath(pen, path)
                    End Using
                End If
                g.FillPath(brush, path)
            End Using
        Finally
            g.SmoothingMode = oldSmoothing
        End Try
    End Sub

    ''' <summary>
    ''' Splits one line of markup into MarkupSegment pieces, in order. "&lt;color RRGGBB&gt;" runs
    ''' to the next "&lt;/color&gt;" (or the end of the line) and colours that text; "&lt;image
    ''' values&gt;" is an inline picture (a following "&lt;/image&gt;" is skipped). Any other tag
    ''' takes the text up to its own closing tag. A "&lt;" with no "&gt;" after it is plain text.
    ''' Tags do not nest.
    ''' </summary>
    Public Shared Function ParseMarkup(ByVal text As String) As Collection
        Dim result As New Collection
        If String.IsNullOrEmpty(text) Then Return result
        Dim plain As New System.Text.StringBuilder()
        Dim pos As Integer = 0
        Do While pos < text.Length
            Dim open As Integer = text.IndexOf("<"c, pos)
            If open < 0 Then
                plain.Append(text.Substring(pos))
                Exit Do
            End If
            Dim close As Integer = text.IndexOf(">"c, open + 1)
            If close < 0 Then
                plain.Append(text.Substring(pos))
                Exit Do
            End If
            plain.Append(text.Substring(pos, open - pos))
            Dim inner As String = text.Substring(open + 1, close - open - 1).Trim()
            If inner = "" OrElse inner.StartsWith("/") Then
                ' An empty tag or a stray closing tag is dropped.
                pos = close + 1
                Continue Do
            End If
            If plain.Length > 0 Then
                result.Add(New MarkupSegment("", plain.ToString(), ""))
                plain.Clear()
            End If
            Dim space As Integer = inner.IndexOfAny(New Char() {" "c, "="c})
            Dim tag As String = inner
            Dim argument As String = ""
            If space >= 0 Then
                tag = inner.Substring(0, space)
                argument = inner.Substring(space + 1).Trim()
            End If
            Dim closing As String = "</" & tag & ">"
            pos = close + 1
            If tag.ToLower() = "image" Then
                result.Add(New MarkupSegment(tag, "", argument))
                If String.Compare(text, pos, closing, 0, closing.Length, StringComparison.OrdinalIgnoreCase) = 0 Then
                    pos += closing.Length
                End If
            Else
                Dim ending As Integer = text.IndexOf(closing, pos, StringComparison.OrdinalIgnoreCase)
                If ending < 0 Then
                    result.Add(New MarkupSegment(tag, text.Substring(pos), argument))
                    pos = text.Length
                Else
                    result.Add(New MarkupSegment(tag, text.Substring(pos, ending - pos), argument))
                    pos = ending + closing.Length
                End If
            End If
        Loop
        If plain.Length > 0 Then result.Add(New MarkupSegment("", plain.ToString(), ""))
        Return result
    End Function

#End Region

#Region "Random numbers"

    Private Shared ReadOnly _random As New Random()

    Private Shared Function NextShared(ByVal minValue As Integer, ByVal maxValueExclusive As Integer) As Integer
        SyncLock _random
            Return _random.Next(minValue, maxValueExclusive)
        End SyncLock
    End Function

    ''' <summary>
    ''' A whole number from minValue to maxValue, both included (the two are swapped when given
    ''' the wrong way round). A seed other than 0 makes the result repeatable: the same seed and
    ''' range always give the same number.
    ''' </summary>
    Public Shared Function RandomRange(ByVal minValue As Integer, ByVal maxValue As Integer, Optional ByVal seed As Integer = 0) As Integer
        If minValue > maxValue Then
            Dim swap As Integer = minValue
            minValue = maxValue
            maxValue = swap
        End If
        Dim upper As Long = CLng(maxValue) + 1
        If upper > Integer.MaxValue Then
            ' Random.Next's upper bound is exclusive, so Integer.MaxValue itself cannot come up.
            upper = Integer.MaxValue
        End If
        If seed <> 0 Then Return New Random(seed).Next(minValue, CInt(upper))
        Return NextShared(minValue, CInt(upper))
    End Function

    ''' <summary>
    ''' The whole numbers first to last in order (first 0, last 4 gives 0, 1, 2, 3, 4). Empty when
    ''' last is below first.
    ''' </summary>
    Public Shared Function NumberRange(ByVal first As Integer, ByVal last As Integer) As Integer()
        If last < first Then Return New Integer() {}
        Dim result(last - first) As Integer
        For i As Integer = 0 To last - first
            result(i) = first + i
        Next
        Return result
    End Function

    ''' <summary>
    ''' count numbers, each from minValue to maxValue, drawn from one generator. A seed other than
    ''' 0 makes the whole series repeatable.
    ''' </summary>
    Public Shared Function RandomRolls(ByVal count As Integer, ByVal minValue As Integer, ByVal maxValue As Integer, Optional ByVal seed As Integer = 0) As Integer()
        If count <= 0 Then Return New Integer() {}
        If minValue > maxValue Then
            Dim swap As Integer = minValue
            minValue = maxValue
            maxValue = swap
        End If
        Dim upper As Integer = CInt(Math.Min(CLng(maxValue) + 1, Integer.MaxValue))
        Dim generator As Random = If(seed <> 0, New Random(seed), Nothing)
        Dim result(count - 1) As Integer
        For i As Integer = 0 To count - 1
            If generator Is Nothing Then
                result(i) = NextShared(minValue, upper)
            Else
                result(i) = generator.Next(minValue, upper)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Shuffles values in place (every order equally likely) and returns the same array. A seed
    ''' other than 0 gives a repeatable order.
    ''' </summary>
    Public Shared Function Shuffle(ByVal values() As Integer, Optional ByVal seed As Integer = 0) As Integer()
        If values Is Nothing Then Return New Integer() {}
        Dim generator As Random = If(seed <> 0, New Random(seed), Nothing)
        For i As Integer = values.Length - 1 To 1 Step -1
            Dim j As Integer
            If generator Is Nothing Then
                j = NextShared(0, i + 1)
            Else
                j = generator.Next(0, i + 1)
            End If
            Dim swap As Integer = values(i)
            values(i) = values(j)
            values(j) = swap
        Next
        Return values
    End Function

    ''' <summary>
    ''' A number from 1 to count that favours the low end, for picking from a list ranked best
    ''' first: the smaller of two even draws, so 1 is the likeliest and count the rarest (with 3,
    ''' the chances are 5/9, 3/9 and 1/9). Returns 1 when count is below 1.
    ''' </summary>
    Public Shared Function PickFavoringFirst(ByVal count As Integer) As Integer
        If count <= 1 Then Return 1
        Return Math.Min(NextShared(1, count + 1), NextShared(1, count + 1))
    End Function

#End Region

#Region "Lists and text"

    ''' <summary>
    ''' Sorts a list of ListItem rows in place by the keys of request (see ActionRequest): the
    ''' first key decides, later keys break ties, and rows equal on every key keep their order.
    ''' Two cells that both read as numbers compare as numbers, anything else as text.
    ''' </summary>
    Public Shared Sub SortItems(ByVal list As IList, ByVal request As ActionRequest)
        If list Is Nothing OrElse request Is Nothing OrElse list.Count < 2 OrElse request.Count = 0 Then Return
        Dim rows As New List(Of Object)
        For Each row As Object In list
            rows.Add(row)
        Next
        Dim sorted As List(Of Object) = rows.OrderBy(Function(row) row, New ListItemKeyComparer(request)).ToList()
        For i As Integer = 0 To sorted.Count - 1
            list(i) = sorted(i)
        Next
    End Sub

    Private NotInheritable Class ListItemKeyComparer
        Implements IComparer(Of Object)

        Private ReadOnly _request As ActionRequest

        Public Sub New(ByVal request As ActionRequest)
            _request = request
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
            Dim a As ListItem = TryCast(x, ListItem)
            Dim b As ListItem = TryCast(y, ListItem)
            If a Is Nothing OrElse b Is Nothing Then Return 0
            For key As Integer = 0 To _request.Count - 1
                Dim column As Integer = _request.Column(key)
                Dim result As Integer = CompareCells(a.uo(column), b.uo(column))
                If result <> 0 Then
                    If _request.IsDescending(key) Then Return -result
                    Return result
                End If
            Next
            Return 0
        End Function

        Private Shared Function CompareCells(ByVal a As String, ByVal b As String) As Integer
            Dim numberA As Double
            Dim numberB As Double
            If Double.TryParse(a, numberA) AndAlso Double.TryParse(b, numberB) Then
                Return numberA.CompareTo(numberB)
            End If
            Return String.Compare(a, b, StringComparison.CurrentCulture)
        End Function
    End Class

    ''' <summary>
    ''' Drops the separator that ends a joined list ("1,a:2,b:" gives "1,a:2,b"). Nothing and ""
    ''' give "".
    ''' </summary>
    Public Shared Function RemoveLastSeparator(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        Return text.Substring(0, text.Length - 1)
    End Function

    ''' <summary>
    ''' Rounds value to a multiple of 10 ^ |digits|, halves away from zero: digits 2 or -2 both
    ''' round to hundreds (1250 gives 1300, 1249 gives 1200). Digits 0 leaves the value as it is.
    ''' </summary>
    Public Shared Function RoundDigits(ByVal value As Integer, ByVal digits As Integer) As Integer
        Dim places As Integer = Math.Min(9, Math.Abs(digits))
        If places = 0 Then Return value
        Dim unit As Double = Math.Pow(10, places)
        Dim rounded As Double = Math.Round(value / unit, MidpointRounding.AwayFromZero) * unit
        Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, rounded)))
    End Function

    ''' <summary>
    ''' text with line and a line break added, so each call adds one line ("" and "a" give
    ''' "a" &amp; vbCrLf). Adding "" still adds a line break, so the result is never empty.
    ''' </summary>
    Public Shared Function AddLine(ByVal text As String, ByVal line As String) As String
        Return text & line & vbCrLf
    End Function

    ''' <summary>
    ''' Adds line and a line break to text itself; see AddLine.
    ''' </summary>
    Public Shared Sub AppendLine(ByRef text As String, ByVal line As String)
        text = AddLine(text, line)
    End Sub

    ''' <summary>
    ''' True when text holds at least one of the characters of characters.
    ''' </summary>
    Public Shared Function ContainsAny(ByVal text As String, ByVal characters As String) As Boolean
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(characters) Then Return False
        Return text.IndexOfAny(characters.ToCharArray()) >= 0
    End Function

    ''' <summary>
    ''' A play time given in seconds (as a number or its text) as hours:minutes:seconds, or
    ''' hours:minutes with withSeconds False. Hours do not wrap at 24: 90061 gives "25:01:01".
    ''' Text that is not a number counts as 0.
    ''' </summary>
    Public Shared Function FormatPlayTime(ByVal seconds As String, Optional ByVal withSeconds As Boolean = True) As String
        Dim total As Long = 0
        Dim parsed As Double
        If Double.TryParse(seconds, parsed) AndAlso parsed > 0 Then
            total = CLng(Math.Floor(Math.Min(parsed, Long.MaxValue / 2)))
        End If
        Dim hours As Long = total \ 3600
        Dim minutes As Long = (total Mod 3600) \ 60
        If withSeconds Then
            Return hours.ToString() & ":" & minutes.ToString("00") & ":" & (total Mod 60).ToString("00")
        End If
        Return hours.ToString() & ":" & minutes.ToString("00")
    End Function

    ''' <summary>
    ''' Writes a diagnostic line made of the non-empty parts, tab-separated: to the debug output
    ''' with debugOnly, else to the trace listeners. isError marks it as an error; an error that
    ''' is not debugOnly, or one met while a debugger is attached, is also shown in a message box.
    ''' </summary>
    Public Shared Sub Log(ByVal text1 As String, Optional ByVal text2 As String = "", Optional ByVal text3 As String = "", Optional ByVal text4 As String = "", Optional ByVal isError As Boolean = False, Optional ByVal debugOnly As Boolean = True)
        Dim parts As New List(Of String)
        For Each part As String In New String() {text1, text2, text3, text4}
            If Not String.IsNullOrEmpty(part) Then parts.Add(part)
        Next
        Dim line As String = String.Join(vbTab, parts)
        If isError Then line = "Error: " & line
        If debugOnly Then
            Debug.WriteLine(line)
        Else
            Trace.WriteLine(line)
        End If
        If isError AndAlso (Not debugOnly OrElse Debugger.IsAttached) Then
            MsgBox(line, MsgBoxStyle.Exclamation)
        End If
    End Sub

#End Region

#Region "Memory and cipher"

    ''' <summary>
    ''' Copies length bytes from source onwards to destination onwards (kernel32's RtlMoveMemory;
    ''' under Mono the stand-in stubs/kernel32.c). Pass array elements, for example
    ''' MoveMemory(target(0), data(480), data.Length - 480); both ranges must lie inside their
    ''' arrays. Overlapping ranges are copied correctly. A length of 0 or less copies nothing.
    ''' </summary>
    Public Declare Sub MoveMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef destination As Byte, ByRef source As Byte, ByVal length As Integer)

    Private Const SaltSize As Integer = 16
    Private Const IvSize As Integer = 16
    Private Const MacSize As Integer = 32
    Private Const KeyIterations As Integer = 10000

    ''' <summary>
    ''' Encrypts data with AES-256 (CBC, PKCS7) under a key made from password, and seals it with
    ''' HMAC-SHA256. Output: 16-byte salt, 16-byte IV, the ciphertext, then the 32-byte MAC over
    ''' all that goes before it. The AES and MAC keys are the two halves of 64 bytes that
    ''' PBKDF2-SHA256 (10000 rounds, the password as UTF-8, the salt) derives. Salt and IV are
    ''' random, so the same data never encrypts the same way twice.
    ''' </summary>
    Public Shared Function Encrypt(ByVal data() As Byte, ByVal password As String) As Byte()
        If data Is Nothing Then data = New Byte() {}
        Dim salt(SaltSize - 1) As Byte
        Dim iv(IvSize - 1) As Byte
        Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
            rng.GetBytes(salt)
            rng.GetBytes(iv)
        End Using
        Dim aesKey() As Byte = Nothing
        Dim macKey() As Byte = Nothing
        DeriveKeys(password, salt, aesKey, macKey)
        Dim cipherText() As Byte
        Using cipher As Aes = Aes.Create()
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            Using encryptor As ICryptoTransform = cipher.CreateEncryptor(aesKey, iv)
                cipherText = encryptor.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Using
        Dim body(SaltSize + IvSize + cipherText.Length - 1) As Byte
        Buffer.BlockCopy(salt, 0, body, 0, SaltSize)
        Buffer.BlockCopy(iv, 0, body, SaltSize, IvSize)
        Buffer.BlockCopy(cipherText, 0, body, SaltSize + IvSize, cipherText.Length)
        Dim mac() As Byte
        Using hmac As New HMACSHA256(macKey)
            mac = hmac.ComputeHash(body)
        End Using
        Dim result(body.Length + MacSize - 1) As Byte
        Buffer.BlockCopy(body, 0, result, 0, body.Length)
        Buffer.BlockCopy(mac, 0, result, body.Length, MacSize)
        Return result
    End Function

    ''' <summary>
    ''' Reverses Encrypt. With a wrong password, or data that is damaged, cut short or was never
    ''' encrypted this way, the MAC does not match and an empty array comes back (nothing of the
    ''' data is decrypted): the callers then see text that does not split into their parts and
    ''' keep their state.
    ''' </summary>
    Public Shared Function Decrypt(ByVal data() As Byte, ByVal password As String) As Byte()
        Dim empty As Byte() = New Byte() {}
        If data Is Nothing OrElse data.Length < SaltSize + IvSize + 16 + MacSize Then Return empty
        Dim bodyLength As Integer = data.Length - MacSize
        If (bodyLength - SaltSize - IvSize) Mod 16 <> 0 Then Return empty
        Dim salt(SaltSize - 1) As Byte
        Dim iv(IvSize - 1) As Byte
        Buffer.BlockCopy(data, 0, salt, 0, SaltSize)
        Buffer.BlockCopy(data, SaltSize, iv, 0, IvSize)
        Dim aesKey() As Byte = Nothing
        Dim macKey() As Byte = Nothing
        DeriveKeys(password, salt, aesKey, macKey)
        Dim expected() As Byte
        Using hmac As New HMACSHA256(macKey)
            expected = hmac.ComputeHash(data, 0, bodyLength)
        End Using
        ' Every byte is compared, so the time taken does not tell how much of the MAC matched.
        Dim difference As Integer = 0
        For i As Integer = 0 To MacSize - 1
            difference = difference Or (expected(i) Xor data(bodyLength + i))
        Next
        If difference <> 0 Then Return empty
        Try
            Using cipher As Aes = Aes.Create()
                cipher.Mode = CipherMode.CBC
                cipher.Padding = PaddingMode.PKCS7
                Using decryptor As ICryptoTransform = cipher.CreateDecryptor(aesKey, iv)
                    Return decryptor.TransformFinalBlock(data, SaltSize + IvSize, bodyLength - SaltSize - IvSize)
                End Using
            End Using
        Catch ex As CryptographicException
            Return empty
        End Try
    End Function

    Private Shared Sub DeriveKeys(ByVal password As String, ByVal salt() As Byte, ByRef aesKey() As Byte, ByRef macKey() As Byte)
        Using derive As New Rfc2898DeriveBytes(System.Text.Encoding.UTF8.GetBytes(If(password, "")), salt, KeyIterations, HashAlgorithmName.SHA256)
            Dim keys() As Byte = derive.GetBytes(64)
            aesKey = New Byte(31) {}
            macKey = New Byte(31) {}
            Buffer.BlockCopy(keys, 0, aesKey, 0, 32)
            Buffer.BlockCopy(keys, 32, macKey, 0, 32)
        End Using
    End Sub

#End Region

    ' Names the callers use
    Public Shared Function vi(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Return CreateBitmap(width, height)
    End Function
    Public Shared Function vi(ByVal size As Size) As Bitmap
        Return CreateBitmap(size.Width, size.Height)
    End Function

    Public Shared Function vq(ByVal first As Integer, ByVal last As Integer) As Integer()
        Return NumberRange(first, last)
    End Function

    Public Shared Function vq(ByVal count As Integer, ByVal minValue As Integer, ByVal maxValue As Integer, ByVal seed As Integer) As Integer()
        Return RandomRolls(count, minValue, maxValue, seed)
    End Function

    Public Shared Sub wb(ByRef text As String, ByVal line As String)
        AppendLine(text, line)
    End Sub

    Public Shared Function wf(ByVal data() As Byte, ByVal password As String) As Byte()
        Return Decrypt(data, password)
    End Function

    Public Shared Sub FillBox(ByVal g As Graphics, ByVal location As Point, ByVal size As Size, ByVal color As Color, ByVal percent As Integer)
        FillTranslucent(g, location, size, color, percent)
    End Sub

    Public Shared Sub DrawShade(ByVal g As Graphics, ByVal location As Point, ByVal size As Size, ByVal color As Color, ByVal percent As Integer)
        FillTranslucent(g, location, size, color, percent)
    End Sub

    Public Shared Sub ws(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal width As Integer, ByVal color As Color)
        DrawFrame(g, bounds, width, color)
    End Sub

    Public Shared Sub wx(ByVal g As Graphics, ByVal text As String, ByVal textFont As Font, ByVal bounds As RectangleF, ByVal textColor As Color, Optional ByVal alignment As StringAlignment = StringAlignment.Near, Optional ByVal lineAlignment As StringAlignment = StringAlignment.Near, Optional ByVal wrap As Boolean = True)
        DrawText(g, text, textFont, bounds, textColor, alignment, lineAlignment, wrap)
    End Sub

    Public Shared Function wy(ByVal text As String) As Collection
        Return ParseMarkup(text)
    End Function

    Public Shared Sub xa(ByVal g As Graphics, ByVal frameImage As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal cornerWidth As Integer, ByVal cornerHeight As Integer)
        DrawFrame(g, frameImage, x, y, width, height, cornerWidth, cornerHeight)
    End Sub

    Public Shared Sub DrawWindowFrame(ByVal g As Graphics, ByVal frameImage As Image, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal cornerWidth As Integer, ByVal cornerHeight As Integer)
        DrawFrame(g, frameImage, x, y, width, height, cornerWidth, cornerHeight)
    End Sub

    Public Shared Sub ShowError(ByVal text1 As String, Optional ByVal text2 As String = "", Optional ByVal text3 As String = "", Optional ByVal text4 As String = "", Optional ByVal isError As Boolean = True, Optional ByVal debugOnly As Boolean = True)
        Log(text1, text2, text3, text4, isError, debugOnly)
    End Sub
End Class
