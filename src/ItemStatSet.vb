''' <summary>
''' 現在のパーティー状況
''' </summary>
Public Class ItemStatSet

    ''' <summary>
    ''' パーティー納め場所
    ''' </summary>
    Private storageSlot As Counter
    ''' <summary>
    ''' (0)：　」パーティー納め状況
    ''' </summary>
    Private storageState As Counter
    ''' <summary>
    ''' コマンド番号
    ''' </summary>
    Private commandNumber As Counter
    ''' <summary>
    ''' 対象者ｉｄ
    ''' </summary>
    Private targetId As Counter
    ''' <summary>
    ''' コマンドパラム０
    ''' </summary>
    Private commandParam As Counter
    ''' <summary>
    ''' コマンド発動中フラグ
    ''' </summary>
    Private commandActive As Counter


    ''' <summary>
    ''' Properties apply no range checks: each setter passes its value to one counter, and the
    ''' getter returns that counter's yr.
    ''' </summary>
    Public Property FirstValue As Integer
        Get
            Return storageSlot.yr
        End Get
        Set(value As Integer)
            storageSlot.ys(value)
        End Set
    End Property
    Public Property SecondValue As Integer
        Get
            Return storageState.yr
        End Get
        Set(value As Integer)
            storageState.ys(value)
        End Set
    End Property
    Public Property ThirdValue As Integer
        Get
            Return commandNumber.yr
        End Get
        Set(value As Integer)
            commandNumber.ys(value)
        End Set
    End Property
    Public Property FourthValue As Integer
        Get
            Return targetId.yr
        End Get
        Set(value As Integer)
            targetId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' targetId is the only counter here with both Increase and Decrease helpers; each forwards v
    ''' unchanged to its yp or yq.
    ''' </summary>
    Public Sub IncreaseFourthValue(ByVal v As Integer)
        targetId.yp(v)
    End Sub
    Public Sub DecreaseFourthValue(ByVal v As Integer)
        targetId.yq(v)
    End Sub
    Public Property FifthValue As Integer
        Get
            Return commandParam.yr
        End Get
        Set(value As Integer)
            commandParam.ys(value)
        End Set
    End Property
    Public Property FlagValue As Boolean
        Get
            ' True only for a stored 1. The setter writes 1 or 0, while a loaded value such as 2
            ' reads False.
            If commandActive.yr = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then commandActive.ys(1) Else commandActive.ys(0)
        End Set
    End Property


    ''' <summary>
    ''' Must run before anything else touches the counters, and both constructors call it. Each
    ''' counter is built with dum, 0 and an empty string.
    ''' </summary>
    Private Sub InitializeCounters(ByRef dum As String)
        storageSlot = New Counter(dum, 0, "")
        storageState = New Counter(dum, 0, "")
        commandNumber = New Counter(dum, 0, "")
        targetId = New Counter(dum, 0, "")
        commandParam = New Counter(dum, 0, "")
        commandActive = New Counter(dum, 0, "")
    End Sub
    Public Sub New(ByRef dum As String)
        InitializeCounters(dum)
    End Sub

    ''' <summary>
    ''' Writes the six values semicolon-joined in field order, which is the order the data
    ''' constructor expects.
    ''' </summary>
    Public Function Serialize() As String
        Return Join(New String() {storageSlot.yr, storageState.yr, commandNumber.yr, targetId.yr, commandParam.yr, commandActive.yr}, ";")
    End Function

    ''' <summary>
    ''' Restores by position: "4;0;7" sets storageSlot 4, storageState 0 and commandNumber 7,
    ''' leaving the other three as InitializeCounters built them. An empty or non-numeric field
    ''' makes CInt raise InvalidCastException.
    ''' </summary>
    Public Sub New(ByRef dum As String, ByVal data As String)
        InitializeCounters(dum)
        Dim d() As String = data.Split(";")
        If UBound(d) >= 0 Then storageSlot.ys(CInt(d(0)))
        If UBound(d) >= 1 Then storageState.ys(CInt(d(1)))
        If UBound(d) >= 2 Then commandNumber.ys(CInt(d(2)))
        If UBound(d) >= 3 Then targetId.ys(CInt(d(3)))
        If UBound(d) >= 4 Then commandParam.ys(CInt(d(4)))
        ' Index 5 is the last one read, so any field past the sixth is ignored.
        If UBound(d) >= 5 Then commandActive.ys(CInt(d(5)))
    End Sub
End Class
