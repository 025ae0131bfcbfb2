''' <summary>
''' 音声用マネージャ
''' </summary>
Public Class SoundPlayer

    Dim mlist As Collection

    Dim m_bgmvol As Integer

    ''' <summary>
    ''' Setting this applies the value at once to every loaded Ogg entry. Wave entries are left
    ''' untouched.
    ''' </summary>
    Public Property MasterVolume() As Integer
        Set(ByVal value As Integer)
            Me.m_bgmvol = value
            For Each snd As SoundEntry In Me.mlist
                If snd.Kind = SoundEntry.SoundKind.Ogg Then
                    SoundToolsNative.STSetVolume(snd.Handle, Me.m_bgmvol)
                End If
            Next

        End Set
        Get
            Return Me.m_bgmvol
        End Get
    End Property

    Dim m_sevol As Integer

    ''' <summary>
    ''' Only stored here. It takes effect on the next wave played through PlayByName.
    ''' </summary>
    Public Property PlayVolume() As Integer
        Set(ByVal value As Integer)
            Me.m_sevol = value


        End Set
        Get
            Return Me.m_sevol
        End Get
    End Property

    Dim prevPlaying As String

    ''' <summary>
    ''' BGM停止
    ''' </summary>
    Public Sub StopPlaying()
        ' Stops only the first Ogg entry found playing. prevPlaying is cleared only when something
        ' was stopped.
        For Each snd As SoundEntry In Me.mlist
            If snd.Kind = SoundEntry.SoundKind.Ogg Then
                If SoundToolsNative.STNumPlaying(snd.Handle) = 1 Then
                    SoundToolsNative.STStop(snd.Handle, 0)
                    Me.prevPlaying = ""
                    Return
                End If
            End If
        Next
        Return
    End Sub

    ''' <summary>
    ''' 指定の音声を再生中かどうかを返す
    ''' </summary>
    ''' <param name="fn">ファイル名</param>
    ''' <returns>再生中かどうか</returns>
    Public Function IsPlaying(ByVal fn As String) As Boolean
        Dim ck As Boolean = False

        ' A name not in the collection makes Item throw. That is caught here, so unknown names
        ' report False.
        Try
            If SoundToolsNative.STNumPlaying(CType(Me.mlist.Item(fn), SoundEntry).Handle) = 1 Then
                ck = True
            End If
        Catch
        End Try

        Return ck
    End Function

    ''' <summary>
    ''' 指定した音声を再生
    ''' </summary>
    Public Sub PlayByName(ByVal fn As String)
        If fn = "" Then
            Return
        End If

        Dim ck As Boolean = False

        For Each snd As SoundEntry In Me.mlist
            If snd.Name = fn Then
                ck = True
                If snd.Kind = SoundEntry.SoundKind.Ogg Then
                    ' With volume zero or below, nothing plays and any current music keeps
                    ' running.
                    If Me.m_bgmvol <= 0 Then
                        Exit For
                    End If
                    ' The old track is stopped and the volume set first, so only one track loops
                    ' and it starts at the master volume.
                    Me.StopPlaying()
                    SoundToolsNative.STSetVolume(snd.Handle, Me.m_bgmvol)
                    snd.Play(Me.m_sevol)
                    Me.prevPlaying = snd.Name
                Else
                    If Me.m_sevol <= 0 Then
                        Exit For
                    End If
                    snd.Play(Me.m_sevol)
                End If

                Exit For
            End If

            snd = Nothing
        Next

        Return
    End Sub

    Public Sub New()
        Me.mlist = New Collection
        Me.m_sevol = 50
        Me.m_bgmvol = 50
    End Sub

    ' Names the callers use
    ''' <summary>
    ''' BGM volume (MainForm sets it from the "bgm" setting and the title's BGM slider).
    ''' </summary>
    Public Property fso() As Integer
        Get
            Return Me.MasterVolume
        End Get
        Set(ByVal value As Integer)
            Me.MasterVolume = value
        End Set
    End Property

    ''' <summary>
    ''' Sound effect volume (MainForm sets it from the "se" setting and the title's SE slider).
    ''' </summary>
    Public Property fsn() As Integer
        Get
            Return Me.PlayVolume
        End Get
        Set(ByVal value As Integer)
            Me.PlayVolume = value
        End Set
    End Property

    ''' <summary>
    ''' Sound effect volume, as VolumePanel's SE slider names it.
    ''' </summary>
    Public Property eob() As Integer
        Get
            Return Me.PlayVolume
        End Get
        Set(ByVal value As Integer)
            Me.PlayVolume = value
        End Set
    End Property

    Public Sub PlaySound(ByVal fn As String)
        Me.PlayByName(fn)
    End Sub

    Public Sub Record(ByVal fn As String)
        Me.PlayByName(fn)
    End Sub

    ''' <summary>
    ''' Adds a loaded sound (SoundLoader.LoadSounds). The entry is keyed by its Name, the key
    ''' IsPlaying looks up; a second entry with a name already present is ignored, so the first one
    ''' stays playable.
    ''' </summary>
    Public Sub Add(ByVal snd As SoundEntry)
        If Not Me.mlist.Contains(snd.Name) Then
            Me.mlist.Add(snd, snd.Name)
        End If
    End Sub

End Class
