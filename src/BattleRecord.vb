Partial Public Class BattleRecord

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
    Private fifthCounter As Counter

    ''' <summary>
    ''' Five numeric comma-separated fields are needed, and fewer throws IndexOutOfRangeException.
    ''' </summary>
    Public Sub Load(ByVal s As String)
        Dim key() As String
        Dim text As String = "体験版　王国裏街道の宿場街"
        ' elb receives the key before any field is set, so it must leave all five counters ready.
        elb(text)
        key = s.Split(",")
        firstCounter.ys(CInt(key(0)))
        secondCounter.ys(CInt(key(1)))
        thirdCounter.ys(CInt(key(2)))
        fourthCounter.ys(CInt(key(3)))
        fifthCounter.ys(CInt(key(4)))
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
    ''' <summary>
    ''' This reads True only when field 4 of the loaded line is 1.
    ''' </summary>
    Public ReadOnly Property FlagValue As Boolean
        Get
            If fifthCounter.yr = 1 Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates the five counters; Load calls it before writing the fields.
    ''' </summary>
    Private Sub elb(ByRef dum As String)
        firstCounter = New Counter(dum, 0, "")
        secondCounter = New Counter(dum, 0, "")
        thirdCounter = New Counter(dum, 0, "")
        fourthCounter = New Counter(dum, 0, "")
        fifthCounter = New Counter(dum, 0, "")
    End Sub
End Class
