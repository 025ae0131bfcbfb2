''' <summary>
''' 現在のプレイ状況データ
''' </summary>
Public Class ExtendedStatSet


    '◇ゲーム進行


    ''' <summary>
    ''' 時間:0,PH,1,MNS,2,BAN
    ''' </summary>
    Private timeSlot As Counter
    ''' <summary>
    ''' 曜日
    ''' </summary>
    Private dayOfWeek As Counter
    ''' <summary>
    ''' 何週目
    ''' </summary>
    Private weekCount As Counter
    ''' <summary>
    ''' 何ヶ月目
    ''' </summary>
    Private monthCount As Counter
    ''' <summary>
    ''' 何年目
    ''' </summary>
    Private yearCount As Counter
    ''' <summary>
    ''' 戦争の状態
    ''' </summary>
    Private warState As Counter
    ''' <summary>
    ''' 何章か
    ''' </summary>
    Private chapter As Counter
    ''' <summary>
    ''' イベント発生中(セーブデータは棄却）
    ''' </summary>
    Private eventActive As Counter
    ''' <summary>
    ''' 性別「男（兄）0、女（天理）１」
    ''' </summary>
    Private gender As Counter
    ''' <summary>
    ''' ３界統合した時のエルフ生存状況
    ''' </summary>
    Private elfStatus As Counter
    ''' <summary>
    ''' ゲームモード
    ''' </summary>
    Private gameMode As Counter


    ''' <summary>
    ''' No property checks ranges: each setter hands its value unchanged to its own counter's ys,
    ''' and the getter returns that counter's yr.
    ''' </summary>
    Public Property FirstStat As Integer
        Get
            Return timeSlot.yr
        End Get
        Set(value As Integer)
            timeSlot.ys(value)
        End Set
    End Property
    Public Property SecondStat As Integer
        Get
            Return dayOfWeek.yr
        End Get
        Set(value As Integer)
            dayOfWeek.ys(value)
        End Set
    End Property
    Public Property ThirdStat As Integer
        Get
            Return weekCount.yr
        End Get
        Set(value As Integer)
            weekCount.ys(value)
        End Set
    End Property
    Public Property FourthStat As Integer
        Get
            Return monthCount.yr
        End Get
        Set(value As Integer)
            monthCount.ys(value)
        End Set
    End Property
    Public Property FifthStat As Integer
        Get
            Return yearCount.yr
        End Get
        Set(value As Integer)
            yearCount.ys(value)
        End Set
    End Property
    Public Property SixthStat As Integer
        Get
            Return warState.yr
        End Get
        Set(value As Integer)
            warState.ys(value)
        End Set
    End Property
    Public Property SeventhStat As Integer
        Get
            Return chapter.yr
        End Get
        Set(value As Integer)
            chapter.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Forwards v unchanged to chapter.yq. This counter has no matching increase method.
    ''' </summary>
    Public Sub DecreaseSeventhStat(ByVal v As Integer)
        chapter.yq(v)
    End Sub
    Public Property EighthStat As Integer
        Get
            Return eventActive.yr
        End Get
        Set(value As Integer)
            eventActive.ys(value)
        End Set
    End Property
    Public Property NinthStat As Integer
        Get
            Return gender.yr
        End Get
        Set(value As Integer)
            gender.ys(value)
        End Set
    End Property
    Public Property TenthStat As Integer
        Get
            Return elfStatus.yr
        End Get
        Set(value As Integer)
            elfStatus.ys(value)
        End Set
    End Property
    Public Property EnabledFlag As Boolean
        Get
            ' True only when the stored value is exactly 1; 0, 2 or any other value reads as
            ' False.
            If gameMode.yr = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            ' Writes only 1 or 0, so after any assignment the counter holds one of the two values
            ' the getter distinguishes.
            If value = True Then gameMode.ys(1) Else gameMode.ys(0)
        End Set
    End Property


    ''' <summary>
    ''' Both constructors call this first, so every counter exists before any property, Serialize or
    ''' data parsing touches it. Each counter gets the same dum and the arguments 0 and an empty
    ''' string.
    ''' </summary>
    Private Sub InitializeCounters(ByRef dum As String)
        timeSlot = New Counter(dum, 0, "")
        dayOfWeek = New Counter(dum, 0, "")
        weekCount = New Counter(dum, 0, "")
        monthCount = New Counter(dum, 0, "")
        yearCount = New Counter(dum, 0, "")
        warState = New Counter(dum, 0, "")
        chapter = New Counter(dum, 0, "")
        eventActive = New Counter(dum, 0, "")
        gender = New Counter(dum, 0, "")
        elfStatus = New Counter(dum, 0, "")
        gameMode = New Counter(dum, 0, "")
    End Sub
    ''' <summary>
    ''' Creates the counters only; use the two-argument constructor to restore saved values.
    ''' </summary>
    Public Sub New(ByRef dum As String)
        InitializeCounters(dum)
    End Sub

    ''' <summary>
    ''' Emits the eleven counters in a fixed order joined by semicolons. This is the same order the
    ''' data constructor reads, so the output can be passed back as data to restore the values.
    ''' </summary>
    Public Function Serialize() As String
        Return Join(New String() {timeSlot.yr, dayOfWeek.yr, weekCount.yr, monthCount.yr, yearCount.yr, warState.yr, chapter.yr, eventActive.yr, gender.yr, elfStatus.yr, gameMode.yr}, ";")
    End Function

    ''' <summary>
    ''' Restores from Serialize output by position. A shorter string leaves the trailing counters as
    ''' InitializeCounters made them, and extra fields are ignored; for example "3;1" sets timeSlot
    ''' to 3 and dayOfWeek to 1 only.
    ''' </summary>
    Public Sub New(ByRef dum As String, ByVal data As String)
        InitializeCounters(dum)
        ' An empty data string still splits into one empty element, so UBound is 0 and CInt("") on
        ' the next line raises InvalidCastException. Any non-numeric field does the same.
        Dim d() As String = data.Split(";")
        If UBound(d) >= 0 Then timeSlot.ys(CInt(d(0)))
        If UBound(d) >= 1 Then dayOfWeek.ys(CInt(d(1)))
        If UBound(d) >= 2 Then weekCount.ys(CInt(d(2)))
        If UBound(d) >= 3 Then monthCount.ys(CInt(d(3)))
        If UBound(d) >= 4 Then yearCount.ys(CInt(d(4)))
        If UBound(d) >= 5 Then warState.ys(CInt(d(5)))
        If UBound(d) >= 6 Then chapter.ys(CInt(d(6)))
        If UBound(d) >= 7 Then eventActive.ys(CInt(d(7)))
        If UBound(d) >= 8 Then gender.ys(CInt(d(8)))
        If UBound(d) >= 9 Then elfStatus.ys(CInt(d(9)))
        ' The highest index read is 10, matching the eleven fields Serialize writes.
        If UBound(d) >= 10 Then gameMode.ys(CInt(d(10)))
    End Sub
End Class
