''' <summary>
''' 音声データクラス
''' </summary>
Public Class SoundEntry

    Private hnd As Integer
    Private fn As String
    Private tp As SoundKind

    Public ReadOnly Property Name As String
        Get
            Return Me.fn
        End Get
    End Property

    Public ReadOnly Property Handle As Integer
        Get
            Return Me.hnd
        End Get
    End Property

    Public ReadOnly Property Kind As SoundKind
        Get
            Return Me.tp
        End Get
    End Property

    Public Enum SoundKind
        Ogg = 1
        Wave = 2
    End Enum

    ''' <summary>
    ''' Hands the native loader the first byte and the array length, so an empty array throws before
    ''' any native call; pos is passed only for Ogg data.
    ''' </summary>
    Public Sub New(ByVal str As String, ByVal id As Integer, ByRef dt As Byte(), ByVal chn_tp As SoundKind, Optional ByVal pos As Integer = 0)
        Me.fn = str
        Me.hnd = id
        Me.tp = chn_tp
        If Me.tp = SoundKind.Ogg Then
            SoundToolsNative.STReadOggBytes(Me.hnd, dt(0), dt.Length, pos)
        Else
            SoundToolsNative.STReadBytes(Me.hnd, dt(0), dt.Length)
        End If
        Return
    End Sub

    ''' <summary>
    ''' Ogg entries loop and ignore v, so their loudness comes from the volume already set on the
    ''' handle; other kinds play once, passing v to STPlayEx.
    ''' </summary>
    Public Sub Play(Optional ByVal v As Integer = 50)
        If Me.tp = SoundKind.Ogg Then
            SoundToolsNative.STLoop(Me.hnd)
            Return
        End If
        SoundToolsNative.STPlayEx(Me.hnd, v, 0, 2)
        Return
    End Sub
End Class
