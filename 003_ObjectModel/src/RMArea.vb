''' <summary>
''' Wraps one report area read from the report definition: the constructor copies its kind, name and
''' format flags, collects its area condition formulas, and then builds one RMSection for each of
''' the area's sections. The area keeps its parent RMReport, and each RMSection receives this area
''' as its owner. The shared counters (group, designer top, object count and the demo flag) pass
''' through ByRef. Each section can therefore advance them, and the next section or the caller sees
''' the updated values. Once built, the area exposes everything through read-only properties.
''' </summary>
Public Class RMArea
    Private _kind As String
    Private _name As String
    Private _EnableClampPageFooter As Boolean
    Private _EnableHideForDrillDown As Boolean
    Private _EnableKeepTogether As Boolean
    Private _EnableNewPageAfter As Boolean
    Private _EnableNewPageBefore As Boolean
    Private _EnablePrintAtBottomOfPage As Boolean
    Private _EnableResetPageNumberAfter As Boolean
    Private _EnableSuppress As Boolean
    Private _VisibleRecordNumberPerPage As String
    ''' <summary>
    ''' Sections returns this list object itself, so anything a caller adds or removes changes this
    ''' area's section list.
    ''' </summary>
    Private _Sections As New List(Of RMSection)
    Private _Parent As RMReport
    ''' <summary>
    ''' The empty list from this initializer is replaced in the constructor by whatever the helper
    ''' returns for the area's condition formulas.
    ''' </summary>
    Private _ConditionFormulas As New List(Of RMConditionalFormula)

    ''' <summary>
    ''' The counters come in ByRef because this constructor only forwards them to each RMSection.
    ''' They keep running across all sections of this area and back into the caller, so areas must
    ''' be built in report order for the counts to line up.
    ''' </summary>
    Public Sub New(ByVal crArea As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea, _
                   ByVal parent As RMReport, _
                   ByRef groupCounter As Integer, _
                   ByVal rptClientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument, _
                   ByRef designerTop As Integer, _
                   ByRef rptObjCounter As Integer, _
                   ByRef isDemo As Boolean)
        With crArea
            _kind = .Kind
            _name = .Name
            With .Format
                _EnableClampPageFooter = .EnableClampPageFooter
                _EnableHideForDrillDown = .EnableHideForDrillDown
                _EnableKeepTogether = .EnableKeepTogether
                _EnableNewPageAfter = .EnableNewPageAfter
                _EnableNewPageBefore = .EnableNewPageBefore
                _EnablePrintAtBottomOfPage = .EnablePrintAtBottomOfPage
                _EnableResetPageNumberAfter = .EnableResetPageNumberAfter
                _EnableSuppress = .EnableSuppress
                _VisibleRecordNumberPerPage = .VisibleRecordNumberPerPage
                ' Condition formulas are read from the area's Format object, like the flags above,
                ' not from the area itself.
                _ConditionFormulas = ConditionalFormulaHelper.getSectionAreaConditionalFormulas(.ConditionFormulas)
            End With
            ' The parent is stored before any section is created, so a section that reaches back
            ' through the Me passed to it already finds Parent set.
            _Parent = parent

            Dim secCount As Integer = .Sections.Count
            Dim cursec As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRSection
            ' Sections are built in index order, and each one gets its zero-based index. With a
            ' section count of 0 the loop does not run and Sections stays empty.
            For index As Integer = 0 To (secCount - 1)
                cursec = .Sections(index)
                _Sections.Add(New RMSection(cursec, Me, crArea, index, groupCounter, rptClientDoc, designerTop, rptObjCounter, isDemo))
            Next

        End With
    End Sub

    Public ReadOnly Property kind As String
        Get
            Return _kind
        End Get
    End Property

    Public ReadOnly Property name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property EnableClampPageFooter As Boolean
        Get
            Return _EnableClampPageFooter
        End Get
    End Property

    Public ReadOnly Property EnableHideForDrillDown As Boolean
        Get
            Return _EnableHideForDrillDown
        End Get
    End Property

    Public ReadOnly Property EnableKeepTogether As Boolean
        Get
            Return _EnableKeepTogether
        End Get
    End Property

    Public ReadOnly Property EnableNewPageAfter As Boolean
        Get
            Return _EnableNewPageAfter
        End Get
    End Property

    Public ReadOnly Property EnableNewPageBefore As Boolean
        Get
            Return _EnableNewPageBefore
        End Get
    End Property

    Public ReadOnly Property EnablePrintAtBottomOfPage As Boolean
        Get
            Return _EnablePrintAtBottomOfPage
        End Get
    End Property

    Public ReadOnly Property EnableResetPageNumberAfter As Boolean
        Get
            Return _EnableResetPageNumberAfter
        End Get
    End Property

    Public ReadOnly Property EnableSuppress As Boolean
        Get
            Return _EnableSuppress
        End Get
    End Property

    Public ReadOnly Property VisibleRecordNumberPerPage As String
        Get
            Return _VisibleRecordNumberPerPage
        End Get
    End Property

    Public ReadOnly Property Sections As List(Of RMSection)
        Get
            Return _Sections
        End Get
    End Property

    Public ReadOnly Property Parent As RMReport
        Get
            Return _Parent
        End Get
    End Property

    Public ReadOnly Property ConditionFormulas As List(Of RMConditionalFormula)
        Get
            Return _ConditionFormulas
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' This formats the name and all format flags for display. It calls ToString on
        ' VisibleRecordNumberPerPage, so that value must not be Nothing when this runs.
        Return _name & _
                            ", EnableClampPageFooter = " & _EnableClampPageFooter.ToString & _
                            ", EnableHideForDrillDown = " & _EnableHideForDrillDown.ToString & _
                            ", EnableKeepTogether = " & _EnableKeepTogether.ToString & _
                            ",  EnableNewPageAfter = " & _EnableNewPageAfter.ToString & _
                            ", EnableNewPageBefore = " & _EnableNewPageBefore.ToString & _
                            ", EnablePrintAtBottomOfPage = " & _EnablePrintAtBottomOfPage.ToString & _
                            ", EnableResetPageNumberAfter = " & _EnableResetPageNumberAfter.ToString & _
                            ", EnableSuppress = " & _EnableSuppress.ToString & _
                            ", VisibleRecordNumberPerPage = " & _VisibleRecordNumberPerPage.ToString
    End Function
End Class
