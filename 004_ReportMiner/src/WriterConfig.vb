' Holds the options for producing Word output: whether to use a template and which one, the output
' folder, whether to show a table of contents, and a font setting for each of five kinds of text.
' Each private field is read and written only through its matching property, with no checks or
' side effects. Until a caller assigns them, the strings and font settings stay Nothing and the
' two flags stay False.
Option Explicit On


Public Class WriterConfig

    Private _outputTemplateName As String
    Private _wordOutputFolder As String
    ''' <summary>
    ''' The setters do not tie this flag to _outputTemplateName, so a template name may be set while
    ''' this flag is False, and the reverse.
    ''' </summary>
    Private _shouldUseTemplate As Boolean
    Private _shouldShowTOC As Boolean
    ''' <summary>
    ''' There are five separate FontSetting slots, one per text role named by the field, and none
    ''' falls back to another when left Nothing.
    ''' </summary>
    Private _pageHeadingFontSettings As FontSetting
    Private _sectionHeadingFontSettings As FontSetting
    Private _tableEntryFontSettings As FontSetting
    Private _settingFontSettings As FontSetting
    Private _valueFontSettings As FontSetting


    Public Property shouldUseTemplate() As Boolean
        Get
            Return _shouldUseTemplate
        End Get
        Set(ByVal vNewValue As Boolean)
            _shouldUseTemplate = vNewValue
        End Set
    End Property

    Public Property shouldShowTOC() As Boolean
        Get
            Return _shouldShowTOC
        End Get
        Set(ByVal vNewValue As Boolean)
            _shouldShowTOC = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any string, including Nothing or an empty one, and does not check that a
    ''' template of that name exists.
    ''' </summary>
    Public Property outputTemplateName() As String
        Get
            Return _outputTemplateName
        End Get
        Set(ByVal vNewValue As String)
            _outputTemplateName = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' The path is stored as given, and nothing here creates the folder or checks that the path is
    ''' valid.
    ''' </summary>
    Public Property wordOutputFolder() As String
        Get
            Return _wordOutputFolder
        End Get
        Set(ByVal vNewValue As String)
            _wordOutputFolder = vNewValue
        End Set
    End Property

    Public Property pageHeadingFontSettings() As FontSetting
        Get
            Return _pageHeadingFontSettings
        End Get
        Set(ByVal vNewValue As FontSetting)
            _pageHeadingFontSettings = vNewValue
        End Set
    End Property

    Public Property sectionHeadingFontSettings() As FontSetting
        Get
            Return _sectionHeadingFontSettings
        End Get
        Set(ByVal vNewValue As FontSetting)
            _sectionHeadingFontSettings = vNewValue
        End Set
    End Property

    Public Property tableEntryFontSettings() As FontSetting
        Get
            Return _tableEntryFontSettings
        End Get
        Set(ByVal vNewValue As FontSetting)
            _tableEntryFontSettings = vNewValue
        End Set
    End Property

    Public Property settingFontSettings() As FontSetting
        Get
            Return _settingFontSettings
        End Get
        Set(ByVal vNewValue As FontSetting)
            _settingFontSettings = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Like the other font properties, it returns exactly what was last assigned, or Nothing if no
    ''' value has been set.
    ''' </summary>
    Public Property valueFontSettings() As FontSetting
        Get
            Return _valueFontSettings
        End Get
        Set(ByVal vNewValue As FontSetting)
            _valueFontSettings = vNewValue
        End Set
    End Property

End Class
