''' <summary>
''' Holds one font description as a name, bold and italic flags, a point size and a color, with each
''' property simply reading or writing its own backing field. The color is kept as text: setting it
''' stores CStr of the Integer, and reading it converts back with CInt, so callers only see an
''' Integer.
''' </summary>
Public Class FontSetting
    Private _fontName As String
    Public Property fontName() As String
        Get
            Return _fontName
        End Get
        Set(ByVal Value As String)
            _fontName = Value
        End Set
    End Property

    Private _bold As Boolean
    Public Property bold() As Boolean
        Get
            Return _bold
        End Get
        Set(ByVal Value As Boolean)
            _bold = Value
        End Set
    End Property

    Private _italic As Boolean
    Public Property italic() As Boolean
        Get
            Return _italic
        End Get
        Set(ByVal Value As Boolean)
            _italic = Value
        End Set
    End Property

    Private _size As Integer
    Public Property size() As Integer
        Get
            Return _size
        End Get
        Set(ByVal Value As Integer)
            _size = Value
        End Set
    End Property

    Private _color As String
    Public Property color() As Integer
        Get
            Return CInt(_color)
        End Get
        Set(ByVal Value As Integer)
            _color = CStr(Value)
        End Set
    End Property
End Class
