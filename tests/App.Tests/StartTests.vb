''' <summary>The program's start: MainForm's load path to the main screen (issue: the program's start).</summary>
Public Class StartTests
    <Fact>
    Public Sub LoadReachesTheMainScreenWithItsMenus()
        Dim main = TestGame.Main
        Assert.NotNull(main)
        Assert.Equal(1280, TestGame.Form.ClientSize.Width)
        TestGame.NewGame()
        Dim disp = CType(TestGame.Field(main, "Disp"), PictureBox)
        Assert.True(disp.Visible)
        Assert.Equal(9, CType(TestGame.Field(main, "arEvent"), ICollection).Count)
    End Sub
End Class
