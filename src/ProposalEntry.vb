''' <summary>
''' A town plan the player holds (CityState._quests, FindQuest = ded): its countdowns and state.
''' SaveState writes it with eye into part 20, ':' between records.
''' </summary>
Public Class ProposalEntry
    Private _planId As Counter
    Private _daysLeft As Counter
    Private _oneTime As Counter
    Private _cooldown As Counter
    Private _completed As Counter
    Private _isNew As Counter

    ''' <summary>
    ''' Plan id, a ProposalRecord id and the collection key. The detached record FindQuest
    ''' returns for a plan not held reads 0.
    ''' </summary>
    Public Property gkx As Integer
        Get
            Return _planId.yr
        End Get
        Set(value As Integer)
            _planId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Days until the running plan completes; 0 when it is not running.
    ''' </summary>
    Public Property gky As Integer
        Get
            Return _daysLeft.yr
        End Get
        Set(value As Integer)
            _daysLeft.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Copied from the plan's Flag: True for a one-time plan, False for one that resets.
    ''' </summary>
    Public Property gkz As Boolean
        Get
            If _oneTime.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _oneTime.ys(1)
                Return
            End If
            _oneTime.ys(0)
        End Set
    End Property
    ''' <summary>
    ''' Days before a reset plan can be chosen again.
    ''' </summary>
    Public Property gla As Integer
        Get
            Return _cooldown.yr
        End Get
        Set(value As Integer)
            _cooldown.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' True once the plan's effects have run (and it has not reset).
    ''' </summary>
    Public Property glb As Boolean
        Get
            If _completed.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _completed.ys(1)
                Return
            End If
            _completed.ys(0)
        End Set
    End Property
    ''' <summary>
    ''' True while the plan is new, until the next day begins.
    ''' </summary>
    Public Property glc As Boolean
        Get
            If _isNew.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _isNew.ys(1)
                Return
            End If
            _isNew.ys(0)
        End Set
    End Property

    Private Sub Initialize(ByRef 参照struct As String)
        _planId = New Counter(参照struct, 0)
        _daysLeft = New Counter(参照struct, 0)
        _oneTime = New Counter(参照struct, 0)
        _cooldown = New Counter(参照struct, 0)
        _completed = New Counter(参照struct, 0)
        _isNew = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    ''' <summary>
    ''' Serialize: gkx, gky, gkz, gla, glb, glc joined with ';' (flags as 1 or 0),
    ''' the order the data constructor reads back.
    ''' </summary>
    Public Function eye() As String
        Return Join(New String() {_planId.yr, _daysLeft.yr, _oneTime.yr, _cooldown.yr, _completed.yr, _isNew.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Missing trailing fields keep their initial 0; CInt throws on an empty or non-numeric
        ' field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _planId.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _daysLeft.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _oneTime.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _cooldown.ys(CInt(配列(3)))
        If UBound(配列) >= 4 Then _completed.ys(CInt(配列(4)))
        If UBound(配列) >= 5 Then _isNew.ys(CInt(配列(5)))
    End Sub
End Class
