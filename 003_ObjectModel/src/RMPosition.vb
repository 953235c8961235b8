''' <summary>
''' Holds an object's top, left, width and height both as the raw integers passed in and as the inch
''' strings Converter.toInches makes from them; both forms are fixed at construction.
''' </summary>
Public Class RMPosition
    Dim _top As String
    Dim _left As String
    Dim _width As String
    Dim _height As String
    Dim _topTwips As Integer
    Dim _leftTwips As Integer
    Dim _widthTwips As Integer
    Dim _heightTwips As Integer

    Public ReadOnly Property Top() As String
        Get
            Return _top
        End Get
    End Property

    Public ReadOnly Property Left() As String
        Get
            Return _left
        End Get
    End Property

    Public ReadOnly Property Width() As String
        Get
            Return _width
        End Get
    End Property

    Public ReadOnly Property Height() As String
        Get
            Return _height
        End Get
    End Property

    Public ReadOnly Property TopTwips() As Integer
        Get
            Return _topTwips
        End Get
    End Property

    Public ReadOnly Property LeftTwips() As Integer
        Get
            Return _leftTwips
        End Get
    End Property

    Public ReadOnly Property WidthTwips() As Integer
        Get
            Return _widthTwips
        End Get
    End Property

    Public ReadOnly Property HeightTwips() As Integer
        Get
            Return _heightTwips
        End Get
    End Property


    ''' <summary>
    ''' Arguments are top, left, width and height in that order. The Twips properties return them
    ''' unchanged, while Top, Left, Width and Height return the converted strings.
    ''' </summary>
    Public Sub New(ByVal top As Integer, ByVal left As Integer, ByVal width As Integer, ByVal height As Integer)
        _top = Converter.toInches(top)
        _left = Converter.toInches(left)
        _width = Converter.toInches(width)
        _height = Converter.toInches(height)

        _topTwips = top
        _leftTwips = left
        _widthTwips = width
        _heightTwips = height
    End Sub
End Class
