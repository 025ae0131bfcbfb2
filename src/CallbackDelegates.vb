''' <summary>
''' Declares delegate types only: callbacks taking a Collection (optionally with a draw position and
''' Bitmap, or an enable flag), a message with a reply delegate, a dialog result with text, or a
''' Boolean.
''' </summary>
Public Module CallbackDelegates

    Public Delegate Sub CollectionCallback(clList As Collection)
    Public Delegate Sub ImageDrawCallback(clList As Collection, imgX As Integer, imgY As Integer, bm As Drawing.Bitmap)

    Public Delegate Sub MessageCallback(value As String, dlgReturnMSG As [Delegate])
    Public Delegate Sub OkEnableCallback(clList As Collection, OKEnable As Boolean)
    Public Delegate Sub DialogResultCallback(result As Windows.Forms.DialogResult, value As String)
    Public Delegate Sub BoolCallback(value As Boolean)
End Module
