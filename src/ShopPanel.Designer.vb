Partial Class ShopPanel
    Private messagePicture As PictureBox
End Class
