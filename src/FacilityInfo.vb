''' <summary>
''' A backyard facility kind (SaveManager.FindDoor).
''' Data file part 22 (SaveManager.LoadDoors), one record a line, 4 columns separated by ',':
''' Id,Name,Value1,Value2
''' A text column may not hold ',' or ';'.
''' </summary>
Public Class FacilityInfo

    ''' <summary>
    ''' Facility id (gjj), the collection key; it is the TextCatalog.BuildingWing kind.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Facility name (gjk).
    ''' </summary>
    Private nameText As String = ""
    ''' <summary>
    ''' Money to build it (gjl).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' Base of the upgrade cost (gjm).
    ''' </summary>
    Private value2Counter As Counter

    ''' <summary>
    ''' Every field starts at 0 (text empty), so the default record that SaveManager's Find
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
        nameText = parts(1)
        value1Counter.SetValue(CInt(parts(2)))
        value2Counter.SetValue(CInt(parts(3)))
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

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        nameText = ""
        value1Counter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
    End Sub

    ' Names the callers use (declaration order, see NOTES.md)
    Public ReadOnly Property gjj As Integer
        Get
            Return Id
        End Get
    End Property
    Public ReadOnly Property gjk As String
        Get
            Return Name
        End Get
    End Property
    Public ReadOnly Property gjl As Integer
        Get
            Return Value1
        End Get
    End Property
    Public ReadOnly Property gjm As Integer
        Get
            Return Value2
        End Get
    End Property
End Class
