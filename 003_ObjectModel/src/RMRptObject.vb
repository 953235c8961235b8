' Base wrapper that copies a Crystal Reports report object's definition into plain properties when
' it is constructed, plus small wrappers for report part bookmarks and subreport links. The
' constructor reads the ISCRReportObject once. It turns the object's border, position and format
' into RM wrapper objects, translates its kind to a string through LookupHelper while also keeping
' the raw number, and records its number and owning section. Condition formulas from the format
' and the border are merged into one list that subclasses extend. Subclasses may also replace the
' display name, which starts out as the object's name. The properties return the stored values,
' and scaledTwipsPosition derives a scaled copy of the position.
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.ClientDoc


Public MustInherit Class RMRptObject

#Region "private member variables"
    Private _border As RMBorder
    Private _className As String
    ''' <summary>
    ''' Protected so subclasses can swap the name for something more readable, as the subreport
    ''' wrapper does with the subreport name.
    ''' </summary>
    Protected _displayName As String
    Private _position As RMPosition 'contains the top, left, height, and width properties
    Private _kind As String
    Private _linkedURI As String
    Private _name As String
    ''' <summary>
    ''' Stays Nothing when the source object has no bookmark, so callers of rptPartBookmark must
    ''' check for it.
    ''' </summary>
    Private _rptPartBookmark As RMRptPartBookmark = Nothing
    Private _objectFormat As RMObjectFormat
    Private _objNum As Integer
    Private _parentSection As RMSection
    ''' <summary>
    ''' Created together with the object so the constructor and subclass constructors can append to
    ''' it; the ConditionalFormulas property hands out this same list instance.
    ''' </summary>
    Protected _conditionalFormulas As New List(Of RMConditionalFormula)
    Private _objKind As Integer
#End Region

    Public Sub New(ByVal crRptObject As ISCRReportObject, ByVal objNum As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        With crRptObject

            _border = New RMBorder(.Border)
            ' Arguments go top, left, width, height, the same order scaledTwipsPosition uses when
            ' it builds a scaled copy.
            _position = New RMPosition(.Top, .Left, .Width, .Height)
            _className = .ClassName
            _objectFormat = New RMObjectFormat(.Format)
            _kind = LookupHelper.getRptObjectType(.Kind)
            _linkedURI = .LinkedURI
            _name = .Name
            _displayName = .Name
            _objNum = objNum
            _parentSection = parentSection

            'getting the rpt part bookmark object only gets the information already 
            'available in the report and doesn't involve retrieving record data, so it is safe
            ' to do in the report only.
            If (Not .ReportPartBookmark Is Nothing) Then
                _rptPartBookmark = New RMRptPartBookmark(.ReportPartBookmark)
            End If
            ' Format formulas come before border formulas in the merged list; subclass
            ' constructors run after this and add their own formulas at the end.
            _conditionalFormulas.AddRange(_objectFormat.ConditionFormulas)
            _conditionalFormulas.AddRange(_border.conditionFormulas)

            ' The raw kind number is kept alongside the translated _kind string.
            _objKind = .Kind
        End With
    End Sub

#Region "Public interface"

    Public ReadOnly Property border() As RMBorder
        Get
            Return _border
        End Get
    End Property

    Public ReadOnly Property className() As String
        Get
            Return _className
        End Get
    End Property

    ''' <summary>
    ''' scales position by a given scale
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property scaledTwipsPosition(ByVal imgScale As Double) As RMPosition
        Get
            ' Builds a new position from the stored twip values, each multiplied by imgScale, and
            ' leaves the stored position unchanged; with imgScale 0.5, a top of 1440 twips becomes
            ' 720.
            Dim p As RMPosition = Me.position
            Return New RMPosition(p.TopTwips * imgScale, p.LeftTwips * imgScale, p.WidthTwips * imgScale, p.HeightTwips * imgScale)
        End Get
    End Property

    Public ReadOnly Property position() As RMPosition
        Get
            Return _position
        End Get
    End Property

    Public ReadOnly Property kind() As String
        Get
            Return _kind
        End Get
    End Property

    ReadOnly Property objKind() As Integer
        Get
            Return _objKind
        End Get
    End Property

    Public ReadOnly Property linkedURI() As String
        Get
            Return _linkedURI
        End Get
    End Property

    Public Overridable ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property rptPartBookmark() As RMRptPartBookmark
        Get
            Return _rptPartBookmark
        End Get
    End Property

    Public ReadOnly Property objectFormat() As RMObjectFormat
        Get
            Return _objectFormat
        End Get
    End Property

    Public ReadOnly Property objectNumber() As Integer
        Get
            Return _objNum
        End Get
    End Property

    Public ReadOnly Property parentSection() As RMSection
        Get
            Return _parentSection
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

    Public ReadOnly Property ConditionalFormulas() As List(Of RMConditionalFormula)
        Get
            Return _conditionalFormulas
        End Get
    End Property

#End Region

End Class

''' <summary>
''' rms report part object 
''' This represents a bookmark node in a crystal reports report part, 
''' point where the report part bookmark information is stored.
''' </summary>
''' <remarks></remarks>
Public Class RMRptPartBookmark

    Private _className As String
    Private _dataContext As String
    Private _name As String
    Private _reportURI As String

    ''' <summary>
    ''' Flattens the nested ReportPartID into its data context and name, stored next to the class
    ''' name and report URI.
    ''' </summary>
    Public Sub New(ByVal crRptPartBookmark As ISCRReportPartBookmark)
        With crRptPartBookmark
            _className = .ClassName
            Dim rptPartId As ReportPartID = .ReportPartID
            _dataContext = rptPartId.DataContext
            _name = rptPartId.Name
            _reportURI = .ReportURI
        End With

    End Sub
End Class

''' <summary>
''' represents the linking parameters between a subreport and its parent report. 
''' </summary>
''' <remarks></remarks>
Public Class RMSubRptLink
    Private _LinkedParameterName As String
    Private _MainReportFieldName As String
    Private _SubreportFieldName As String

    ''' <summary>
    ''' Copies the linked parameter name and the main report and subreport field names once, so the
    ''' getters need no further calls on the source link.
    ''' </summary>
    Public Sub New(ByVal crSubRptLink As ISCRSubreportLink)
        With crSubRptLink
            _LinkedParameterName = .LinkedParameterName
            _MainReportFieldName = .MainReportFieldName
            _SubreportFieldName = .SubreportFieldName
        End With
    End Sub

    Public ReadOnly Property LinkedParameterName() As String
        Get
            Return _LinkedParameterName
        End Get
    End Property
    Public ReadOnly Property MainReportFieldName() As String
        Get
            Return _MainReportFieldName
        End Get
    End Property
    Public ReadOnly Property SubreportFieldName() As String
        Get
            Return _SubreportFieldName
        End Get
    End Property
End Class
