''' <summary>
''' 使用済みデータ
''' </summary>
Public Class SkillSet

    ''' <summary>
    ''' ゲーム中を通しの勝敗数
    ''' </summary>
    Private totalResults As Counter
    ''' <summary>
    ''' ゲーム中を通しの消費シマロン
    ''' </summary>
    Private totalConsumed As Counter
    ''' <summary>
    ''' ギャンブルで使った金額
    ''' </summary>
    Private gambleSpent As Counter
    ''' <summary>
    ''' ゲーム中を通しの捨てたアイテム数
    ''' </summary>
    Private discardedItems As Counter
    ''' <summary>
    ''' Fifth field in both Serialize and the data constructor, exposed as FifthValue; it has no
    ''' Increase or Decrease helpers.
    ''' </summary>
    Private eventCount As Counter
    ''' <summary>
    ''' 0,100円発見！
    ''' </summary>
    Private foundCounts() As Counter
    ''' <summary>
    ''' 発見物数(x10)
    ''' </summary>
    Private foundItems As Counter
    ''' <summary>
    ''' 鎮痛剤を買った回数
    ''' </summary>
    Private painkillerPurchases As Counter


    Public Property FirstValue As Integer
        Get
            Return totalResults.yr
        End Get
        Set(value As Integer)
            totalResults.ys(value)
        End Set
    End Property
    Public Property SecondValue As Integer
        Get
            Return totalConsumed.yr
        End Get
        Set(value As Integer)
            totalConsumed.ys(value)
        End Set
    End Property
    Public Property ThirdValue As Integer
        Get
            Return gambleSpent.yr
        End Get
        Set(value As Integer)
            gambleSpent.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' IncreaseThirdValue and DecreaseThirdValue forward v unchanged to gambleSpent's yp and yq,
    ''' whereas the ThirdValue setter replaces the value through ys.
    ''' </summary>
    Public Sub IncreaseThirdValue(ByVal v As Integer)
        gambleSpent.yp(v)
    End Sub
    Public Sub DecreaseThirdValue(ByVal v As Integer)
        gambleSpent.yq(v)
    End Sub
    Public Property FourthValue As Integer
        Get
            Return discardedItems.yr
        End Get
        Set(value As Integer)
            discardedItems.ys(value)
        End Set
    End Property
    Public Sub IncreaseFourthValue(ByVal v As Integer)
        discardedItems.yp(v)
    End Sub
    Public Sub DecreaseFourthValue(ByVal v As Integer)
        discardedItems.yq(v)
    End Sub
    Public Property FifthValue As Integer
        Get
            Return eventCount.yr
        End Get
        Set(value As Integer)
            eventCount.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Default indexer over the ten foundCounts entries. An index of 10 or more reads as 0 and a
    ''' write to it is dropped. A negative index is not caught, so the array access raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public Property IndexedValue(ByVal sl As Integer) As Integer
        Get
            Dim e As Integer = 0
            If sl < 10 Then
                e = foundCounts(sl).yr
            End If
            Return e
        End Get
        Set(value As Integer)
            If sl < 10 Then
                foundCounts(sl).ys(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same bound as the indexer: for sl of 10 or more nothing happens, otherwise v goes
    ''' unchanged to that entry's yp. DecreaseIndexedValue does the same with yq.
    ''' </summary>
    Public Sub IncreaseIndexedValue(ByVal sl As Integer, ByVal v As Integer)
        If sl < 10 Then
            foundCounts(sl).yp(v)
        End If
    End Sub
    Public Sub DecreaseIndexedValue(ByVal sl As Integer, ByVal v As Integer)
        If sl < 10 Then
            foundCounts(sl).yq(v)
        End If
    End Sub
    ''' <summary>
    ''' Returns a new Integer array of the current values, ten after the constructor's ReDim, so
    ''' changing the returned array does not touch the counters.
    ''' </summary>
    Public Function GetIndexedValues() As Integer()
        ' foundCounts.Count is the LINQ Count extension on the array, giving 10 here and so
        ' indexes 0 to 9.
        Dim i As Integer() = New Integer(foundCounts.Count - 1) {}
        For n As Integer = 0 To foundCounts.Count - 1
            i(n) = foundCounts(n).yr
        Next
        Return i
    End Function

    Public Property SpecialValue As Integer
        Get
            Return foundItems.yr
        End Get
        Set(value As Integer)
            foundItems.ys(value)
        End Set
    End Property
    Public Property FinalValue As Integer
        Get
            Return painkillerPurchases.yr
        End Get
        Set(value As Integer)
            painkillerPurchases.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' painkillerPurchases has only this decrease helper, which forwards v to yq; there is no
    ''' increase counterpart.
    ''' </summary>
    Public Sub DecreaseFinalValue(ByVal v As Integer)
        painkillerPurchases.yq(v)
    End Sub


    ''' <summary>
    ''' Fills every foundCounts slot, so the array must already have ten elements; both constructors
    ''' ReDim it first.
    ''' </summary>
    Private Sub InitializeCounters(ByRef dum As String)
        totalResults = New Counter(dum, 0, "")
        totalConsumed = New Counter(dum, 0, "")
        gambleSpent = New Counter(dum, 0, "")
        discardedItems = New Counter(dum, 0, "")
        eventCount = New Counter(dum, 0, "")
        foundCounts(0) = New Counter(dum, 0, "")
        foundCounts(1) = New Counter(dum, 0, "")
        foundCounts(2) = New Counter(dum, 0, "")
        foundCounts(3) = New Counter(dum, 0, "")
        foundCounts(4) = New Counter(dum, 0, "")
        foundCounts(5) = New Counter(dum, 0, "")
        foundCounts(6) = New Counter(dum, 0, "")
        foundCounts(7) = New Counter(dum, 0, "")
        foundCounts(8) = New Counter(dum, 0, "")
        foundCounts(9) = New Counter(dum, 0, "")
        foundItems = New Counter(dum, 0, "")
        painkillerPurchases = New Counter(dum, 0, "")
    End Sub
    Public Sub New(ByRef dum As String)
        ' Sizes foundCounts to indexes 0 through 9 before InitializeCounters assigns them. Without
        ' this the array is Nothing, and the first element assignment throws
        ' NullReferenceException.
        ReDim foundCounts(9)
        InitializeCounters(dum)
    End Sub

    ''' <summary>
    ''' Writes seventeen semicolon-separated values: the five scalar counters, the ten foundCounts
    ''' entries in index order, then foundItems and painkillerPurchases. The data constructor reads
    ''' the same positions.
    ''' </summary>
    Public Function Serialize() As String
        Return Join(New String() {totalResults.yr, totalConsumed.yr, gambleSpent.yr, discardedItems.yr, eventCount.yr, foundCounts(0).yr, foundCounts(1).yr,
                    foundCounts(2).yr, foundCounts(3).yr, foundCounts(4).yr, foundCounts(5).yr, foundCounts(6).yr, foundCounts(7).yr,
                    foundCounts(8).yr, foundCounts(9).yr, foundItems.yr, painkillerPurchases.yr}, ";")
    End Function

    ''' <summary>
    ''' Restores by position, so foundCounts(k) comes from field k + 5; for example "0;0;0;0;0;9"
    ''' sets foundCounts(0) to 9. Fields missing at the end keep the state InitializeCounters gave
    ''' them, and extra fields are ignored. An empty or non-numeric field raises
    ''' InvalidCastException from CInt.
    ''' </summary>
    Public Sub New(ByRef dum As String, ByVal data As String)
        ReDim foundCounts(9)
        InitializeCounters(dum)
        Dim d() As String = data.Split(";")
        If UBound(d) >= 0 Then totalResults.ys(CInt(d(0)))
        If UBound(d) >= 1 Then totalConsumed.ys(CInt(d(1)))
        If UBound(d) >= 2 Then gambleSpent.ys(CInt(d(2)))
        If UBound(d) >= 3 Then discardedItems.ys(CInt(d(3)))
        If UBound(d) >= 4 Then eventCount.ys(CInt(d(4)))
        If UBound(d) >= 5 Then foundCounts(0).ys(CInt(d(5)))
        If UBound(d) >= 6 Then foundCounts(1).ys(CInt(d(6)))
        If UBound(d) >= 7 Then foundCounts(2).ys(CInt(d(7)))
        If UBound(d) >= 8 Then foundCounts(3).ys(CInt(d(8)))
        If UBound(d) >= 9 Then foundCounts(4).ys(CInt(d(9)))
        If UBound(d) >= 10 Then foundCounts(5).ys(CInt(d(10)))
        If UBound(d) >= 11 Then foundCounts(6).ys(CInt(d(11)))
        If UBound(d) >= 12 Then foundCounts(7).ys(CInt(d(12)))
        If UBound(d) >= 13 Then foundCounts(8).ys(CInt(d(13)))
        If UBound(d) >= 14 Then foundCounts(9).ys(CInt(d(14)))
        ' Index 15 follows the last foundCounts field at index 14, and index 16 below is the last
        ' one read.
        If UBound(d) >= 15 Then foundItems.ys(CInt(d(15)))
        If UBound(d) >= 16 Then painkillerPurchases.ys(CInt(d(16)))
    End Sub
End Class
