''' <summary>
''' Sort order for a list of ListItem rows, handed to GraphicsHelper.SortItems. Each key is a
''' ListItem column; keys apply in the order given, the first one deciding first. A key starts
''' ascending, and giving the same column again right after it makes that key descending. For
''' example yc(2), yc(1), yc(1) sorts by column 2 ascending, then by column 1 descending.
''' </summary>
Public Class ActionRequest

    Private _columns As New List(Of Integer)
    Private _descending As New List(Of Boolean)

    ''' <summary>
    ''' Adds column as the next key, or turns the last key descending when it is the same column.
    ''' </summary>
    Public Sub yc(ByVal column As Integer)
        Dim last As Integer = _columns.Count - 1
        If last >= 0 AndAlso _columns(last) = column AndAlso Not _descending(last) Then
            _descending(last) = True
        Else
            _columns.Add(column)
            _descending.Add(False)
        End If
    End Sub

    ''' <summary>
    ''' Number of keys.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Return _columns.Count
        End Get
    End Property

    ''' <summary>
    ''' ListItem column of key index (0 is the first key).
    ''' </summary>
    Public ReadOnly Property Column(ByVal index As Integer) As Integer
        Get
            Return _columns(index)
        End Get
    End Property

    ''' <summary>
    ''' True when key index sorts from the largest down.
    ''' </summary>
    Public ReadOnly Property IsDescending(ByVal index As Integer) As Boolean
        Get
            Return _descending(index)
        End Get
    End Property

    ' Names the callers use
    Public Sub AddKey(ByVal column As Integer)
        yc(column)
    End Sub

End Class
