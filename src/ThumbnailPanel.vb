Partial Public Class ThumbnailPanel
    Inherits ScreenPanel
    Private _currentPart As TextCatalog.InnPart
    Public Sub SetCurrentItem(e As TextCatalog.InnPart)
        AppState.fxo = True

        _currentPart = e
        ResetScreen()
        cde()

        AppState.aqg()
    End Sub

    Private _pictureBoxes(3) As PictureBox

    Public Sub New(target As PictureBox)
        MyBase.New(target, "", "")

        _keyEnabled = False
        ImageName = "front"
        Me.ExecuteButton.Visible = False

        For index = 0 To _pictureBoxes.Count - 1
            Dim bm = GraphicsHelper.vi(120, 50)

            _pictureBoxes(index) = New PictureBox
            With _pictureBoxes(index)
                .Image = bm
                .Size = bm.Size
                .Tag = index + 1

                AddHandler .MouseClick, AddressOf OnPictureBoxMouseClick
            End With

            Me.Controls.Add(_pictureBoxes(index))
        Next index
    End Sub

    Private Sub OnPictureBoxMouseClick(sender As Object, e As MouseEventArgs)
        Dim tier As Integer = CInt(DirectCast(sender, PictureBox).Tag)
        Dim tx = ""
        If SceneRenderer.ImageResolver.dqd(_currentPart, CType(tier, TextCatalog.ServiceTier), tx) Then
            ShowDialog("", False, Nothing)
        Else
            ShowDialog(tx, False, Nothing)
        End If
    End Sub

    Private Sub OnMouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
    End Sub

End Class
