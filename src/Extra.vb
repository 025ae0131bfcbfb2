''' <summary>
''' Wraps groups of Counter objects as plain Integer and Boolean properties and saves or restores
''' them as one semicolon-separated string. Each property reads through yr and writes through ys,
''' and the Add and Subtract methods pass their argument to yp and yq. Both constructors first build
''' every Counter with the same m, 0 and an empty string. The string constructor then overwrites
''' fields in the order Serialize writes them. Flags are written as 1 or 0, and any stored value
''' other than 1 reads back as False.
''' </summary>
Public Class ExtendedCounters

    Private _firstCounter As Counter
    Private _firstFlag As Counter
    Private _secondCounter As Counter
    Private _secondFlag As Counter
    Private _thirdCounter As Counter


    Public Property FirstCounter As Integer
        Get
            FirstCounter = CInt(_firstCounter.yr())
        End Get
        Set(value As Integer)
            _firstCounter.ys(value)
        End Set
    End Property
    Public Property FirstFlag As Boolean
        Get
            If _firstFlag.yr() = 1 Then
                FirstFlag = True
            Else
                FirstFlag = False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                _firstFlag.ys(1)
            Else
                _firstFlag.ys(0)
            End If
        End Set
    End Property
    Public Property SecondCounter As Integer
        Get
            SecondCounter = CInt(_secondCounter.yr())
        End Get
        Set(value As Integer)
            _secondCounter.ys(value)
        End Set
    End Property
    Public Sub AddToSecondCounter(ByVal value As Integer)
        _secondCounter.yp(value)
    End Sub
    Public Sub SubtractFromSecondCounter(ByVal value As Integer)
        _secondCounter.yq(value)
    End Sub
    Public Property SecondFlag As Boolean
        Get
            If _secondFlag.yr() = 1 Then
                SecondFlag = True
            Else
                SecondFlag = False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                _secondFlag.ys(1)
            Else
                _secondFlag.ys(0)
            End If
        End Set
    End Property
    Public Property ThirdCounter As Integer
        Get
            ThirdCounter = CInt(_thirdCounter.yr())
        End Get
        Set(value As Integer)
            _thirdCounter.ys(value)
        End Set
    End Property
    Public Sub AddToThirdCounter(ByVal value As Integer)
        _thirdCounter.yp(value)
    End Sub
    Public Sub SubtractFromThirdCounter(ByVal value As Integer)
        _thirdCounter.yq(value)
    End Sub
    Private Sub InitializeCounters(ByRef m As String)
        _firstCounter = New Counter(m, 0, "")
        _firstFlag = New Counter(m, 0, "")
        _secondCounter = New Counter(m, 0, "")
        _secondFlag = New Counter(m, 0, "")
        _thirdCounter = New Counter(m, 0, "")
    End Sub
    Public Sub New(ByRef m As String)
        InitializeCounters(m)
    End Sub
    Public Function Serialize() As String
        ' The order is FirstCounter, FirstFlag, SecondCounter, SecondFlag, ThirdCounter, matching
        ' the indexes the string constructor reads. Changing one order without the other puts
        ' values into the wrong fields.
        Serialize = Join({_firstCounter.yr, _firstFlag.yr, _secondCounter.yr, _secondFlag.yr, _thirdCounter.yr}, ";")
    End Function
    Public Sub New(ByRef m As String, ByVal t As String)
        InitializeCounters(m)
        Dim z As String()
        ' Fields are read by position, and trailing ones may be missing: "5;1;20" sets
        ' FirstCounter 5, FirstFlag True and SecondCounter 20, and leaves the rest as
        ' InitializeCounters made them. Any field CInt cannot convert throws, including the single
        ' empty field produced by an empty string.
        z = t.Split({";"}, StringSplitOptions.None)
        If UBound(z) >= 0 Then _firstCounter.ys(CInt(z(0)))
        If UBound(z) >= 1 Then _firstFlag.ys(CInt(z(1)))
        If UBound(z) >= 2 Then _secondCounter.ys(CInt(z(2)))
        If UBound(z) >= 3 Then _secondFlag.ys(CInt(z(3)))
        If UBound(z) >= 4 Then _thirdCounter.ys(CInt(z(4)))
    End Sub


End Class

''' <summary>
''' Follows the same pattern as ExtendedCounters, with four counters and no flags; only the fourth
''' counter has add and subtract methods.
''' </summary>
Public Class CounterSet

    Private _firstCounter As Counter
    Private _secondCounter As Counter
    Private _thirdCounter As Counter
    Private _fourthCounter As Counter
    Public Property FirstCounter As Integer
        Get
            FirstCounter = CInt(_firstCounter.yr())
        End Get
        Set(value As Integer)
            _firstCounter.ys(value)
        End Set
    End Property
    Public Property SecondCounter As Integer
        Get
            SecondCounter = CInt(_secondCounter.yr())
        End Get
        Set(value As Integer)
            _secondCounter.ys(value)
        End Set
    End Property
    Public Property ThirdCounter As Integer
        Get
            ThirdCounter = CInt(_thirdCounter.yr())
        End Get
        Set(value As Integer)
            _thirdCounter.ys(value)
        End Set
    End Property
    Public Property FourthCounter As Integer
        Get
            FourthCounter = CInt(_fourthCounter.yr())
        End Get
        Set(value As Integer)
            _fourthCounter.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Adds to FourthCounter, the counterpart of SubtractFromFourthCounter.
    ''' </summary>
    Public Sub auk(ByVal value As Integer)
        _fourthCounter.yp(value)
    End Sub
    Public Sub SubtractFromFourthCounter(ByVal value As Integer)
        _fourthCounter.yq(value)
    End Sub
    Private Sub InitializeCounters(ByRef m As String)
        _firstCounter = New Counter(m, 0, "")
        _secondCounter = New Counter(m, 0, "")
        _thirdCounter = New Counter(m, 0, "")
        _fourthCounter = New Counter(m, 0, "")
    End Sub
    Public Sub New(ByRef m As String)
        InitializeCounters(m)
    End Sub
    Public Function Serialize() As String
        ' The order matches the indexes read by the string constructor below.
        Serialize = Join({_firstCounter.yr, _secondCounter.yr, _thirdCounter.yr, _fourthCounter.yr}, ";")
    End Function
    Public Sub New(ByRef m As String, ByVal t As String)
        InitializeCounters(m)
        Dim z As String()
        ' "3;4" restores the first two counters and leaves the third and fourth as initialised; a
        ' field CInt cannot convert throws.
        z = t.Split({";"}, StringSplitOptions.None)
        If UBound(z) >= 0 Then _firstCounter.ys(CInt(z(0)))
        If UBound(z) >= 1 Then _secondCounter.ys(CInt(z(1)))
        If UBound(z) >= 2 Then _thirdCounter.ys(CInt(z(2)))
        If UBound(z) >= 3 Then _fourthCounter.ys(CInt(z(3)))
    End Sub

End Class
