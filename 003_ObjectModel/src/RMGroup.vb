' Turns the report's group definitions into RMGroup objects. RMGroupFactory walks the groups in
' order and, for each one, works out three things: a date break condition, a specified-order
' filter, and a sort direction. For the direction, the n-th group on a field is matched with the
' n-th sort on that same field. Each group's field is resolved through the parent RMReport. A
' group and its filter point at each other, so the filter is created first and gets its
' ParentGroup once the group exists. RMGroup itself is a fixed holder of these values.
Imports CrystalDecisions.ReportAppServer.DataDefModel

Public Class RMGroup
    Private _name As String
    Private _field As RMField
    Private _breakOn As String
    Private _sortDirection As String
    Private _formula As String
    Private _groupFilter As RMGroupFilter

    Public Sub New(ByVal name As String, _
                   ByVal [field] As RMField, _
                   ByVal breakOn As String, _
                   ByVal sortDirection As String, _
                   ByVal formula As String, _
                   ByVal groupFilter As RMGroupFilter)
        _name = name
        _field = [field]
        _breakOn = breakOn
        _sortDirection = sortDirection
        _formula = formula
        _groupFilter = groupFilter
    End Sub

    Public ReadOnly Property breakOn As String
        Get
            Return _breakOn
        End Get
    End Property

    Public ReadOnly Property [field] As RMField
        Get
            Return _field
        End Get
    End Property

    Public ReadOnly Property formula As String
        Get
            Return _formula
        End Get
    End Property

    Public ReadOnly Property name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property groupFilter As RMGroupFilter
        Get
            Return _groupFilter
        End Get
    End Property

    Public ReadOnly Property sortDirection As String
        Get
            Return _sortDirection
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' This reads formulaForm from the group's field, so it needs a group whose field lookup
        ' returned an object.
        Dim returnVal As String = _name & ", " & _field.formulaForm & ", " & _breakOn & ", " & _sortDirection & ", " & _formula
        Return returnVal


    End Function
End Class

Public Class RMGroupFactory
    ''' <summary>
    ''' One RMGroup per report group, in order, named "Group #1", "Group #2" and so on. A group on a
    ''' date breaks on its date condition (e.g. "Monthly"); other groups break on nothing. The
    ''' formula is the group's name formula, and a group in specified order gets its filters.
    ''' </summary>
    Public Shared Function getRMGroups(ByVal groups As Groups, ByVal sorts As Sorts, ByVal parentRpt As RMReport) As List(Of RMGroup)
        Dim result As New List(Of RMGroup)
        Dim crGroup As ISCRGroup
        Dim breakOn As String
        Dim filter As RMGroupFilter
        Dim group As RMGroup
        Dim sameField As Integer

        For i As Integer = 0 To groups.Count - 1
            crGroup = groups(i)
            ' Both breakOn and filter are reset on every pass, so a group that is neither a date
            ' group nor a specified-order group does not keep the previous group's values.
            breakOn = Nothing
            If TypeOf crGroup.Options Is ISCRDateGroupOptions Then
                breakOn = LookupHelper.getDateCondition(CType(crGroup.Options, ISCRDateGroupOptions).DateCondition)
            End If
            filter = Nothing
            If TypeOf crGroup.Options Is ISCRSpecifiedGroupOptions Then
                filter = New RMGroupFilter(CType(crGroup.Options, ISCRSpecifiedGroupOptions), "Specified Order")
            End If

            ' The n-th group on the same field takes the direction of the n-th sort on it.
            sameField = 1
            ' For example, take groups on fields A, B, A. For i = 2 only groups(0) matches, so
            ' sameField is 2, and the direction comes from the second sort on A in the sort list.
            For j As Integer = 0 To i - 1
                If groups(j).ConditionField.Equals(crGroup.ConditionField) Then sameField += 1
            Next

            ' Group names are one-based ("Group #1" for index 0). Only the first condition
            ' formula's text is used, so every group's options must carry at least one condition
            ' formula.
            group = New RMGroup("Group #" & (i + 1), parentRpt.getField(crGroup.ConditionField), breakOn, _
                                getGroupSortDirection(crGroup.ConditionField, sorts, sameField), _
                                crGroup.Options.ConditionFormulas.Formula(0).Text, filter)
            ' The back link can only be set here, after the group exists, because the group's
            ' constructor already takes the filter.
            If filter IsNot Nothing Then filter.ParentGroup = group
            result.Add(group)
        Next
        Return result
    End Function

    ' Get the group's sort direction
    Private Shared Function getGroupSortDirection(ByVal groupConditionField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRField, _
                                                  ByVal rptSortFields As CrystalDecisions.ReportAppServer.DataDefModel.Sorts, _
                                                  ByVal numGrpConditionFields As Integer) As String
        ' If there is no sort list, or it is empty, every group reports "Original".
        If rptSortFields Is Nothing OrElse rptSortFields.Count = 0 Then
            Return "Original"
        End If

        Dim sortDirection As String
        ' The index is one-based, so it matches sameField, which starts at 1. Only sorts on the
        ' same field increase it.
        Dim currentFieldIndex As Integer = 1
        Dim sort As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSort = Nothing

        For Each sort In rptSortFields
            If sort.SortField.Equals(groupConditionField) Then
                If currentFieldIndex = numGrpConditionFields Then
                    sortDirection = LookupHelper.getSortDirection(sort.Direction)
                    Return sortDirection
                Else
                    currentFieldIndex = currentFieldIndex + 1
                End If
            End If
        Next
        ' "Original" is also returned when there are fewer sorts on the field than the requested
        ' occurrence.
        Return "Original"

    End Function
End Class

Public Class RMGroupFilter
    Private _name As String
    Private _filters As New List(Of String)
    Private _parentGroup As RMGroup

    Public Sub New(ByVal specifiedGroupOption As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSpecifiedGroupOptions, ByVal filterName As String)
        _name = filterName
        Dim curFilter As CrystalDecisions.ReportAppServer.DataDefModel.ISCRFilter
        ' Each specified-value filter becomes one display string: its name, " - ", then its text
        ' shown with formula-style field names in the user's default locale. With no filters the
        ' list stays empty.
        For index As Integer = 0 To (specifiedGroupOption.SpecifiedValueFilters.Count - 1)
            curFilter = specifiedGroupOption.SpecifiedValueFilters(index)
            _filters.Add(curFilter.Name & " - " & curFilter.DisplayText(CrystalDecisions.ReportAppServer.DataDefModel.CrFieldDisplayNameTypeEnum.crFieldDisplayNameFormula, CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleUserDefault))
        Next
    End Sub

    Public ReadOnly Property filters As List(Of String)
        Get
            Return _filters
        End Get
    End Property

    Public ReadOnly Property name As String
        Get
            Return _name
        End Get
    End Property

    Public Property ParentGroup As RMGroup
        Get
            Return _parentGroup
        End Get
        Set(ByVal value As RMGroup)
            _parentGroup = value
        End Set
    End Property
End Class
