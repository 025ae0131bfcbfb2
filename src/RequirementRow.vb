''' <summary>
''' A record of the data file's twentieth section (SaveManager.LoadSounds, collection SoundCollection) as
''' CityState names it: one requirement row. SaveManager creates these as SoundRecord, which
''' inherits RequirementRow and supplies the values from its Id and Value1 to Value5.
''' </summary>
Public MustInherit Class RequirementRow

    ''' <summary>
    ''' Id of the row (written to the debug trace when a check is traced).
    ''' </summary>
    Public MustOverride ReadOnly Property RowId As Integer

    ''' <summary>
    ''' The topic the row belongs to, a TextCatalog.HelpTopic value.
    ''' </summary>
    Public MustOverride ReadOnly Property Topic As Integer

    ''' <summary>
    ''' Id of the thing (plan, hire, ...) the row applies to within its topic.
    ''' </summary>
    Public MustOverride ReadOnly Property TargetId As Integer

    ''' <summary>
    ''' What is checked, a TextCatalog.ContentKind value.
    ''' </summary>
    Public MustOverride ReadOnly Property Kind As Integer

    ''' <summary>
    ''' First parameter of the check.
    ''' </summary>
    Public MustOverride ReadOnly Property FirstParameter As Integer

    ''' <summary>
    ''' Second parameter of the check.
    ''' </summary>
    Public MustOverride ReadOnly Property SecondParameter As Integer

End Class
