' Keeps three counters for a held item and two yes/no states; the two states are exposed as
' Booleans that read True only when the stored value is 1 and write back 1 or 0. Both constructors
' call eii first, so every counter exists before use. Serialize joins the values with semicolons
' in the order heldItem, isHeld, regripped, and the data constructor reads that same order,
' setting only the fields present. For example, "5;1" restores heldItem 5 and isHeld 1 and leaves
' regripped as eii built it.
Partial Public Class FlagSet
    ''' <summary>
    ''' 0,右手で掴んでいるアイテム
    ''' </summary>
    Private heldItem As Counter
    ''' <summary>
    ''' 1,手で掴んでいる：0,外れた：1
    ''' </summary>
    Private isHeld As Counter
    ''' <summary>
    ''' 持ち直しをした
    ''' </summary>
    Private regripped As Counter
    Public Property CountValue As Integer
        Get
            Return heldItem.yr
        End Get
        Set(value As Integer)
            heldItem.ys(value)
        End Set
    End Property
    Public Property FirstFlag As Boolean
        Get
            If isHeld.yr = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then isHeld.ys(1) Else isHeld.ys(0)
        End Set
    End Property
    Public Property SecondFlag As Boolean
        Get
            If regripped.yr = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then regripped.ys(1) Else regripped.ys(0)
        End Set
    End Property
    Public Sub New(ByRef dum As String)
        eii(dum)
    End Sub
    Public Function Serialize() As String
        Return Join(New String() {heldItem.yr, isHeld.yr, regripped.yr}, ";")
    End Function
    Public Sub New(ByRef dum As String, ByVal data As String)
        eii(dum)
        Dim d() As String = data.Split(";")
        If UBound(d) >= 0 Then heldItem.ys(CInt(d(0)))
        If UBound(d) >= 1 Then isHeld.ys(CInt(d(1)))
        If UBound(d) >= 2 Then regripped.ys(CInt(d(2)))
    End Sub

    ''' <summary>
    ''' Creates the three counters at 0; both constructors call it first.
    ''' </summary>
    Private Sub eii(ByRef dum As String)
        heldItem = New Counter(dum, 0, "")
        isHeld = New Counter(dum, 0, "")
        regripped = New Counter(dum, 0, "")
    End Sub
End Class
