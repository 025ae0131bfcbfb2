''' <summary>
''' State a ScreenPanel keeps for itself (its private _state field). Nothing reads or writes it yet.
''' </summary>
Public Class ScreenState
End Class
