''' <summary>
''' A record of the data file's twentieth section (SaveManager.LoadSounds, collection dxq) as
''' CityState names it: one requirement row. SaveManager creates these as SoundRecord, which
''' inherits hc and supplies the values from its Id and Value1 to Value5.
''' </summary>
Public MustInherit Class hc

    ''' <summary>
    ''' Id of the row (written to the debug trace when a check is traced).
    ''' </summary>
    Public MustOverride ReadOnly Property glt As Integer

    ''' <summary>
    ''' The topic the row belongs to, a TextCatalog.HelpTopic value.
    ''' </summary>
    Public MustOverride ReadOnly Property glu As Integer

    ''' <summary>
    ''' Id of the thing (plan, hire, ...) the row applies to within its topic.
    ''' </summary>
    Public MustOverride ReadOnly Property glv As Integer

    ''' <summary>
    ''' What is checked, a TextCatalog.ContentKind value.
    ''' </summary>
    Public MustOverride ReadOnly Property glw As Integer

    ''' <summary>
    ''' First parameter of the check.
    ''' </summary>
    Public MustOverride ReadOnly Property glx As Integer

    ''' <summary>
    ''' Second parameter of the check.
    ''' </summary>
    Public MustOverride ReadOnly Property gly As Integer

End Class
