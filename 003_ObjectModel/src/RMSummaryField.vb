''' <summary>
''' Represents a summary (aggregate) field built on RMField. It keeps the operation, the summarized
''' field and the group it is computed for. It can be built from a data-definition summary field or
''' parsed from a formula-form string. Both paths resolve the fields and the group through the
''' parent RMReport, drop parentheses from the display name, and remove the group field's part from
''' it once the group is found.
''' </summary>
Public Class RMSummaryField
    Inherits RMField

    Private _operation As String
    Private _group As RMGroup
    Private _summarizedField As RMField

    Public Sub New(ByVal summaryField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSummaryField, ByVal parentRpt As RMReport)
        MyBase.new(summaryField)
        With summaryField
            _operation = LookupHelper.getSummaryOperationType(.Operation)
            _summarizedField = parentRpt.getField(.SummarizedField)
            _displayName = _displayName.Replace("(", "").Replace(")", "")
            'get the group used for the summary field
            If (Not .Group Is Nothing) Then

                'Find group based on the group ConditionField name
                _group = parentRpt.getGroupByField(.Group.ConditionField.FormulaForm, Nothing)
                If _group IsNot Nothing Then
                    ' This removes ", " followed by the group field's display name, so only the
                    ' summarized part is left in the label.
                    _displayName = _displayName.Replace(", " & _group.field.DisplayName, "")
                Else
                    Console.WriteLine("Could not find group " & .Group.ConditionField.FormulaForm & " for some reason")
                End If
            End If
        End With
    End Sub

    Public Sub New(ByVal formulaForm As String, ByVal parentRpt As RMReport)
        MyBase.New(formulaForm, LookupHelper.getFieldKind(CrystalDecisions.ReportAppServer.DataDefModel.CrFieldKindEnum.crFieldKindSummaryField), Nothing)
        ' For example, "Sum of ({T.Amount}, {T.Region})" gives operation "Sum". The first braces
        ' give {T.Amount} as the summarized field, and the last braces give {T.Region} for the
        ' group lookup. With only one braced field, both point at that field.
        _operation = formulaForm.Substring(0, formulaForm.IndexOf("(")).Replace("of", "").Trim()
        Dim summarizedFieldFF As String = formulaForm.Substring(formulaForm.IndexOf("{"), formulaForm.IndexOf("}") - formulaForm.IndexOf("{") + 1)
        _summarizedField = parentRpt.getField(summarizedFieldFF)

        'Find group by the formula form of its field
        Dim groupFormulaForm As String = formulaForm.Substring(formulaForm.LastIndexOf("{"), formulaForm.LastIndexOf("}") - formulaForm.LastIndexOf("{") + 1)
        _group = parentRpt.getGroupByField(groupFormulaForm, Nothing)

        ' The summarized field's name is swapped for its display name before parentheses are
        ' removed. The group part is then removed by the group field's name, not its display name.
        _displayName = formulaForm.Replace(_summarizedField.name, _summarizedField.DisplayName).Replace("(", "").Replace(")", "")
        If _group IsNot Nothing Then _displayName = _displayName.Replace(", " & _group.field.name, "")
    End Sub

    Public ReadOnly Property operation As String
        Get
            Return _operation
        End Get
    End Property

    Public ReadOnly Property summarized As RMField
        Get
            Return _summarizedField
        End Get
    End Property

End Class
