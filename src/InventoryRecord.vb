''' <summary>
''' Keeps five integers, First through Fifth, each in its own Counter created with the same name;
''' each getter converts its counter's value to Integer and each setter passes the new value to ys.
''' Second also has axn and SetSecond, which forward to yp and yq on its counter, just as
''' CounterRecord's SetLimitMin and SetLimitMax do for Limit. Serialize joins the five values with
''' semicolons in First-to-Fifth order, and the two-argument constructor runs Initialize and then
''' assigns fields by position. So "7;3" sets only the first two counters, the rest keep their
''' Initialize values, and anything after a fifth field is ignored. A field that CInt cannot
''' convert, such as the lone empty field of an empty string, makes the constructor throw.
''' </summary>
Public Class InventoryRecord
    Private firstCounter As Counter
    Private secondCounter As Counter
    Private thirdCounter As Counter
    Private fourthCounter As Counter
    Private fifthCounter As Counter

    Public Property First As Integer
        Get
            Dim res = CType(firstCounter.yr(), Integer)
            Return res
        End Get
        Set
            firstCounter.ys(Value)
        End Set
    End Property

    Public Property Second As Integer
        Get
            Dim res = CType(secondCounter.yr(), Integer)
            Return res
        End Get
        Set
            secondCounter.ys(Value)
        End Set
    End Property

    ''' <summary>
    ''' Adds to Second; SetSecond is its subtracting counterpart.
    ''' </summary>
    Public Sub axn(ByVal value As Integer)
        secondCounter.yp(value)
    End Sub

    Public Sub SetSecond(ByVal value As Integer)
        secondCounter.yq(value)
    End Sub

    Public Property Third As Integer
        Get
            Dim res = CType(thirdCounter.yr(), Integer)
            Return res
        End Get
        Set
            thirdCounter.ys(Value)
        End Set
    End Property
    Public Property Fourth As Integer
        Get
            Dim res = CType(fourthCounter.yr(), Integer)
            Return res
        End Get
        Set
            fourthCounter.ys(Value)
        End Set
    End Property

    Public Property Fifth As Integer
        Get
            Dim res = CType(fifthCounter.yr(), Integer)
            Return res
        End Get
        Set
            fifthCounter.ys(Value)
        End Set
    End Property

    Private Sub Initialize(ByRef name As String)

        firstCounter = New Counter(name, 0, "")
        secondCounter = New Counter(name, 0, "")
        thirdCounter = New Counter(name, 0, "")
        fourthCounter = New Counter(name, 0, "")
        fifthCounter = New Counter(name, 0, "")
    End Sub
    Public Sub New(ByRef name As String)
        Initialize(name)
    End Sub

    Public Function Serialize() As String
        Dim res As String = Join(New String() {firstCounter.yr, secondCounter.yr, thirdCounter.yr, fourthCounter.yr, fifthCounter.yr}, ";")
        Return res
    End Function

    Public Sub New(ByRef name As String, ByVal data As String)
        Initialize(name)
        Dim s = data.Split(";")
        If UBound(s) >= 0 Then firstCounter.ys(CInt(s(0)))
        If UBound(s) >= 1 Then secondCounter.ys(CInt(s(1)))
        If UBound(s) >= 2 Then thirdCounter.ys(CInt(s(2)))
        If UBound(s) >= 3 Then fourthCounter.ys(CInt(s(3)))
        If UBound(s) >= 4 Then fifthCounter.ys(CInt(s(4)))
    End Sub
End Class
