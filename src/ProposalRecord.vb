''' <summary>
''' A town plan the player can propose (SaveManager.FindChest): CityState keeps one ProposalEntry per
''' plan it holds.
''' Data file part 23 (SaveManager.LoadChests), one record a line, 8 columns separated by ',':
''' Id,Name,Value1,Flag,Value2,Value3,Value4,Value5
''' A flag column is 1 (True) or 0. A text column may not hold ',' or ';'.
''' </summary>
Public Class ProposalRecord

    ''' <summary>
    ''' Plan id (glz), the collection key.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Plan name (gma).
    ''' </summary>
    Private nameText As String = ""
    ''' <summary>
    ''' Duration in days (gmb).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' True for a one-time plan; False plans reset after they complete (gmc).
    ''' </summary>
    Private flagCounter As Counter
    ''' <summary>
    ''' Days before a reset plan can run again (gmd).
    ''' </summary>
    Private value2Counter As Counter
    ''' <summary>
    ''' Kind, a TextCatalog.TownPlan value (gme).
    ''' </summary>
    Private value3Counter As Counter
    ''' <summary>
    ''' Target id the kind acts on (gmf).
    ''' </summary>
    Private value4Counter As Counter
    Private value5Counter As Counter

    ''' <summary>
    ''' Every field starts at 0 (text empty), so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 7 in the order above. A line with fewer columns throws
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
        flagCounter.SetValue(CInt(parts(3)))
        value2Counter.SetValue(CInt(parts(4)))
        value3Counter.SetValue(CInt(parts(5)))
        value4Counter.SetValue(CInt(parts(6)))
        value5Counter.SetValue(CInt(parts(7)))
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
    ''' <summary>
    ''' Only a stored 1 reads as True.
    ''' </summary>
    Public ReadOnly Property Flag As Boolean
        Get
            If flagCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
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
        nameText = ""
        value1Counter = New Counter(key, 0, "")
        flagCounter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
        value3Counter = New Counter(key, 0, "")
        value4Counter = New Counter(key, 0, "")
        value5Counter = New Counter(key, 0, "")
    End Sub

    ' Names the callers use (declaration order, see NOTES.md)
    Public ReadOnly Property glz As Integer
        Get
            Return Id
        End Get
    End Property
    Public ReadOnly Property gma As String
        Get
            Return Name
        End Get
    End Property
    Public ReadOnly Property gmb As Integer
        Get
            Return Value1
        End Get
    End Property
    Public ReadOnly Property gmc As Boolean
        Get
            Return Flag
        End Get
    End Property
    Public ReadOnly Property gmd As Integer
        Get
            Return Value2
        End Get
    End Property
    Public ReadOnly Property gme As Integer
        Get
            Return Value3
        End Get
    End Property
    Public ReadOnly Property gmf As Integer
        Get
            Return Value4
        End Get
    End Property
End Class
