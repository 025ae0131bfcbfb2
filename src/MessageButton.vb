''' <summary>
''' Clickable text label (the Yes/No of MessageDialog, the test-sound button of VolumePanel). The
''' text takes the hover colour while the mouse is over it and the normal colour otherwise; Click
''' and MouseClick are handled by the owner.
''' </summary>
Public Class MessageButton
    Inherits Label

    Private _hoverColor As Color = Color.Gold           ' マウスが重なった時の文字色
    Private _normalColor As Color = Color.White         ' 通常の文字色

    ''' <summary>
    ''' Text colour while the mouse is over the button.
    ''' </summary>
    Public Property fty As Color
        Get
            fty = _hoverColor
        End Get
        Set(value As Color)
            _hoverColor = value
        End Set
    End Property

    ''' <summary>
    ''' Text colour when the mouse is not over the button. Setting it shows it at once.
    ''' </summary>
    Public Property ftz As Color
        Get
            ftz = _normalColor
        End Get
        Set(value As Color)
            _normalColor = value
            Me.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Back to the normal look. The owners call it before showing the button again, because a
    ''' button hidden while the mouse was over it gets no MouseLeave and would keep the hover colour.
    ''' </summary>
    Public Sub aby()
        Me.ForeColor = _normalColor
    End Sub

    Private Sub MessageButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.ForeColor = _hoverColor
    End Sub

    Private Sub MessageButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me.ForeColor = _normalColor
    End Sub

End Class
