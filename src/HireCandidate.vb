''' <summary>
''' A record of the data file's last section (SaveManager.LoadRanks, collection RankCollection) as CityState
''' names it: a hire. SaveManager creates these as RankRecord, which inherits HireCandidate and
''' supplies the value from its Id.
''' </summary>
Public MustInherit Class HireCandidate

    ''' <summary>
    ''' Id of the hire; CityState.GetAvailableHires also uses it as the milestone id and as the id
    ''' of its 雇用取得 requirements.
    ''' </summary>
    Public MustOverride ReadOnly Property HireId As Integer

End Class
