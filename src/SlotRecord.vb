''' <summary>
''' Stores three Counter-backed values and ten slot counters indexed 0 to 9. Both constructors size
''' the slot array to ten before Initialize, which builds all thirteen counters from one 参照struct
''' and then sets fto to -10000000 on each slot counter. Slots are read, set or adjusted by index
''' through the indexer, SetSlot and bwq, all of which skip indexes of 10 or more. GetSlotValues
''' copies the slots out, and Serialize and the parsing constructor share one fixed order of
''' thirteen fields.
''' </summary>
Public Class SlotRecord
    Private _gold As Counter   '優先順位
    Private _silver As Counter   '日付(From)
    Private _copper As Counter   '時刻(From)
    Private _slots() As Counter    '順番用
    ''' <summary>
    ''' 優先順位
    ''' </summary>
    Public Property Gold As Integer
        Get
            Return _gold.yr
        End Get
        Set(value As Integer)
            _gold.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' 判定の開始日
    ''' </summary>
    Public Property Silver As Integer
        Get
            Return _silver.yr
        End Get
        Set(value As Integer)
            _silver.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' 判定の開始時刻
    ''' </summary>
    Public Property Copper As Integer
        Get
            Return _copper.yr
        End Get
        Set(value As Integer)
            _copper.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' 何番目に行動したか
    ''' </summary>
    ''' <param name="活動順">活動順の指定</param>
    Default Public Property Slot(ByVal 活動順 As Integer) As Integer
        Get
            Dim 順番 As Integer = 0
            ' Index 10 and above reads as 0 and the setter drops it; a negative index is not
            ' caught and throws IndexOutOfRangeException.
            If 活動順 < 10 Then 順番 = _slots(活動順).yr
            Return 順番
        End Get
        Set(value As Integer)
            If 活動順 < 10 Then _slots(活動順).ys(value)
        End Set
    End Property
    ''' <summary>
    ''' その順位の値に加算する (the adding counterpart of SetSlot; 10 or above is ignored)
    ''' </summary>
    ''' <param name="活動順">活動順</param>
    ''' <param name="変更">加算する値</param>
    Public Sub bwq(ByVal 活動順 As Integer, ByVal 変更 As Integer)
        If 活動順 < 10 Then _slots(活動順).yp(変更)
    End Sub
    ''' <summary>
    ''' その順位に行動した時刻を記録する
    ''' </summary>
    ''' <param name="活動順">活動順</param>
    ''' <param name="変更">変更先の時刻</param>
    Public Sub SetSlot(ByVal 活動順 As Integer, ByVal 変更 As Integer)
        ' This writes the same counter as the indexer's setter.
        If 活動順 < 10 Then _slots(活動順).ys(変更)
    End Sub
    ''' <summary>
    ''' 活動順毎の時刻が入ったInteger型配列を取得する
    ''' </summary>
    Public Function GetSlotValues() As Integer()
        ' The length comes from the array, so the result holds ten values in slot order, in a new
        ' array the caller may change freely.
        Dim 回転数 As Integer = _slots.Count
        Dim 取得 As Integer() = New Integer(回転数 - 1) {}
        For 順番 As Integer = 0 To 回転数 - 1
            取得(順番) = _slots(順番).yr
        Next
        Return 取得
    End Function

    Private Sub Initialize(ByRef 参照struct As String)
        _gold = New Counter(参照struct, 0)
        _silver = New Counter(参照struct, 0)
        _copper = New Counter(参照struct, 0)
        ' Each element must be created here, because ReDim leaves them Nothing and the fto loop
        ' below would throw NullReferenceException on any that were missed.
        _slots(0) = New Counter(参照struct, 0)
        _slots(1) = New Counter(参照struct, 0)
        _slots(2) = New Counter(参照struct, 0)
        _slots(3) = New Counter(参照struct, 0)
        _slots(4) = New Counter(参照struct, 0)
        _slots(5) = New Counter(参照struct, 0)
        _slots(6) = New Counter(参照struct, 0)
        _slots(7) = New Counter(参照struct, 0)
        _slots(8) = New Counter(参照struct, 0)
        _slots(9) = New Counter(参照struct, 0)

        ' Only the ten slot counters get this value; _gold, _silver and _copper keep what their
        ' constructor gave them.
        For 順番 As Integer = 0 To _slots.Count - 1
            _slots(順番).fto = -10000000
        Next
    End Sub
    Public Sub New(ByRef 参照struct As String)
        ' The array must be sized before Initialize, which indexes _slots(0) to _slots(9).
        ReDim _slots(9)
        Initialize(参照struct)
    End Sub
    Public Function Serialize() As String
        ' The order is gold, silver, copper, then slots 0 to 9, giving thirteen fields.
        Return Join(New String() {_gold.yr, _silver.yr, _copper.yr, _slots(0).yr, _slots(1).yr, _slots(2).yr, _slots(3).yr, _slots(4).yr, _slots(5).yr, _slots(6).yr, _slots(7).yr, _slots(8).yr, _slots(9).yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        ReDim _slots(9)
        Initialize(参照struct)
        ' Field 3 maps to slot 0 and field 12 to slot 9, so a string such as "5;20;930" sets only
        ' the first three values and leaves every slot as Initialize made it.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _gold.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _silver.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _copper.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _slots(0).ys(CInt(配列(3)))
        If UBound(配列) >= 4 Then _slots(1).ys(CInt(配列(4)))
        If UBound(配列) >= 5 Then _slots(2).ys(CInt(配列(5)))
        If UBound(配列) >= 6 Then _slots(3).ys(CInt(配列(6)))
        If UBound(配列) >= 7 Then _slots(4).ys(CInt(配列(7)))
        If UBound(配列) >= 8 Then _slots(5).ys(CInt(配列(8)))
        If UBound(配列) >= 9 Then _slots(6).ys(CInt(配列(9)))
        If UBound(配列) >= 10 Then _slots(7).ys(CInt(配列(10)))
        If UBound(配列) >= 11 Then _slots(8).ys(CInt(配列(11)))
        If UBound(配列) >= 12 Then _slots(9).ys(CInt(配列(12)))
    End Sub

End Class
