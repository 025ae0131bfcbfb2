''' <summary>
''' SceneRenderer.Buildings. MainForm calls fey once, as the first part of its 画面構築 step, after
''' the game data, images and sounds have loaded and before the scene texts and the main screen.
''' </summary>
Public Class BuildingData
    ''' <summary>
    ''' The screen-building step's first part. It cannot fail (MainForm checks no result), and no
    ''' screen reads anything from BuildingData, so there is nothing to build here: the screens
    ''' build their own controls when TavernScreen creates them.
    ''' </summary>
    Public Sub fey()
    End Sub
End Class
