''' <summary>
''' Keeps a quantity, an enabled flag, a level and a locked flag, each in its own Counter created
''' with the same name; the two Boolean properties write 1 or 0 and read True only when their
''' counter returns 1. Level also has awl and SetLevel, which forward to yp and yq on its counter
''' just as InventoryRecord does for Second. Serialize writes quantity;enabled;level;locked, and the
''' two-argument constructor reads the same order after Initialize, so "10;1;3" passes 10, 1 and 3
''' to the first three counters and leaves locked at its Initialize value. Flag fields reach the
''' counters as parsed integers, so a 2 in the enabled slot is passed as 2 rather than normalized to
''' 1 as the Enabled setter would.
''' </summary>
Public Class ProgressRecord
    Private quantityCounter As Counter
    Private enabledCounter As Counter
    Private levelCounter As Counter
    Private lockedCounter As Counter

    Public Property Quantity As Integer
        Get
            Dim res = CType(quantityCounter.yr(), Integer)
            Return res
        End Get
        Set
            quantityCounter.ys(Value)
        End Set
    End Property
    Public Property Enabled As Boolean
        Get
            If enabledCounter.yr() = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set
            If Value Then
                enabledCounter.ys(1)
            Else
                enabledCounter.ys(0)
            End If
        End Set
    End Property
    Public Property Level As Integer
        Get
            Dim res = CType(levelCounter.yr(), Integer)
            Return res
        End Get
        Set
            levelCounter.ys(Value)
        End Set
    End Property
    ''' <summary>
    ''' Adds to Level; SetLevel is its subtracting counterpart.
    ''' </summary>
    Public Sub awl(ByVal value As Integer)
        levelCounter.yp(value)
    End Sub
    Public Sub SetLevel(ByVal value As Integer)
        levelCounter.yq(value)
    End Sub
    Public Property Locked As Boolean
        Get
            If lockedCounter.yr() = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set
            If Value Then
                lockedCounter.ys(1)
            Else
                lockedCounter.ys(0)
            End If
        End Set
    End Property

    Private Sub Initialize(ByRef name As String)
        quantityCounter = New Counter(name, 0, "")
        enabledCounter = New Counter(name, 0, "")
        levelCounter = New Counter(name, 0, "")
        lockedCounter = New Counter(name, 0, "")
    End Sub

    Public Sub New(ByRef name As String)
        Initialize(name)
    End Sub

    Public Function Serialize() As String
        Dim res = Join(New String() {quantityCounter.yr(), enabledCounter.yr(), levelCounter.yr(), lockedCounter.yr()}, ";")
        Return res
    End Function

    Public Sub New(ByRef name As String, ByVal data As String)
        Initialize(name)
        Dim s = data.Split(";")
        If UBound(s) >= 0 Then quantityCounter.ys(CInt(s(0)))
        If UBound(s) >= 1 Then enabledCounter.ys(CInt(s(1)))
        If UBound(s) >= 2 Then levelCounter.ys(CInt(s(2)))
        If UBound(s) >= 3 Then lockedCounter.ys(CInt(s(3)))
    End Sub
End Class
