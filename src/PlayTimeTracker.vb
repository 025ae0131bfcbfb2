''' <summary>
''' Total play time in seconds, kept for CityState (its _playTime). SaveState stores aba(),
''' LoadState gives the stored text back to abc, ClearState calls abb, and BuildSaveKey adds the
''' seconds since its last call through abd and writes the returned total into the save header.
''' </summary>
Public Class PlayTimeTracker
    Private _seconds As New Counter("体験版　王国裏街道の宿場街", 0, "")

    ''' <summary>The total as text, the form SaveState stores.</summary>
    Public Function aba() As String
        Return CStr(_seconds.yr())
    End Function

    ''' <summary>Back to zero, for a new game or before a load.</summary>
    Public Sub abb()
        _seconds.ys(0)
    End Sub

    ''' <summary>Restores the total from stored text. Text that is not a number reads as 0.</summary>
    Public Sub abc(text As String)
        Dim value As Integer = 0
        If Not String.IsNullOrEmpty(text) AndAlso IsNumeric(text) Then
            value = CInt(Math.Max(0, Math.Min(Integer.MaxValue, CDbl(text))))
        End If
        _seconds.ys(value)
    End Sub

    ''' <summary>Adds the given seconds (negative spans count as 0) and returns the new total as text.</summary>
    Public Function abd(seconds As Long) As String
        If seconds > 0 Then
            _seconds.yp(CInt(Math.Min(Integer.MaxValue, seconds)))
        End If
        Return aba()
    End Function
End Class
