' A named integer value, the holder behind every record field. The value is kept plainly,
' clamped to fto .. ftn (the lowest and highest value it may take).
Public Class Counter
    Public Name As String
    Public Text As String
    Public ftn As Integer = Integer.MaxValue
    Public fto As Integer = Integer.MinValue
    Private _value As Integer

    Public Sub New(name As String, value As Integer, Optional text As String = "")
        Me.Name = name
        Me.Text = text
        ys(value)
    End Sub

    Public Function yr() As Integer
        Return _value
    End Function

    Public Sub ys(value As Integer)
        _value = Math.Max(fto, Math.Min(ftn, value))
    End Sub

    Public Sub yp(amount As Integer)
        ys(CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, CLng(_value) + amount))))
    End Sub

    Public Sub yq(amount As Integer)
        yp(-amount)
    End Sub

    Public Function GetValue() As Integer
        Return yr()
    End Function
    Public Sub SetValue(value As Integer)
        ys(value)
    End Sub
    Public Sub Add(amount As Integer)
        yp(amount)
    End Sub
    Public Sub Subtract(amount As Integer)
        yq(amount)
    End Sub
End Class
