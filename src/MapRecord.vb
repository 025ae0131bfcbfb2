''' <summary>
''' Reads one comma-separated record into six counters plus one text field. Load rebuilds every
''' counter through InitializeCounters with a fixed string, then converts fields 0 and 2 through 6
''' with CInt and keeps field 1 unchanged as Name. The read-only properties return those values, and
''' only another Load can change them; each Load discards the previous counters. Load must run
''' before any property other than Name is read, since the counters are Nothing until then. A record
''' shorter than seven fields raises IndexOutOfRangeException after the earlier fields are set, a
''' non-numeric field raises InvalidCastException, and fields after the seventh are ignored.
''' </summary>
Public Class MapRecord

    ''' <summary>
    ''' 持っている100円状況( 0:無 1:有 )
    ''' </summary>
    Private hasCoin As Counter
    ''' <summary>
    ''' 目成を覚えているか
    ''' </summary>
    Private recordName As String
    ''' <summary>
    ''' 場所：0 歩道:1, 馬車停:2, 郵便局:3, 公園:4, 広場:5, 路地上:6, 市場入口:7, カジノ:8, ホテル入口:9, 大通り:10,大通り入口歩道:11,右歩道:12,左歩道:13,一般住宅：14
    ''' </summary>
    Private location As Counter
    ''' <summary>
    ''' 何日目
    ''' </summary>
    Private dayNumber As Counter
    ''' <summary>
    ''' 時間状態「0:通常, 1:夜２０, 2:夜１２, 3:早送」
    ''' </summary>
    Private timeState As Counter
    Private role As Counter
    ''' <summary>
    ''' 未使用
    ''' </summary>
    Private unused As Counter


    Public Sub Load(ByVal s As String)
        Dim key() As String
        Dim text As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(text)
        key = s.Split(",")
        hasCoin.ys(CInt(key(0)))
        recordName = key(1)
        location.ys(CInt(key(2)))
        dayNumber.ys(CInt(key(3)))
        timeState.ys(CInt(key(4)))
        role.ys(CInt(key(5)))
        unused.ys(CInt(key(6)))
    End Sub
    Public ReadOnly Property Id As Integer
        Get
            Return hasCoin.yr
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return recordName
        End Get
    End Property
    Public ReadOnly Property SecondAttribute As Integer
        Get
            Return location.yr
        End Get
    End Property
    Public ReadOnly Property ThirdAttribute As Integer
        Get
            Return dayNumber.yr
        End Get
    End Property
    Public ReadOnly Property FourthAttribute As Integer
        Get
            Return timeState.yr
        End Get
    End Property
    Public ReadOnly Property FifthAttribute As Integer
        Get
            Return role.yr
        End Get
    End Property
    Public ReadOnly Property SixthAttribute As Integer
        Get
            Return unused.yr
        End Get
    End Property
    Private Sub InitializeCounters(ByRef dum As String)
        hasCoin = New Counter(dum, 0, "")
        location = New Counter(dum, 0, "")
        dayNumber = New Counter(dum, 0, "")
        timeState = New Counter(dum, 0, "")
        role = New Counter(dum, 0, "")
        unused = New Counter(dum, 0, "")
    End Sub
End Class
