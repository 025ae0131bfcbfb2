''' <summary>
''' A dish (SaveManager.FindScene, GetDish): what it earns and costs, its appeal per season and what
''' unlocks it.
''' Data file part 16 (SaveManager.LoadScenes), one record a line, 16 columns separated by ',':
''' Id,Name,Value1,Value2,Value3,Value4,Value5,Value6,Value7,Value8,Value9,Value10,Value11,Value12,Value13,Value14
''' A text column may not hold ',' or ';'.
''' </summary>
Public Class DishData

    ''' <summary>
    ''' Dish id (giq), the collection key; the icon is c + id in three digits.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Dish name (gir).
    ''' </summary>
    Private nameText As String = ""
    ''' <summary>
    ''' Coin: revenue per dish served (gis, Coin).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' Pay: cost of the dish (git, Price).
    ''' </summary>
    Private value2Counter As Counter
    ''' <summary>
    ''' Ability: demand it adds (giu, Ability).
    ''' </summary>
    Private value3Counter As Counter
    Private value4Counter As Counter
    Private value5Counter As Counter
    ''' <summary>
    ''' Spring popularity (gix, Season1).
    ''' </summary>
    Private value6Counter As Counter
    ''' <summary>
    ''' Summer popularity (giy, Season2).
    ''' </summary>
    Private value7Counter As Counter
    ''' <summary>
    ''' Autumn popularity (giz, Season3).
    ''' </summary>
    Private value8Counter As Counter
    ''' <summary>
    ''' Winter popularity (gja, Season4).
    ''' </summary>
    Private value9Counter As Counter
    ''' <summary>
    ''' Dish whose recipe stock must reach 100 first (gjb); 0 = none.
    ''' </summary>
    Private value10Counter As Counter
    ''' <summary>
    ''' Town development that must exist first (gjc, Progress.dum); 0 = none.
    ''' </summary>
    Private value11Counter As Counter
    ''' <summary>
    ''' Amount taken from a guest's score when served (gjd).
    ''' </summary>
    Private value12Counter As Counter
    ''' <summary>
    ''' A second town development needed (gje); 0 = none.
    ''' </summary>
    Private value13Counter As Counter
    ''' <summary>
    ''' Number shown as "No." (gjf).
    ''' </summary>
    Private value14Counter As Counter

    ''' <summary>
    ''' Every field starts at 0 (text empty), so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 15 in the order above. A line with fewer columns throws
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
        value3Counter.SetValue(CInt(parts(4)))
        value4Counter.SetValue(CInt(parts(5)))
        value5Counter.SetValue(CInt(parts(6)))
        value6Counter.SetValue(CInt(parts(7)))
        value7Counter.SetValue(CInt(parts(8)))
        value8Counter.SetValue(CInt(parts(9)))
        value9Counter.SetValue(CInt(parts(10)))
        value10Counter.SetValue(CInt(parts(11)))
        value11Counter.SetValue(CInt(parts(12)))
        value12Counter.SetValue(CInt(parts(13)))
        value13Counter.SetValue(CInt(parts(14)))
        value14Counter.SetValue(CInt(parts(15)))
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
    Public ReadOnly Property Value6 As Integer
        Get
            Return value6Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value7 As Integer
        Get
            Return value7Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value8 As Integer
        Get
            Return value8Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value9 As Integer
        Get
            Return value9Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value10 As Integer
        Get
            Return value10Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value11 As Integer
        Get
            Return value11Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value12 As Integer
        Get
            Return value12Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value13 As Integer
        Get
            Return value13Counter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Value14 As Integer
        Get
            Return value14Counter.GetValue()
        End Get
    End Property

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        nameText = ""
        value1Counter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
        value3Counter = New Counter(key, 0, "")
        value4Counter = New Counter(key, 0, "")
        value5Counter = New Counter(key, 0, "")
        value6Counter = New Counter(key, 0, "")
        value7Counter = New Counter(key, 0, "")
        value8Counter = New Counter(key, 0, "")
        value9Counter = New Counter(key, 0, "")
        value10Counter = New Counter(key, 0, "")
        value11Counter = New Counter(key, 0, "")
        value12Counter = New Counter(key, 0, "")
        value13Counter = New Counter(key, 0, "")
        value14Counter = New Counter(key, 0, "")
    End Sub

    ' Names the callers use (declaration order, see NOTES.md)
    Public ReadOnly Property giq As Integer
        Get
            Return Id
        End Get
    End Property
    Public ReadOnly Property gir As String
        Get
            Return Name
        End Get
    End Property
    Public ReadOnly Property gis As Integer
        Get
            Return Value1
        End Get
    End Property
    Public ReadOnly Property git As Integer
        Get
            Return Value2
        End Get
    End Property
    Public ReadOnly Property giu As Integer
        Get
            Return Value3
        End Get
    End Property
    Public ReadOnly Property gix As Integer
        Get
            Return Value6
        End Get
    End Property
    Public ReadOnly Property giy As Integer
        Get
            Return Value7
        End Get
    End Property
    Public ReadOnly Property giz As Integer
        Get
            Return Value8
        End Get
    End Property
    Public ReadOnly Property gja As Integer
        Get
            Return Value9
        End Get
    End Property
    Public ReadOnly Property gjb As Integer
        Get
            Return Value10
        End Get
    End Property
    Public ReadOnly Property gjc As Integer
        Get
            Return Value11
        End Get
    End Property
    Public ReadOnly Property gjd As Integer
        Get
            Return Value12
        End Get
    End Property
    Public ReadOnly Property gje As Integer
        Get
            Return Value13
        End Get
    End Property
    Public ReadOnly Property gjf As Integer
        Get
            Return Value14
        End Get
    End Property
    Public ReadOnly Property Coin As Integer
        Get
            Return Value1
        End Get
    End Property
    Public ReadOnly Property Price As Integer
        Get
            Return Value2
        End Get
    End Property
    Public ReadOnly Property Ability As Integer
        Get
            Return Value3
        End Get
    End Property
    Public ReadOnly Property Season1 As Integer
        Get
            Return Value6
        End Get
    End Property
    Public ReadOnly Property Season2 As Integer
        Get
            Return Value7
        End Get
    End Property
    Public ReadOnly Property Season3 As Integer
        Get
            Return Value8
        End Get
    End Property
    Public ReadOnly Property Season4 As Integer
        Get
            Return Value9
        End Get
    End Property
End Class
