''' <summary>
''' セーブデータ
''' </summary>
Partial Public Class StatSet
    ''' <summary>
    ''' 起動した回数
    ''' </summary>
    Private launchCount As Counter
    ''' <summary>
    ''' 100円売却回数
    ''' </summary>
    Private sellCount As Counter
    ''' <summary>
    ''' 開始ステート
    ''' </summary>
    Private startState As Counter
    ''' <summary>
    ''' 最高経験値
    ''' </summary>
    Private bestExperience As Counter
    ''' <summary>
    ''' クリア回数
    ''' </summary>
    Private clearCount As Counter

    ''' <summary>
    ''' Each property passes values straight through to its counter with no range check; launchCount
    ''' is the first serialized field.
    ''' </summary>
    Public Property FirstValue As Integer
        Get
            Return launchCount.yr
        End Get
        Set(value As Integer)
            launchCount.ys(value)
        End Set
    End Property

    Public Property SecondValue As Integer
        Get
            Return sellCount.yr
        End Get
        Set(value As Integer)
            sellCount.ys(value)
        End Set
    End Property

    Public Property ThirdValue As Integer
        Get
            Return startState.yr
        End Get
        Set(value As Integer)
            startState.ys(value)
        End Set
    End Property

    Public Property FourthValue As Integer
        Get
            Return bestExperience.yr
        End Get
        Set(value As Integer)
            bestExperience.ys(value)
        End Set
    End Property

    Public Property FifthValue As Integer
        Get
            Return clearCount.yr
        End Get
        Set(value As Integer)
            clearCount.ys(value)
        End Set
    End Property


    ''' <summary>
    ''' Creates the counters only; use the two-argument constructor to restore saved values.
    ''' </summary>
    Public Sub New(ByRef dum As String)
        eeh(dum)
    End Sub

    ''' <summary>
    ''' Joins the five values with semicolons in declaration order, which the data constructor reads
    ''' back by position.
    ''' </summary>
    Public Function Serialize() As String
        Return Join(New String() {launchCount.yr, sellCount.yr, startState.yr, bestExperience.yr, clearCount.yr}, ";")
    End Function

    ''' <summary>
    ''' Fields are applied by position, so "12;3" sets launchCount 12 and sellCount 3 and leaves the
    ''' other three as eeh built them. Extra fields are ignored.
    ''' </summary>
    Public Sub New(ByRef dum As String, ByVal data As String)
        eeh(dum)
        ' An empty string still yields one empty element, so CInt("") on the next line raises
        ' InvalidCastException; any non-numeric field does the same.
        Dim d() As String = data.Split(";")
        If UBound(d) >= 0 Then launchCount.ys(CInt(d(0)))
        If UBound(d) >= 1 Then sellCount.ys(CInt(d(1)))
        If UBound(d) >= 2 Then startState.ys(CInt(d(2)))
        If UBound(d) >= 3 Then bestExperience.ys(CInt(d(3)))
        ' Index 4 is the highest read, matching the five fields Serialize writes.
        If UBound(d) >= 4 Then clearCount.ys(CInt(d(4)))
    End Sub

    ''' <summary>
    ''' Creates the five counters at 0; both constructors call it first.
    ''' </summary>
    Private Sub eeh(ByRef dum As String)
        launchCount = New Counter(dum, 0, "")
        sellCount = New Counter(dum, 0, "")
        startState = New Counter(dum, 0, "")
        bestExperience = New Counter(dum, 0, "")
        clearCount = New Counter(dum, 0, "")
    End Sub
End Class
