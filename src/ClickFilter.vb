''' <summary>
''' The mouse as Windows delivers it, for Mono. A control that is pressed keeps the mouse (capture)
''' while its click handler runs; the dialogs wait in that handler and first send a left press and
''' release (mouse_event) to end that capture. Windows raises no click on a hidden control and ends
''' its capture on that release; Mono would raise the hidden control's click again. So a left press
''' or release whose control is hidden is not delivered, and the release ends its capture.
''' Registered by MainForm when it loads.
''' </summary>
Public Class ClickFilter
    Implements IMessageFilter

    Private Const LeftButtonDown As Integer = &H201
    Private Const LeftButtonUp As Integer = &H202

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg <> LeftButtonDown AndAlso m.Msg <> LeftButtonUp Then Return False
        Dim target As Control = Control.FromHandle(m.HWnd)
        If target Is Nothing OrElse target.Visible Then Return False
        If m.Msg = LeftButtonUp Then target.Capture = False
        Return True
    End Function
End Class
