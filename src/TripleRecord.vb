' Wraps three Counter fields, two exposed as integers and one as a 1/0 flag, all built from one
' 参照struct by btb before either constructor does anything else. Serialize writes them as three
' ";"-separated values, which the parsing constructor reads back by position.
Partial Public Class TripleRecord
    Private bss As Counter
    Private bst As Counter
    Private bsu As Counter
    Public Property Primary As Integer
        Get
            Return bss.yr
        End Get
        Set(value As Integer)
            bss.ys(value)
        End Set
    End Property
    Public Property Secondary As Integer
        Get
            Return bst.yr
        End Get
        Set(value As Integer)
            bst.ys(value)
        End Set
    End Property
    Public Property IsActive As Boolean
        Get
            ' This reads True only for exactly 1; any other stored value gives False.
            If bsu.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                bsu.ys(1)
                Return
            End If
            bsu.ys(0)
        End Set
    End Property
    Public Sub New(ByRef 参照struct As String)
        btb(参照struct)
    End Sub
    Public Function Serialize() As String
        Return Join(New String() {bss.yr, bst.yr, bsu.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        btb(参照struct)
        Dim 配列 As String() = 複数要素string.Split(";")
        ' Missing trailing fields keep their initial values, and a non-numeric field makes CInt
        ' throw.
        If UBound(配列) >= 0 Then bss.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then bst.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then bsu.ys(CInt(配列(2)))
    End Sub

    ''' <summary>
    ''' Creates the three counters at 0; both constructors call it first.
    ''' </summary>
    Private Sub btb(ByRef 参照struct As String)
        bss = New Counter(参照struct, 0)
        bst = New Counter(参照struct, 0)
        bsu = New Counter(参照struct, 0)
    End Sub
End Class
