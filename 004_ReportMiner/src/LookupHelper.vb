Imports CrystalDecisions.ReportAppServer.ReportDefModel

''' <summary>
''' Shared lookups from report integer codes to display names. Unlisted codes fall back to
''' "Undefined" in the export and object kind lookups and to "Unknown" elsewhere, so callers testing
''' for the fallback must check per function.
''' </summary>
Public Class LookupHelper

    ''' <summary>
    ''' Negative input is valid here: -1 maps to "Legacy".
    ''' </summary>
    Public Shared Function getExportMode(ByVal exportMode As Integer) As String
        Select Case exportMode
            Case 0
                Return "Standard"
            Case -1
                Return "Legacy"
            Case Else
                Return "Undefined"
        End Select
    End Function

    ''' <summary>
    ''' Zero returns "Invalid", while unlisted codes return "Undefined".
    ''' </summary>
    Public Shared Function getRptObjectType(ByVal rptObjectType As Integer) As String
        Select Case rptObjectType
            Case 12
                Return "Field Heading"
            Case 1
                Return "Field"
            Case 9
                Return "Blob Field"
            Case 7
                Return "Chart"
            Case 8
                Return "Crosstab"
            Case 4
                Return "Box"
            Case 3
                Return "Line"
            Case 0
                Return "Invalid"
            Case 6
                Return "Picture"
            Case 2
                Return "Text"
            Case 5
                Return "Subreport"
            Case 11
                Return "Olap Grid"
            Case 10
                Return "Map"
            Case Else
                Return "Undefined"
        End Select
    End Function

    Public Shared Function getExportSectionsOption(ByVal exportSectionsOption As Integer) As String
        Select Case exportSectionsOption
            Case 2
                Return "Do Not Export"
            Case 0
                Return "Export"
            Case 1
                Return "Export Isolated"
            Case Else
                Return "Undefined"
        End Select
    End Function

    Public Shared Function getFieldType(ByVal fieldType As Integer) As String
        Select Case fieldType
            Case 20
                Return "Bitmap"
            Case 14
                Return "Blob"
            Case 8
                Return "Boolean"
            Case 24
                Return "Chart"
            Case 7
                Return "Currency"
            Case 9
                Return "Date"
            Case 15
                Return "DateTime"
            Case 16
                Return "Decimal"
            Case 21
                Return "Icon"
            Case 2
                Return "Int [16 bit signed]"
            Case 3
                Return "Int [16 bit unsigned]"
            Case 4
                Return "Int [32 bit signed]"
            Case 5
                Return "Int [32 bit unsigned]"
            Case 17
                Return "Int [64 bit signed]"
            Case 18
                Return "Int [64 bit unsigned]"
            Case 0
                Return "Int [8 bit signed]"
            Case 1
                Return "Int [8 bit unsigned]"
            ' Both 100 and 101 return "Pointer", so the name alone cannot tell them apart.
            Case 101
                Return "Pointer"
            Case 6
                Return "Number"
            Case 23
                Return "Ole"
            Case 13
                Return "Memo"
            Case 22
                Return "Picture"
            Case 100
                Return "Pointer"
            Case 25
                Return "Same as Input"
            Case 11
                Return "String"
            Case 10
                Return "Time"
            Case 12
                Return "Transient Memo"
            ' 255 and every unlisted code give the same "Unknown" text.
            Case 255
                Return "Unknown"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getDateCondition(ByVal dateCondition As Integer) As String
        Select Case dateCondition
            Case 11
                Return "Am/Pm"
            Case 7
                Return "Annually"
            Case 2
                Return "Biweekly"
            ' Zero maps to "Daily", so a zero code reads as Daily rather than Unknown.
            Case 0
                Return "Daily"
            Case 10
                Return "Hour"
            Case 9
                Return "Minute"
            Case 4
                Return "Monthly"
            Case 5
                Return "Quarterly"
            Case 8
                Return "Second"
            Case 6
                Return "Semiannually"
            Case 3
                Return "Semimonthly"
            Case 1
                Return "Weekly"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Codes 2 and 3 are not listed and return "Unknown".
    ''' </summary>
    Public Shared Function getSortDirection(ByVal sortDirection As Integer) As String
        Select Case sortDirection
            Case 0
                Return "Ascending"
            Case 5
                Return "Bottom N"
            Case 7
                Return "Bottom N %"
            Case 1
                Return "Descending"
            Case 4
                Return "Top N"
            Case 6
                Return "Top N %"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Code 6 is not listed and, like any other unlisted code, returns "Unknown".
    ''' </summary>
    Public Shared Function getAreaKind(ByVal areaKind As Integer) As String
        Select Case areaKind
            Case 0
                Return "Invalid"
            Case 1
                Return "Report Header"
            Case 2
                Return "Page Header"
            Case 3
                Return "Group Header"
            Case 4
                Return "Detail"
            Case 5
                Return "Group Footer"
            Case 7
                Return "Page Footer"
            Case 8
                Return "Report Footer"
            Case 255
                Return "Whole Report"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Builds a display name for one section. Group headers and footers take groupNum exactly as
    ''' passed. Other sections take the zero-based sectionNum plus one, and only when their area
    ''' holds more than one section. parentArea is read only for non-group sections.
    ''' </summary>
    Public Shared Function getSectionName(ByVal rptSection As ISCRSection, ByVal parentArea As ISCRArea, ByVal sectionNum As Integer, ByVal groupNum As Integer) As String


        ' Kind is passed as its integer value, so section kinds absent from getAreaKind yield
        ' "Unknown".
        Dim areaKind As String = LookupHelper.getAreaKind(rptSection.Kind)

        'First we need to determine the name for the section before we add it to the collection
        If rptSection.Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupHeader _
        Or rptSection.Kind = CrAreaSectionKindEnum.crAreaSectionKindGroupFooter Then
            'I'm thinking for Group Footers/Headers we want to list them like:
            '"Group Header #3". The reason for this is that even the Crystal UI does not name these.
            Return areaKind & " #" & groupNum
        Else
            'In the case that there is only one section for a given area we will not suffix with a number
            If parentArea.Sections.Count > 1 Then
                ' The + binds tighter than &, so the number is added before joining: sectionNum 1
                ' in a three-section Detail area gives "Detail #2".
                Return areaKind & " #" & sectionNum + 1
            Else
                ' A lone Detail section is named just "Detail".
                Return areaKind
            End If
        End If

    End Function
    ''' <summary>
    ''' Zero is "Default", which is distinct from the "Unknown" fallback.
    ''' </summary>
    Public Shared Function getPaperOrientation(ByVal paperOrientation As Integer) As String
        Select Case paperOrientation
            Case 0
                Return "Default"
            Case 2
                Return "Landscape"
            Case 1
                Return "Portrait"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getConnectionInfoKind(ByVal connInfoKind As Integer) As String
        Select Case connInfoKind
            Case 5
                Return "Crystal Reports Query Engine"
            Case 4
                Return "Database File"
            Case 3
                Return "DC5, DCT, or CIV"
            Case 6
                Return "OLAP"
            Case 2
                Return "Query File"
            Case 1
                Return "SQL"
            Case 7
                Return "Universe"
            ' Zero and every unlisted code both return "Unknown".
            Case 0
                Return "Unknown"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Public Shared Function getJoinType(ByVal joinType As Integer) As String
        Select Case joinType
            Case 0
                Return "Equal"
            Case 6
                Return "Greater Than or Equal"
            Case 4
                Return "Greater Than"
            Case 1
                Return "Left Outer"
            Case 7
                Return "Less Than or Equal"
            Case 5
                Return "Less Than"
            Case 8
                Return "Not Equal"
            Case 3
                Return "Outer"
            Case 2
                Return "Right Outer"
            Case 9
                Return "Advance"
            Case Else
                Return "Unknown"
        End Select

    End Function
End Class
