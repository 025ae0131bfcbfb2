''' <summary>
''' Holds five integer values, each in its own Counter, and exposes them as properties plus a few
''' adjust methods that pass an amount to the counter's yp or yq. Both constructors first build all
''' five counters through Initialize from the same 参照struct and a starting value of 0. The
''' two-argument constructor then fills the counters from a semicolon-separated string. Serialize
''' writes the values in the same order that constructor reads them, so its output can rebuild the
''' record.
''' </summary>
Public Class ActivityRecord
    Private _health As Counter   '年
    Private _mana As Counter   '月
    Private _stamina As Counter   '日
    Private _speed As Counter   '時
    Private _enabled As Counter   '(不定期ダイアログ用)

    Public Property Health As Integer
        Get
            Return _health.yr
        End Get
        Set(value As Integer)
            _health.ys(value)
        End Set
    End Property
    Public Property Mana As Integer
        Get
            Return _mana.yr
        End Get
        Set(value As Integer)
            _mana.ys(value)
        End Set
    End Property
    Public Sub BoostMana(ByVal 数字 As Integer)
        _mana.yq(数字)
    End Sub
    ''' <summary>
    ''' The adding counterpart of BoostMana (which subtracts through yq).
    ''' </summary>
    Public Sub AddMana(ByVal 数字 As Integer)
        _mana.yp(数字)
    End Sub
    Public Property Stamina As Integer
        Get
            Return _stamina.yr
        End Get
        Set(value As Integer)
            _stamina.ys(value)
        End Set
    End Property
    Public Sub ReduceStamina(ByVal 数字 As Integer)
        _stamina.yp(数字)
    End Sub
    Public Sub BoostStamina(ByVal 数字 As Integer)
        _stamina.yq(数字)
    End Sub
    Public Property Speed As Integer
        Get
            Return _speed.yr
        End Get
        Set(value As Integer)
            _speed.ys(value)
        End Set
    End Property
    Public Sub ReduceSpeed(ByVal 数字 As Integer)
        _speed.yp(数字)
    End Sub
    Public Sub BoostSpeed(ByVal 数字 As Integer)
        _speed.yq(数字)
    End Sub
    Public Property IsEnabled As Boolean
        Get
            ' Only a stored 1 reads as True; 0 or any other value, such as a 2 loaded by the
            ' parsing constructor, reads as False.
            If _enabled.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            ' The setter stores only 1 or 0, so a flag written here comes out of Serialize as "1"
            ' or "0".
            If value = True Then
                _enabled.ys(1)
                Return
            End If
            _enabled.ys(0)
        End Set
    End Property

    ''' <summary>
    ''' Both constructors call this first, because every counter must exist before ys is called on
    ''' it; an unbuilt field would throw NullReferenceException.
    ''' </summary>
    Private Sub Initialize(ByRef 参照struct As String)
        _health = New Counter(参照struct, 0)
        _mana = New Counter(参照struct, 0)
        _stamina = New Counter(参照struct, 0)
        _speed = New Counter(参照struct, 0)
        _enabled = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    Public Function Serialize() As String
        ' Each Integer is converted to String in the array initializer, so health 3, mana 5,
        ' stamina 0, speed 9 and enabled 1 give "3;5;0;9;1".
        Return Join(New String() {_health.yr, _mana.yr, _stamina.yr, _speed.yr, _enabled.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Fields are read by position, so "3;5" sets only Health 3 and Mana 5 and leaves the other
        ' three as Initialize made them. Extra fields are ignored, and a non-numeric or empty
        ' element makes CInt throw InvalidCastException.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _health.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _mana.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _stamina.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _speed.ys(CInt(配列(3)))
        If UBound(配列) >= 4 Then _enabled.ys(CInt(配列(4)))
    End Sub
End Class
