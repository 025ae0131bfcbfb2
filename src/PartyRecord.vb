''' <summary>
''' Parses a comma-separated record of four integers into four counters and exposes them read-only.
''' Each Load first rebuilds the counters through InitializeCounters with a fixed string, so earlier
''' values never carry over, and then applies CInt to fields 0 to 3 in order. Fewer than four fields
''' raises IndexOutOfRangeException, non-numeric text raises InvalidCastException, and extra fields
''' are ignored. Any property read before the first Load throws NullReferenceException.
''' </summary>
Public Class PartyRecord

    ''' <summary>
    ''' 持っている100円状況( 0:無 1:有 )
    ''' </summary>
    Private firstCounter As Counter
    ''' <summary>
    ''' 目成を覚えているか
    ''' </summary>
    Private secondCounter As Counter
    ''' <summary>
    ''' 場所：0 歩道:1, 馬車停:2, 郵便局:3, 公園:4, 広場:5, 路地上:6, 市場入口:7, カジノ:8, ホテル入口:9, 大通り:10,大通り入口歩道:11,右歩道:12,左歩道:13,一般住宅：14
    ''' </summary>
    Private thirdCounter As Counter
    ''' <summary>
    ''' 何日目
    ''' </summary>
    Private fourthCounter As Counter

    Public Sub Load(ByVal s As String)
        Dim key() As String
        Dim text As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(text)
        key = s.Split(",")
        firstCounter.ys(CInt(key(0)))
        secondCounter.ys(CInt(key(1)))
        thirdCounter.ys(CInt(key(2)))
        fourthCounter.ys(CInt(key(3)))
    End Sub
    Public ReadOnly Property FirstValue As Integer
        Get
            Return firstCounter.yr
        End Get
    End Property
    Public ReadOnly Property SecondValue As Integer
        Get
            Return secondCounter.yr
        End Get
    End Property
    Public ReadOnly Property ThirdValue As Integer
        Get
            Return thirdCounter.yr
        End Get
    End Property
    Public ReadOnly Property FourthValue As Integer
        Get
            Return fourthCounter.yr
        End Get
    End Property

    Private Sub InitializeCounters(ByRef dum As String)
        firstCounter = New Counter(dum, 0, "")
        secondCounter = New Counter(dum, 0, "")
        thirdCounter = New Counter(dum, 0, "")
        fourthCounter = New Counter(dum, 0, "")
    End Sub
End Class
