' Holds string settings in a dictionary and persists them as XML: a Setting root whose List
' children each hold a Key element, then a Value element. Load records the file path and merges
' the file's pairs into the dictionary. Save writes every pair back to that path, so Load must run
' first, even for a missing file, or Save does nothing.
Imports System.Xml

Public Class SettingsStore

    Private buf As Dictionary(Of String, String)

    Private fnm As String

    Public Sub New()
        Me.buf = New Dictionary(Of String, String)
    End Sub

    Public Function Load(ByVal src As String) As Boolean
        Me.fnm = src

        If IO.File.Exists(src) Then
            Dim rd As New XmlDocument
            ' Clearing the resolver keeps Load from fetching external DTDs or entities that the
            ' file refers to.
            rd.XmlResolver = Nothing

            rd.Load(src)

            Dim bf As XmlElement = rd.DocumentElement

            Dim nl As XmlNodeList = rd.SelectNodes("Setting/List")

            For Each xl As XmlNode In nl
                Dim it1 As String = xl.ChildNodes.Item(0).InnerText
                Dim it2 As String = xl.ChildNodes.Item(1).InnerText
                ' Add throws on a repeated key, whether it repeats inside the file or came from an
                ' earlier Load, since the dictionary is never cleared.
                Me.buf.Add(it1, it2)
            Next

            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Save()
        ' The path is Nothing until Load runs, and VB treats Nothing as equal to an empty string
        ' here.
        If Me.fnm = "" Then
            Return
        End If

        'XmlDocument作成
        Dim xmlDoc As XmlDocument = New XmlDocument()

        'XMLの宣言を作成
        Dim xmlDec As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        xmlDoc.AppendChild(xmlDec)

        '一番親となる要素(ルート要素)を作成
        Dim xmlRoot As XmlElement = xmlDoc.CreateElement("Setting")

        For Each k As String In Me.buf.Keys
            Dim a1 As XmlElement = xmlDoc.CreateElement("List")
            Dim vl1 As String = Me.buf(k)
            Dim ky1 As XmlElement = xmlDoc.CreateElement("Key")
            ky1.InnerText = k
            Dim vl As XmlElement = xmlDoc.CreateElement("Value")
            vl.InnerText = vl1
            a1.AppendChild(ky1)
            a1.AppendChild(vl)
            xmlRoot.AppendChild(a1)
        Next
        xmlDoc.AppendChild(xmlRoot)
        Try
            xmlDoc.Save(Me.fnm)
        Catch ex As XmlException
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Reading a missing key gives an empty string rather than throwing, and setting one adds it.
    ''' </summary>
    Default Public Property Item(ByVal k As String) As String
        Get
            If Me.buf.ContainsKey(k) Then
                Return Me.buf(k)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If Me.buf.ContainsKey(k) Then
                Me.buf.Item(k) = value
            Else
                Me.buf.Add(k, value)
            End If
        End Set
    End Property
End Class
