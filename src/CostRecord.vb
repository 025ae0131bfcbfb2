''' <summary>
''' One reward part of a plan (CityState.GetRewardParts walks this section as PlanRewardPart).
''' Data file part 24 (SaveManager.LoadCosts), one record a line, 4 columns separated by ',':
''' Id,Value1,Value2,Value3
''' </summary>
Public Class CostRecord
    Inherits PlanRewardPart

    ''' <summary>
    ''' Record id, the collection key.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Plan id (PlanRewardPart.PlanId).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' Part index 0..3 (PlanRewardPart.PartIndex).
    ''' </summary>
    Private value2Counter As Counter
    ''' <summary>
    ''' Amount of that part (PlanRewardPart.Amount).
    ''' </summary>
    Private value3Counter As Counter

    ''' <summary>
    ''' Every field starts at 0, so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 3 in the order above. A line with fewer columns throws
    ''' IndexOutOfRangeException, extra columns are ignored, and CInt throws on a number column
    ''' that is not numeric.
    ''' </summary>
    Public Sub Load(ByVal line As String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        idCounter.SetValue(CInt(parts(0)))
        value1Counter.SetValue(CInt(parts(1)))
        value2Counter.SetValue(CInt(parts(2)))
        value3Counter.SetValue(CInt(parts(3)))
    End Sub
    Public ReadOnly Property Id As Integer
        Get
            Return idCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value1 As Integer
        Get
            Return value1Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value2 As Integer
        Get
            Return value2Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value3 As Integer
        Get
            Return value3Counter.GetValue()
        End Get
    End Property

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        value1Counter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
        value3Counter = New Counter(key, 0, "")
    End Sub

    ' The names PlanRewardPart declares (callers walk this section's collection as PlanRewardPart)
    Public Overrides ReadOnly Property PlanId As Integer
        Get
            Return Value1
        End Get
    End Property
    Public Overrides ReadOnly Property PartIndex As Integer
        Get
            Return Value2
        End Get
    End Property
    Public Overrides ReadOnly Property Amount As Integer
        Get
            Return Value3
        End Get
    End Property
End Class
