''' <summary>
''' A milestone reached (CityState._milestones, AddMilestone, HasMilestone). SaveState writes it
''' with fak into part 36, ':' between records.
''' </summary>
Public Class MilestoneRecord
    Private _milestoneId As Counter
    Private _active As Counter

    ''' <summary>
    ''' Milestone id, the collection key.
    ''' </summary>
    Public Property glp As Integer
        Get
            Return _milestoneId.yr
        End Get
        Set(value As Integer)
            _milestoneId.ys(value)
        End Set
    End Property
    ''' <summary>
    ''' Set when the milestone is added; ResetMilestone clears it again.
    ''' </summary>
    Public Property glq As Boolean
        Get
            If _active.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _active.ys(1)
                Return
            End If
            _active.ys(0)
        End Set
    End Property

    Private Sub Initialize(ByRef 参照struct As String)
        _milestoneId = New Counter(参照struct, 0)
        _active = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    ''' <summary>
    ''' Serialize: glp, glq joined with ';' (flags as 1 or 0),
    ''' the order the data constructor reads back.
    ''' </summary>
    Public Function fak() As String
        Return Join(New String() {_milestoneId.yr, _active.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' Missing trailing fields keep their initial 0; CInt throws on an empty or non-numeric
        ' field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _milestoneId.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _active.ys(CInt(配列(1)))
    End Sub
End Class
