' Keeps groups of integer fields, each in its own Counter object instead of a plain Integer; flags
' are counters that hold 1 or 0. StatusRecord, TitledCounter, LabelledCounter, TripleCounter and
' TaggedRecord are read-only records. Their Load fills them from one comma-separated line after
' rebuilding their counters with a fixed literal key. PlayerProfile, InventorySlots,
' ExtendedInventory and CounterSet2 take the key from the caller. They write their counters as a
' semicolon-joined string with Serialize and rebuild from that string through a second constructor
' that reads fields in the same order. Each class builds its counters in InitializeCounters before
' any value is set or read.
Option Explicit On

Partial Public Class StatusRecord
    ''' <summary>
    ''' The five counters map one to one onto the five columns of a Load line, in declaration order.
    ''' </summary>
    Private firstCounter As Counter
    Private secondCounter As Counter
    Private thirdCounter As Counter
    Private fourthCounter As Counter
    Private enabledCounter As Counter
    ''' <summary>
    ''' The line needs at least five comma-separated columns, because fewer makes parts(n) throw
    ''' IndexOutOfRangeException; extra columns are ignored. For example, "3,7,0,12,1" gives
    ''' FirstValue 3, SecondValue 7, ThirdValue 0, FourthValue 12 and IsEnabled True.
    ''' </summary>
    Public Sub Load(line as String)
        ' The same literal key appears in every Load in this file and is only handed on to the
        ' Counter constructors.
        Dim key As String = "体験版　王国裏街道の宿場街"
        ' The counters are rebuilt before parsing, so a second Load on the same object puts new
        ' Counter objects in place of the earlier ones.
        InitializeCounters(key)
        ' Split keeps empty columns, so "1,,3" yields an empty second element, and CInt throws
        ' InvalidCastException on empty text.
        Dim parts() As String = line.Split(","c)
        ' CInt rounds text with a fraction to the nearest integer, sending halves to the even
        ' neighbour, so "2.5" stores 2 and "3.5" stores 4.
        firstCounter.SetValue(CInt(parts(0)))
        secondCounter.SetValue(CInt(parts(1)))
        thirdCounter.SetValue(CInt(parts(2)))
        fourthCounter.SetValue(CInt(parts(3)))
        ' The fifth column is the flag, and IsEnabled treats only an exact 1 as set.
        enabledCounter.SetValue(CInt(parts(4)))
    End Sub
    Public ReadOnly Property FirstValue As Integer
        Get
            Return firstCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property SecondValue As Integer
        Get
            Return secondCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property ThirdValue As Integer
        Get
            Return thirdCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property FourthValue As Integer
        Get
            Return fourthCounter.GetValue()
        End Get
    End Property
    ''' <summary>
    ''' Any stored value other than 1, including 2 or -1, reads as False.
    ''' </summary>
    Public ReadOnly Property IsEnabled As Boolean
        Get
            If enabledCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates every counter afresh, so each Load starts from zero before the columns are written.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        ' All five counters get the same key, 0 and empty-string arguments; key is passed ByRef,
        ' but this method does not reassign it.
        firstCounter = New Counter(key, 0, "")
        secondCounter = New Counter(key, 0, "")
        thirdCounter = New Counter(key, 0, "")
        fourthCounter = New Counter(key, 0, "")
        enabledCounter = New Counter(key, 0, "")
    End Sub
End Class

''' <summary>
''' Parses "count,label" lines: the first column becomes Count through a counter and the second is
''' kept as raw text.
''' </summary>
Public Class TitledCounter
    Private countValue As Counter
    Private labelText As String
    ''' <summary>
    ''' Needs at least two columns. The split happens at every comma, so "4,Inn, East" stores Count
    ''' 4 and Label "Inn". Spaces after the comma are kept, so "4, Inn" gives " Inn".
    ''' </summary>
    Public Sub Load(line as String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        countValue.SetValue(CInt(parts(0)))
        ' The text column goes into a plain String field rather than a counter.
        labelText = parts(1)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return countValue.GetValue()
        End Get
    End Property
    Public ReadOnly Property Label As String
        Get
            Return labelText
        End Get
    End Property

    ''' <summary>
    ''' Only the numeric column has a counter; labelText is replaced by Load rather than reset here.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        countValue = New Counter(key, 0, "")
    End Sub
End Class

''' <summary>
''' Same layout and parsing as TitledCounter, with the text column exposed as Title instead of
''' Label.
''' </summary>
Public Class LabelledCounter
    Private countValue As Counter
    Private titleText As String
    ''' <summary>
    ''' Needs two comma-separated columns. The first must convert with CInt, and the second is taken
    ''' as is up to the next comma.
    ''' </summary>
    Public Sub Load(line as String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        countValue.SetValue(CInt(parts(0)))
        titleText = parts(1)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return countValue.GetValue()
        End Get
    End Property
    Public ReadOnly Property Title As String
        Get
            Return titleText
        End Get
    End Property

    ''' <summary>
    ''' Builds the single counter that Load then sets from the first column.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        countValue = New Counter(key, 0, "")
    End Sub
End Class

Partial Public Class TripleCounter
    ''' <summary>
    ''' Three counters filled from the first three comma columns, in order.
    ''' </summary>
    Private firstCounter As Counter
    Private secondCounter As Counter
    Private thirdCounter As Counter
    ''' <summary>
    ''' Needs at least three columns; "10,20,30" gives First 10, Second 20 and Third 30, and any
    ''' fourth column is ignored.
    ''' </summary>
    Public Sub Load(line as String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        firstCounter.SetValue(CInt(parts(0)))
        secondCounter.SetValue(CInt(parts(1)))
        thirdCounter.SetValue(CInt(parts(2)))
    End Sub
    Public ReadOnly Property First As Integer
        Get
            Return firstCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Second As Integer
        Get
            Return secondCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Third As Integer
        Get
            Return thirdCounter.GetValue()
        End Get
    End Property

    ''' <summary>
    ''' Creates every counter afresh, so each Load starts from zero before the columns are written.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        firstCounter = New Counter(key, 0, "")
        secondCounter = New Counter(key, 0, "")
        thirdCounter = New Counter(key, 0, "")
    End Sub
End Class

Partial Public Class TaggedRecord
    ''' <summary>
    ''' The column order is number, text, flag, so the text column sits between the two counter
    ''' columns in the line.
    ''' </summary>
    Private firstCounter As Counter
    Private labelText As String
    Private activeCounter As Counter
    ''' <summary>
    ''' A line such as "8,North gate,1" gives First 8, Label "North gate" and IsActive True; a flag
    ''' column of 0 or 2 gives False.
    ''' </summary>
    Public Sub Load(line as String)
        Dim key As String = "体験版　王国裏街道の宿場街"
        InitializeCounters(key)
        Dim parts() As String = line.Split(","c)
        firstCounter.SetValue(CInt(parts(0)))
        labelText = parts(1)
        activeCounter.SetValue(CInt(parts(2)))
    End Sub
    Public ReadOnly Property First As Integer
        Get
            Return firstCounter.GetValue()
        End Get
    End Property
    Public ReadOnly Property Label As String
        Get
            Return labelText
        End Get
    End Property
    Public ReadOnly Property IsActive As Boolean
        Get
            If activeCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates every counter afresh, so each Load starts from zero before the columns are written.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        ' labelText has no counter, so only the two numeric columns get fresh counters here.
        firstCounter = New Counter(key, 0, "")
        activeCounter = New Counter(key, 0, "")
    End Sub

    ' Names the callers use (declaration order, see NOTES.md)
    Public ReadOnly Property ggx As Boolean
        Get
            ' Delegates to IsActive, so the two properties always return the same value.
            Return IsActive
        End Get
    End Property
End Class

''' <summary>
''' Ten counters, each behind one property; this declaration order is also the field order used by
''' Serialize and by the parsing constructor.
''' </summary>
Public Class PlayerProfile

    Private levelCounter As Counter
    Private experienceCounter As Counter
    Private healthCounter As Counter
    Private manaCounter As Counter
    Private staminaCounter As Counter
    Private visibleCounter As Counter
    Private goldCounter As Counter
    Private memberCounter As Counter
    Private rankCounter As Counter
    Private scoreCounter As Counter

    Public Property Level As Integer
        Get
            Return levelCounter.GetValue()
        End Get
        Set(value As Integer)
            levelCounter.SetValue(value)
        End Set
    End Property

    Public Property Experience As Integer
        Get
            Return experienceCounter.GetValue()
        End Get
        Set(value As Integer)
            experienceCounter.SetValue(value)
        End Set
    End Property

    Public Property Health As Integer
        Get
            Return healthCounter.GetValue()
        End Get
        Set(value As Integer)
            healthCounter.SetValue(value)
        End Set
    End Property

    Public Property Mana As Integer
        Get
            Return manaCounter.GetValue()
        End Get
        Set(value As Integer)
            manaCounter.SetValue(value)
        End Set
    End Property

    Public Property Stamina As Integer
        Get
            Return staminaCounter.GetValue()
        End Get
        Set(value As Integer)
            staminaCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter counts only 1 as True, and the setter writes exactly 1 or 0. A value set through
    ''' this property round-trips unchanged, while a parsed 2 reads False but still serializes as 2.
    ''' </summary>
    Public Property IsVisible As Boolean
        Get
            If visibleCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                visibleCounter.SetValue(1)
            Else : visibleCounter.SetValue(0)
            End If
        End Set
    End Property

    Public Property Gold As Integer
        Get
            Return goldCounter.GetValue()
        End Get
        Set(value As Integer)
            goldCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Same 1-or-0 rule as IsVisible, applied to memberCounter.
    ''' </summary>
    Public Property IsMember As Boolean
        Get
            If memberCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                memberCounter.SetValue(1)
            Else : memberCounter.SetValue(0)
            End If
        End Set
    End Property

    Public Property Rank As Integer
        Get
            Return rankCounter.GetValue()
        End Get
        Set(value As Integer)
            rankCounter.SetValue(value)
        End Set
    End Property

    Public Property Score As Integer
        Get
            Return scoreCounter.GetValue()
        End Get
        Set(value As Integer)
            scoreCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Both constructors call this first, so every property has a counter before it is used.
    ''' </summary>
    Private Sub InitializeCounters(ByRef key As String)
        levelCounter = New Counter(key, 0, "")
        experienceCounter = New Counter(key, 0, "")
        healthCounter = New Counter(key, 0, "")
        manaCounter = New Counter(key, 0, "")
        staminaCounter = New Counter(key, 0, "")
        visibleCounter = New Counter(key, 0, "")
        goldCounter = New Counter(key, 0, "")
        memberCounter = New Counter(key, 0, "")
        rankCounter = New Counter(key, 0, "")
        scoreCounter = New Counter(key, 0, "")
    End Sub

    ''' <summary>
    ''' Builds a profile from the caller's key alone, leaving each counter as InitializeCounters
    ''' created it.
    ''' </summary>
    Public Sub New(ByRef key As String)
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Joins the ten counter values with semicolons in declaration order, each Integer turned into
    ''' its decimal text by the implicit String conversion of the array. Level 5 and Experience 120
    ''' with all else 0 gives "5;120;0;0;0;0;0;0;0;0".
    ''' </summary>
    Public Function Serialize() As String

        Dim result As String = Join(New String() { _
            levelCounter.GetValue(), _
            experienceCounter.GetValue(), _
            healthCounter.GetValue(), _
            manaCounter.GetValue(), _
            staminaCounter.GetValue(), _
            visibleCounter.GetValue(), _
            goldCounter.GetValue(), _
            memberCounter.GetValue(), _
            rankCounter.GetValue(), _
            scoreCounter.GetValue() _
            }, ";")

        Return result
    End Function


    ''' <summary>
    ''' Reverses Serialize by position. Each field has its own UBound guard, so a shorter string
    ''' fills only the leading fields and leaves the rest as built. "5;120;30" sets Level,
    ''' Experience and Health only, and fields past the tenth are ignored.
    ''' </summary>
    Public Sub New(ByRef key As String, data As String)
        InitializeCounters(key)

        ' Each present field must be text that CInt accepts.
        Dim parts() As String = data.Split(";"c)

        ' UBound gives the last index, so ">= 0" means at least one field is present and ">= 9"
        ' means all ten are.
        If UBound(parts) >= 0 Then
            levelCounter.SetValue(CInt(parts(0)))
        End If

        If UBound(parts) >= 1 Then
            experienceCounter.SetValue(CInt(parts(1)))
        End If

        If UBound(parts) >= 2 Then
            healthCounter.SetValue(CInt(parts(2)))
        End If

        If UBound(parts) >= 3 Then
            manaCounter.SetValue(CInt(parts(3)))
        End If

        If UBound(parts) >= 4 Then
            staminaCounter.SetValue(CInt(parts(4)))
        End If

        If UBound(parts) >= 5 Then
            ' The visibility field is written straight to the counter, bypassing the IsVisible
            ' setter, so any integer is stored as given.
            visibleCounter.SetValue(CInt(parts(5)))
        End If

        If UBound(parts) >= 6 Then
            goldCounter.SetValue(CInt(parts(6)))
        End If

        If UBound(parts) >= 7 Then
            memberCounter.SetValue(CInt(parts(7)))
        End If

        If UBound(parts) >= 8 Then
            rankCounter.SetValue(CInt(parts(8)))
        End If

        If UBound(parts) >= 9 Then
            scoreCounter.SetValue(CInt(parts(9)))
        End If

    End Sub

End Class

''' <summary>
''' Three named counters plus five indexed slot counters, written by Serialize and parsed back in
''' one fixed order.
''' </summary>
Public Class InventorySlots
    '----ステータス
    Private firstCounter As Counter
    Private unlockedCounter As Counter
    Private thirdCounter As Counter
    ''' <summary>
    ''' The bound 4 declares indexes 0 to 4, five slots, matching the "index &lt; 5" guards below.
    ''' </summary>
    Private slotCounters(4) As Counter

    Public Property First As Integer
        Get
            Return firstCounter.GetValue()
        End Get
        Set(value As Integer)
            firstCounter.SetValue(value)
        End Set
    End Property

    Public Property IsUnlocked As Boolean
        Get
            If unlockedCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                unlockedCounter.SetValue(1)
            Else : unlockedCounter.SetValue(0)
            End If
        End Set
    End Property

    Public Property Third As Integer
        Get
            Return thirdCounter.GetValue()
        End Get
        Set(value As Integer)
            thirdCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Indexes of 5 or more never reach the array: the getter returns 0 and the setter does
    ''' nothing, so reading inv(7) gives 0 and inv(7) = 9 is dropped.
    ''' </summary>
    Default Public Property Item(index As Integer) As Integer
        Get
            Dim result = 0
            ' Without this guard, index 5 would be past the last element of slotCounters.
            If index < 5 Then result = slotCounters(index).GetValue()
            Return result
        End Get
        Set(value As Integer)
            If index < 5 Then
                slotCounters(index).SetValue(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds to a slot; ignored for an index of 5 or above, the same as Item.
    ''' </summary>
    Public Sub eok(index As Integer, value As Integer)
        If index < 5 Then
            slotCounters(index).Add(value)
        End If
    End Sub

    ''' <summary>
    ''' Subtracts pt from one slot through Counter.Subtract, ignoring an index of 5 or more just as
    ''' Item and eok do.
    ''' </summary>
    Public Sub SubtractFromSlot(index As Integer, pt As Integer)
        If index < 5 Then
            slotCounters(index).Subtract(pt)
        End If
    End Sub

    ''' <summary>
    ''' Copies the five slot values into a new Integer array, so changing the returned array does
    ''' not change the counters.
    ''' </summary>
    Public Function GetSlotValues() As Integer()
        ' Count on an array resolves to the LINQ extension, which returns the element count, 5
        ' here, so New Integer(4) gives indexes 0 to 4.
        Dim values() As Integer = New Integer(slotCounters.Count - 1) {}
        For i = 0 To slotCounters.Count - 1
            values(i) = slotCounters(i).GetValue()
        Next
        Return values
    End Function


    Private Sub InitializeCounters(ByRef key As String)
        firstCounter = New Counter(key, 0, "")
        unlockedCounter = New Counter(key, 0, "")
        thirdCounter = New Counter(key, 0, "")
        slotCounters(0) = New Counter(key, 0, "")
        slotCounters(1) = New Counter(key, 0, "")
        slotCounters(2) = New Counter(key, 0, "")
        slotCounters(3) = New Counter(key, 0, "")
        slotCounters(4) = New Counter(key, 0, "")
    End Sub

    Public Sub New(ByRef key As String)
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Eight fields, in this order: First, the unlocked flag, Third, then slots 0 to 4. With only
    ''' slot 2 set to 6 and all else 0, the result is "0;0;0;0;0;6;0;0".
    ''' </summary>
    Public Function Serialize() As String
        Dim result As String = Join(New String() { _
        firstCounter.GetValue(), _
        unlockedCounter.GetValue(), _
        thirdCounter.GetValue(), _
        slotCounters(0).GetValue(), _
        slotCounters(1).GetValue(), _
        slotCounters(2).GetValue(), _
        slotCounters(3).GetValue(), _
        slotCounters(4).GetValue() _
        }, ";")
        Return result
    End Function

    ''' <summary>
    ''' Reads the fields in Serialize's order; slot values start at field index 3, so parts(3) fills
    ''' slotCounters(0).
    ''' </summary>
    Public Sub New(ByRef key As String, data As String)
        InitializeCounters(key)
        Dim parts() As String = data.Split(";"c)

        If UBound(parts) >= 0 Then
            firstCounter.SetValue(CInt(parts(0)))
        End If

        If UBound(parts) >= 1 Then
            unlockedCounter.SetValue(CInt(parts(1)))
        End If

        If UBound(parts) >= 2 Then
            thirdCounter.SetValue(CInt(parts(2)))
        End If

        If UBound(parts) >= 3 Then
            slotCounters(0).SetValue(CInt(parts(3)))
        End If

        If UBound(parts) >= 4 Then
            slotCounters(1).SetValue(CInt(parts(4)))
        End If

        If UBound(parts) >= 5 Then
            slotCounters(2).SetValue(CInt(parts(5)))
        End If

        If UBound(parts) >= 6 Then
            slotCounters(3).SetValue(CInt(parts(6)))
        End If

        If UBound(parts) >= 7 Then
            slotCounters(4).SetValue(CInt(parts(7)))
        End If

    End Sub

End Class

''' <summary>
''' Two separate banks of five counters: slotCounters behind the default Item property, and
''' extraCounters behind ReadSlot, WriteSlot, AddToSlot and SubtractFromSlot.
''' </summary>
Public Class ExtendedInventory

    '----ステータス
    Private firstCounter As Counter
    Private slotCounters(4) As Counter
    Private unlockedCounter As Counter
    Private hiddenCounter As Counter
    Private extraCounters(4) As Counter
    Private disabledCounter As Counter

    Public Property First As Integer
        Get
            Return firstCounter.GetValue()
        End Get
        Set(value As Integer)
            firstCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Acts on slotCounters only; an index of 5 or more reads 0 and writes are dropped.
    ''' </summary>
    Default Public Property Item(index As Integer) As Integer
        Get
            Dim result = 0
            If index < 5 Then result = slotCounters(index).GetValue()
            Return result
        End Get
        Set(value As Integer)
            If index < 5 Then
                slotCounters(index).SetValue(value)
            End If
        End Set
    End Property

    Public Function GetSlotValues() As Integer()
        Dim values() As Integer = New Integer(slotCounters.Count - 1) {}
        For i = 0 To slotCounters.Count - 1
            values(i) = slotCounters(i).GetValue()
        Next
        Return values
    End Function

    Public Property IsUnlocked As Boolean
        Get
            If unlockedCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                unlockedCounter.SetValue(1)
            Else : unlockedCounter.SetValue(0)
            End If
        End Set
    End Property

    Public Property IsHidden As Boolean
        Get
            If hiddenCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                hiddenCounter.SetValue(1)
            Else : hiddenCounter.SetValue(0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads extraCounters, not the slots behind Item, so inv(0) and ReadSlot(0) are different
    ''' values.
    ''' </summary>
    Public Function ReadSlot(index As Integer) As Integer
        Dim result = 0
        If index < 5 Then result = extraCounters(index).GetValue()
        Return result
    End Function

    Public Sub WriteSlot(index As Integer, value As Integer)
        If index < 5 Then
            extraCounters(index).SetValue(value)
        End If
    End Sub

    ''' <summary>
    ''' Unlike InventorySlots, the add and subtract helpers here change extraCounters, not the slots
    ''' that Item reads.
    ''' </summary>
    Public Sub AddToSlot(index As Integer, value As Integer)
        If index < 5 Then
            extraCounters(index).Add(value)
        End If
    End Sub

    Public Sub SubtractFromSlot(index As Integer, pt As Integer)
        If index < 5 Then
            extraCounters(index).Subtract(pt)
        End If
    End Sub

    ''' <summary>
    ''' The same copy as GetSlotValues, taken over extraCounters.
    ''' </summary>
    Public Function GetExtraValues() As Integer()
        Dim values() As Integer = New Integer(extraCounters.Count - 1) {}
        For i = 0 To extraCounters.Count - 1
            values(i) = extraCounters(i).GetValue()
        Next
        Return values
    End Function


    Public Property IsDisabled As Boolean
        Get
            If disabledCounter.GetValue() = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                disabledCounter.SetValue(1)
            Else : disabledCounter.SetValue(0)
            End If
        End Set
    End Property

    Private Sub InitializeCounters(ByRef key As String)
        firstCounter = New Counter(key, 0, "")
        slotCounters(0) = New Counter(key, 0, "")
        slotCounters(1) = New Counter(key, 0, "")
        slotCounters(2) = New Counter(key, 0, "")
        slotCounters(3) = New Counter(key, 0, "")
        slotCounters(4) = New Counter(key, 0, "")
        unlockedCounter = New Counter(key, 0, "")
        hiddenCounter = New Counter(key, 0, "")
        extraCounters(0) = New Counter(key, 0, "")
        extraCounters(1) = New Counter(key, 0, "")
        extraCounters(2) = New Counter(key, 0, "")
        extraCounters(3) = New Counter(key, 0, "")
        extraCounters(4) = New Counter(key, 0, "")
        disabledCounter = New Counter(key, 0, "")
    End Sub

    Public Sub New(ByRef key As String)
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Fourteen fields, in this order: First, slots 0 to 4, the unlocked flag, the hidden flag,
    ''' extras 0 to 4, and the disabled flag. InventorySlots puts its flag right after First, so the
    ''' two strings are not interchangeable.
    ''' </summary>
    Public Function Serialize() As String
        Dim result As String = Join(New String() { _
        firstCounter.GetValue(), _
        slotCounters(0).GetValue(), _
        slotCounters(1).GetValue(), _
        slotCounters(2).GetValue(), _
        slotCounters(3).GetValue(), _
        slotCounters(4).GetValue(), _
        unlockedCounter.GetValue(), _
        hiddenCounter.GetValue(), _
        extraCounters(0).GetValue(), _
        extraCounters(1).GetValue(), _
        extraCounters(2).GetValue(), _
        extraCounters(3).GetValue(), _
        extraCounters(4).GetValue(), _
        disabledCounter.GetValue() _
        }, ";")
        Return result
    End Function

    ''' <summary>
    ''' Parses the fields in Serialize's order. A nine-field string fills First, the five slots,
    ''' both flags and extraCounters(0), and leaves the remaining counters as built.
    ''' </summary>
    Public Sub New(ByRef key As String, data As String)
        InitializeCounters(key)

        Dim parts() As String = data.Split(";"c)

        If UBound(parts) >= 0 Then
            firstCounter.SetValue(CInt(parts(0)))
        End If

        If UBound(parts) >= 1 Then
            slotCounters(0).SetValue(CInt(parts(1)))
        End If

        If UBound(parts) >= 2 Then
            slotCounters(1).SetValue(CInt(parts(2)))
        End If

        If UBound(parts) >= 3 Then
            slotCounters(2).SetValue(CInt(parts(3)))
        End If

        If UBound(parts) >= 4 Then
            slotCounters(3).SetValue(CInt(parts(4)))
        End If

        If UBound(parts) >= 5 Then
            slotCounters(4).SetValue(CInt(parts(5)))
        End If

        If UBound(parts) >= 6 Then
            unlockedCounter.SetValue(CInt(parts(6)))
        End If

        If UBound(parts) >= 7 Then
            hiddenCounter.SetValue(CInt(parts(7)))
        End If

        If UBound(parts) >= 8 Then
            extraCounters(0).SetValue(CInt(parts(8)))
        End If

        If UBound(parts) >= 9 Then
            extraCounters(1).SetValue(CInt(parts(9)))
        End If

        If UBound(parts) >= 10 Then
            extraCounters(2).SetValue(CInt(parts(10)))
        End If

        If UBound(parts) >= 11 Then
            extraCounters(3).SetValue(CInt(parts(11)))
        End If

        If UBound(parts) >= 12 Then
            extraCounters(4).SetValue(CInt(parts(12)))
        End If

        If UBound(parts) >= 13 Then
            disabledCounter.SetValue(CInt(parts(13)))
        End If
    End Sub
End Class

''' <summary>
''' Six counters. Second through Sixth also have Add and Subtract helpers that change the counter in
''' place, while First can only be set.
''' </summary>
Public Class CounterSet2
    Private firstCounter As Counter
    Private secondCounter As Counter
    Private thirdCounter As Counter
    Private fourthCounter As Counter
    Private fifthCounter As Counter
    Private sixthCounter As Counter

    Public Property First As Integer
        Get
            Return firstCounter.GetValue()
        End Get
        Set(value As Integer)
            firstCounter.SetValue(value)
        End Set
    End Property

    Public Property Second As Integer
        Get
            Return secondCounter.GetValue()
        End Get
        Set(value As Integer)
            secondCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Passes value to Counter.Add, so any limit or overflow behaviour comes from Counter.
    ''' </summary>
    Public Sub AddToSecond(value As Integer)
        secondCounter.Add(value)
    End Sub

    Public Sub SubtractFromSecond(pt As Integer)
        secondCounter.Subtract(pt)
    End Sub


    Public Property Third As Integer
        Get
            Return thirdCounter.GetValue()
        End Get
        Set(value As Integer)
            thirdCounter.SetValue(value)
        End Set
    End Property

    Public Sub AddToThird(value As Integer)
        thirdCounter.Add(value)
    End Sub

    Public Sub SubtractFromThird(pt As Integer)
        thirdCounter.Subtract(pt)
    End Sub


    Public Property Fourth As Integer
        Get
            Return fourthCounter.GetValue()
        End Get
        Set(value As Integer)
            fourthCounter.SetValue(value)
        End Set
    End Property

    Public Sub AddToFourth(value As Integer)
        fourthCounter.Add(value)
    End Sub

    Public Sub SubtractFromFourth(pt As Integer)
        fourthCounter.Subtract(pt)
    End Sub

    Public Property Fifth As Integer
        Get
            Return fifthCounter.GetValue()
        End Get
        Set(value As Integer)
            fifthCounter.SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Adds to Fifth, the counterpart of SubtractFromFifth.
    ''' </summary>
    Public Sub eqj(value As Integer)
        fifthCounter.Add(value)
    End Sub

    Public Sub SubtractFromFifth(pt As Integer)
        fifthCounter.Subtract(pt)
    End Sub

    Public Property Sixth As Integer
        Get
            Return sixthCounter.GetValue()
        End Get
        Set(value As Integer)
            sixthCounter.SetValue(value)
        End Set
    End Property

    Public Sub AddToSixth(value As Integer)
        sixthCounter.Add(value)
    End Sub

    Public Sub SubtractFromSixth(pt As Integer)
        sixthCounter.Subtract(pt)
    End Sub


    Private Sub InitializeCounters(ByRef key As String)
        firstCounter = New Counter(key, 0, "")
        secondCounter = New Counter(key, 0, "")
        thirdCounter = New Counter(key, 0, "")
        fourthCounter = New Counter(key, 0, "")
        fifthCounter = New Counter(key, 0, "")
        sixthCounter = New Counter(key, 0, "")
    End Sub

    ''' <summary>
    ''' Builds all six counters from the caller's key without reading any data.
    ''' </summary>
    Public Sub New(ByRef key As String)
        InitializeCounters(key)
    End Sub

    ''' <summary>
    ''' Six fields in property order, so First 1 through Sixth 6 gives "1;2;3;4;5;6".
    ''' </summary>
    Public Function Serialize() As String
        Dim result As String = Join(New String() { _
            firstCounter.GetValue(), _
            secondCounter.GetValue(), _
            thirdCounter.GetValue(), _
            fourthCounter.GetValue(), _
            fifthCounter.GetValue(), _
            sixthCounter.GetValue() _
            }, ";")

        Return result
    End Function

    ''' <summary>
    ''' Accepts up to six fields; "9;4" sets First 9 and Second 4 and leaves the other four counters
    ''' as built.
    ''' </summary>
    Public Sub New(ByRef key As String, data As String)
        InitializeCounters(key)

        Dim parts() As String = data.Split(";"c)

        If UBound(parts) >= 0 Then
            firstCounter.SetValue(CInt(parts(0)))
        End If
        If UBound(parts) >= 1 Then
            secondCounter.SetValue(CInt(parts(1)))
        End If
        If UBound(parts) >= 2 Then
            thirdCounter.SetValue(CInt(parts(2)))
        End If
        If UBound(parts) >= 3 Then
            fourthCounter.SetValue(CInt(parts(3)))
        End If
        If UBound(parts) >= 4 Then
            fifthCounter.SetValue(CInt(parts(4)))
        End If
        If UBound(parts) >= 5 Then
            sixthCounter.SetValue(CInt(parts(5)))
        End If

    End Sub
End Class
