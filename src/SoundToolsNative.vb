''' <summary>
''' Declares the entry points of the native library stools.dll, plus two buffer mode constants and
''' an enum naming result codes. Every function returns an Integer. Apart from STInit and STEnd,
''' each takes an Integer buffer number as its first argument, so callers track buffer numbers
''' themselves. The read functions come in File and Bytes forms, with MP3 and Ogg variants beside
''' the plain ones.
''' </summary>
Friend Module SoundToolsNative

    ''' <summary>
    ''' Plain Integer constants; no parameter here is typed to them, so any Integer is accepted
    ''' where they are meant to go.
    ''' </summary>
    Public Const BufferModeSingle As Integer = 1
    Public Const BufferModeLooped As Integer = 2

    Public Declare Function STInit Lib "stools.dll" (ByVal windowHandle As Integer, ByVal flags As Integer) As Integer
    Public Declare Function STEnd Lib "stools.dll" () As Integer
    ''' <summary>
    ''' A Declare without an Ansi or Unicode modifier marshals its String arguments as ANSI, which
    ''' applies to every fileName parameter in this module.
    ''' </summary>
    Public Declare Function STReadFile Lib "stools.dll" (ByVal buffer As Integer, ByRef fileName As String, ByVal flags As Integer) As Integer
    ''' <summary>
    ''' ByRef data As Byte passes the address of a single byte, so callers pass the first element of
    ''' a Byte array holding at least size bytes.
    ''' </summary>
    Public Declare Function STReadBytes Lib "stools.dll" (ByVal buffer As Integer, ByRef data As Byte, ByVal size As Integer) As Integer
    Public Declare Function STPlay Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STPlayEx Lib "stools.dll" (ByVal buffer As Integer, ByVal volume As Integer, ByVal pan As Integer, ByVal pitch As Integer) As Integer
    Public Declare Function STLoop Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STStop Lib "stools.dll" (ByVal buffer As Integer, ByVal mode As Integer) As Integer
    Public Declare Function STPitch Lib "stools.dll" (ByVal buffer As Integer, ByVal pitch As Integer) As Integer
    Public Declare Function STSetPitch Lib "stools.dll" (ByVal buffer As Integer, ByVal pitch As Integer) As Integer
    Public Declare Function STGetPitch Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STPan Lib "stools.dll" (ByVal buffer As Integer, ByVal pan As Integer) As Integer
    Public Declare Function STSetPan Lib "stools.dll" (ByVal buffer As Integer, ByVal pan As Integer) As Integer
    Public Declare Function STVolume Lib "stools.dll" (ByVal buffer As Integer, ByVal volume As Integer) As Integer
    Public Declare Function STSetVolume Lib "stools.dll" (ByVal buffer As Integer, ByVal volume As Integer) As Integer
    Public Declare Function STGetPosition Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STSetPosition Lib "stools.dll" (ByVal buffer As Integer, ByVal position As Integer) As Integer
    Public Declare Function STGetBufferSize Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STNumPlaying Lib "stools.dll" (ByVal buffer As Integer) As Integer
    Public Declare Function STCreateBuffer Lib "stools.dll" (ByVal buffer As Integer, ByVal size As Integer, ByVal channels As Integer, ByVal sampleRate As Integer, ByVal bits As Integer, ByVal mode As Integer, ByVal flags As Integer) As Integer
    Public Declare Function STDeleteBuffer Lib "stools.dll" (ByVal buffer As Integer) As Integer
    ''' <summary>
    ''' position and total are ByRef, so the native call receives their addresses and can write both
    ''' back into the caller's variables.
    ''' </summary>
    Public Declare Function STGetPosition2 Lib "stools.dll" (ByVal buffer As Integer, ByVal mode As Integer, ByRef position As Integer, ByRef total As Integer) As Integer
    Public Declare Function STReadMP3File Lib "stools.dll" (ByVal buffer As Integer, ByRef fileName As String, ByVal flags As Integer) As Integer
    Public Declare Function STReadMP3Bytes Lib "stools.dll" (ByVal buffer As Integer, ByRef data As Byte, ByVal size As Integer, ByVal flags As Integer) As Integer
    Public Declare Function STReadOggFile Lib "stools.dll" (ByVal buffer As Integer, ByRef fileName As String, ByVal flags As Integer) As Integer
    Public Declare Function STReadOggBytes Lib "stools.dll" (ByVal buffer As Integer, ByRef data As Byte, ByVal size As Integer, ByVal flags As Integer) As Integer

    ''' <summary>
    ''' Success is 0 and every other code is negative, so a returned Integer can be checked against
    ''' these members after CType to SoundResult.
    ''' </summary>
    Public Enum SoundResult As Integer
        Success = 0
        NotInitialized = -1
        InvalidHandle = -2
        FileNotFound = -3
        ReadFailed = -4
        OutOfMemory = -5
        BadArgument = -6
        NotSupported = -7
        Busy = -8
        Unknown = -9
        ''' <summary>
        ''' Codes run from -1 to -9, then jump to the -256 and -257 pair and the -512 and -513 pair,
        ''' so they are not contiguous.
        ''' </summary>
        DeviceLost = -256
        DeviceBusy = -257
        BufferFull = -512
        BufferLocked = -513
    End Enum
End Module
