' Builds a read-only model of one Crystal Reports section. The constructor copies the section's
' format settings, size, name and parent area, then wraps each of its report objects in a model
' class chosen by the object's kind. The caller owns three running values passed by reference, and
' this constructor updates them as it goes. designerTop adds up section heights so each section
' records its vertical position, groupCounter follows group nesting for naming, and rptObjCounter
' is handed to every object model it builds. Sections must therefore be built in report order for
' those running values to come out right.
Imports log4net

Public Class RMSection
    Private _height As String
    Private _width As String
    Private _heightTwips As Integer
    Private _widthTwips As Integer
    Private _name As String
    Private _BackgroundColor As String
    Private _ClassName As String
    ''' <summary>
    ''' Starts as an empty list, but the constructor replaces it with the list returned by the
    ''' conditional formula helper.
    ''' </summary>
    Private _ConditionFormulas As New List(Of RMConditionalFormula)
    Private _CssClass As String
    Private _EnableKeepTogether As Boolean
    Private _EnableNewPageAfter As Boolean
    Private _EnableNewPageBefore As Boolean
    Private _EnablePrintAtBottomOfPage As Boolean
    Private _EnableResetPageNumberAfter As Boolean
    Private _EnableSuppress As Boolean
    Private _EnableSuppressIfBlank As Boolean
    Private _EnableUnderlaySection As Boolean
    Private _PageOrientation As String
    Private _Parent As RMArea
    ''' <summary>
    ''' Holds the object models in the order of the section's ReportObjects collection, at most
    ''' three when isDemo is set.
    ''' </summary>
    Private _ReportObjects As New List(Of RMRptObject)
    ''' <summary>
    ''' Vertical position of this section in twips: the value designerTop had when this section was
    ''' built.
    ''' </summary>
    Private _top As Integer

    ''' <summary>
    ''' sectionNum is the section's index within its area, and only index 0 changes groupCounter, so
    ''' a group with several header or footer sections counts once. rptClientDoc is used only for
    ''' subreport objects.
    ''' </summary>
    Sub New(ByVal crSection As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRSection, ByVal parentRMArea As RMArea, ByVal parentArea As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea, ByVal sectionNum As Integer, ByRef groupCounter As Integer, ByVal rptClientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument, ByRef designerTop As Integer, ByRef rptObjCounter As Integer, ByRef isDemo As Boolean)

        With crSection


            ' A group header raises the nesting level before the name is built, so it is named
            ' with its own level. Starting from 0, an outer header makes it 1 and an inner header
            ' makes it 2.
            If .Kind = CrystalDecisions.ReportAppServer.ReportDefModel.CrAreaSectionKindEnum.crGroupHdrAreaSection Then ' 3
                If sectionNum = 0 Then groupCounter += 1
            End If

            With .Format
                _BackgroundColor = Converter.getColorName(.BackgroundColor)
                _ClassName = .ClassName
                ' Both the colour and the orientation are stored as names from the converter and
                ' lookup helpers, not as the raw enum values.
                _ConditionFormulas = ConditionalFormulaHelper.getSectionAreaConditionalFormulas(.ConditionFormulas)
                _CssClass = .CssClass
                _EnableKeepTogether = .EnableKeepTogether
                _EnableNewPageAfter = .EnableNewPageAfter
                _EnableNewPageBefore = .EnableNewPageBefore
                _EnablePrintAtBottomOfPage = .EnablePrintAtBottomOfPage
                _EnableResetPageNumberAfter = .EnableResetPageNumberAfter
                _EnableSuppress = .EnableSuppress
                _EnableSuppressIfBlank = .EnableSuppressIfBlank
                _EnableUnderlaySection = .EnableUnderlaySection
                _PageOrientation = LookupHelper.getPaperOrientation(.PageOrientation)
            End With

            ' Height and width are kept both as converted inches for display and as raw twips, and
            ' the height in twips is what advances designerTop.
            _height = Converter.toInches(.Height)
            _heightTwips = .Height
            ' groupCounter has already been raised for a header here but not yet lowered for a
            ' footer, so both ends of a group reach getSectionName with the same level.
            _name = LookupHelper.getSectionName(crSection, parentArea, sectionNum, groupCounter)
            _width = Converter.toInches(.Width)
            _widthTwips = .Width

            _Parent = parentRMArea

            ' Example: with designerTop at 1440 and a section 720 twips high, this section's Top
            ' is 1440 and the next section built starts at 2160.
            _top = designerTop
            designerTop = _top + .Height

            ' The footer lowers the level only after being named. With two nested groups, the
            ' inner footer is named with 2 and the outer with 1, which leaves the counter back at
            ' 0 for the next group.
            If .Kind = CrystalDecisions.ReportAppServer.ReportDefModel.CrAreaSectionKindEnum.crGroupFtrAreaSection Then '5
                If sectionNum = 0 Then groupCounter -= 1
            End If


        End With

        Dim rmObj As RMRptObject = Nothing

        Dim totalReportObjects As Integer = crSection.ReportObjects.Count
        ' In demo mode only the first three objects are examined. A section with 5 objects yields
        ' at most 3 models, and one with 2 keeps both.
        If isDemo AndAlso totalReportObjects > 3 Then totalReportObjects = 3

        Dim rptObj As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRReportObject
        For i As Integer = 0 To totalReportObjects - 1
            rptObj = crSection.ReportObjects(i)
            ' Reset on each pass so that an object of a kind with no case does not add the
            ' previous iteration's model a second time.
            rmObj = Nothing
            With rptObj
                Select Case .Kind
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindBlobFieldObject
                        ' Each case narrows the object with DirectCast to the interface that
                        ' matches its Kind, which throws if the two disagree, and passes Me so the
                        ' model receives this section.
                        rmObj = New RMBlobObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRBlobFieldObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindBoxObject
                        rmObj = New RMBoxObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRBoxObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindChartObject
                        rmObj = New RMChartObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRChartObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindCrossTabObject
                        rmObj = New RMCrosstabObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRCrossTabObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindFieldObject
                        rmObj = New RMFieldObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindFieldHeadingObject
                        rmObj = New RMFieldHeadingObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldHeadingObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindInvalid
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindLineObject
                        rmObj = New RMLineObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRLineObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindMapObject
                        rmObj = New RMMapObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRMapObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindOlapGridObject
                        rmObj = New RMOlapGridObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCROlapGridObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindPictureObject
                        rmObj = New RMPictureObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRPictureObject), rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindSubreportObject
                        ' Subreport objects are the only kind that also receive the client
                        ' document.
                        rmObj = New RMSubrptObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRSubreportObject), rptClientDoc, rptObjCounter, Me, isDemo)
                    Case CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindTextObject
                        rmObj = New RMTextObject(DirectCast(rptObj, CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject), rptObjCounter, Me, isDemo)
                End Select
                ' Objects are added in the order of the section's ReportObjects collection; one of
                ' an invalid or unhandled kind is left out.
                If rmObj IsNot Nothing Then _ReportObjects.Add(rmObj)
            End With
        Next i


    End Sub

    Public Overrides Function ToString() As String
        ' Joins the parts in a fixed order. "Suppressed, " appears only when suppression is on,
        ' and BackgroundColor and CssClass appear only when non-empty. Boolean values are rendered
        ' as True or False by Concat, and PageOrientation comes last with no trailing separator.
        Return String.Concat("Height = " & _height, ", ", IIf(_EnableSuppress, "Suppressed, ", ""), getNonEmptyString("BackgroundColor", _BackgroundColor), getNonEmptyString("CssClass", _CssClass), "KeepTogether = ", _EnableKeepTogether, ", ", "NewPageAfter = ", _EnableNewPageAfter, ", ", "NewPageBefore = ", _EnableNewPageBefore, ", ", "PrintAtBottomOfPage = ", _EnablePrintAtBottomOfPage, ", ", "ResetPageNumberAfter = ", _EnableResetPageNumberAfter, ", ", "SuppressIfBlank = ", _EnableSuppressIfBlank, ", ", "UnderlaySection = ", _EnableUnderlaySection, ", ", "PageOrientation = ", _PageOrientation)
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or a zero-length value, otherwise the name, value and a trailing
    ''' separator. For example, ("CssClass", "hdr") gives "CssClass = hdr, ", so omitted parts leave
    ''' no stray commas in ToString.
    ''' </summary>
    Private Function getNonEmptyString(ByVal prop As String, ByVal value As Object) As String
        If value Is Nothing OrElse value.length = 0 Then Return ""
        Return prop & " = " & value.ToString & ", "
    End Function


