''' <summary>
''' 宿場街データ
''' </summary>
Public Class CharacterRecord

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
    ''' 何日目(+1）
    ''' </summary>
    Private dayNumber As Counter
    ''' <summary>
    ''' 時間状態「0:通常,1:夜２０,2:夜１２,3:早送」
    ''' </summary>
    Private timeState As Counter
    ''' <summary>
    ''' 組織状況
    ''' </summary>
    Private organizationState As Counter
    ''' <summary>
    ''' ブリットカードを突っ込んだか？
    ''' </summary>
    Private cardInserted As Counter
    ''' <summary>
    ''' ダーターゲット取れたか？0:No,1:Yes
    ''' </summary>
    Private targetTaken As Counter
    ''' <summary>
    ''' ２人目を倒すバトル中か？(=バトルになった相手の数）
    ''' </summary>
    Private battleCount As Counter
    ''' <summary>
    ''' 罠起動中か？（=起動中の罠の数）
    ''' </summary>
    Private trapCount As Counter
    ''' <summary>
    ''' ハプニング起動中か？
    ''' </summary>
    Private happeningActive As Counter
    ''' <summary>
    ''' Filled from the twelfth comma-separated field (index 11) in Load and read back through
    ''' EleventhAttribute; InitializeCounters builds it along with the other counters.
    ''' </summary>
    Private sceneActive As Counter
    ''' <summary>
    ''' Filled from index 12 of the record in Load and returned by TwelfthAttribute.
    ''' </summary>
    Private cameraTarget As Counter
    ''' <summary>
    ''' 罠起動中か？
    ''' </summary>
    Private trapActive As Counter
    ''' <summary>
    ''' Filled from index 14, the last field Load reads, and returned by FourteenthAttribute.
    ''' </summary>
    Private sceneTime As Counter


    ''' <summary>
    ''' Parses one comma-separated record of at least fifteen fields. Index 1 stays as text and
    ''' every other field goes through CInt into its own counter. A non-numeric field raises
    ''' InvalidCastException, and a shorter record raises IndexOutOfRangeException partway through,
    ''' after the earlier counters are already set. Fields beyond index 14 are ignored.
    ''' </summary>
    Public Sub Load(ByVal s As String)
        Dim key() As String
        Dim text As String = "体験版　王国裏街道の宿場街"
        ' The counters are rebuilt on every call, so nothing from an earlier Load survives. This
        ' must come before the ys calls below, which would otherwise hit Nothing on the first
        ' Load.
        InitializeCounters(text)
        key = s.Split(",")
        hasCoin.ys(CInt(key(0)))
        ' Kept as the raw field text with no conversion, so for a record such as "1,abc,3,..."
        ' Name returns "abc". InitializeCounters does not touch this field.
        recordName = key(1)
        location.ys(CInt(key(2)))
        dayNumber.ys(CInt(key(3)))
        timeState.ys(CInt(key(4)))
        organizationState.ys(CInt(key(5)))
        cardInserted.ys(CInt(key(6)))
        targetTaken.ys(CInt(key(7)))
        battleCount.ys(CInt(key(8)))
        trapCount.ys(CInt(key(9)))
        happeningActive.ys(CInt(key(10)))
        sceneActive.ys(CInt(key(11)))
        cameraTarget.ys(CInt(key(12)))
        trapActive.ys(CInt(key(13)))
        sceneTime.ys(CInt(key(14)))
    End Sub
    ''' <summary>
    ''' Every property except Name reads a counter that only Load creates, so reading one before the
    ''' first Load throws NullReferenceException. Id returns the counter filled from field 0.
    ''' </summary>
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
            Return organizationState.yr
        End Get
    End Property
    Public ReadOnly Property SixthAttribute As Integer
        Get
            Return cardInserted.yr
        End Get
    End Property
    Public ReadOnly Property SeventhAttribute As Integer
        Get
            Return targetTaken.yr
        End Get
    End Property
    Public ReadOnly Property EighthAttribute As Integer
        Get
            Return battleCount.yr
        End Get
    End Property
    Public ReadOnly Property NinthAttribute As Integer
        Get
            Return trapCount.yr
        End Get
    End Property
    Public ReadOnly Property TenthAttribute As Integer
        Get
            Return happeningActive.yr
        End Get
    End Property
    Public ReadOnly Property EleventhAttribute As Integer
        Get
            Return sceneActive.yr
        End Get
    End Property
    Public ReadOnly Property TwelfthAttribute As Integer
        Get
            Return cameraTarget.yr
        End Get
    End Property
    Public ReadOnly Property ThirteenthAttribute As Integer
        Get
            Return trapActive.yr
        End Get
    End Property
    Public ReadOnly Property FourteenthAttribute As Integer
        Get
            Return sceneTime.yr
        End Get
    End Property


    ''' <summary>
    ''' Builds all fourteen counters with the same string and arguments. recordName is the one field
    ''' left out, because Load assigns it straight from the split text.
    ''' </summary>
    Private Sub InitializeCounters(ByRef dum As String)
        hasCoin = New Counter(dum, 0, "")
        location = New Counter(dum, 0, "")
        dayNumber = New Counter(dum, 0, "")
        timeState = New Counter(dum, 0, "")
        organizationState = New Counter(dum, 0, "")
        cardInserted = New Counter(dum, 0, "")
        targetTaken = New Counter(dum, 0, "")
        battleCount = New Counter(dum, 0, "")
        trapCount = New Counter(dum, 0, "")
        happeningActive = New Counter(dum, 0, "")
        sceneActive = New Counter(dum, 0, "")
        cameraTarget = New Counter(dum, 0, "")
        trapActive = New Counter(dum, 0, "")
        sceneTime = New Counter(dum, 0, "")
    End Sub
End Class
