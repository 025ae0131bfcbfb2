''' <summary>
''' Holds one record of fourteen integers: two in Counter objects (Rank and Reserve), eight in plain
''' Integer fields, and a five-element slot array reached through the default indexer. Both
''' constructors size the array and build the two counters before any value is used. The second
''' constructor then fills every field from a semicolon-separated string. Serialize writes the
''' fields in one fixed order, and the parsing constructor reads the same positions. Score, Energy
''' and Shield can also be changed in place by adding or subtracting an amount.
''' </summary>
Public Class ResourceState
    Private _rank As Counter     '天候
    Private _width As Integer '程度
    Private _height As Integer '日数(最小値)
    Private _depth As Integer '日数(最大値)
    Private _slots() As Integer   'ダイアログ番号
    Private _score As Integer  '(固定)依頼達成度(上昇値)
    Private _energy As Integer  '(固定)依頼品質0
    Private _shield As Integer  '(固定)依頼品質1
    Private _bonus As Integer  '(固定)依頼品質2
    Private _reserve As Counter     'ランダム最小値(表示判定用)

    Public Property Rank As Integer
        Get
            Return _rank.yr
        End Get
        Set(value As Integer)
            _rank.ys(value)
        End Set
    End Property
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property
    Public Property Depth As Integer
        Get
            Return _depth
        End Get
        Set(value As Integer)
            _depth = value
        End Set
    End Property
    Default Public Property Slot(ByVal 配列index As Integer) As Integer
        Get
            Dim 参照先数字 As Integer = 0
            ' Only the upper bound is checked: index 5 and above read as 0 and are ignored by the
            ' setter, while a negative index throws IndexOutOfRangeException.
            If 配列index < 5 Then 参照先数字 = _slots(配列index)
            Return 参照先数字
        End Get
        Set(value As Integer)
            If 配列index < 5 Then _slots(配列index) = value
        End Set
    End Property
    Public Function CopySlots() As Integer()
        ' The result is a new array holding the five values, so changing it leaves _slots
        ' untouched.
        Dim 数字() As Integer = New Integer(_slots.Count - 1) {}
        For 数 As Integer = 0 To _slots.Count - 1
            数字(数) = _slots(数)
        Next
        Return 数字
    End Function

    Public Property Score As Integer
        Get
            Return _score
        End Get
        Set(value As Integer)
            _score = value
        End Set
    End Property
    Public Sub IncreaseScore(ByVal 数字 As Integer)
        ' With Visual Basic's default integer overflow checking, going past the Integer range here
        ' or in the other adjust methods throws OverflowException.
        _score += 数字
    End Sub
    Public Sub DecreaseScore(ByVal 数字 As Integer)
        _score -= 数字
    End Sub
    Public Property Energy As Integer
        Get
            Return _energy
        End Get
        Set(value As Integer)
            _energy = value
        End Set
    End Property
    Public Sub IncreaseEnergy(ByVal 数字 As Integer)
        _energy += 数字
    End Sub
    Public Sub DecreaseEnergy(ByVal 数字 As Integer)
        _energy -= 数字
    End Sub
    Public Property Shield As Integer
        Get
            Return _shield
        End Get
        Set(value As Integer)
            _shield = value
        End Set
    End Property
    Public Sub IncreaseShield(ByVal 数字 As Integer)
        _shield += 数字
    End Sub
    Public Sub DecreaseShield(ByVal 数字 As Integer)
        _shield -= 数字
    End Sub
    Public Property Bonus As Integer
        Get
            Return _bonus
        End Get
        Set(value As Integer)
            _bonus = value
        End Set
    End Property
    Public Property Reserve As Integer
        Get
            Return _reserve.yr
        End Get
        Set(value As Integer)
            _reserve.ys(value)
        End Set
    End Property

    ''' <summary>
    ''' Only the two Counter fields need creating here, because the plain Integer fields already
    ''' start at 0.
    ''' </summary>
    Private Sub Initialize(ByRef 参照struct As String)
        _rank = New Counter(参照struct, 0) '天候
                                    '上の4つはデータベース準拠
        _reserve = New Counter(参照struct, 0) 'MIN
    End Sub
    Public Sub New(ByRef 参照struct As String)
        ' This gives indexes 0 to 4, and it must come before any use, because the indexer,
        ' CopySlots and Serialize all read _slots directly.
        ReDim _slots(4)
        Initialize(参照struct)
    End Sub
    Public Function Serialize() As String
        ' The fourteen fields go in this order: rank, width, height, depth, slots 0 to 4, score,
        ' energy, shield, bonus, reserve. Position 4 holds Slot(0) and position 13 holds Reserve.
        Return Join(New String() {_rank.yr, _width, _height, _depth, _slots(0), _slots(1), _slots(2), _slots(3), _slots(4), _score, _energy, _shield, _bonus, _reserve.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        ReDim _slots(4)
        Initialize(参照struct)
        ' A short string such as "2;10" sets only Rank and Width and leaves the rest as
        ' constructed. Elements past the fourteenth are ignored, and a non-numeric element makes
        ' CInt throw.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _rank.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _width = CInt(配列(1))
        If UBound(配列) >= 2 Then _height = CInt(配列(2))
        If UBound(配列) >= 3 Then _depth = CInt(配列(3))
        If UBound(配列) >= 4 Then _slots(0) = CInt(配列(4))
        If UBound(配列) >= 5 Then _slots(1) = CInt(配列(5))
        If UBound(配列) >= 6 Then _slots(2) = CInt(配列(6))
        If UBound(配列) >= 7 Then _slots(3) = CInt(配列(7))
        If UBound(配列) >= 8 Then _slots(4) = CInt(配列(8))
        If UBound(配列) >= 9 Then _score = CInt(配列(9))
        If UBound(配列) >= 10 Then _energy = CInt(配列(10))
        If UBound(配列) >= 11 Then _shield = CInt(配列(11))
        If UBound(配列) >= 12 Then _bonus = CInt(配列(12))
        If UBound(配列) >= 13 Then _reserve.ys(CInt(配列(13)))
    End Sub

End Class
