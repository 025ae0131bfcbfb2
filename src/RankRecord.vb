''' <summary>
''' A hire (CityState.GetAvailableHires walks this section as HireCandidate).
''' Data file part 25 (SaveManager.LoadRanks), one record a line, 2 columns separated by ',':
''' Id,Name
''' A text column may not hold ',' or ';'.
''' </summary>
Public Class RankRecord
    Inherits HireCandidate

    ''' <summary>
    ''' Hire id (HireCandidate.HireId), the collection key; also its milestone and requirement id.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Name.
    ''' </summary>
    Private nameText As String = ""

    ''' <summary>
    ''' Every field starts at 0 (text empty), so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 1 in the order above. A line with fewer columns throws
    ''' IndexOutOfRangeException, extra columns are ignored, and CInt throws on a number column
    ''' that is not numeric.
    ''' </summary>
    Public Sub Load(ByVal line As String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        idCounter.SetValue(CInt(parts(0)))
        nameText = parts(1)
    End Sub
    Public ReadOnly Property Id As Integer
        Get
            Return idCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return nameText
        End Get
    End Property

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        nameText = ""
    End Sub

    ' The names HireCandidate declares (callers walk this section's collection as HireCandidate)
    Public Overrides ReadOnly Property HireId As Integer
        Get
            Return Id
        End Get
    End Property
End Class
