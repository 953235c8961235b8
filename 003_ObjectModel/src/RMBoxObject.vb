' Wraps a Crystal Reports box object. The base RMRptObject constructor takes the shared object
' data. Then the box's extents, corner rounding, extend-to-bottom flag, end section, colors, line
' style and thickness are copied into read-only fields. Colors become names through
' Converter.getColorName and the line style becomes text through LookupHelper.getLineStyle.
' ToString lists most of these values for display.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.Controllers




Public Class RMBoxObject
    Inherits RMRptObject

    ''' <summary>
    ''' Bottom and Right are copied as raw integers from the box, with no unit conversion in this
    ''' class.
    ''' </summary>
    Private _Bottom As Integer
    Private _CornerEllipseHeight As Integer
    Private _CornerEllipseWidth As Integer
    Private _EnableExtendToBottomOfSection As Boolean
    Private _EndSectionName As String
    Private _FillColor As String
    Private _LineColor As String
    Private _LineStyle As String
    Private _LineThickness As Integer
    Private _Right As Integer


    Public Sub New(ByVal crBoxObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRBoxObject, _
                  ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
      ' The base part is built first. rptObjCounter is ByRef, so the base constructor can change
      ' the caller's count.
      MyBase.New(crBoxObject, rptObjCounter, parentSection, isDemo)

      With crBoxObject
        _Bottom = .Bottom
        _CornerEllipseHeight = .CornerEllipseHeight
        _CornerEllipseWidth = .CornerEllipseWidth
        _EnableExtendToBottomOfSection = .EnableExtendToBottomOfSection
        _EndSectionName = .EndSectionName
        ' FillColor and LineColor hold converted names, not raw color values, so any comparison
        ' against them must use those names.
        _FillColor = Converter.getColorName(.FillColor)
        _LineColor = Converter.getColorName(.LineColor)
        _LineStyle = LookupHelper.getLineStyle(.LineStyle)
        _LineThickness = .LineThickness
        _Right = .Right
      End With
    End Sub

    Public ReadOnly Property Bottom() As Integer
      Get
        Return _Bottom
      End Get
    End Property

    Public ReadOnly Property CornerEllipseHeight() As Integer
      Get
        Return _CornerEllipseHeight
      End Get
    End Property

    Public ReadOnly Property CornerEllipseWidth() As Integer
      Get
        Return _CornerEllipseWidth
      End Get
    End Property

    Public ReadOnly Property EnableExtendToBottomOfSection() As Boolean
      Get
        Return _EnableExtendToBottomOfSection
      End Get
    End Property

    Public ReadOnly Property EndSectionName() As String
      Get
        Return _EndSectionName
      End Get
    End Property

    Public ReadOnly Property FillColor() As String
      Get
        Return _FillColor
      End Get
    End Property

    Public ReadOnly Property LineColor() As String
      Get
        Return _LineColor
      End Get
    End Property

    Public ReadOnly Property LineStyle() As String
      Get
        Return _LineStyle
      End Get
    End Property

    Public ReadOnly Property LineThickness() As Integer
      Get
        Return _LineThickness
      End Get
    End Property

    Public ReadOnly Property Right() As Integer
      Get
        Return _Right
      End Get
    End Property

    ''' <summary>
    ''' Builds one comma-separated line in a fixed order, starting with Bottom and Right.
    ''' EndSectionName is not included. The extend-to-bottom flag prints as True or False, so a box
    ''' with that flag set shows "Enable Extend to Bottom of Section = True".
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim returnString As String
      returnString = "Bottom = " & _Bottom & ", " & _
             "Right = " & _Right & ", " & _
       "Corner Ellpise Height = " & _CornerEllipseHeight & ", " & _
       "Corner Ellpise Width = " & _CornerEllipseWidth & ", " & _
       "Enable Extend to Bottom of Section = " & _EnableExtendToBottomOfSection & ", " & _
       "Fill Color = " & _FillColor & ", " & _
       "Line Color = " & _LineColor & ", " & _
       "Line Style = " & _LineStyle & ", " & _
       "Line Thickness = " & _LineThickness

      Return returnString
    End Function

End Class
