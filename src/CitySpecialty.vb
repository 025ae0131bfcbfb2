''' <summary>
''' A record of the data file's third section (SaveManager.LoadSkills, collection SkillCollection) as CityState
''' and TownPanel name it: a city's speciality ingredient. SaveManager creates these as SkillRecord,
''' which inherits CitySpecialty and supplies the three values from its Value1 to Value3.
''' </summary>
Public MustInherit Class CitySpecialty

    ''' <summary>
    ''' Id of the city (friend) the speciality belongs to.
    ''' </summary>
    Public MustOverride ReadOnly Property CityId As Integer

    ''' <summary>
    ''' Slot of the speciality within its city, from 1 (TownPanel draws slot n on row n).
    ''' </summary>
    Public MustOverride ReadOnly Property Slot As Integer

    ''' <summary>
    ''' The ingredient, a TextCatalog.Ingredient value.
    ''' </summary>
    Public MustOverride ReadOnly Property Ingredient As Integer

End Class
