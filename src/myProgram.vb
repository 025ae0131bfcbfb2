''' <summary>
''' Provides general helpers. FileHelper wraps file and folder access, Shift_JIS text writing and
''' bitmap loading. ListViewItemComparer orders ListView rows by its primary column, taken from rank
''' 1 of a SortColumnList, and on a tie it falls back to ranks 2, 3 and so on, up to MaxSortLevel.
''' Setting SortColumn to the current primary column flips the direction; any other column is pushed
''' to rank 1 and the rest move down. BitmapCache wraps each image in a CachedBitmap keyed by name
''' and answers a missing name with a 1x1 bitmap or an empty size instead of an error.
''' </summary>
Public Class FileHelper
    ''' <summary>
    ''' When the file exists, the text is written after a CRLF, so the file never gains a trailing
    ''' newline from this method. For example, appending "b" to a file holding "a" leaves "a" CRLF
    ''' "b". A missing file is created without the leading CRLF.
    ''' </summary>
    Public Sub AppendText(ByVal xiPath As String, ByVal xiWriteString As String)

        'ファイルが存在しているときは追記、
        'ファイルが存在していないときは、新規で書き込む
        If System.IO.File.Exists(xiPath) = True Then
            'ファイルが存在している時
            Dim lcStreamWriter As New System.IO.StreamWriter(xiPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
            '書き込む
            lcStreamWriter.Write(vbCrLf & xiWriteString)
            '閉じる
            lcStreamWriter.Close()
        Else
            'ファイルが存在していない時
            WriteText(xiPath, xiWriteString)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the whole content in Shift_JIS, creating the file if it is missing.
    ''' </summary>
    Public Sub WriteText(ByVal xiPath As String, ByVal xiWriteString As String)

        '新規書き込み（ファイルがすでに存在していても上書き）
        Dim lcStreamWriter As New System.IO.StreamWriter(xiPath, False, System.Text.Encoding.GetEncoding("shift_jis"))

        '書き込む
        lcStreamWriter.Write(xiWriteString)

        '閉じる
        lcStreamWriter.Close()
    End Sub

    Public Sub DeleteFile(ByVal xiPath As String)
        System.IO.File.Delete(xiPath)
    End Sub

    Public Function FileExists(ByVal xiPath As String) As Boolean

        'ファイルが存在するか確認
        Dim lbResult As Boolean = System.IO.File.Exists(xiPath)

        FileExists = lbResult

    End Function

    Public Function DirectoryExists(ByVal xiPath As String) As Boolean

        'フォルダが存在するか確認
        Dim lbResult As Boolean = System.IO.Directory.Exists(xiPath)

        DirectoryExists = lbResult

    End Function

    ''' <summary>
    ''' Creates any missing parent folders and succeeds on a folder that already exists, then resets
    ''' that folder's attributes to Normal.
    ''' </summary>
    Public Sub CreateDirectory(ByVal xiPath As String)

        'フォルダ作成
        System.IO.Directory.CreateDirectory(xiPath).Attributes = System.IO.FileAttributes.Normal

    End Sub

    ''' <summary>
    ''' FileInfo.Length throws when the file does not exist.
    ''' </summary>
    Public Function GetFileLength(ByVal xiPath As String) As Long

        'ファイル情報
        Dim lcFileInfo As New System.IO.FileInfo(xiPath)
        Dim llSize As Long = lcFileInfo.Length

        GetFileLength = llSize

    End Function

    ''' <summary>
    ''' The result always has exactly xiFileLength elements, so a length of 0 gives an empty array.
    ''' FileMode.Open requires the file to exist.
    ''' </summary>
    Public Function ReadFileBytesOfLength(ByVal xiPath As String, ByVal xiFileLength As Long) As Byte()
        Dim lcStream As New System.IO.FileStream( _
        xiPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        '一時保管用
        Dim lsResult(xiFileLength - 1) As Byte
        'ファイルの読み込み・変数への格納
        lcStream.Read(lsResult, 0, xiFileLength)

        'ファイルを閉じる
        lcStream.Close()

        ReadFileBytesOfLength = lsResult

    End Function

    ''' <summary>
    ''' The buffer is sized from the stream's length, so an empty file gives an empty array.
    ''' </summary>
    Public Function ReadFileBytes(ByVal xiPath As String) As Byte()

        'FileStreamオブジェクトの作成
        Dim lcStream As New System.IO.FileStream(
        xiPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        '変数
        Dim lsResult(lcStream.Length - 1) As Byte
        'ファイルの読み込み・変数への格納
        lcStream.Read(lsResult, 0, lcStream.Length)
        'ファイルを閉じる
        lcStream.Close()

        ReadFileBytes = lsResult

    End Function

    Public Function GetCreationTime(ByVal xiPath As String) As DateTime

        '作成したのは何時か
        Dim lcResult As DateTime = System.IO.File.GetCreationTime(xiPath)

        GetCreationTime = lcResult
    End Function

    Public Function GetLastWriteTime(ByVal xiPath As String) As DateTime
        '更新したのは何時か
        Dim lcResult As DateTime = System.IO.File.GetLastWriteTime(xiPath)

        GetLastWriteTime = lcResult
    End Function

    Public Function GetLastAccessTime(ByVal xiPath As String) As DateTime
        '最後に使用したのは何時か
        Dim lcResult As DateTime = System.IO.File.GetLastAccessTime(xiPath)

        GetLastAccessTime = lcResult
    End Function

    Public Function LoadBitmap(ByVal xiPath As String) As Drawing.Bitmap

        Dim lsBuf As Byte() = ReadFileBytes(xiPath)
        'バイト配列をデータ容量とするメモリストリームの生成
        Dim lcMStream As System.IO.MemoryStream = New System.IO.MemoryStream(lsBuf)
        Dim lcbmpResult As Bitmap
        Using lcbmpTemp As Bitmap = New Bitmap(lcMStream)
            ' GDI+ needs a bitmap's source stream kept open for the bitmap's life. Copying into a
            ' new Bitmap frees the result from the memory stream, so that stream can be closed
            ' here.
            lcbmpResult = New Bitmap(lcbmpTemp)
        End Using
        lcMStream.Close()
        lcMStream.Dispose()

        LoadBitmap = lcbmpResult

    End Function

    Public Function ReadAllText(ByVal xiPath As String) As String

        Dim lsResult As String = ""
        ' Reads with Encoding.Default, not the Shift_JIS that WriteText and AppendText use.
        Using lcStreamReader As System.IO.StreamReader = New System.IO.StreamReader(xiPath, System.Text.Encoding.Default)

            Do While lcStreamReader.EndOfStream = False

                Dim lsBuf As String = lcStreamReader.ReadLine

                ' Tests the text built so far rather than whether this is the first line, so
                ' leading empty lines vanish. Lines "", "", "a" give "a", while "a", "", "b" give
                ' "a" CRLF CRLF "b". Line endings always become CRLF, and the final one is
                ' dropped.
                If lsResult = "" Then
                    lsResult = lsResult & lsBuf
                Else
                    lsResult = lsResult & ControlChars.CrLf & lsBuf
                End If

            Loop
        End Using

        ReadAllText = lsResult

    End Function

    ''' <summary>
    ''' Writes the bytes as the whole file, replacing one that exists. The folder is created
    ''' first when it is missing (the Save folder beside the program, for example).
    ''' </summary>
    Public Sub WriteFileBytes(ByVal xiPath As String, ByVal xiBytes As Byte())
        ' Splits at the last separator of either kind. For example, "Save\slot1.dat" cuts at 4 and
        ' ensures "Save" exists. A path with no separator (-1), or with one only at index 0, skips
        ' the folder step.
        Dim liCut As Integer = Math.Max(xiPath.LastIndexOf("\"c), xiPath.LastIndexOf("/"c))
        If liCut > 0 AndAlso Not DirectoryExists(xiPath.Substring(0, liCut)) Then
            System.IO.Directory.CreateDirectory(xiPath.Substring(0, liCut))
        End If
        ' A Nothing array writes an empty file.
        System.IO.File.WriteAllBytes(xiPath, If(xiBytes, New Byte() {}))
    End Sub

    ' Names the callers use
End Class

''' <summary>
''' Compares ListView rows for sorting. Each ranked column is compared as a number, a date or text,
''' depending on the two cells, and the chosen direction is then applied.
''' </summary>
Public Class ListViewItemComparer
    Implements System.Collections.IComparer

    Private _sortOrder As SortOrder     ' ソートの順番（昇順・降順)
    Private _maxSortLevel As Integer = 3  ' ソートに使う列の最大段数
    ''' <summary>
    ''' Despite its name, this flag switches comparing on or off. While it is False, Compare returns
    ''' 0 for every pair.
    ''' </summary>
    Private _isNumber As Boolean = True '比較を行うかどうか
    ''' <summary>
    ''' Ranks of the columns chosen so far, where rank 1 is the primary sort column.
    ''' </summary>
    Private _sl As SortColumnList = New SortColumnList

    Public Property IsEnabled() As Boolean
        Get
            Return _isNumber
        End Get
        Set(ByVal value As Boolean)
            _isNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Choosing the current primary column flips Ascending and Descending and leaves None as it is.
    ''' Any other column becomes rank 1. For example, choosing column 2 and then column 0 makes 0
    ''' the primary column and 2 its tie-breaker.
    ''' </summary>
    Public WriteOnly Property SortColumn() As Integer
        Set(ByVal value As Integer)

            '既に現在のソートキーであれば、ソートの順番を入れ替える
            If _sl.GetColumnAtRank(1) = value Then

                Select Case _sortOrder

                    Case SortOrder.Ascending
                        _sortOrder = SortOrder.Descending
                    Case SortOrder.Descending
                        _sortOrder = SortOrder.Ascending

                End Select
            Else

                _sl.PushColumn(value)

            End If
        End Set
    End Property
    Public Property SortOrder() As SortOrder
        Set(ByVal value As SortOrder)
            _sortOrder = value
        End Set
        Get
            Return _sortOrder
        End Get
    End Property

    ''' <summary>
    ''' The list is still empty here, so GetColumnAtRank returns 0. Passing column 0 therefore takes
    ''' the toggle branch and pushes nothing, yet Compare still sorts on column 0. The order
    ''' argument is assigned afterwards and overrides any toggle.
    ''' </summary>
    Public Sub New(ByVal xiColumn As Integer, ByVal xiOrder As SortOrder)
        SortColumn = xiColumn
        _sortOrder = xiOrder
    End Sub

    ''' <summary>
    ''' Starts ascending, with column 0 as the only ranked column.
    ''' </summary>
    Public Sub New()
        _sortOrder = SortOrder.Ascending '昇順
        _sl.PushColumn(0)
    End Sub

    ''' <summary>
    ''' The highest rank that CompareByRank may reach. With 3, ties go to ranks 2 and 3 only.
    ''' </summary>
    Public Property MaxSortLevel() As Integer
        Set(ByVal value As Integer)
            _maxSortLevel = value
        End Set
        Get
            Return _maxSortLevel
        End Get
    End Property

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim intResult As Integer = 0

        If _isNumber = True Then

            Dim lx As ListViewItem = CType(x, ListViewItem)
            Dim ly As ListViewItem = CType(y, ListViewItem)
            Dim lColumn As Integer = _sl.GetColumnAtRank(1)

            Dim lCompare As SortValueKind = SortValueKind.Text

            ' The kind is chosen per pair from both cells: numeric only if both parse as numbers,
            ' else date if both parse as dates, else text. For example, "10" and "9" compare as 10
            ' > 9 and give 1, whereas as text "10" sorts before "9".
            If IsNumeric(lx.SubItems(lColumn).Text) AndAlso IsNumeric(ly.SubItems(lColumn).Text) Then
                lCompare = SortValueKind.Numeric
            ElseIf IsDate(lx.SubItems(lColumn).Text) AndAlso IsDate(ly.SubItems(lColumn).Text) Then
                lCompare = SortValueKind.Date
            End If

            Select Case lCompare
                Case SortValueKind.Text
                    intResult = String.Compare(lx.SubItems(lColumn).Text, ly.SubItems(lColumn).Text)

                Case SortValueKind.Numeric
                    intResult = CDbl(lx.SubItems(lColumn).Text).CompareTo(CDbl(ly.SubItems(lColumn).Text))


                Case SortValueKind.Date
                    intResult = DateTime.Compare( _
                    DateTime.Parse(lx.SubItems(lColumn).Text), _
                    DateTime.Parse(ly.SubItems(lColumn).Text))
            End Select

            ' Descending negates the result. None turns every result into a tie, and the fallback
            ' ranks also return 0 under None, so no order is imposed.
            If _sortOrder = System.Windows.Forms.SortOrder.Descending Then
                intResult = intResult * -1
            ElseIf _sortOrder = System.Windows.Forms.SortOrder.None Then
                intResult = 0
            End If

            If intResult = 0 Then

                ' Rank 2 is consulted only when more than one column has been ranked.
                If _sl.Count() > 1 Then

                    intResult = CompareByRank(lx, ly, 2)

                End If


            End If


        End If

        Return intResult

    End Function

    ''' <summary>
    ''' Applies the same kind and direction rules at rank idx. On a tie it recurses to idx + 1 while
    ''' idx is below both MaxSortLevel and the number of ranked columns. With MaxSortLevel 3 and
    ''' four ranked columns, a tie at rank 2 moves on to rank 3, and a tie there ends at 0 because 3
    ''' &gt; 3 fails.
    ''' </summary>
    Private Function CompareByRank(ByRef xix As ListViewItem, ByRef xiy As ListViewItem, ByVal idx As Integer) As Integer
        Dim lResult As Integer = 0
        Dim lColumn As Integer = _sl.GetColumnAtRank(idx)

        Dim lCompare As SortValueKind = SortValueKind.Text

        ' When x or y has no subitem for this column, the rank counts as a tie and the next rank is
        ' tried.
        If xix.SubItems.Count > lColumn AndAlso xiy.SubItems.Count > lColumn Then

            If IsNumeric(xix.SubItems(lColumn).Text) AndAlso IsNumeric(xiy.SubItems(lColumn).Text) Then
                lCompare = SortValueKind.Numeric
            ElseIf IsDate(xix.SubItems(lColumn).Text) AndAlso IsDate(xiy.SubItems(lColumn).Text) Then
                lCompare = SortValueKind.Date
            End If

            Select Case lCompare
                Case SortValueKind.Text
                    lResult = String.Compare(xix.SubItems(lColumn).Text, xiy.SubItems(lColumn).Text)

                Case SortValueKind.Numeric
                    lResult = CDbl(xix.SubItems(lColumn).Text).CompareTo(CDbl(xiy.SubItems(lColumn).Text))


                Case SortValueKind.Date
                    lResult = DateTime.Compare(
                    DateTime.Parse(xix.SubItems(lColumn).Text),
                    DateTime.Parse(xiy.SubItems(lColumn).Text))
            End Select

            If _sortOrder = System.Windows.Forms.SortOrder.Descending Then
                lResult = lResult * -1
            ElseIf _sortOrder = System.Windows.Forms.SortOrder.None Then
                lResult = 0
            End If


        End If

        If lResult = 0 Then

            If _maxSortLevel > idx Then
                If _sl.Count() > idx Then
                    lResult = CompareByRank(xix, xiy, idx + 1)
                End If

            End If

        End If

        Return lResult

    End Function

    Public Enum SortValueKind As Integer
        Text = 0
        Numeric = 1
        [Date] = 2
    End Enum

End Class

''' <summary>
''' Holds one SortColumnEntry per column ever pushed, with ranks kept unique and contiguous from 1.
''' Entries are never removed.
''' </summary>
Public Class SortColumnList
    Private _sl As Collection

    Public Sub New()
        _sl = New Collection
    End Sub
    ''' <summary>
    ''' Returns the smallest id from 1 to 1000 not already in use, so the Collection key "ID" &amp;
    ''' id stays unique. It returns 0 only when all 1000 are taken.
    ''' </summary>
    Private Function fGetID() As Integer

        Dim lbExist As Boolean = False
        Dim liResult As Integer = 0

        For liCount As Integer = 1 To 1000 Step 1

            lbExist = False
            'リストにないキーを探す
            For Each lxItm As SortColumnEntry In _sl
                If lxItm.Id = liCount Then
                    'キーがある
                    lbExist = True
                    Exit For
                End If
            Next

            If lbExist = False Then
                '上限に達していない場合
                liResult = liCount
                Exit For
            End If
        Next

        Return liResult

    End Function

    Public Sub PushColumn(ByVal xiColumn As Integer)

        Dim lbExist As Boolean = False
        Dim liOrder As Integer = 0
        Dim liID As Integer = 0

        'すでにあるカラムを探す
        For Each lxItm As SortColumnEntry In _sl
            If lxItm.Column = xiColumn Then
                'キーがある時、そのIDをもつ項目の置き換え
                liOrder = lxItm.Rank
                liID = lxItm.Id

                lbExist = True
                Exit For
            End If
        Next

        ' For a new column, every existing rank moves down one and the new entry takes rank 1.
        If lbExist = False Then
            'なかった場合、最大順位のカウントを進めてアイテム追加

            For Each lxItm As SortColumnEntry In _sl
                With lxItm
                    .Rank += 1
                End With
            Next

            '追加
            Dim item As New SortColumnEntry
            item.Id = fGetID()
            item.Column = xiColumn
            item.Rank = 1

            _sl.Add(item, "ID" & item.Id)
        Else
            'ある場合、すでに2番以降の順位を持っていた場合、
            '一位以降-1、自分は1位にする
            If liOrder > 1 Then
                For Each lxItm As SortColumnEntry In _sl
                    If lxItm.Id = liID Then
                        lxItm.Rank = 1

                    Else
                        If lxItm.Rank < liOrder Then
                            lxItm.Rank += 1
                        End If
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the column holding that rank, or 0 when no entry has it, which cannot be told apart
    ''' from column 0.
    ''' </summary>
    Public Function GetColumnAtRank(ByVal xiOrder As Integer) As Object

        Dim liResult As Object = 0

        For Each lxItm As SortColumnEntry In _sl
            If lxItm.Rank = xiOrder Then
                '順位と一致するアイテムを返す
                liResult = lxItm.Column
                Exit For
            End If
        Next

        Return liResult

    End Function

    Public Function Count() As Integer
        Return _sl.Count
    End Function

End Class

''' <summary>
''' Id only forms the collection key. Rank 1 means the primary sort column, and Column is the
''' ListView subitem index.
''' </summary>
Public Class SortColumnEntry

    Private _mID As Integer             'ID
    Private _mOrder As Integer          '順位
    Private _mItemNumber As Integer     'リスト番号

    Property Id() As Integer
        Get
            Return _mID
        End Get
        Set(ByVal value As Integer)
            _mID = value
        End Set
    End Property

    Property Rank() As Integer
        Get
            Return _mOrder
        End Get
        Set(ByVal value As Integer)
            _mOrder = value
        End Set
    End Property

    Property Column() As Integer
        Get
            Return _mItemNumber
        End Get
        Set(ByVal value As Integer)
            _mItemNumber = value
        End Set
    End Property

End Class

Public Class BitmapCache
    Private _sl As Collection

    Public Sub New()
        _sl = New Collection
    End Sub
    ''' <summary>
    ''' Scans the entries and compares each Key with =, whereas GetBitmap and Add use the
    ''' Collection's own key lookup.
    ''' </summary>
    Public Function ContainsKey(ByVal xiName As String) As Boolean
        '画像が登録されているか確認
        Dim lbResult As Boolean = False
        'コレクションインスタンス値
        For Each lxItm As CachedBitmap In _sl
            With lxItm
                If .Key = xiName Then

                    lbResult = True

                    Exit For


                End If

            End With
        Next

        Return lbResult

    End Function

    ''' <summary>
    ''' Returns the cached instance itself, so changes such as MakeTransparent are seen by later
    ''' callers. An unknown name yields a new 1x1 bitmap instead of an exception.
    ''' </summary>
    Public Function GetBitmap(ByVal xiName As String) As Bitmap
        '画像情報取得
        'コレクションインスタンス値
        Try
            Dim lbmpResult As Bitmap = CType(_sl(xiName), CachedBitmap).Image
            Return lbmpResult
        Catch ex As Exception

            Return New Bitmap(1, 1)

        End Try

    End Function

    ''' <summary>
    ''' An unknown name is ignored without an error, as in the overload below.
    ''' </summary>
    Public Sub MakeTransparent(ByVal xiName As String)
        '画像を透明に変換
        Try
            CType(_sl(xiName), CachedBitmap).MakeTransparent()
        Catch ex As Exception

        End Try

    End Sub

    Public Sub MakeTransparent(ByVal xiName As String, ByVal xiColor As Color)
        '画像を透明に変換
        Try
            CType(_sl(xiName), CachedBitmap).MakeTransparent(xiColor)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For an unknown name, the result keeps Size's default of 0 by 0.
    ''' </summary>
    Public Function GetSize(ByVal xiName As String) As Size
        '画像のサイズを返す
        Dim lsResult As Size = Nothing

        Try
            lsResult = CType(_sl(xiName), CachedBitmap).GetSize()
        Catch ex As Exception

        End Try

        Return lsResult
    End Function

    ''' <summary>
    ''' Stores a bitmap under xiName, replacing one already stored under that name (names are
    ''' matched without regard to case, as Collection keys are). The cache keeps its own copy, so
    ''' the caller may close the stream the bitmap was read from, or dispose it.
    ''' </summary>
    Public Sub Add(ByVal xiName As String, ByVal xiBitmap As Bitmap)
        ' Removing first stops Collection.Add from throwing on a duplicate key.
        If _sl.Contains(xiName) Then _sl.Remove(xiName)
        Dim lbmpCopy As New Bitmap(xiBitmap)
        _sl.Add(New CachedBitmap(xiName, lbmpCopy), xiName)
    End Sub

    ' Names the callers use
    Public Function GetImage(ByVal xiName As String) As Bitmap
        Return GetBitmap(xiName)
    End Function

End Class

''' <summary>
''' Pairs a name with a bitmap. The transparency methods change that bitmap in place.
''' </summary>
Public Class CachedBitmap
    Private _msBitmap As Bitmap
    Private _msName As String     '名称

    ''' <summary>
    ''' Uses the top-left pixel as the key colour, so every pixel of exactly that colour becomes
    ''' transparent.
    ''' </summary>
    Public Sub MakeTransparent()
        '画像を透明に変換

        Dim lcColor As Color = _msBitmap.GetPixel(0, 0)
        _msBitmap.MakeTransparent(lcColor)
        lcColor = _msBitmap.GetPixel(0, 0)

    End Sub

    Public Sub MakeTransparent(ByVal xiColor As Color)
        '画像を透明に変換
        _msBitmap.MakeTransparent(xiColor)
    End Sub

    Public Function GetSize() As Size
        '画像のサイズを返す

        Dim lsResult As Size = New Size(_msBitmap.Width, _msBitmap.Height)

        Return lsResult
    End Function

    Public ReadOnly Property Key As String
        Get
            Return _msName
        End Get
    End Property


    Public ReadOnly Property Image As Bitmap
        Get
            Return _msBitmap
        End Get
    End Property

    ''' <summary>
    ''' Keeps the reference it is given. BitmapCache.Add passes in its own copy.
    ''' </summary>
    Public Sub New(ByVal xiName As String, ByRef xiBitmap As Bitmap)
        _msBitmap = xiBitmap
        _msName = xiName

    End Sub
End Class
