''' <summary>
''' Holds a snapshot of a Crystal font's attributes, renders them as text and compares fonts by
''' style, size, weight and character set.
''' </summary>
Public Class RMFont
#Region "Class Member Declarations"
    Private _Bold As Boolean
    Private _Charset As Short
    Private _ClassName As String
    Private _Italic As Boolean
    Private _Name As String
    Private _Size As Integer
    Private _Strikethrough As Boolean
    Private _Underline As Boolean
    Private _Weight As Short
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property Bold() As Boolean
        Get
            Return _Bold
        End Get
    End Property
    Public ReadOnly Property Charset() As Short
        Get
            Return _Charset
        End Get
    End Property
    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property
    Public ReadOnly Property Italic() As Boolean
        Get
            Return _Italic
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property Size() As Integer
        Get
            Return _Size
        End Get
    End Property
    Public ReadOnly Property Strikethrough() As Boolean
        Get
            Return _Strikethrough
        End Get
    End Property
    Public ReadOnly Property Underline() As Boolean
        Get
            Return _Underline
        End Get
    End Property
    Public ReadOnly Property Weight() As Short
        Get
            Return _Weight
        End Get
    End Property
#End Region
#Region "Class Constructor"
    ''' <summary>
    ''' Copies each attribute once; no member of the class changes them afterwards.
    ''' </summary>
    Public Sub New(ByVal crFont As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFont)
        With crFont
            _Bold = .Bold
            _Charset = .Charset
            _ClassName = .ClassName
            _Italic = .Italic
            _Name = .Name
            _Size = .Size
            _Strikethrough = .Strikethrough
            _Underline = .Underline
            _Weight = .Weight
        End With
    End Sub
#End Region
#Region "ToString method"
    Public Overrides Function ToString() As String
        Dim sRetVal As String = "Name = " & _Name
        sRetVal &= ", Size = " & _Size
        ' Each style word is collected with a leading ", " and the first two characters are then
        ' cut off. For example, bold plus underline gives "Name = F, Size = 10, Style = Bold,
        ' Underline". With no style flags the Style part is left out.
        If _Bold Or _Italic Or _Strikethrough Or _Underline Then
            sRetVal &= ", Style = "
            Dim sStyle As String = ""
            If _Bold Then
                sStyle &= ", Bold"
            End If
            If _Italic Then
                sStyle &= ", Italic"
            End If
            If _Strikethrough Then
                sStyle &= ", Strikethrough"
            End If
            If _Underline Then
                sStyle &= ", Underline"
            End If
            If Len(sStyle) > 2 Then
                sRetVal &= sStyle.Substring(2)
            End If
        End If
        Return sRetVal
    End Function
    ''' <summary>
    ''' Font name and class name take no part in equality, so fonts with different faces but the
    ''' same size, weight, style flags and charset are equal; RMFieldHeadingObject uses this
    ''' comparison when checking for mixed fonts.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim _rtfont As RMFont
        ' Nothing, or an argument that cannot be converted to RMFont (InvalidCastException),
        ' returns False.
        If obj Is Nothing Then Return False
        Try
            _rtfont = obj
        Catch ex As Exception
            Return False
        End Try
        ' And does not short-circuit, so every property is read even after a mismatch.
        Return _rtfont.Bold = Bold And _
                _rtfont.Italic = Italic And _
                _rtfont.Size = Size And _
                _rtfont.Strikethrough = Strikethrough And _
                _rtfont.Underline = Underline And _
                _rtfont.Weight = Weight And _
                _rtfont.Charset = Charset
    End Function
#End Region
End Class
