''' <summary>
''' One row of text cells, the entry behind menus, lists and day reports. Cells are numbered
''' from 0 and always read as text: a cell never written reads "". New(count, isFixed) makes the
''' cells 0 to count (count is the upper bound, as in Dim cells(count)), so New(1, False) already
''' has cells 0 and 1. With isFixed False the row grows when a later cell is written; with True
''' the row keeps its size and a write past the last cell is dropped.
''' ftd (also Append, Text) writes the next cell in turn, starting at cell 0, so three writes fill
''' cells 0, 1 and 2. up writes a cell by number and does not move that position.
''' </summary>
Public Class ListItem
    Private ReadOnly _cells As New List(Of String)
    Private ReadOnly _isFixed As Boolean
    Private _next As Integer = 0

    Public Sub New(ByVal count As Integer, ByVal isFixed As Boolean)
        _isFixed = isFixed
        For i As Integer = 0 To Math.Max(0, count)
            _cells.Add("")
        Next
    End Sub

    ''' <summary>
    ''' The number of cells the row holds now.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Return _cells.Count
        End Get
    End Property

    ''' <summary>
    ''' Writes value into the next cell in turn (cell 0 first).
    ''' </summary>
    Public WriteOnly Property ftd As String
        Set(ByVal value As String)
            up(_next, value)
            _next += 1
        End Set
    End Property

    ''' <summary>
    ''' The text of cell index, or "" for a cell that was never written or lies past the row.
    ''' </summary>
    Public Function uo(ByVal index As Integer) As String
        If index < 0 OrElse index >= _cells.Count Then Return ""
        Return _cells(index)
    End Function

    ''' <summary>
    ''' Writes value as text into cell index. Nothing is stored as "".
    ''' </summary>
    Public Sub up(ByVal index As Integer, ByVal value As Object)
        If index < 0 Then Return
        If index >= _cells.Count Then
            If _isFixed Then Return
            Do While _cells.Count <= index
                _cells.Add("")
            Loop
        End If
        If value Is Nothing Then
            _cells(index) = ""
        Else
            _cells(index) = CStr(value)
        End If
    End Sub

    ' Names the callers use
    Public WriteOnly Property Append As String
        Set(ByVal value As String)
            ftd = value
        End Set
    End Property

    Public WriteOnly Property Text As String
        Set(ByVal value As String)
            ftd = value
        End Set
    End Property

    Public Function GetValue(ByVal index As Integer) As String
        Return uo(index)
    End Function
End Class
