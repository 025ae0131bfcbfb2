Option Explicit On

Partial Public Class ProgressRecord2
    ''' <summary>
    ''' Item row: id, name, then width, height, depth, weight and price in columns 2 to 6.
    ''' </summary>
    Private idCounter As Counter
    ''' <summary>
    ''' Not cleared by InitializeCounters, so if parts(0) fails to convert, the previous row's name
    ''' stays in place. Before the first Load it is Nothing.
    ''' </summary>
    Private nameText As String
    Private widthCounter As Counter
    Private heightCounter As Counter
    Private depthCounter As Counter
    Private weightCounter As Counter
    Private priceCounter As Counter
    Public Sub Load(line as String)
        ' The same literal is passed to every counter here and again in SummaryRecord.Load, so the
        ' two record types stay alike only if both are edited together.
        Dim key As String = "体験版　王国裏街道の宿場街"
        ' This runs before any SetValue. On the first Load the counter fields are still Nothing,
        ' so writing to them first would throw NullReferenceException.
        InitializeCounters(key)
        ' Needs at least seven columns, or it throws IndexOutOfRangeException. A comma inside the
        ' name shifts every later number by one column.
        Dim parts() As String = line.Split(","c)
        ' CInt throws InvalidCastException for a non-numeric column and OverflowException outside
        ' the Integer range. A decimal text such as "2.5" is rounded to even, giving 2.
        idCounter.SetValue(CInt(parts(0)))
        nameText = parts(1)
        ' Example: "7,Lamp,10,20,30,4,250" gives Id 7, Name "Lamp", Width 10, Height 20, Depth 30,
        ' Weight 4 and Price 250. Any columns after column 6 are ignored.
        widthCounter.SetValue(CInt(parts(2)))
        heightCounter.SetValue(CInt(parts(3)))
        depthCounter.SetValue(CInt(parts(4)))
        weightCounter.SetValue(CInt(parts(5)))
        priceCounter.SetValue(CInt(parts(6)))
    End Sub
    ''' <summary>
    ''' Reading this or any other counter-backed property before the first Load throws
    ''' NullReferenceException, because the counter fields are assigned only in InitializeCounters.
    ''' </summary>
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
    Public ReadOnly Property Width As Integer
        Get
            Return widthCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Height As Integer
        Get
            Return heightCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Depth As Integer
        Get
            Return depthCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Weight As Integer
        Get
            Return weightCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Price As Integer
        Get
            Return priceCounter.GetValue()
        End Get
    End Property

    ''' <summary>
    ''' Creates every counter afresh, so each Load starts from zero before the columns are written.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        ' The key is received ByRef, but this method only hands it on to each constructor.
        idCounter = New Counter(key, 0, "")
        widthCounter = New Counter(key, 0, "")
        heightCounter = New Counter(key, 0, "")
        depthCounter = New Counter(key, 0, "")
        weightCounter = New Counter(key, 0, "")
        priceCounter = New Counter(key, 0, "")
    End Sub
End Class

Partial Public Class SummaryRecord
    ''' <summary>
    ''' Row of eleven columns: code, title, then nine numbers in columns 2 to 10.
    ''' </summary>
    Private codeCounter As Counter
    ''' <summary>
    ''' Like nameText in ProgressRecord2, this is not reset by InitializeCounters, so a failed CInt
    ''' on parts(0) leaves the previous title in place.
    ''' </summary>
    Private titleText As String
    Private levelCounter As Counter
    Private powerCounter As Counter
    Private defenseCounter As Counter
    Private speedCounter As Counter
    Private luckCounter As Counter
    Private costCounter As Counter
    Private rangeCounter As Counter
    Private cooldownCounter As Counter
    Private durationCounter As Counter
    Public Sub Load(line as String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        ' As in ProgressRecord2, the counters must be created before any SetValue below, or the
        ' first Load fails on Nothing fields.
        InitializeCounters(key)
        ' A line with fewer than eleven columns throws IndexOutOfRangeException partway through,
        ' after the earlier counters have been set.
        Dim parts() As String = line.Split(","c)
        ' Example: "3,Bolt,5,40,10,12,2,30,6,8,15" gives Code 3 and Title "Bolt", then Level 5,
        ' Power 40, Defense 10, Speed 12, Luck 2, Cost 30, Range 6, Cooldown 8 and Duration 15 in
        ' column order.
        codeCounter.SetValue(CInt(parts(0)))
        titleText = parts(1)
        ' If a conversion fails here or below, the counters after it are left as
        ' InitializeCounters made them, while those before it already hold this row's values.
        levelCounter.SetValue(CInt(parts(2)))
        powerCounter.SetValue(CInt(parts(3)))
        defenseCounter.SetValue(CInt(parts(4)))
        speedCounter.SetValue(CInt(parts(5)))
        luckCounter.SetValue(CInt(parts(6)))
        costCounter.SetValue(CInt(parts(7)))
        rangeCounter.SetValue(CInt(parts(8)))
        cooldownCounter.SetValue(CInt(parts(9)))
        durationCounter.SetValue(CInt(parts(10)))
    End Sub
    ''' <summary>
    ''' Each getter here, as in ProgressRecord2, needs a prior Load, or it throws
    ''' NullReferenceException.
    ''' </summary>
    Public ReadOnly Property Code As Integer
        Get
            Return codeCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Title As String
        Get
            Return titleText
        End Get
    End Property
    Public ReadOnly Property Level As Integer
        Get
            Return levelCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Power As Integer
        Get
            Return powerCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Defense As Integer
        Get
            Return defenseCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Speed As Integer
        Get
            Return speedCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Luck As Integer
        Get
            Return luckCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Cost As Integer
        Get
            Return costCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Range As Integer
        Get
            Return rangeCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Cooldown As Integer
        Get
            Return cooldownCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Duration As Integer
        Get
            Return durationCounter.GetValue()
        End Get
    End Property

    ''' <summary>
    ''' Creates every counter afresh, so each Load starts from zero before the columns are written.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        ' titleText is not created here, since it is a plain string set directly from parts(1) in
        ' Load.
        codeCounter = New Counter(key, 0, "")
        levelCounter = New Counter(key, 0, "")
        powerCounter = New Counter(key, 0, "")
        defenseCounter = New Counter(key, 0, "")
        speedCounter = New Counter(key, 0, "")
        luckCounter = New Counter(key, 0, "")
        costCounter = New Counter(key, 0, "")
        rangeCounter = New Counter(key, 0, "")
        cooldownCounter = New Counter(key, 0, "")
        durationCounter = New Counter(key, 0, "")
    End Sub
End Class
