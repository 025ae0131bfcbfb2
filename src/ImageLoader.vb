''' <summary>
''' 画像データ読み込み: every PNG in the image folder beside the program goes into
''' SceneRenderer.Images under its file name without the extension.
''' </summary>
Public Class ImageLoader
    Public Const Folder As String = "image"

    ''' <summary>False when the folder is missing or holds no image.</summary>
    Public Function LoadImages() As Boolean
        Dim dir = Path.Combine(Application.StartupPath, Folder)
        If Not Directory.Exists(dir) Then Return False
        Dim files = Directory.GetFiles(dir, "*.png")
        For Each file In files
            ' The cache keeps its own copy, so the bitmap read from the file is let go at once.
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read), picture As New Bitmap(stream)
                SceneRenderer.Images.Add(Path.GetFileNameWithoutExtension(file), picture)
            End Using
        Next
        Return files.Length > 0
    End Function
End Class
