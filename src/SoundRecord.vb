''' <summary>
''' One requirement row (CityState.AreRequirementsMet walks this section as RequirementRow):
''' for a topic and an id, a ContentKind check with two parameters.
''' Data file part 19 (SaveManager.LoadSounds), one record a line, 6 columns separated by ',':
''' Id,Value1,Value2,Value3,Value4,Value5
''' </summary>
Public Class SoundRecord
    Inherits RequirementRow

    ''' <summary>
    ''' Record id, the collection key (RequirementRow.RowId).
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' TextCatalog.HelpTopic the row belongs to (RequirementRow.Topic).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' Id the row applies to (RequirementRow.TargetId).
    ''' </summary>
    Private value2Counter As Counter
    ''' <summary>
    ''' TextCatalog.ContentKind checked (RequirementRow.Kind).
    ''' </summary>
    Private value3Counter As Counter
    ''' <summary>
    ''' First parameter of the check (RequirementRow.FirstParameter).
    ''' </summary>
    Private value4Counter As Counter
    ''' <summary>
    ''' Second parameter of the check (RequirementRow.SecondParameter).
    ''' </summary>
    Private value5Counter As Counter

    ''' <summary>
    ''' Every field starts at 0, so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 5 in the order above. A line with fewer columns throws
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
        value4Counter.SetValue(CInt(parts(4)))
        value5Counter.SetValue(CInt(parts(5)))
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
    Public ReadOnly Property Value4 As Integer
        Get
            Return value4Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value5 As Integer
        Get
            Return value5Counter.GetValue()
        End Get
    End Property

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        value1Counter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
        value3Counter = New Counter(key, 0, "")
        value4Counter = New Counter(key, 0, "")
        value5Counter = New Counter(key, 0, "")
    End Sub

    ' The names RequirementRow declares (callers walk this section's collection as RequirementRow)
    Public Overrides ReadOnly Property RowId As Integer
        Get
            Return Id
        End Get
    End Property
    Public Overrides ReadOnly Property Topic As Integer
        Get
            Return Value1
        End Get
    End Property
    Public Overrides ReadOnly Property TargetId As Integer
        Get
            Return Value2
        End Get
    End Property
    Public Overrides ReadOnly Property Kind As Integer
        Get
            Return Value3
        End Get
    End Property
    Public Overrides ReadOnly Property FirstParameter As Integer
        Get
            Return Value4
        End Get
    End Property
    Public Overrides ReadOnly Property SecondParameter As Integer
        Get
            Return Value5
        End Get
    End Property
End Class
