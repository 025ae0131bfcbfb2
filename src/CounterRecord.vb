''' <summary>
''' Keeps a count, a limit and a flag, each in its own Counter created with the same name, and
''' exposes them as typed properties; Flag writes 1 or 0 and reads True only when its counter
''' returns 1. Serialize joins the three counter values with semicolons as count;limit;flag, and the
''' two-argument constructor reads that order back after Initialize, so "5;20;1" passes 5, 20 and 1
''' to the three counters. Fields missing from the end keep their Initialize values, and only the
''' limit counter gets ftn set to 9999.
''' </summary>
Public Class CounterRecord
    Private countCounter As Counter
    Private limitCounter As Counter
    Private flagCounter As Counter

    Public Property Count As Integer
        Get
            Dim res = CType(countCounter.yr(), Integer)
            Return res
        End Get
        Set
            countCounter.ys(Value)
        End Set
    End Property
    Public Property Limit As Integer
        Get
            Dim res = CType(limitCounter.yr(), Integer)
            Return res
        End Get
        Set
            limitCounter.ys(Value)
        End Set
    End Property
    Public Sub SetLimitMin(ByVal value As Integer)
        limitCounter.yp(value)
    End Sub
    Public Sub SetLimitMax(ByVal value As Integer)
        limitCounter.yq(value)
    End Sub
    Public Property Flag As Boolean
        Get
            If flagCounter.yr() = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set
            If Value Then
                flagCounter.ys(1)
            Else
                flagCounter.ys(0)
            End If
        End Set
    End Property

    Private Sub Initialize(ByRef name As String)
        countCounter = New Counter(name, 0, "")
        limitCounter = New Counter(name, 0, "")
        limitCounter.ftn = 9999
        flagCounter = New Counter(name, 0, "")
    End Sub

    Public Sub New(ByRef name As String)
        Initialize(name)
    End Sub

    Public Function Serialize() As String
        Dim res = Join(New String() {countCounter.yr(), limitCounter.yr(), flagCounter.yr()}, ";")
        Return res
    End Function

    Public Sub New(ByRef name As String, ByVal data As String)
        Initialize(name)
        Dim s = data.Split(";")
        If UBound(s) >= 0 Then countCounter.ys(CInt(s(0)))
        If UBound(s) >= 1 Then limitCounter.ys(CInt(s(1)))
        If UBound(s) >= 2 Then flagCounter.ys(CInt(s(2)))
    End Sub
End Class
