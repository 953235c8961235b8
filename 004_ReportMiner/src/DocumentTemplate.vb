''' <summary>
''' Holds the template name and path, plus the style names a writer uses for headings, normal text,
''' table of contents, property titles and tables. Each property is a plain String with no
''' validation, and an unset value stays Nothing.
''' </summary>
Public Class DocumentTemplate
    Private _templateName As String
    ''' <summary>
    ''' Visual Basic names are case-insensitive, so callers may write TemplateName and reach this
    ''' same property. The setter stores Value as given, so an empty string is kept and stays
    ''' distinct from Nothing.
    ''' </summary>
    Public Property templateName() As String
        Get
            Return _templateName
        End Get
        Set(ByVal Value As String)
            _templateName = Value
        End Set
    End Property

    Private _heading1StyleName As String
    ''' <summary>
    ''' Heading levels one to four each get their own property rather than an indexed lookup. Code
    ''' that picks a style by level must map the number to the matching property itself, for example
    ''' level 3 to heading3StyleName.
    ''' </summary>
    Public Property heading1StyleName() As String
        Get
            Return _heading1StyleName
        End Get
        Set(ByVal Value As String)
            _heading1StyleName = Value
        End Set
    End Property

    Private _heading2StyleName As String
    Public Property heading2StyleName() As String
        Get
            Return _heading2StyleName
        End Get
        Set(ByVal Value As String)
            _heading2StyleName = Value
        End Set
    End Property

    Private _heading3StyleName As String
    Public Property heading3StyleName() As String
        Get
            Return _heading3StyleName
        End Get
        Set(ByVal Value As String)
            _heading3StyleName = Value
        End Set
    End Property

    Private _heading4StyleName As String
    Public Property heading4StyleName() As String
        Get
            Return _heading4StyleName
        End Get
        Set(ByVal Value As String)
            _heading4StyleName = Value
        End Set
    End Property

    Private _normalStyleName As String
    ''' <summary>
    ''' normalStyleName is independent of the heading names, and setting one never fills in or
    ''' changes another.
    ''' </summary>
    Public Property normalStyleName() As String
        Get
            Return _normalStyleName
        End Get
        Set(ByVal Value As String)
            _normalStyleName = Value
        End Set
    End Property

    Private _tOCStyleName As String
    ''' <summary>
    ''' The getter returns exactly what was stored, with no trimming or case change.
    ''' </summary>
    Public Property tOCStyleName() As String
        Get
            Return _tOCStyleName
        End Get
        Set(ByVal Value As String)
            _tOCStyleName = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from templateName; this class never combines the two.
    ''' </summary>
    Private _templatePath As String
    ''' <summary>
    ''' As with templateName, the setter does no path checks, so a relative or nonexistent path is
    ''' accepted and returned unchanged.
    ''' </summary>
    Public Property templatePath() As String
        Get
            Return _templatePath
        End Get
        Set(ByVal Value As String)
            _templatePath = Value
        End Set
    End Property

    Private _propertyTitleStyleName As String
    Public Property propertyTitleStyleName() As String
        Get
            Return _propertyTitleStyleName
        End Get
        Set(ByVal Value As String)
            _propertyTitleStyleName = Value
        End Set
    End Property

    Private _tableFontStyle As String
    ''' <summary>
    ''' tableFontStyle and tableStyle are two separate values, and assigning one leaves the other as
    ''' it was, including Nothing.
    ''' </summary>
    Public Property tableFontStyle() As String
        Get
            Return _tableFontStyle
        End Get
        Set(ByVal Value As String)
            _tableFontStyle = Value
        End Set
    End Property

    Private _tableStyle As String
    Public Property tableStyle() As String
        Get
            Return _tableStyle
        End Get
        Set(ByVal Value As String)
            _tableStyle = Value
        End Set
    End Property

End Class
