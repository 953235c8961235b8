''' <summary>
''' Represents a special field, such as a group name, in the report model, built on RMField. Each
''' constructor picks a different source: a data-definition special field, a field object placed on
''' the report, or a bare data-source name. Each fills the special type and display name from that
''' source. For a group-name field, the parent report is used to find the matching group, and its
''' "Group #n" name becomes the field's name.
''' </summary>
Public Class RMSpecialField
    Inherits RMField

    Private _SpecialType As String
    Private _name As String

    Public Sub New(ByVal crSpecialField As CrystalDecisions.ReportAppServer.DataDefModel.ISCRSpecialField)
        MyBase.New(crSpecialField)
        _SpecialType = LookupHelper.getSpecialFieldType(crSpecialField.FieldValueType)
    End Sub

    ''' <summary>
    ''' Called when add fields to the report (ReportModel.setReportFields())
    ''' </summary>
    ''' <param name="crFieldObject"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal crFieldObject As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject, ByVal parentReport As RMReport)
        MyBase.New(crFieldObject.DataSourceName, crFieldObject.Name, LookupHelper.getSpecialFieldType(crFieldObject.FieldValueType), LookupHelper.getFieldType(crFieldObject.FieldValueType))
        ' Check if this is a GroupName field
        If crFieldObject.DataSourceName.Contains("GroupName (") Then
            Dim pos As Integer = crFieldObject.DataSourceName.IndexOf("(") + 1
            Dim fieldname As String = crFieldObject.DataSourceName.Substring(pos, crFieldObject.DataSourceName.LastIndexOf("}") - pos + 1)
            ' The field named inside the parentheses must resolve, because its formulaForm is read
            ' below. A name with no "}" after the "(" makes the Substring length negative and
            ' throws.
            Dim grpField As RMField = parentReport.getField(fieldname)
            Dim properFrmName As String = Nothing
            Dim pos2 As Integer = crFieldObject.DataSourceName.LastIndexOf(", """)
            If pos2 <> -1 Then
                properFrmName = crFieldObject.DataSourceName.Substring(pos2 + 3, crFieldObject.DataSourceName.LastIndexOf(""")") - (pos2 + 3))
            End If

            Dim theGroup As RMGroup = parentReport.getGroupByField(grpField.formulaForm, properFrmName)
            ' When no group matches, neither the name nor the display name is changed here, and
            ' name stays Nothing.
            If Not theGroup Is Nothing Then
                _name = theGroup.name & " Name"
                _displayName = _name
            End If
        Else
            ' Only this branch sets the special type in this constructor, and it also uses it as
            ' the display name.
            _SpecialType = LookupHelper.getSpecialFieldType(crFieldObject.DataSourceName)
            _displayName = _SpecialType
        End If
    End Sub

    ''' <summary>
    ''' Constructor called from Model.GetSuppressionField
    ''' When user selects a special field to add a suppress/highlight expression for.
    ''' </summary>
    ''' <param name="dataSourceName"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dataSourceName As String, ByVal parentReport As RMReport)
        MyBase.New(dataSourceName, dataSourceName, LookupHelper.getSpecialFieldType(dataSourceName), LookupHelper.getSpecialFieldDataType(dataSourceName))

        _SpecialType = LookupHelper.getSpecialFieldType(dataSourceName)
        _displayName = _SpecialType
    End Sub

    Public ReadOnly Property name As String
        Get
            Return _name
        End Get
    End Property
End Class