#Region "Public Properties"
    ''' <summary>
    ''' Height as converted by Converter.toInches, kept beside the raw twips value in HeightTwips.
    ''' </summary>
    Public ReadOnly Property height() As String
        Get
            Return _height

        End Get
    End Property

    Public ReadOnly Property width() As String
        Get
            Return _width
        End Get
    End Property

    ''' <summary>
    ''' Raw height in twips, the same amount this section added to designerTop.
    ''' </summary>
    Public ReadOnly Property HeightTwips() As Integer
        Get
            Return _heightTwips
        End Get
    End Property

    Public ReadOnly Property WidthTwips() As Integer
        Get
            Return _widthTwips
        End Get
    End Property

    Public ReadOnly Property name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property BackgroundColor() As String
        Get
            Return _BackgroundColor
        End Get
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property

    ''' <summary>
    ''' Returns the list instance itself, so changes made through it by a caller are seen by this
    ''' section.
    ''' </summary>
    Public ReadOnly Property ConditionFormulas() As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public ReadOnly Property CssClass() As String
        Get
            Return _CssClass
        End Get
    End Property

    Public ReadOnly Property EnableKeepTogether() As Boolean
        Get
            Return _EnableKeepTogether
        End Get
    End Property

    Public ReadOnly Property EnableNewPageAfter() As Boolean
        Get
            Return _EnableNewPageAfter
        End Get
    End Property

    Public ReadOnly Property EnableNewPageBefore() As Boolean
        Get
            Return _EnableNewPageBefore
        End Get
    End Property

    Public ReadOnly Property EnablePrintAtBottomOfPage() As Boolean
        Get
            Return _EnablePrintAtBottomOfPage
        End Get
    End Property

    Public ReadOnly Property EnableResetPageNumberAfter() As Boolean
        Get
            Return _EnableResetPageNumberAfter
        End Get
    End Property

    Public ReadOnly Property EnableSuppress() As Boolean
        Get
            Return _EnableSuppress
        End Get
    End Property

    Public ReadOnly Property EnableSuppressIfBlank() As Boolean
        Get
            Return _EnableSuppressIfBlank
        End Get
    End Property

    Public ReadOnly Property EnableUnderlaySection() As Boolean
        Get
            Return _EnableUnderlaySection
        End Get
    End Property

    Public ReadOnly Property PageOrientation() As String
        Get
            Return _PageOrientation
        End Get
    End Property

	''' <summary>
	''' Returns the live list built by the constructor, in collection order, with invalid or
	''' unhandled kinds left out.
	''' </summary>
	Public ReadOnly Property ReportObjects() As List(Of RMRptObject)
		Get
			Return _ReportObjects
		End Get
	End Property

	Public ReadOnly Property Parent() As RMArea
		Get
			Return _Parent
		End Get
	End Property

    ''' <summary>
    ''' Offset in twips from the first section built with the same designerTop variable, found by
    ''' adding the heights of the sections built before this one.
    ''' </summary>
    Public ReadOnly Property Top() As Integer
        Get
            Return _top
        End Get
    End Property

#End Region

End Class
