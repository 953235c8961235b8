''' <summary>
''' Reads the printer and page settings of a report from its print output controller and keeps them
''' in a form ready for display. Paper orientation, size, source and duplex are turned into strings
''' by LookupHelper. Page content height and width are kept both in raw twips and converted to
''' inches. The margins go into an RMPageMargins, which converts each edge to inches and collects
''' the margin condition formulas. A second constructor fills in only the content width in twips and
''' the orientation. Everything else stays at its default: Nothing, or 0 for numbers.
''' </summary>
Public Class RMPrintOptions

    Private _dissociatePageSizeAndPrinterPaperSize As String
    Private _driverName As String
    Private _pageMargins As RMPageMargins = Nothing
    Private _portName As String
    Private _pageContentHeight As Double
    Private _pageContentWidth As Double
    Private _pageContentHeightTwips As Integer
    Private _pageContentWidthTwips As Integer
    Private _paperOrientation As String
    Private _paperSize As String
    Private _paperSource As String
    Private _printerDuplex As String
    Private _printerName As String

    Public Sub New(ByVal printController As CrystalDecisions.ReportAppServer.Controllers.PrintOutputController)
        With printController.GetPrintOptions()
            _driverName = .DriverName

            ' The raw twips values are kept next to the inch values, so callers that need exact
            ' units do not have to convert back from a rounded Double.
            _pageContentHeightTwips = .PageContentHeight
            _pageContentWidthTwips = .PageContentWidth
            _pageContentHeight = Converter.toInches(.PageContentHeight)
            _pageContentWidth = Converter.toInches(.PageContentWidth)

            _paperOrientation = LookupHelper.getPaperOrientation(.PaperOrientation)
            _paperSize = LookupHelper.getPaperSizeType(.PaperSize)
            _paperSource = LookupHelper.getPaperSourceType(.PaperSource)
            _portName = .PortName
            _printerDuplex = LookupHelper.getPrinterDuplexType(.PrinterDuplex)
            _printerName = .PrinterName
            _pageMargins = New RMPageMargins(.PageMargins)
            ' If reading this property throws, the exception is ignored and the value stays
            ' Nothing. Everything above has already been read, so the rest of the options remain
            ' usable.
            Try
                _dissociatePageSizeAndPrinterPaperSize = .DissociatePageSizeAndPrinterPaperSize
            Catch ex As Exception
            End Try

        End With
    End Sub


    ''' <summary>
    ''' Initialize print options coming from the test page.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal widthTwips As Long, ByVal paperOrientation As String)
        ' The width is taken as a Long but stored in an Integer field, so it must fit the Integer
        ' range. Inch values, margins and printer details are not set by this constructor.
        _pageContentWidthTwips = widthTwips
        _paperOrientation = paperOrientation
    End Sub

    Public ReadOnly Property DissociatePageSizeAndPrinterPaperSize As String
        Get
            Return _dissociatePageSizeAndPrinterPaperSize
        End Get
    End Property

    Public ReadOnly Property DriverName As String
        Get
            Return _driverName
        End Get
    End Property

    Public ReadOnly Property PageContentHeight As Double
        Get
            Return _pageContentHeight
        End Get
    End Property

    Public ReadOnly Property PageContentWidth As Double
        Get
            Return _pageContentWidth
        End Get
    End Property

    Public ReadOnly Property PageMargins As RMPageMargins
        Get
            Return _pageMargins
        End Get
    End Property

    Public ReadOnly Property PaperOrientation As String
        Get
            Return _paperOrientation
        End Get
    End Property

    Public ReadOnly Property PaperSize As String
        Get
            Return _paperSize
        End Get
    End Property

    Public ReadOnly Property PaperSource As String
        Get
            Return _paperSource
        End Get
    End Property

    Public ReadOnly Property PortName As String
        Get
            Return _portName
        End Get
    End Property

    Public ReadOnly Property PrinterDuplex As String
        Get
            Return _printerDuplex
        End Get
    End Property

    Public ReadOnly Property PrinterName As String
        Get
            Return _printerName
        End Get
    End Property

    Public ReadOnly Property PageContentHeightTwips As Integer
        Get
            Return _pageContentHeightTwips
        End Get
    End Property

    Public ReadOnly Property PageContentWidthTwips As Integer
        Get
            Return _pageContentWidthTwips
        End Get
    End Property

End Class

Public Class RMPageMargins
    Private _bottomMargin As Double
    Private _leftMargin As Double
    Private _rightMargin As Double
    Private _topMargin As Double
    Private _conditionalFormulas As New List(Of RMConditionalFormula)


    ''' <summary>
    ''' Each of the four edges is converted to inches through Converter.toInches. The raw values are
    ''' not kept.
    ''' </summary>
    Public Sub New(ByVal pageMargins As CrystalDecisions.ReportAppServer.ReportDefModel.PageMargins)
        With pageMargins
            _bottomMargin = Converter.toInches(.Bottom)
            _leftMargin = Converter.toInches(.Left)
            _rightMargin = Converter.toInches(.Right)
            _topMargin = Converter.toInches(.Top)
        End With
        ' This replaces the empty initial list with the helper's result for the margins' condition
        ' formulas.
        _conditionalFormulas = ConditionalFormulaHelper.getPageMarginConditionalFormulas(pageMargins.PageMarginConditionFormulas)
    End Sub

    Public ReadOnly Property bottomMargin As Double
        Get
            Return _bottomMargin
        End Get
    End Property

    Public ReadOnly Property leftMargin As Double
        Get
            Return _leftMargin
        End Get
    End Property

    Public ReadOnly Property rightMargin As Double
        Get
            Return _rightMargin
        End Get
    End Property

    Public ReadOnly Property topMargin As Double
        Get
            Return _topMargin
        End Get
    End Property

    Public ReadOnly Property ConditionalFormulas As List(Of RMConditionalFormula)
        Get
            Return _conditionalFormulas
        End Get
    End Property
End Class
