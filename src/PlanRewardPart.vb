''' <summary>
''' A record of the data file's twenty-fifth section (SaveManager.LoadCosts, collection CostCollection) as
''' CityState names it: one reward part of a plan. SaveManager creates these as CostRecord, which
''' inherits PlanRewardPart and supplies the values from its Value1 to Value3.
''' </summary>
Public MustInherit Class PlanRewardPart

    ''' <summary>
    ''' Id of the plan (ProposalRecord) the part belongs to.
    ''' </summary>
    Public MustOverride ReadOnly Property PlanId As Integer

    ''' <summary>
    ''' Index of the part, 0 to 3 (GetRewardParts returns four parts).
    ''' </summary>
    Public MustOverride ReadOnly Property PartIndex As Integer

    ''' <summary>
    ''' Amount of that part.
    ''' </summary>
    Public MustOverride ReadOnly Property Amount As Integer

End Class
