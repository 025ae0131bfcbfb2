''' <summary>
''' One piece of a text line after GraphicsHelper.wy has split its markup: plain text (ftj ""),
''' coloured text from "&lt;color RRGGBB&gt;text&lt;/color&gt;" (ftj "color", ftl the hex colour,
''' ftk the text) or an inline picture from "&lt;image name[,a[,b[,c[,d]]]]&gt;" (ftj "image",
''' ftl the comma list, ftk ""). Tag names are kept as written; the drawing code compares them
''' in lower case.
''' An image tag's values, read through vb: name; name,size; name,width,height;
''' name,srcX,srcY,size; name,srcX,srcY,width,height. vc is how many values there are (the
''' mode DrawTextLines switches on) and vd the drawn width those values give.
''' </summary>
Public Class MarkupSegment
    Private _tag As String = ""
    Private _text As String = ""
    Private _argument As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal tag As String, ByVal text As String, ByVal argument As String)
        _tag = If(tag, "")
        _text = If(text, "")
        _argument = If(argument, "")
    End Sub

    ''' <summary>
    ''' The tag name: "" for plain text, otherwise for example "color" or "image".
    ''' </summary>
    Public Property ftj As String
        Get
            Return _tag
        End Get
        Set(ByVal value As String)
            _tag = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' The text the segment shows.
    ''' </summary>
    Public Property ftk As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' What followed the tag name inside the opening tag, trimmed.
    ''' </summary>
    Public Property ftl As String
        Get
            Return _argument
        End Get
        Set(ByVal value As String)
            _argument = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' Value index of the tag argument (split on commas and spaces), or "" past the last one.
    ''' </summary>
    Public Function vb(ByVal index As Integer) As String
        Dim values() As String = SplitArgument()
        If index < 0 OrElse index >= values.Length Then Return ""
        Return values(index)
    End Function

    ''' <summary>
    ''' How many values the tag argument holds.
    ''' </summary>
    Public Function vc() As Integer
        Return SplitArgument().Length
    End Function

    ''' <summary>
    ''' The width an image segment is drawn at: the size value for 2 and 3 values, the fourth
    ''' value for 4 and 5. With one value the picture's own width applies, which only the image
    ''' cache knows, so this gives 0, as it does for a value that is not a number.
    ''' </summary>
    Public Function vd() As Integer
        Dim text As String = ""
        Select Case vc()
            Case 2, 3
                text = vb(1)
            Case 4, 5
                text = vb(3)
        End Select
        Dim width As Integer = 0
        If Integer.TryParse(text, width) Then Return width
        Return 0
    End Function

    Private Function SplitArgument() As String()
        Return _argument.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function
End Class
