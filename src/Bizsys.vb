''' <summary>
''' Keeps three kinds of small records in insertion-ordered VB Collections inside RecordStore and
''' finds them by linear scan. Level records match on Key plus Tier, name records on Key and text
''' records on Id. The Add methods append without any duplicate check, so every lookup returns the
''' first record added for a key. A missing key gives an empty string from the string lookups, and
''' FindLevel gives a fresh, default-filled LevelRecord rather than Nothing. PaintCallback is a
''' delegate for code that draws on a supplied Graphics.
''' </summary>
Public Delegate Sub PaintCallback(g As Graphics)

Public Class LevelRecord
    Private _key As Integer
    Private _index As Integer
    Private _label As String
    Private _tier As Integer

    Public Property Key As Integer
        Get
            Return _key
        End Get
        Set(value As Integer)
            _key = value
        End Set
    End Property

    Public Property Index As Integer
        Get
            Return _index
        End Get
        Set(value As Integer)
            _index = value
        End Set
    End Property

    Public Property Label As String
        Get
            Return _label
        End Get
        Set(value As String)
            _label = value
        End Set
    End Property

    Public Property Tier As Integer
        Get
            Return _tier
        End Get
        Set(value As Integer)
            _tier = value
        End Set
    End Property
End Class

Public Class NameRecord
    Private _key As Integer
    Private _name As String
    Private _note As String

    Public Property Key As Integer
        Get
            Return _key
        End Get
        Set(value As Integer)
            _key = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property Note As String
        Get
            Return _note
        End Get
        Set(value As String)
            _note = value
        End Set
    End Property
End Class

Public Class TextRecord
    Private _id As Integer
    Private _key As String
    Private _value As String

    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Public Property Key As String
        Get
            Return _key
        End Get
        Set(value As String)
            _key = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
End Class

''' <summary>
''' The three Collections are created once in New and only ever appended to; nothing here removes or
''' replaces a record.
''' </summary>
Public Class RecordStore
    Private _levels As Collection
    Private _names As Collection
    Private _texts As Collection

    Public Sub New()
        _levels = New Collection()
        _names = New Collection()
        _texts = New Collection()
    End Sub

    ''' <summary>
    ''' Exit For stops at the first match, so for two records with Key 7 added as "A" then "B",
    ''' GetNameById(7) returns "A"; no match leaves strName as "".
    ''' </summary>
    Public Function GetNameById(ByVal arg_ID As Integer) As String
        Dim strName As String = ""
        For Each objK As NameRecord In _names
            If objK.Key = arg_ID Then
                strName = objK.Name
                Exit For
            End If
            objK = Nothing
        Next

        Return strName

    End Function
    ''' <summary>
    ''' Same first-match scan over _names as GetNameById, but returns Note; a matched record whose
    ''' Note was set to Nothing yields Nothing, not "".
    ''' </summary>
    Public Function GetNoteById(ByVal arg_ID As Integer) As String
        Dim strName As String = ""
        For Each objK As NameRecord In _names
            If objK.Key = arg_ID Then
                strName = objK.Note
                Exit For
            End If
            objK = Nothing
        Next

        Return strName

    End Function

    Public Function FindLevel(ByVal arg_ShipID As Integer, arg_LV As Integer) As LevelRecord
        ' objHR starts as a new LevelRecord, so a failed search returns an object with Key 0, Tier
        ' 0 and Label Nothing; callers must test its fields, not compare it with Nothing.
        Dim objHR As New LevelRecord
        For Each objW As LevelRecord In _levels
            With objW
                ' Both fields must match: after AddLevel(5, 1, "a", 1) and AddLevel(5, 2, "b", 2),
                ' FindLevel(5, 2) returns the "b" record and FindLevel(5, 3) the empty default.
                If .Key = arg_ShipID AndAlso .Tier = arg_LV Then
                    objHR = objW
                    Exit For
                End If
            End With
        Next
        Return objHR

    End Function

    ''' <summary>
    ''' Matches on the Integer Id, not on the String Key field that AddText fills, and returns
    ''' Value.
    ''' </summary>
    Public Function GetTextById(ByVal arg_ShipID As Integer) As String

        Dim strName As String = ""
        For Each objK As TextRecord In _texts
            If objK.Id = arg_ShipID Then
                strName = objK.Value
                Exit For
            End If
            objK = Nothing
        Next

        Return strName

    End Function


    '現在何段階目？
    Public Function CountLevels(ByVal arg_ShipID As Integer) As Integer

        ' Counts every level record with this Key whatever its Tier, duplicates included: tiers 1,
        ' 2 and 2 under Key 5 give 3.
        Dim Retc As Integer
        Retc = 0

        For Each objW As LevelRecord In _levels
            If objW.Key = arg_ShipID Then
                Retc += 1
            End If
        Next

        Return Retc
    End Function

    Public Sub AddText(ByVal arg_ID As Integer, ByVal arg_Name As String, ByVal arg_Weapon As String)
        Dim objK As New TextRecord
        objK.Id = arg_ID
        objK.Key = arg_Name
        objK.Value = arg_Weapon
        _texts.Add(objK)
    End Sub
    ''' <summary>
    ''' Index receives arg_STID, but no lookup in this class reads it; records are found by Key and
    ''' Tier only.
    ''' </summary>
    Public Sub AddLevel(ByVal arg_ShipID As Integer, ByVal arg_STID As Integer, ByVal arg_Para As String, ByVal arg_LV As Integer)
        Dim objW As New LevelRecord
        objW.Key = arg_ShipID
        objW.Index = arg_STID
        objW.Label = arg_Para
        objW.Tier = arg_LV
        _levels.Add(objW)
    End Sub

    ' Names the callers use (TextLoader.LoadTexts and ScenePlayer)
    ''' <summary>
    ''' Registers a cast member: id, display name and portrait image name (GetNameById and
    ''' GetNoteById read them back).
    ''' </summary>
    Public Sub AddCharacter(ByVal arg_ID As Integer, ByVal arg_Name As String, ByVal arg_Note As String)
        ' A repeated id is appended again, yet GetNameById and GetNoteById keep returning the
        ' earlier record.
        Dim objK As New NameRecord
        objK.Key = arg_ID
        objK.Name = arg_Name
        objK.Note = arg_Note
        _names.Add(objK)
    End Sub
End Class
