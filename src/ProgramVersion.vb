''' <summary>
''' Version of the running program, as text.
''' </summary>
Public NotInheritable Class ProgramVersion

    ''' <summary>
    ''' The assembly version: "major.minor.build", with ".revision" added when full is True, and
    ''' "Ver" in front when prefix is True. MainForm shows VersionText(False, True) in the window
    ''' title, for example "Ver1.0.0"; CityState.BuildSaveKey writes VersionText(False, False),
    ''' "1.0.0", into the save header.
    ''' </summary>
    Public Shared Function VersionText(ByVal full As Boolean, ByVal prefix As Boolean) As String
        Dim v As Version = GetType(ProgramVersion).Assembly.GetName().Version
        Dim retStr As String = v.Major & "." & v.Minor & "." & v.Build
        If full Then
            retStr &= "." & v.Revision
        End If
        If prefix Then
            retStr = "Ver" & retStr
        End If
        Return retStr
    End Function

End Class
