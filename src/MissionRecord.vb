''' <summary>
''' An exploration party out on a mission (CityState._missions, FindMission; StartMission adds
''' it, AdvanceQuestsAndMissions runs it daily). SaveState writes it with fac into part 26, ':'
''' between records.
''' </summary>
Public Class MissionRecord
    Private _missionId As Counter
    Private _stamina As Counter
    Private _placeId As Counter
    Private _strength As Counter
    Private _skill As Counter
    Private _progress As Counter

    ''' <summary>
    ''' Mission id, the collection key: the plan's target id, the same as gll.
    ''' </summary>
    Public Property glj As Integer
        Get
            Return _missionId.yr
        End Get
        Set(value As Integer)
            _missionId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Stamina: below 20 the party rests (ezp) instead of exploring, and exploring
    ''' costs it (ezq).
    ''' </summary>
    Public Property glk As Integer
        Get
            Return _stamina.yr
        End Get
        Set(value As Integer)
            _stamina.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Adds to glk (a day of rest).
    ''' </summary>
    Public Sub ezp(ByVal 数字 As Integer)
        _stamina.yp(数字)
    End Sub
    ''' <summary>
    ''' Takes from glk (the day's exploring).
    ''' </summary>
    Public Sub ezq(ByVal 数字 As Integer)
        _stamina.yq(数字)
    End Sub
    ''' <summary>
    ''' Place explored, an Assignment id.
    ''' </summary>
    Public Property gll As Integer
        Get
            Return _placeId.yr
        End Get
        Set(value As Integer)
            _placeId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Strength: at or above the day's risk the party takes less damage and may find
    ''' an item.
    ''' </summary>
    Public Property glm As Integer
        Get
            Return _strength.yr
        End Get
        Set(value As Integer)
            _strength.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Exploring skill: at or above the day's risk the progress gained grows.
    ''' </summary>
    Public Property gln As Integer
        Get
            Return _skill.yr
        End Get
        Set(value As Integer)
            _skill.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Progress made (ezz); on return, up to 50 of it goes to the place's project.
    ''' </summary>
    Public Property glo As Integer
        Get
            Return _progress.yr
        End Get
        Set(value As Integer)
            _progress.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Adds to glo.
    ''' </summary>
    Public Sub ezz(ByVal 数字 As Integer)
        _progress.yp(数字)
    End Sub

    Private Sub Initialize(ByRef 参照struct As String)
        _missionId = New Counter(参照struct, 0)
        _stamina = New Counter(参照struct, 0)
        _placeId = New Counter(参照struct, 0)
        _strength = New Counter(参照struct, 0)
        _skill = New Counter(参照struct, 0)
        _progress = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    ''' <summary>
    ''' Serialize: glj, glk, gll, glm, gln, glo joined with ';',
    ''' the order the data constructor reads back.
    ''' </summary>
    Public Function fac() As String
        Return Join(New String() {_missionId.yr, _stamina.yr, _placeId.yr, _strength.yr, _skill.yr, _progress.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Missing trailing fields keep their initial 0; CInt throws on an empty or non-numeric
        ' field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _missionId.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _stamina.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _placeId.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _strength.ys(CInt(配列(3)))
        If UBound(配列) >= 4 Then _skill.ys(CInt(配列(4)))
        If UBound(配列) >= 5 Then _progress.ys(CInt(配列(5)))
    End Sub
End Class
