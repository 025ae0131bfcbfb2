''' <summary>
''' An item definition (SaveManager.FindDialog): name, research, price, planting and its effects.
''' GetDialogValue10 reads SecondFlag, GetDialogValue11/12 read Value10/Value11.
''' Data file part 13 (SaveManager.LoadDialogs), one record a line, 15 columns separated by ',':
''' Id,Text,Flag,Value1,Value2,Value3,Value4,Value5,Value6,Value7,Value8,Value9,SecondFlag,Value10,Value11
''' A flag column is 1 (True) or 0. A text column may not hold ',' or ';'.
''' </summary>
Public Class CropInfo

    ''' <summary>
    ''' Item id (gjn), the collection key; the icon is i + id in three digits.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Item name (gjo).
    ''' </summary>
    Private nameText As String = ""
    ''' <summary>
    ''' True when the item can be planted in the garden (gjp).
    ''' </summary>
    Private flagCounter As Counter
    ''' <summary>
    ''' Research points needed (gjq).
    ''' </summary>
    Private value1Counter As Counter
    ''' <summary>
    ''' Price (gjr); buying costs five times this.
    ''' </summary>
    Private value2Counter As Counter
    ''' <summary>
    ''' Level (gjs): action cost, growing days 3 + 3 * level, room level needed.
    ''' </summary>
    Private value3Counter As Counter
    ''' <summary>
    ''' Fertilizer needed to plant it (gjt).
    ''' </summary>
    Private value4Counter As Counter
    ''' <summary>
    ''' Energy restored when used (gju).
    ''' </summary>
    Private value5Counter As Counter
    ''' <summary>
    ''' Max energy gained when used (gjv) ...
    ''' </summary>
    Private value6Counter As Counter
    ''' <summary>
    ''' ... up to this max energy (gjw).
    ''' </summary>
    Private value7Counter As Counter
    ''' <summary>
    ''' Ailment 1..7 it causes or cures (gjx, icon sick + n); 0 = none.
    ''' </summary>
    Private value8Counter As Counter
    ''' <summary>
    ''' Strength of that ailment (gjy).
    ''' </summary>
    Private value9Counter As Counter
    ''' <summary>
    ''' True when the item is a medicine for ailment Value8 (gjz).
    ''' </summary>
    Private secondFlagCounter As Counter
    ''' <summary>
    ''' Item that must be ready before this one is unlocked (gka); 0 = none.
    ''' </summary>
    Private value10Counter As Counter
    ''' <summary>
    ''' Number shown as "No." (gkb).
    ''' </summary>
    Private value11Counter As Counter

    ''' <summary>
    ''' Every field starts at 0 (text empty), so the default record that SaveManager's Find
    ''' methods return for an unknown id reads as zero.
    ''' </summary>
    Public Sub New()
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Columns are positional, 0 to 14 in the order above. A line with fewer columns throws
    ''' IndexOutOfRangeException, extra columns are ignored, and CInt throws on a number column
    ''' that is not numeric.
    ''' </summary>
    Public Sub Load(ByVal line As String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        idCounter.SetValue(CInt(parts(0)))
        nameText = parts(1)
        flagCounter.SetValue(CInt(parts(2)))
        value1Counter.SetValue(CInt(parts(3)))
        value2Counter.SetValue(CInt(parts(4)))
        value3Counter.SetValue(CInt(parts(5)))
        value4Counter.SetValue(CInt(parts(6)))
        value5Counter.SetValue(CInt(parts(7)))
        value6Counter.SetValue(CInt(parts(8)))
        value7Counter.SetValue(CInt(parts(9)))
        value8Counter.SetValue(CInt(parts(10)))
        value9Counter.SetValue(CInt(parts(11)))
        secondFlagCounter.SetValue(CInt(parts(12)))
        value10Counter.SetValue(CInt(parts(13)))
        value11Counter.SetValue(CInt(parts(14)))
    End Sub
    Public ReadOnly Property Id As Integer
        Get
            Return idCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Text As String
        Get
            Return nameText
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
    ''' <summary>
    ''' Only a stored 1 reads as True.
    ''' </summary>
    Public ReadOnly Property SecondFlag As Boolean
        Get
            If secondFlagCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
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

    Private Sub InitializeCounters(ByRef key As String)
        idCounter = New Counter(key, 0, "")
        nameText = ""
        flagCounter = New Counter(key, 0, "")
        value1Counter = New Counter(key, 0, "")
        value2Counter = New Counter(key, 0, "")
        value3Counter = New Counter(key, 0, "")
        value4Counter = New Counter(key, 0, "")
        value5Counter = New Counter(key, 0, "")
        value6Counter = New Counter(key, 0, "")
        value7Counter = New Counter(key, 0, "")
        value8Counter = New Counter(key, 0, "")
        value9Counter = New Counter(key, 0, "")
        secondFlagCounter = New Counter(key, 0, "")
        value10Counter = New Counter(key, 0, "")
        value11Counter = New Counter(key, 0, "")
    End Sub

    ' Names the callers use (declaration order, see NOTES.md)
    Public ReadOnly Property gjn As Integer
        Get
            Return Id
        End Get
    End Property
    Public ReadOnly Property gjo As String
        Get
            Return Text
        End Get
    End Property
    Public ReadOnly Property gjp As Boolean
        Get
            Return Flag
        End Get
    End Property
    Public ReadOnly Property gjq As Integer
        Get
            Return Value1
        End Get
    End Property
    Public ReadOnly Property gjr As Integer
        Get
            Return Value2
        End Get
    End Property
    Public ReadOnly Property gjs As Integer
        Get
            Return Value3
        End Get
    End Property
    Public ReadOnly Property gjt As Integer
        Get
            Return Value4
        End Get
    End Property
    Public ReadOnly Property gju As Integer
        Get
            Return Value5
        End Get
    End Property
    Public ReadOnly Property gjv As Integer
        Get
            Return Value6
        End Get
    End Property
    Public ReadOnly Property gjw As Integer
        Get
            Return Value7
        End Get
    End Property
    Public ReadOnly Property gjx As Integer
        Get
            Return Value8
        End Get
    End Property
    Public ReadOnly Property gjy As Integer
        Get
            Return Value9
        End Get
    End Property
    Public ReadOnly Property gjz As Boolean
        Get
            Return SecondFlag
        End Get
    End Property
    Public ReadOnly Property gka As Integer
        Get
            Return Value10
        End Get
    End Property
    Public ReadOnly Property gkb As Integer
        Get
            Return Value11
        End Get
    End Property
End Class
