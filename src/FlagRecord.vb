''' <summary>
''' Keeps three integer values and two on/off flags, each in its own Counter, all built from one
''' 参照struct by Initialize before anything else runs. The flags are stored as 1 or 0 and read back
''' as True only for 1. Serialize joins the five values with ";" in a fixed order, and the parsing
''' constructor reads them back by position, so the string form round-trips.
''' </summary>
Public Class FlagRecord
    Private _strength As Counter   '区分
    Private _agility As Counter   'タイトル
    Private _intellect As Counter   '本文
    Private _hidden As Counter   '(固定)表示フラグ
    Private _locked As Counter   '同日否定フラグ

    Public Property Strength As Integer
        Get
            Return _strength.yr
        End Get
        Set(value As Integer)
            _strength.ys(value)
        End Set
    End Property
    Public Property Agility As Integer
        Get
            Return _agility.yr
        End Get
        Set(value As Integer)
            _agility.ys(value)
        End Set
    End Property
    Public Property Intellect As Integer
        Get
            Return _intellect.yr
        End Get
        Set(value As Integer)
            _intellect.ys(value)
        End Set
    End Property
    Public Property IsHidden As Boolean
        Get
            ' Any stored value other than 1 reads as False, including values loaded from a string.
            If _hidden.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _hidden.ys(1)
                Return
            End If
            _hidden.ys(0)
        End Set
    End Property
    Public Property IsLocked As Boolean
        Get
            If _locked.yr = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _locked.ys(1)
                Return
            End If
            _locked.ys(0)
        End Set
    End Property

    ''' <summary>
    ''' This runs first in both constructors so that the parsing constructor calls ys on counters
    ''' that already exist.
    ''' </summary>
    Private Sub Initialize(ByRef 参照struct As String)
        _strength = New Counter(参照struct, 0)
        _agility = New Counter(参照struct, 0)
        _intellect = New Counter(参照struct, 0)
        _hidden = New Counter(参照struct, 0)
        _locked = New Counter(参照struct, 0)
    End Sub
    Public Sub New(ByRef 参照struct As String)
        Initialize(参照struct)
    End Sub
    Public Function Serialize() As String
        ' The order is strength, agility, intellect, hidden, locked; for example Strength 2,
        ' Agility 0, Intellect 4, IsHidden True and IsLocked False give "2;0;4;1;0".
        Return Join(New String() {_strength.yr, _agility.yr, _intellect.yr, _hidden.yr, _locked.yr}, ";")
    End Function
    Public Sub New(ByRef 参照struct As String, ByVal 複数要素string As String)
        Initialize(参照struct)
        ' A string with fewer than five fields leaves the rest as Initialize made them, extra
        ' fields are ignored, and CInt throws on a non-numeric or empty field.
        Dim 配列 As String() = 複数要素string.Split(";")
        If UBound(配列) >= 0 Then _strength.ys(CInt(配列(0)))
        If UBound(配列) >= 1 Then _agility.ys(CInt(配列(1)))
        If UBound(配列) >= 2 Then _intellect.ys(CInt(配列(2)))
        If UBound(配列) >= 3 Then _hidden.ys(CInt(配列(3)))
        If UBound(配列) >= 4 Then _locked.ys(CInt(配列(4)))
    End Sub
End Class
