' Grades how closely two DiffItem entries from two reports correspond, returning an exact, partial
' or no-match result. compare is the only public entry: it returns NO_MATCH for a null item or for
' differing rmObjectType values, and otherwise dispatches on that type to a private comparer. Each
' comparer casts rmObject to the matching RM type or reads rmObjectText, then tests its strongest
' condition first, so the order of its branches sets the grade. Option Compare Text makes every
' string =, <> and InStr call here case-insensitive. The class has no fields, so calls share no
' state.
Option Compare Text

Imports ObjectModel

Public Class Comparator

    Public Enum CompareResultsEnum
        EXACT_MATCH = 0 'i.e. everything on the objects is same.
        PARTIAL_MATCH = 1 'i.e. the objects are displayed as different but are actually similar.
        NO_MATCH = 2 'i.e. no matching objects.
    End Enum

    'Compares item1 to item2 according to their object type.
    Public Function compare(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        If (item1 Is Nothing) OrElse (item2 Is Nothing) Then Return CompareResultsEnum.NO_MATCH
        If item1.rmObjectType <> item2.rmObjectType Then Return CompareResultsEnum.NO_MATCH
        Select Case item1.rmObjectType
            Case "caption"
                Return compareCaption(item1, item2)
            Case "areas"
                Return compareAreas(item1, item2)
            Case "crFormulaField"
                Return compareFormulas(item1, item2)
            Case "SortField"
                Return compareSorts(item1, item2)
            Case "dbServers"
                Return compareDbservers(item1, item2)
            Case "dbTables"
                Return compareDbTables(item1, item2)
            Case "dbFields"
                Return compareDbFields(item1, item2)
            Case "dbLinks"
                Return compareDbLinks(item1, item2)
            Case "groups"
                Return compareGroups(item1, item2)
            Case "groupSelectionFormula"
                Return compareGroupSelectionFormula(item1, item2)
            Case "recordSelectionFormula"
                Return compareRecordSelectionFormula(item1, item2)
            Case "parameters"
                Return compareParameters(item1, item2)
            Case "sqlQuery"
                Return compareSqlQuery(item1, item2)
            Case "rptAlert"
                Return compareAlerts(item1, item2)
            Case "runningTotals"
                Return compareRunningTotals(item1, item2)
            Case "sections"
                Return compareSections(item1, item2)
            ' Every type listed here shares one comparer, because each of them is read as an
            ' RMRptObject.
            Case "Text", "Field", "Field Heading", "Crosstab", "Line", "Box", "Subreport", "Blob Field", "Chart", "Picture", "Olap Grid", "Map"
                ' The kinds Diff stores for report objects, as LookupHelper.getRptObjectType names them.
                Return compareReportObjects(item1, item2)

        End Select

    End Function

    ''' <summary>
    ''' The DisplayName identifies the formula and the formula text decides the grade: the same name
    ''' with different text is PARTIAL_MATCH, and a different name is NO_MATCH whatever the text.
    ''' </summary>
    Private Function compareFormulas(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim formulaField1 As RMFormulaField = CType(item1.rmObject, RMFormulaField)
        Dim formulaField2 As RMFormulaField = CType(item2.rmObject, RMFormulaField)
        If (formulaField1.text = formulaField2.text) _
        And (formulaField1.DisplayName = formulaField2.DisplayName) Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf formulaField1.DisplayName = formulaField2.DisplayName Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' The name identifies the sort field and Direction decides the grade, so the same field sorted
    ''' the other way is PARTIAL_MATCH.
    ''' </summary>
    Private Function compareSorts(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim sort1 As RMSortField = CType(item1.rmObject, RMSortField)
        Dim sort2 As RMSortField = CType(item2.rmObject, RMSortField)
        If (sort1.name = sort2.name) _
        And (sort1.Direction = sort2.Direction) Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf sort1.name = sort2.name Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' Prefers the description and falls back to name when the description is empty. Under VB
    ''' string rules a Nothing description also equals "", so it falls back too.
    ''' </summary>
    Private Function getDbTableName(ByVal dbTable As RMTable) As String
        If dbTable.description <> "" Then
            Return dbTable.description
        Else
            Return dbTable.name
        End If
    End Function

    Private Function compareDbservers(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim server1 As String = CType(item1.rmObject, RMDBServer).serverName
        Dim server2 As String = CType(item2.rmObject, RMDBServer).serverName
        If server1 = server2 Then
            Return CompareResultsEnum.EXACT_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' Tables match only as a whole. Two tables with equal descriptions but different names count
    ''' as EXACT_MATCH, because only the value from getDbTableName is compared.
    ''' </summary>
    Private Function compareDbTables(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim table1 As String = getDbTableName(CType(item1.rmObject, RMTable))
        Dim table2 As String = getDbTableName(CType(item2.rmObject, RMTable))

        If table1 = table2 Then
            Return CompareResultsEnum.EXACT_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    Private Function compareDbFields(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim field1 As String = CType(item1.rmObject, RMField).DisplayName
        Dim field2 As String = CType(item2.rmObject, RMField).DisplayName

        If field1 = field2 Then
            Return CompareResultsEnum.EXACT_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' Links must join the same source and target tables to match at all. Field lists are compared
    ''' by position, so order matters: source fields ("A","B") against ("B","A") give PARTIAL_MATCH.
    ''' </summary>
    Private Function compareDbLinks(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim link1 As RMTableLink = CType(item1.rmObject, RMTableLink)
        Dim link2 As RMTableLink = CType(item2.rmObject, RMTableLink)

        If (link1.sourceTable = link2.sourceTable) And _
        (link1.targetTable = link2.targetTable) And _
        (link1.sourceFields.Count = link2.sourceFields.Count) And _
        (link1.targetFields.Count = link2.targetFields.Count) Then

            ' Both count checks above passed, so indexing the second link's lists with the first
            ' link's counts stays in range.
            Dim i As Integer
            For i = 0 To link1.targetFields.Count - 1
                If link1.targetFields(i) <> link2.targetFields(i) Then Return CompareResultsEnum.PARTIAL_MATCH
            Next
            For i = 0 To link1.sourceFields.Count - 1
                If link1.sourceFields(i) <> link2.sourceFields(i) Then Return CompareResultsEnum.PARTIAL_MATCH
            Next
            Return CompareResultsEnum.EXACT_MATCH

        ElseIf (link1.sourceTable = link2.sourceTable) And _
        (link1.targetTable = link2.targetTable) Then

            ' Same tables but a different number of source or target fields.
            Return CompareResultsEnum.PARTIAL_MATCH

        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function
    ''' <summary>
    ''' Tries RMGroup.Equals first, then a property-by-property test, then a looser test. Both
    ''' field.longName and field.name are read, so each group's field must be set.
    ''' </summary>
    Private Function compareGroups(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim group1 As RMGroup = CType(item1.rmObject, RMGroup)
        Dim group2 As RMGroup = CType(item2.rmObject, RMGroup)

        If group1.Equals(group2) Then
            Return CompareResultsEnum.EXACT_MATCH

        ElseIf (group1.field.longName = group2.field.longName) And _
        (group1.breakOn = group2.breakOn) And _
        (group1.name = group2.name) And _
        (group1.sortDirection = group2.sortDirection) And _
        (group1.formula = group2.formula) Then

            Return CompareResultsEnum.EXACT_MATCH

        ElseIf (group1.field.name = group2.field.name) And _
        (group1.breakOn = group2.breakOn) Then
            Return CompareResultsEnum.PARTIAL_MATCH

        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function
    ''' <summary>
    ''' And binds tighter than Or, so the middle test means exactly one formula is empty. A formula
    ''' added or removed is NO_MATCH, two different non-empty formulas are PARTIAL_MATCH, and two
    ''' empty formulas take the first branch.
    ''' </summary>
    Private Function compareGroupSelectionFormula(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum

        Dim formula1 As String = item1.rmObjectText
        Dim formula2 As String = item2.rmObjectText

        If formula1 = formula2 Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (formula1 <> "") And (formula2 = "") Or _
               (formula1 = "") And (formula2 <> "") Then
            Return CompareResultsEnum.NO_MATCH
        Else
            Return CompareResultsEnum.PARTIAL_MATCH
        End If
    End Function

    ''' <summary>
    ''' Same rule as the group selection formula: equal text is exact, exactly one empty side is
    ''' NO_MATCH, and two different non-empty texts are PARTIAL_MATCH.
    ''' </summary>
    Private Function compareRecordSelectionFormula(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim formula1 As String = item1.rmObjectText
        Dim formula2 As String = item2.rmObjectText

        If formula1 = formula2 Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (formula1 = "") And (formula2 <> "") Or _
                (formula1 <> "") And (formula2 = "") Then
            Return CompareResultsEnum.NO_MATCH
        Else
            Return CompareResultsEnum.PARTIAL_MATCH
        End If
    End Function

    ''' <summary>
    ''' Because the comparison ignores case, "select * from T" and "SELECT * FROM T" are
    ''' EXACT_MATCH, while a query present on one side only is NO_MATCH.
    ''' </summary>
    Private Function compareSqlQuery(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim query1 As String = item1.rmObjectText
        Dim query2 As String = item2.rmObjectText

        If query1 = query2 Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (query1 = "") And (query2 <> "") Or _
                (query1 <> "") And (query2 = "") Then
            Return CompareResultsEnum.NO_MATCH
        Else
            Return CompareResultsEnum.PARTIAL_MATCH
        End If
    End Function

    ''' <summary>
    ''' Captions follow the same empty-versus-non-empty rule as the formulas and SQL query above.
    ''' </summary>
    Private Function compareCaption(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim caption1 As String = item1.rmObjectText
        Dim caption2 As String = item2.rmObjectText

        If caption1 = caption2 Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (caption1 = "") And (caption2 <> "") Or _
                (caption1 <> "") And (caption2 = "") Then
            Return CompareResultsEnum.NO_MATCH
        Else
            Return CompareResultsEnum.PARTIAL_MATCH
        End If
    End Function

    ''' <summary>
    ''' Parameters pair by name, and a changed DisplayName lowers the grade to PARTIAL_MATCH.
    ''' </summary>
    Private Function compareParameters(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim param1 As RMParameterField = CType(item1.rmObject, RMParameterField)
        Dim param2 As RMParameterField = CType(item2.rmObject, RMParameterField)

        If (param1.name = param2.name) And _
            (param1.DisplayName = param2.DisplayName) Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (param1.name = param2.name) Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    Private Function compareAlerts(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum

    End Function

    ''' <summary>
    ''' The exact test covers the evaluation, reset and operation settings, type and the summarized
    ''' field's name, but not the total's own name. Two totals with different names but identical
    ''' settings are therefore EXACT_MATCH, and name only decides the partial grade.
    ''' </summary>
    Private Function compareRunningTotals(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim total1 As RMRunningTotalField = CType(item1.rmObject, RMRunningTotalField)
        Dim total2 As RMRunningTotalField = CType(item2.rmObject, RMRunningTotalField)

        If (total1.EvaluateCondition = total2.EvaluateCondition) And _
            (total1.EvaluateCondition = total2.EvaluateCondition) And _
            (total1.EvaluateCondition = total2.EvaluateCondition) And _
            (total1.EvaluateConditionType = total2.EvaluateConditionType) And _
            (total1.type = total2.type) And _
            (total1.ResetCondition = total2.ResetCondition) And _
            (total1.ResetConditionType = total2.ResetConditionType) And _
            (total1.Operation = total2.Operation) And _
            (total1.OperationParameter = total2.OperationParameter) And _
            (total1.OperationString = total2.OperationString) And _
            (total1.Summarized.name = total2.Summarized.name) Then

            Return CompareResultsEnum.EXACT_MATCH

        ElseIf (total1.name = total2.name) Then

            Return CompareResultsEnum.PARTIAL_MATCH

        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    Private Function compareAreas(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim area1 As RMArea = CType(item1.rmObject, RMArea)
        Dim area2 As RMArea = CType(item2.rmObject, RMArea)

        ' Two blank spacers (" ", with no area) match each other; a spacer never matches an area,
        ' so this check must stay ahead of the name test.
        If item1.rmObjectText = item2.rmObjectText Then
            Return CompareResultsEnum.EXACT_MATCH
        ElseIf (item1.rmObjectText = " ") Or (item2.rmObjectText = " ") Then
            Return CompareResultsEnum.NO_MATCH
        ElseIf area1.name = area2.name Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If
    End Function

    ''' <summary>
    ''' The texts are compared whole first. After that, only the part before the first CRLF is used,
    ''' and each text must contain one, because InStr returns 0 otherwise and Left would be given a
    ''' length of -1.
    ''' </summary>
    Private Function compareSections(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim section1 As RMSection = CType(item1.rmObject, RMSection)
        Dim section2 As RMSection = CType(item2.rmObject, RMSection)

        If (item1.rmObjectText = item2.rmObjectText) Then Return CompareResultsEnum.EXACT_MATCH
        Dim x1 As String = Left(item1.rmObjectText, InStr(item1.rmObjectText, vbCrLf) - 1)
        Dim x2 As String = Left(item2.rmObjectText, InStr(item2.rmObjectText, vbCrLf) - 1)
        If (x1 = x2) Then
            Return CompareResultsEnum.PARTIAL_MATCH
        ElseIf (InStr(x1, x2) <> 0) And (Right(x1, 1) = "a") Then
            Return CompareResultsEnum.PARTIAL_MATCH
        ElseIf (InStr(x2, x1) <> 0) And (Right(x2, 1) = "a") Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If

    End Function

    ''' <summary>
    ''' The text from the first comma onward is the object's description without its leading part.
    ''' That prefix is ignored, so "Text1, 120, 300" and "Text2, 120, 300" both reduce to ", 120,
    ''' 300" and are EXACT_MATCH. Each text needs a comma, since Mid with a start of 0 raises an
    ''' error.
    ''' </summary>
    Private Function compareReportObjects(ByVal item1 As DiffItem, ByVal item2 As DiffItem) As CompareResultsEnum
        Dim object1 As RMRptObject = CType(item1.rmObject, RMRptObject)
        Dim object2 As RMRptObject = CType(item2.rmObject, RMRptObject)

        If Mid(item1.rmObjectText, InStr(item1.rmObjectText, ",")) = Mid(item2.rmObjectText, InStr(item2.rmObjectText, ",")) Then Return CompareResultsEnum.EXACT_MATCH
        ' Objects whose descriptions differ still pair when they sit at the same top-left position
        ' or have the same name.
        If ((object1.position.Top = object2.position.Top) And (object1.position.Left = object2.position.Left)) Or (object1.name = object2.name) Then
            Return CompareResultsEnum.PARTIAL_MATCH
        Else
            Return CompareResultsEnum.NO_MATCH
        End If

    End Function


End Class
