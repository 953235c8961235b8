''' <summary>
''' Records a Crystal picture object's original size, scaling factors, picture format and
''' graphic-location formula, and formats them as text with sizes in inches and scaling to two
''' decimals.
''' </summary>
Public Class RMPictureObject
    Inherits RMRptObject
#Region "Class Member Declarations"
    Private _GraphicLocationFormula As RMConditionalFormula
    Private _OriginalHeight As Integer
    Private _OriginalWidth As Integer
    ''' <summary>
    ''' Typed as Object, but the constructor stores an RMPictureFormat here.
    ''' </summary>
    Private _PictureFormat As Object
    Private _XScaling As Double
    Private _YScaling As Double
#End Region
#Region "Class Property Declarations"
    Public ReadOnly Property GraphicLocationFormula() As RMConditionalFormula
        Get
            Return _GraphicLocationFormula
        End Get
    End Property
    Public ReadOnly Property OriginalHeight() As Integer
        Get
            Return _OriginalHeight
        End Get
    End Property
    Public ReadOnly Property OriginalWidth() As Integer
        Get
            Return _OriginalWidth
        End Get
    End Property
    Public ReadOnly Property PictureFormat() As Object
        Get
            Return _PictureFormat
        End Get
    End Property
    Public ReadOnly Property XScaling() As Double
        Get
            Return _XScaling
        End Get
    End Property
    Public ReadOnly Property YScaling() As Double
        Get
            Return _YScaling
        End Get
    End Property
#End Region
#Region "Class Constructor"
    Public Sub New(ByVal crPictureObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRPictureObject, _
                   ByRef rptObjCounter As Integer, ByVal parentSection As RMSection, ByVal isDemo As Integer)
        MyBase.New(crPictureObject, rptObjCounter, parentSection, isDemo)
        With crPictureObject
            ' ToString guards against this being Nothing or having no formula.
            _GraphicLocationFormula = getGraphicLocationConditionalFormula(.GraphicLocationFormula)
            _OriginalHeight = .OriginalHeight
            _OriginalWidth = .OriginalWidth
            _PictureFormat = New RMPictureFormat(.PictureFormat)
            _XScaling = .XScaling
            _YScaling = .YScaling
        End With
    End Sub
#End Region
#Region "ToString method"
    Public Overrides Function ToString() As String
        Dim sConditionalFormula As String = ""
        ' The formula part is appended only when both the formula object and its formula are set;
        ' otherwise the string ends after YScaling.
        If _GraphicLocationFormula IsNot Nothing AndAlso _GraphicLocationFormula.formula IsNot Nothing Then
            sConditionalFormula = ", GraphicLocationFormula = " & _GraphicLocationFormula.formula.ToString
        End If
        ' Sizes go through Converter.toInches. Math.Round uses banker's rounding by default, so a
        ' scaling of 0.125 shows as 0.12 and 1.23456 as 1.23.
        Return "OriginalHeight = " & Converter.toInches(_OriginalHeight) & _
                ", OriginalWidth = " & Converter.toInches(_OriginalWidth) & _
                ", XScaling = " & Math.Round(_XScaling, 2) & _
                ", YScaling = " & Math.Round(_YScaling, 2) & sConditionalFormula
    End Function
#End Region
End Class
