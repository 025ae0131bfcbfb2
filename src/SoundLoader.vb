''' <summary>
''' サウンドデータ読み込み: every sound in the sound folder beside the program goes into
''' SceneRenderer.Rooms under its file name without the extension; .ogg files are music (looped),
''' .wav files are effects.
''' </summary>
Public Class SoundLoader
    Public Const Folder As String = "sound"

    ''' <summary>False when the folder is missing or holds no sound.</summary>
    Public Function LoadSounds() As Boolean
        Dim dir = Path.Combine(Application.StartupPath, Folder)
        If Not Directory.Exists(dir) Then Return False
        Dim count As Integer = 0
        For Each file In Directory.GetFiles(dir)
            Dim kind As SoundEntry.SoundKind
            Select Case Path.GetExtension(file).ToLowerInvariant()
                Case ".ogg"
                    kind = SoundEntry.SoundKind.Ogg
                Case ".wav"
                    kind = SoundEntry.SoundKind.Wave
                Case Else
                    Continue For
            End Select
            Dim data = IO.File.ReadAllBytes(file)
            count += 1
            SceneRenderer.Rooms.Add(New SoundEntry(Path.GetFileNameWithoutExtension(file), count, data, kind))
        Next
        Return count > 0
    End Function
End Class
