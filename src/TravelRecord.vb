''' <summary>
''' An amount kept per plan and item (CityState._travels, AddTravel, GetTravelValue). SaveState
''' writes it with eze into part 25, ':' between records.
''' </summary>
Public Class TravelRecord
    Private _travelId As Counter
    Private _planId As Counter
    Private _itemId As Counter
    Private _amount As Counter

    ''' <summary>
    ''' Entry id (Count + 1 when added).
    ''' </summary>
    Public Property glf As Integer
        Get
            Return _travelId.yr
        End Get
        Set(value As Integer)
            _travelId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Plan id the entry belongs to.
    ''' </summary>
    Public Property glg As Integer
        Get
            Return _planId.yr
        End Get
        Set(value As Integer)
            _planId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Item id the entry counts.
    ''' </summary>
    Public Property glh As Integer
        Get
            Return _itemId.yr
        End Get
        Set(value As Integer)
            _itemId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' The amount; AddTravel adds to it through ezb.
    ''' </summary>
    Public Property gli As Integer
        Get
            Return _amount.yr
        End Get
        Set(value As Integer)
            _amount.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Adds to gli.
    ''' </summary>
    Public Sub ezb(ByVal 数字 As Integer)
        _amount.yp(数字)
    End Sub

    Private Sub Initialize(ByRef 参照struct As String)
        _travelId = New Counter(参照struct, 0)
        _planId = New Counter(参照struct, 0)
        _itemId = New Counter(参照struct, 0)
        _amount = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    ''' <summary>
    ''' Serialize: glf, glg, glh, gli joined with ';',
    ''' the order the data constructor reads back.
    ''' </summary>
    Public Function eze() As String
        Return Join(New String() {_travelId.yr, _planId.yr, _itemId.yr, _amount.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Missing trailing fields keep their initial 0; CInt throws on an empty or non-numeric
        ' field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _travelId.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _planId.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _itemId.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _amount.ys(CInt(配列(3)))
    End Sub
End Class
