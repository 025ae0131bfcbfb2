''' <summary>
''' A commodity CityState holds (_commodities, FindCommodity). SaveState writes it with eyo into
''' part 24, ':' between records.
''' </summary>
Public Class CommodityRecord
    Private _commodityId As Counter
    Private _value As Counter

    ''' <summary>
    ''' Commodity id, the collection key.
    ''' </summary>
    Public Property gld As Integer
        Get
            Return _commodityId.yr
        End Get
        Set(value As Integer)
            _commodityId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Second value; no caller reads it yet.
    ''' </summary>
    Public Property gle As Integer
        Get
            Return _value.yr
        End Get
        Set(value As Integer)
            _value.ys(value)
        End Set
    End Property

    Private Sub Initialize(ByRef 参照struct As String)
        _commodityId = New Counter(参照struct, 0)
        _value = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    ''' <summary>
    ''' Serialize: gld, gle joined with ';',
    ''' the order the data constructor reads back.
    ''' </summary>
    Public Function eyo() As String
        Return Join(New String() {_commodityId.yr, _value.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Missing trailing fields keep their initial 0; CInt throws on an empty or non-numeric
        ' field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _commodityId.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _value.ys(CInt(配列(1)))
    End Sub
End Class
